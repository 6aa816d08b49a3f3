/*
 * Builds and checks electronic signatures for messages and for the certificates behind them, as
 * static helpers on the shared clsCommon class. Both fcnMakeESIGN_CONTENT overloads read a field
 * layout from TBLESIGN_CONTENT_FORMAT for the service code at the front of a message key. They
 * then query those columns from the service's table and pad each value into one fixed-width
 * string. The certificate checks read TBLCERT_INFO through TBLCERT_INFOModule. fcnCheck_CERT_MAC
 * recomputes a MAC over a certificate row and is reused by the approval and signature validation
 * checks. Most checks report outcomes as integer codes or false rather than throwing, and several
 * log exceptions through fcnWriteLogFile.
 */
using System;
using System.Data;
using CITAD.Core.Domain;
using CITAD.Data;
using CITAD.MaHoa;

namespace CITAD.Common
{
	public partial class clsCommon
	{
    /// <summary>
    /// 전자서명 전문을 생성하는 함수
    /// </summary>
    /// <param name="i_strMsgKey"></param>
    /// <returns></returns>
    public static string fcnMakeESIGN_CONTENT(string i_strMsgKey)
    {
      string strESIGN_CONTENT = "";

      // The first two characters of the message key are the service code, which selects both the
      // layout rows and the join below; a key shorter than two characters makes Substring throw.
      string strServcode = i_strMsgKey.Substring(0, 2);

      string strSql = "";
      // Format rows are joined to the service list by TRX_TYPE and ordered by FIELD_INDEX, so the
      // row order here is the field order of the signed string; TABLE_NAME_1 is the service's main
      // table.
      strSql += " SELECT TBLESIGN_CONTENT_FORMAT.*, TBLSERVICE_LIST.TABLE_NAME AS TABLE_NAME_1 ";
      strSql += " FROM TBLESIGN_CONTENT_FORMAT ";
      strSql += " INNER JOIN TBLSERVICE_LIST ";
      strSql += "     ON TBLESIGN_CONTENT_FORMAT.TRX_TYPE = TBLSERVICE_LIST.TRX_TYPE ";
      strSql += "     AND TBLSERVICE_LIST.SERV_CODE = '" + fcnEscapeSql(strServcode) + "' ";
      strSql += " ORDER BY FIELD_INDEX ";

      clsDAL dal = new clsDAL();
      DataSet ds = dal.fcnExecQuery(strSql);

      // No layout rows for this service code means there is nothing to sign, and the empty string
      // is returned.
      if (ds.Tables[0].Rows.Count == 0)
      {
        return strESIGN_CONTENT;
      }

      // Every layout row carries the same TABLE_NAME_1 from the join, so the first row's value
      // names the FROM table.
      string strTABLE_NAME_1 = ds.Tables[0].Rows[0]["TABLE_NAME_1"].ToString();

      strSql = " SELECT ";
      // Each layout row adds one qualified column; for example, rows (TBLX, AMOUNT) and (TBLX,
      // NAME) build " SELECT TBLX.AMOUNT, TBLX.NAME, " before the trailing separator is cut.
      foreach (DataRow dr in ds.Tables[0].Rows)
      {
        strSql += dr["TABLE_NAME"].ToString() + "." + dr["FIELD_CODE"].ToString() + ", ";
      }
      // Drops the final ", " left by the loop so the column list ends cleanly before FROM.
      strSql = strSql.Substring(0, strSql.Length - 2);
      strSql += " FROM " + strTABLE_NAME_1;

      // The service code decides which related table is joined, so that layout fields stored there
      // can be selected; the codes from LF through HS all fall through to the same break and add
      // no join.
      switch (strServcode)
      {
        case "LF":
        case "PA":
        case "HF":
        case "HP":
        case "HN":
        case "PN":

          //조인관련제전문,해제요청통지(취소,파기) 
        case "LS":
        case "HS":
          break;
        case "LE":
        case "LT":
        case "HE":
        case "HT":
          //조인관련제전문,해제요청통지(취소,파기)
          strSql += " INNER JOIN TBLFUND_RETURN ";
          strSql += " ON TBLFUND_RETURN.O_CI_ID = " + strTABLE_NAME_1 + ".RET_O_CI_ID";
          strSql += " AND TBLFUND_RETURN.SERIAL_NO = " + strTABLE_NAME_1 + ".RET_SERIAL_NO";
          strSql += " AND TBLFUND_RETURN.TRX_DATE = " + strTABLE_NAME_1 + ".RET_TRX_DATE";
          break;
        case "LR":
        case "HR":
          //조인관련제전문,해제요청통지(취소,파기)
          strSql += " INNER JOIN TBLLETTER_MSG ";
          // LR and HR join TBLLETTER_MSG through the LET_ key columns held on the main table.
          strSql += " ON TBLLETTER_MSG.O_CI_ID = " + strTABLE_NAME_1 + ".LET_O_CI_ID";
          strSql += " AND TBLLETTER_MSG.SERIAL_NO = " + strTABLE_NAME_1 + ".LET_SERIAL_NO";
          strSql += " AND TBLLETTER_MSG.TRX_DATE = " + strTABLE_NAME_1 + ".LET_TRX_DATE";
          break;
        case "LM":
        case "HM":
        case "LA":
        case "LU":
        case "HA":
        case "HU":
          //조인관련제전문,해제요청통지(취소,파기)
          strSql += " INNER JOIN TBLTRANSACTIONMSG_ORG ON ";
          // These codes reach the original transaction through the O_CI_ID, SERIAL_NO and TRX_DATE
          // copies kept in the main table's _ORG columns.
          strSql += " TBLTRANSACTIONMSG_ORG.O_CI_ID = " + strTABLE_NAME_1 + ".O_CI_ID_ORG";
          strSql += " AND TBLTRANSACTIONMSG_ORG.SERIAL_NO = " + strTABLE_NAME_1 + ".SERIAL_NO_ORG";
          strSql += " AND TBLTRANSACTIONMSG_ORG.TRX_DATE = " + strTABLE_NAME_1 + ".TRX_DATE_ORG";
          break;
        case "LC":
        case "HC":
          //조인관련제전문,해제요청통지(취소,파기)
          strSql += " INNER JOIN TBLTRANSACTIONMSG_ORG ON ";
          // LC/HC and LI/HI match the original transaction by the main row's own TRX_DATE and
          // SERIAL_NO_ORG only, with no O_CI_ID condition.
          strSql += " TBLTRANSACTIONMSG_ORG.TRX_DATE = " + strTABLE_NAME_1 + ".TRX_DATE";
          strSql += " AND TBLTRANSACTIONMSG_ORG.SERIAL_NO = " + strTABLE_NAME_1 + ".SERIAL_NO_ORG";
          break;
        case "LI":
        case "HI":
          //조인관련제전문,해제요청통지(취소,파기)
          strSql += " INNER JOIN TBLTRANSACTIONMSG_ORG ON ";
          strSql += " TBLTRANSACTIONMSG_ORG.TRX_DATE = " + strTABLE_NAME_1 + ".TRX_DATE";
          strSql += " AND TBLTRANSACTIONMSG_ORG.SERIAL_NO = " + strTABLE_NAME_1 + ".SERIAL_NO_ORG";
          break;
        case "RC": // ---- 2007-11-09 추가
          //조인관련제전문,해제요청통지(취소,파기)
          strSql += " INNER JOIN TBLTRANSACTIONMSG_ORG ON ";
          strSql += " TBLTRANSACTIONMSG_ORG.O_CI_ID = " + strTABLE_NAME_1 + ".O_CI_ID_ORG";
          strSql += " AND TBLTRANSACTIONMSG_ORG.SERIAL_NO = " + strTABLE_NAME_1 + ".SERIAL_NO_ORG";
          strSql += " AND TBLTRANSACTIONMSG_ORG.TRX_DATE = " + strTABLE_NAME_1 + ".TRX_DATE_ORG";
          break;
      }

      strSql += " WHERE ";
      // The message key selects the row to sign; only the first returned row is used.
      strSql += strTABLE_NAME_1 + ".MSG_KEY = '" + fcnEscapeSql(i_strMsgKey) + "' ";

      DataSet ds1 = dal.fcnExecQuery(strSql);

      // A missing message row gives the empty string, the same result as a missing layout.
      if (ds1.Tables[0].Rows.Count == 0)
      {
        return strESIGN_CONTENT;
      }

      DataRow dr1 = ds1.Tables[0].Rows[0];

      foreach (DataRow dr in ds.Tables[0].Rows)
      {
        // Each value is read by its bare FIELD_CODE, the column name the result carries for
        // TABLE.FIELD.
        string str = dr1[dr["FIELD_CODE"].ToString()].ToString();

        // Type "N" fields are zero-padded on the left and others space-padded on the right to
        // FIELD_LEN. For example, text "ABC" with length 5 becomes "ABC  ". PadLeft and PadRight
        // never truncate, so a value longer than FIELD_LEN keeps its length and shifts every later
        // field.
        if (dr["FIELD_TYPE"].ToString() == "N")
        {
          // 거래금액일 경우 소숫점 이하 2자리 추가함. 2007/08/20
          if (dr["FIELD_CODE"].ToString().ToUpper().Contains("AMOUNT"))
          {
            // Adds two implied decimal places to amount fields: TRX_AMOUNT "1500" with FIELD_LEN
            // 15 becomes "150000" and then "000000000150000".
            str += "00";   // ASP에서는 소숫점이하가 모두 생략되므로, 

          }

          // 숫자(0으로 채우기)
          strESIGN_CONTENT += fcnUTF8ToANSI(str).PadLeft(Int32.Parse(dr["FIELD_LEN"].ToString()), '0');
        }
        else
        {
          // 문자(빈칸으로 채우기)
          strESIGN_CONTENT += fcnUTF8ToANSI(str).PadRight(Int32.Parse(dr["FIELD_LEN"].ToString()), ' ');
        }
      }

      return strESIGN_CONTENT as string;
    }

    /// <summary>
    /// 전자서명 전문을 생성하는 함수(조건 주문번호가 일치하는 거래건)
    /// </summary>
    /// <param name="i_strMsgKey"></param>
    /// <param name="i_lngCI_ID"></param>
    /// <returns></returns>
    public static string fcnMakeESIGN_CONTENT(string i_strMsgKey, long i_lngCI_ID)
    {
      // Builds the string the same way as the one-argument overload; only the joins for LR/HR and
      // for LC/HC/LI/HI differ.
      string strESIGN_CONTENT = "";

      string strServcode = i_strMsgKey.Substring(0, 2);

      string strSql = "";
      strSql += " SELECT TBLESIGN_CONTENT_FORMAT.*, TBLSERVICE_LIST.TABLE_NAME AS TABLE_NAME_1 ";
      strSql += " FROM TBLESIGN_CONTENT_FORMAT ";
      strSql += " INNER JOIN TBLSERVICE_LIST ";
      strSql += "     ON TBLESIGN_CONTENT_FORMAT.TRX_TYPE = TBLSERVICE_LIST.TRX_TYPE ";
      strSql += "     AND TBLSERVICE_LIST.SERV_CODE = '" + fcnEscapeSql(strServcode) + "' ";
      strSql += " ORDER BY FIELD_INDEX ";

      clsDAL dal = new clsDAL();
      DataSet ds = dal.fcnExecQuery(strSql);

      if (ds.Tables[0].Rows.Count == 0)
      {
        return strESIGN_CONTENT;
      }

      string strTABLE_NAME_1 = ds.Tables[0].Rows[0]["TABLE_NAME_1"].ToString();

      strSql = " SELECT ";
      foreach (DataRow dr in ds.Tables[0].Rows)
      {
        strSql += dr["TABLE_NAME"].ToString() + "." + dr["FIELD_CODE"].ToString() + ", ";
      }
      strSql = strSql.Substring(0, strSql.Length - 2);
      strSql += " FROM " + strTABLE_NAME_1;

      switch (strServcode)
      {
        case "LF":
        case "PA":
        case "HF":
        case "HP":
        case "HN":
        case "PN":

          //조인관련제전문,해제요청통지(취소,파기) 
        case "LS":
        case "HS":
          break;
        case "LE":
        case "LT":
        case "HE":
        case "HT":
          //조인관련제전문,해제요청통지(취소,파기)
          strSql += " INNER JOIN TBLFUND_RETURN ";
          strSql += " ON TBLFUND_RETURN.O_CI_ID = " + strTABLE_NAME_1 + ".RET_O_CI_ID";
          strSql += " AND TBLFUND_RETURN.SERIAL_NO = " + strTABLE_NAME_1 + ".RET_SERIAL_NO";
          strSql += " AND TBLFUND_RETURN.TRX_DATE = " + strTABLE_NAME_1 + ".RET_TRX_DATE";
          break;
        // LR and HR add no join in this overload, so only columns of the main table can be
        // selected for them.
        case "LR":
        case "HR":
          break;
        case "LM":
        case "HM":
        case "LA":
        case "LU":
        case "HA":
        case "HU":
          //조인관련제전문,해제요청통지(취소,파기)
          strSql += " INNER JOIN TBLTRANSACTIONMSG_ORG ON ";
          strSql += " TBLTRANSACTIONMSG_ORG.O_CI_ID = " + strTABLE_NAME_1 + ".O_CI_ID_ORG";
          strSql += " AND TBLTRANSACTIONMSG_ORG.SERIAL_NO = " + strTABLE_NAME_1 + ".SERIAL_NO_ORG";
          strSql += " AND TBLTRANSACTIONMSG_ORG.TRX_DATE = " + strTABLE_NAME_1 + ".TRX_DATE_ORG";
          break;
        case "LC":
        case "HC":
          //조인관련제전문,해제요청통지(취소,파기)
          strSql += " INNER JOIN TBLTRANSACTIONMSG_ORG ON ";
          strSql += " TBLTRANSACTIONMSG_ORG.TRX_DATE = " + strTABLE_NAME_1 + ".TRX_DATE";
          strSql += " AND TBLTRANSACTIONMSG_ORG.SERIAL_NO = " + strTABLE_NAME_1 + ".SERIAL_NO_ORG";
          // The original transaction is further limited to the caller's i_lngCI_ID, written as a
          // plain number, so only that participant's row with the matching date and serial number
          // joins.
          strSql += " AND TBLTRANSACTIONMSG_ORG.O_CI_ID = " + i_lngCI_ID.ToString();
          break;
        case "LI":
        case "HI":
          //조인관련제전문,해제요청통지(취소,파기)
          strSql += " INNER JOIN TBLTRANSACTIONMSG_ORG ON ";
          strSql += " TBLTRANSACTIONMSG_ORG.TRX_DATE = " + strTABLE_NAME_1 + ".TRX_DATE";
          strSql += " AND TBLTRANSACTIONMSG_ORG.SERIAL_NO = " + strTABLE_NAME_1 + ".SERIAL_NO_ORG";
          strSql += " AND TBLTRANSACTIONMSG_ORG.O_CI_ID = " + i_lngCI_ID.ToString();
          break;
        case "RC": // ---- 2007-11-09 추가
          //조인관련제전문,해제요청통지(취소,파기)
          strSql += " INNER JOIN TBLTRANSACTIONMSG_ORG ON ";
          strSql += " TBLTRANSACTIONMSG_ORG.O_CI_ID = " + strTABLE_NAME_1 + ".O_CI_ID_ORG";
          strSql += " AND TBLTRANSACTIONMSG_ORG.SERIAL_NO = " + strTABLE_NAME_1 + ".SERIAL_NO_ORG";
          strSql += " AND TBLTRANSACTIONMSG_ORG.TRX_DATE = " + strTABLE_NAME_1 + ".TRX_DATE_ORG";
          break;
      }

      strSql += " WHERE ";
      strSql += strTABLE_NAME_1 + ".MSG_KEY = '" + fcnEscapeSql(i_strMsgKey) + "' ";

      DataSet ds1 = dal.fcnExecQuery(strSql);

      if (ds1.Tables[0].Rows.Count == 0)
      {
        return strESIGN_CONTENT;
      }

      DataRow dr1 = ds1.Tables[0].Rows[0];

      // Padding and amount handling are the same as in the one-argument overload.
      foreach (DataRow dr in ds.Tables[0].Rows)
      {
        string str = dr1[dr["FIELD_CODE"].ToString()].ToString();

        if (dr["FIELD_TYPE"].ToString() == "N")
        {
          // 거래금액일 경우 소숫점 이하 2자리 추가함. 2007/08/20
          if (dr["FIELD_CODE"].ToString().ToUpper().Contains("AMOUNT"))
          {
            str += "00";   // ASP에서는 소숫점이하가 모두 생략되므로, 

          }

          // 숫자(0으로 채우기)
          strESIGN_CONTENT += fcnUTF8ToANSI(str).PadLeft(Int32.Parse(dr["FIELD_LEN"].ToString()), '0');
        }
        else
        {
          // 문자(빈칸으로 채우기)
          strESIGN_CONTENT += fcnUTF8ToANSI(str).PadRight(Int32.Parse(dr["FIELD_LEN"].ToString()), ' ');
        }
      }

      return strESIGN_CONTENT as string;
    }

    /// <summary>
    /// 인증서에 대한 MAC 체크
    /// </summary>
    /// <param name="i_strSERIAL_NUMBER"></param>
    /// <returns></returns>
    public static bool fcnCheck_CERT_MAC(string i_strSERIAL_NUMBER)
    {
      try
      {
        TBLCERT_INFOModule objModule = new TBLCERT_INFOModule();
        TBLCERT_INFO objCERT_INFO = new TBLCERT_INFO();
        // The certificate is looked up by its serial number, and an unknown serial reports false.
        objCERT_INFO = objModule.GetById(i_strSERIAL_NUMBER);

        if (objCERT_INFO == null)
        {
          return (false);
        }

        // Appending "" turns a null field into an empty string before Trim. The fields are joined
        // in a fixed order with no separator, so any change to order or trimming changes the
        // computed MAC and stored MACs stop matching.
        string strMac = "";
        strMac += (objCERT_INFO.CI_CODE + "").Trim();
        strMac += (objCERT_INFO.APPROVER_ID + "").Trim();
        strMac += (objCERT_INFO.ID + "").Trim();
        strMac += (objCERT_INFO.CERT_TYPE + "").Trim();
        strMac += (objCERT_INFO.CERT_STATUS + "").Trim();
        strMac += (objCERT_INFO.TIME_REVOKED + "").Trim();
        strMac += (objCERT_INFO.CONTENTS + "").Trim();
        // TIME_EXPIRY is trimmed before the null guard, so a null expiry raises an exception that
        // the catch turns into false.
        strMac += (objCERT_INFO.TIME_EXPIRY.Trim() + "").Trim();

        string strComMac = fcnCreateMAC(strMac);

        // The recomputed MAC must equal the stored MAC exactly, character for character.
        if (strComMac == objCERT_INFO.MAC)
        {
          // 인증요청서명 원문이 변경되지 않았음을 마크한다
          return (true);
        }
        else
        {
          return (false);
        }
      }
      catch (Exception ex)
      {
        // Any exception is logged and reported as a failed check.
        fcnWriteLogFile("clsCommon.fcnCheck_CERT_MAC", ex.Message);
        return (false);
      }
    }


    /// <summary>
    /// 전자서명 중복체크
    /// </summary>
    /// <param name="i_strEsign"></param>
    /// <param name="i_strTrxDate"></param>
    /// <returns></returns>
    public static bool fcnCheck_EsignDouble(string i_strEsign, string i_strTrxDate)
    {
      clsDAL objClsDAL;
      string strQry;
      bool Result;
      DataSet _ds;

      try
      {
        objClsDAL = new clsDAL();
        // Compares the first 172 characters of stored e_sign values on the same trx_date. This is
        // the signature-value segment that fcnIsValidESIGN cuts from the front of an e-sign
        // string. A true result means a matching signature already exists.
        strQry = "SELECT e_sign FROM TBLTRANSACTIONMSG_ORG WHERE trx_date='" + fcnEscapeSql(i_strTrxDate) + "' AND substring(e_sign,1,172) = '" + fcnEscapeSql(i_strEsign) + "'";

        // Oracle 일 경우...
        if (objClsDAL.DataBaseType == eDataBaseType.ORACLE)
        {
          // Oracle uses substr where the other database types use substring; the rest of the query
          // is the same.
          strQry = "SELECT e_sign FROM TBLTRANSACTIONMSG_ORG WHERE trx_date='" + fcnEscapeSql(i_strTrxDate) + "' AND substr(e_sign,1,172) = '" + fcnEscapeSql(i_strEsign) + "'";
        }

        _ds = new DataSet();
        _ds = objClsDAL.fcnExecQuery(strQry);

        if (_ds.Tables[0].Rows.Count > 0)
        {
          Result = true;
        }
        else
        {
          Result = false;
        }
      }
      catch (Exception ex)
      {
        // An exception is logged and yields false, the same result as finding no duplicate.
        fcnWriteLogFile("fcnCheck_EsignDouble Exception", ex.Message);
        Result = false;
      }

      return (Result);
    }

    /// <summary>
    /// 인증서 유효 여부 체크
    /// </summary>
    /// <param name="strUser_Name"></param>
    /// <returns></returns>
    public static int fcnCheck_CERT(string strUser_Name)
    {
      try
      {
        TBLCERT_INFOModule clCERT_INFO = new TBLCERT_INFOModule();

        // 유효 한 인증서 존재 여부
        var objCertInfo_list = clCERT_INFO.GetByQueryString("FROM TBLCERT_INFO WHERE USER_NAME ='" + fcnEscapeSql(strUser_Name) + "' AND CERT_STATUS='01'");

        // Two or more '01' rows also fall to the else branch rather than returning 1.
        if (objCertInfo_list.Count == 1)
        {
          // 유효한 인증서 있음
          return (1);
        }
        else
        {
          // 유효하지 않은 인증서 또는 인증서 존재 여부 확인
          var objCertInfo_list_1 = clCERT_INFO.GetByQueryString("FROM TBLCERT_INFO WHERE USER_NAME ='" + fcnEscapeSql(strUser_Name) + "' AND CERT_STATUS='00'");

          // With no single '01' row, 0 means no '00' row exists either, and 2 means at least one
          // '00' row exists; -1 is returned on exception.
          if (objCertInfo_list_1.Count == 0)
          {
            // 인증서가 존재하지 않음
            return (0);
          }
          else
          {
            // 유효한 인증서는 없음
            return (2);
          }
        }
      }
      catch (Exception ex)
      {
        fcnWriteLogFile("clsCommon.fcnCheck_CERT", ex.Message);
        return (-1);
      }
    }

    /// <summary>
    /// 인증서 revoked 시간 체크
    /// </summary>
    /// <param name="strSerial_No"></param>
    /// <param name="strServer_DateTime"></param>
    /// <returns></returns>
    public static int fcnCheck_TimeRevoke(string strSerial_No, string strServer_DateTime)
    {
      try
      {
        TBLCERT_INFO objCERT = new TBLCERT_INFO();
        TBLCERT_INFOModule objModule = new TBLCERT_INFOModule();
        objCERT = objModule.GetById(strSerial_No);

        // Revoke시간
        string strREVOKE_D = objCERT.TIME_REVOKED;

        // TIME_REVOKED must be 14 characters and parse with CitadDateFormat, and the server time
        // must parse with the same format; any failure returns -1.
        if (strREVOKE_D == null || strREVOKE_D.Length != 14)
        {
          return (-1);
        }

        DateTime dtREVOKE_D;
        if (!DateTime.TryParseExact(strREVOKE_D, CitadDateFormat, null, System.Globalization.DateTimeStyles.None, out dtREVOKE_D))
        {
          return (-1);
        }

        DateTime dtServer_DateTime;

        if (!DateTime.TryParseExact(strServer_DateTime, CitadDateFormat, null, System.Globalization.DateTimeStyles.None, out dtServer_DateTime))
        {
          return (-1);
        }

        // Returns 0 when the revoke time is strictly earlier than the server time, and 1 when it
        // is equal or later.
        if (dtREVOKE_D < dtServer_DateTime)
        {
          return (0);
        }
        else
        {
          return (1);
        }
      }
      catch (Exception ex)
      {
        fcnWriteLogFile("clsCommon.fcnCheck_TimeRevoke", ex.Message);
        return (-1);
      }
    }

    /// <summary>
    /// 전자서명 승인가능여부 체크
    /// </summary>
    /// <param name="i_strUserID"></param>
    /// <param name="i_strCI_ID"></param>
    /// <returns></returns>
    public static int fcnIsApprove_ESIGN(string i_strUserID, string i_strCI_ID)
    {
      try
      {
        // An unknown CI_ID gives an empty CI code and result -2.
        string strCI_CODE = fcnGetCICode_ByCI_ID(i_strCI_ID);

        if (strCI_CODE == "")
        {
          //코드값을 찾을 수 없습니다
          return (-2);
        }

        string strSql = "";
        // GetByQueryString is given the query from FROM onward, as in every call in this file.
        // Type 'O' certificates are excluded, and rows come newest expiry first.
        strSql += " FROM TBLCERT_INFO ";
        strSql += " WHERE APPROVER_ID ='" + fcnEscapeSql(i_strUserID) + "' ";
        strSql += "   AND CI_CODE ='" + fcnEscapeSql(strCI_CODE) + "' ";
        strSql += "   AND CERT_TYPE <> 'O' ";
        strSql += " ORDER BY TIME_EXPIRY DESC ";

        TBLCERT_INFOModule objCERT_INFO = new TBLCERT_INFOModule();

        var objCERT_INFO_list = objCERT_INFO.GetByQueryString(strSql);

        if (objCERT_INFO_list.Count == 0)
        {
          // 인증서 없음
          return (-3);
        }

        // Only the first row with status '00' decides: 1 when its MAC checks, -4 when it does not.
        // Rows with other statuses are skipped, and -5 is returned if none is '00'.
        foreach (TBLCERT_INFO rs in objCERT_INFO_list)
        {
          if (rs.CERT_STATUS == "00")
          {
            // Returns -3 when the stored APPROVER_ID sorts after i_strUserID under string
            // comparison.
            if (rs.APPROVER_ID.CompareTo(i_strUserID) == 1)
            {
              return (-3);
            }
            else if (!fcnCheck_CERT_MAC(rs.ID))
            {
              return (-4);
            }
            else
            {

              return (1);
            }
          }
        }
      }
      catch (Exception)
      {
        // Any exception gives -1 without logging.
        return (-1);
      }

      //정지되지 않은 인증서 없음
      return (-5);
    }

    /// <summary>
    /// 하위 인증서 가져오기
    /// </summary>
    /// <returns></returns>
    public static TBLCERT_INFO fcnGetSUB_CERT()
    {
      try
      {
        TBLCERT_INFOModule objCERT_INFO = new TBLCERT_INFOModule();

        string strSql = "";
        strSql += " FROM TBLCERT_INFO ";
        // A status '00' certificate of type 'O' is what this method returns; with several matches
        // the first in query order is taken.
        strSql += " WHERE CERT_STATUS = '00' ";
        strSql += "   AND CERT_TYPE = 'O' ";

        var objCERT_INFO_list = objCERT_INFO.GetByQueryString(strSql);

        if (objCERT_INFO_list.Count > 0)
        {
          return (objCERT_INFO_list[0]);
        }
        else
        {
          // When none exists, a new TBLCERT_INFO with empty CONTENTS is returned, so callers get
          // an object rather than null.
          TBLCERT_INFO objClsCERT_INFO = new TBLCERT_INFO();
          objClsCERT_INFO.CONTENTS = "";

          return (objClsCERT_INFO);
        }
      }
      catch (Exception ex)
      {
        throw (ex);
      }
    }

    /// <summary>
    /// 사용자 인증서 가져오기
    /// </summary>
    /// <param name="i_strUSER_ID"></param>
    /// <param name="i_strCI_ID"></param>
    /// <returns></returns>
    public static TBLCERT_INFO fcnGetUSER_CERT(string i_strUSER_ID, string i_strCI_ID)
    {

      string strCI_CODE = fcnGetCICode_ByCI_ID(i_strCI_ID);
      TBLCERT_INFOModule objCERT_INFO = new TBLCERT_INFOModule();
      string strSql = "";
      // Uses the same filters as the two-argument fcnIsApprove_ESIGN plus status '00', and returns
      // the first row, which has the latest TIME_EXPIRY.
      strSql += " FROM TBLCERT_INFO ";
      strSql += " WHERE APPROVER_ID = '" + fcnEscapeSql(i_strUSER_ID) + "' ";
      strSql += "   AND CI_CODE = '" + fcnEscapeSql(strCI_CODE) + "' ";
      strSql += "   AND CERT_TYPE <> 'O' ";
      strSql += "   AND CERT_STATUS = '00' ";
      strSql += " ORDER BY TIME_EXPIRY DESC ";

      var objCERT_INFO_list = objCERT_INFO.GetByQueryString(strSql);

      return (objCERT_INFO_list[0]);
    }

    /// <summary>
    /// 사용자 다중승인 여부 가져오기
    /// </summary>
    /// <param name="i_strUSER_ID"></param>
    /// <returns></returns>
    public static bool fcnGetMULTI_APP(string i_strUSER_ID)
    {
      TBLUSERModule objTBLUSER = new TBLUSERModule();
      TBLUSER objTBLUSER_Info = objTBLUSER.GetById(i_strUSER_ID);
      // Only a MULTI_APP value of exactly "1" means multiple approval is enabled.
      return (objTBLUSER_Info.MULTI_APP == "1");
    }

    /// <summary>
    /// 전자서명 승인가능여부 체크
    /// </summary>
    /// <param name="i_strUserID"></param>
    /// <param name="i_strCI_ID"></param>
    /// <param name="i_strCI_Date"></param>
    /// <returns></returns>
    public static bool fcnIsApprove_ESIGN(string i_strUserID, string i_strCI_ID, string i_strCI_Date)
    {
      string strCI_CODE = fcnGetCICode_ByCI_ID(i_strCI_ID);
      if (strCI_CODE == "")
      {
        return (false);
      }

      TBLCERT_INFOModule objCERT_INFO = new TBLCERT_INFOModule();
      string strSql = "";

      // There is no CERT_TYPE or status filter, so the approver's type 'O' rows and other rows are
      // all checked together.
      strSql += " FROM TBLCERT_INFO ";
      strSql += " WHERE APPROVER_ID ='" + fcnEscapeSql(i_strUserID) + "' ";
      strSql += "   AND CI_CODE ='" + fcnEscapeSql(strCI_CODE) + "' ";

      var objCERT_INFO_list = objCERT_INFO.GetByQueryString(strSql);
      if (objCERT_INFO_list.Count == 0)
      {
        return (false);
      }

      string strCERT = "";
      string strSUB_CERT = "";

      // Every row must pass, with status '01' and a revoke time not below the approval time; the
      // first failing row returns false.
      foreach (TBLCERT_INFO rs in objCERT_INFO_list)
      {
        if (rs.APPROVER_ID.CompareTo(i_strUserID) == 1)
        {
          return (false);
        }
        else if (rs.CERT_STATUS != "01")
        {
          return (false);
        }

        decimal decTime_Revoked;
        decimal decCI_Date;
        if (!decimal.TryParse(rs.TIME_REVOKED, out decTime_Revoked))
        {
          return (false);
        }
        // The approval time is i_strCI_Date followed by the current HHmmss, read as one decimal.
        // With an 8-digit date this gives 14 digits, matching TIME_REVOKED. For example, with the
        // same date prefix, a revoke time ending 120000 is below a current time ending 130000 and
        // fails.
        if (!decimal.TryParse(i_strCI_Date + DateTime.Now.ToString("HHmmss"), out decCI_Date))
        {
          return (false);
        }
        if (decTime_Revoked < decCI_Date)
        {// 승인일자보다 작으면 폐지된 인증서임
          return (false);
        }

        // Type 'O' rows supply the sub-certificate contents and other rows the certificate ID,
        // with later rows overwriting earlier ones. Both must be found, so at least one row of
        // each kind is required.
        if (rs.CERT_TYPE == "O")
        {
          strSUB_CERT = rs.CONTENTS;
        }
        else
        {
          strCERT = rs.ID;
        }
      }

      if (strCERT == "")
      {
        return (false);
      }
      if (strSUB_CERT == "")
      {
        return (false);
      }
      return (true);
    }

    /// <summary>
    /// 전자서명 정보 유효성 체크
    /// </summary>
    /// <param name="i_strMESSAGE"></param>
    /// <param name="i_strESIGN"></param>
    /// <param name="o_strMESSAGE_ERROR"></param>
    /// <returns></returns>
    public static bool fcnIsValidESIGN(string i_strMESSAGE, string i_strESIGN, out string o_strMESSAGE_ERROR)
    {
      o_strMESSAGE_ERROR = "";

      // The e-sign layout is a 172-character signature value, then a 14-character time stamp at
      // 172, then an 8-character serial at 186, so the input needs at least 194 characters or
      // Substring throws.
      string strSignValue = i_strESIGN.Substring(0, 172);
      string strTimeStamp = i_strESIGN.Substring(172, 14);
      string strSerialNumber = i_strESIGN.Substring(186, 8);

      TBLCERT_INFOModule objCERT_INFO = new TBLCERT_INFOModule();
      TBLCERT_INFO objCERT_INFO_Info = new TBLCERT_INFO();
      // Each failed check sets its own fcnGetMessage text and returns false: no certificate, MAC
      // mismatch, status not '01', or revoked before the time stamp.
      objCERT_INFO_Info = objCERT_INFO.GetById(strSerialNumber);
      if (objCERT_INFO_Info == null)
      {
        o_strMESSAGE_ERROR = fcnGetMessage("MSG271");
        return (false);
      }

      string strSubCERT = objCERT_INFO_Info.CONTENTS;

      if (!fcnCheck_CERT_MAC(objCERT_INFO_Info.ID))
      {
        o_strMESSAGE_ERROR = fcnGetMessage("MSG272");
        return (false);
      }

      if (objCERT_INFO_Info.CERT_STATUS != "01")
      {
        o_strMESSAGE_ERROR = fcnGetMessage("MSG273");
        return (false);
      }

      // The revoke time and the signature time stamp are compared as numbers, and equal values
      // pass; Decimal.Parse throws to the caller on non-numeric input.
      if (Decimal.Parse(objCERT_INFO_Info.TIME_REVOKED) < Decimal.Parse(strTimeStamp))
      {
        o_strMESSAGE_ERROR = fcnGetMessage("MSG274");
        return (false);
      }

      int intRet = 1;

      switch (intRet)
      {
        case -1:
          o_strMESSAGE_ERROR = fcnGetMessage("MSG264");
          return (false);
        case -2:
          o_strMESSAGE_ERROR = fcnGetMessage("MSG265");
          return (false);
        case -3:
          o_strMESSAGE_ERROR = fcnGetMessage("MSG266");
          return (false);
        case -4:
          o_strMESSAGE_ERROR = fcnGetMessage("MSG267");
          return (false);
        case -5:
          o_strMESSAGE_ERROR = fcnGetMessage("MSG257");
          return (false);
        case -6:
          o_strMESSAGE_ERROR = fcnGetMessage("MSG258");
          return (false);
        case -7:
          o_strMESSAGE_ERROR = fcnGetMessage("MSG270");
          return (false);
        default:
          break;
      }

      return (true);
    }

    /// <summary>
    /// Returns an HTML object tag with id objIKEY whose codebase points to IkeySig.ocx in the ESIGN
    /// folder under the base URL that GetBaseURL builds from the request.
    /// </summary>
    public static string fcnGetIKEY_OBJECT(System.Web.HttpRequest Request)
    {
      string strBaseUrl = GetBaseURL(Request);

      string strObject =
          @"

            <object id=""objIKEY""
                codebase=""" + strBaseUrl + @"ESIGN/IkeySig.ocx""
                classid=""CLSID:A953A996-9612-48AA-8585-BA8CC491B0E1"">
            </object>

            ";

      return (strObject);
    }
  }
}
