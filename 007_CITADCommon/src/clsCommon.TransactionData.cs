/*
 * Fetches one stored message row by its message key and picks the table and joins from the key's
 * first two characters. Each known prefix builds a SELECT that reads the message table and joins
 * TBLCI_LIST several times to turn numeric CI ids into CI codes. Many branches also pull fields
 * from a linked row in TBLTRANSACTIONMSG_ORG, or from an earlier message, under _ORG aliases. The
 * query runs through clsDAL.fcnExecQuery, and only the first row of the first result table is
 * returned; an unknown prefix or no match gives null. The second overload covers only the inquiry
 * and cancel prefixes and also limits the linked row to a given originating CI id.
 */
using System;
using System.Data;


using CITAD.Data;

namespace CITAD.Common
{
	/// <summary>
	/// clsCommon
	/// </summary>
	public partial class clsCommon
	{
		/// <summary>
		/// Returns the first matching row for strMsgKey, or null when the prefix is not handled or
		/// nothing matches. strMsgKey must have at least two characters: a shorter or null key
		/// makes Substring throw, and that exception is logged and rethrown by the catch below.
		/// </summary>
		public static DataRow fcnGetDataTrx(string strMsgKey)
		{
			try
			{
				// Only objDAL is used as created; objDS and objDT are overwritten with the query
				// result.
				clsDAL objDAL = new clsDAL();
				DataSet objDS = new DataSet();
				DataTable objDT = new DataTable();

				string strSQL = "";

				// The prefix decides the branch, e.g. "hc0001" gives "hc", which ToUpper turns
				// into "HC" for the cancel query; the WHERE clauses still use the full key
				// unchanged.
				string strTrxCode = strMsgKey.Substring(0,2);

				switch(strTrxCode.ToUpper())
				{
					#region N. Direct
					//Nostro Debit, Nostro Transfer, Nostro Credit, Nostro Customer Credit	
					case "PN":
					case "HF":
					case "HP":
					case "LF":
					case "HN":
					case "PA":
                        // The nested RIGHT OUTER JOIN chain keeps TBLTRANSACTIONMSG_ORG O as the
                        // preserved side, so a CI id with no TBLCI_LIST match gives a null code
                        // rather than dropping the row. The innermost ON binds first: C5 by
                        // FEE_CI_ID, C4 by R_INDIRECT_ID, C3 by O_INDIRECT_ID, C2 by R_CI_ID, then
                        // C1 by O_CI_ID.
                        strSQL = "SELECT  O.*, C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, C3.CI_CODE AS O_Indirect_Code, ";
                        strSQL += "\t    C4.CI_CODE AS R_Indirect_Code, C5.CI_CODE AS FEE_CI_CODE ";
                        strSQL += " FROM  TBLCI_LIST C2 RIGHT OUTER JOIN ";
                        strSQL += "       TBLCI_LIST C3 RIGHT OUTER JOIN ";
                        strSQL += "       TBLCI_LIST C5 RIGHT OUTER JOIN ";
                        strSQL += "       TBLTRANSACTIONMSG_ORG O ON C5.CI_ID = O.FEE_CI_ID LEFT OUTER JOIN ";
                        strSQL += "       TBLCI_LIST C4 ON O.R_INDIRECT_ID = C4.CI_ID ON C3.CI_ID = O.O_INDIRECT_ID ON C2.CI_ID = O.R_CI_ID LEFT OUTER JOIN ";
                        strSQL += "       TBLCI_LIST C1 ON O.O_CI_ID = C1.CI_ID ";
                        // Replace doubles each single quote so the key stays inside the SQL
                        // literal, e.g. PN'1 is written as 'PN''1'.
                        strSQL = strSQL + " WHERE (O.MSG_KEY = '" + strMsgKey.Replace("'", "''") + "')";
						break;
					#endregion

					#region N. Cancel
					//Nostro Cancel Request, Nostro Cancel Advise
					case "HC":
					case "LC":
						// The cancel row is tied to its original by TRX_DATE and SERIAL_NO_ORG
						// through an INNER JOIN, so a cancel with no matching original yields no
						// row and the method returns null. All CI codes come from the original row
						// B's ids, and each is also exposed again under an _ORG alias.
						strSQL = "SELECT  A.*, C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, C3.CI_CODE AS O_Indirect_Code, ";
						strSQL += " C4.CI_CODE AS R_Indirect_Code, B.BALANCE_TIME AS BALANCE_TIME_ORG, B.O_CI_ID, B.R_CI_ID, B.O_INDIRECT_ID, ";
						strSQL += " B.R_INDIRECT_ID, B.FEE_CI_ID, C5.CI_CODE AS FEE_CI_CODE, ";
						strSQL += " B.SERIAL_NO AS SERIAL_NO_ORG,B.TRX_DATE AS TRX_DATE_ORG,B.TRX_TYPE AS TRX_TYPE_ORG,";
						strSQL += " B.SD_TIME AS SD_TIME_ORG,C1.CI_CODE AS O_CI_CODE_ORG,B.O_CI_ID AS O_CI_ID_ORG,B.SD_CODE AS SD_CODE_ORG,";
						strSQL += " B.SD_NAME AS SD_NAME_ORG,B.SD_ADDR AS SD_ADDR_ORG,B.SD_IDENTIFY AS SD_IDENTIFY_ORG,";
						strSQL += " B.SD_ACCNT AS SD_ACCNT_ORG,C3.CI_CODE AS O_INDIRECT_CODE_ORG,B.O_INDIRECT_ID AS O_INDIRECT_ORG,";
						strSQL += " C2.CI_CODE AS R_CI_CODE_ORG,B.R_CI_ID AS R_CI_ID_ORG,B.RV_CODE AS RV_CODE_ORG,";
						strSQL += " B.RV_NAME AS RV_NAME_ORG,B.RV_ADDR AS RV_ADDR_ORG,B.RV_IDENTIFY AS RV_IDENTIFY_ORG,";
						strSQL += " B.RV_ACCNT AS RV_ACCNT_ORG,C4.CI_CODE AS R_INDIRECT_CODE_ORG,B.R_INDIRECT_ID AS R_INDIRECT_ORG,";
						strSQL += " B.AMOUNT AS AMOUNT_ORG,B.CURRENCY AS CURRENCY_CODE_ORG ";
						strSQL += " FROM       TBLCANCEL_TRX A INNER JOIN ";
						strSQL += " TBLTRANSACTIONMSG_ORG B ON A.TRX_DATE = B.TRX_DATE ";
						strSQL += " AND A.SERIAL_NO_ORG = B.SERIAL_NO LEFT JOIN ";
						strSQL += " TBLCI_LIST C5 ON B.FEE_CI_ID = C5.CI_ID LEFT JOIN ";
						strSQL += " TBLCI_LIST C4 ON B.R_INDIRECT_ID = C4.CI_ID LEFT JOIN ";
						strSQL += " TBLCI_LIST C3 ON B.O_INDIRECT_ID = C3.CI_ID LEFT JOIN ";
						strSQL += " TBLCI_LIST C2 ON B.R_CI_ID = C2.CI_ID LEFT JOIN ";
						strSQL += " TBLCI_LIST C1 ON B.O_CI_ID = C1.CI_ID ";
						strSQL = strSQL + " WHERE   (A.MSG_KEY = '" + strMsgKey.Replace("'", "''") + "')";
						break;
					#endregion

					#region N. Inquiry
					//Nostro Inquiry, Nostro Inquiry Reply	
					case "HI":
					case "LI":
						// Matches the original the same way the cancel branch does, by date and
						// serial only. If more than one original shares them, several rows come
						// back and only the first is kept. RESPONSE_CODE_ORG is a fixed literal,
						// not a stored value.
						strSQL = "SELECT  A.*, C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, C3.CI_CODE AS O_Indirect_Code, ";
						strSQL += " C4.CI_CODE AS R_Indirect_Code,C5.CI_CODE AS FEE_CI_CODE,";
						strSQL += " B.BALANCE_TIME, B.O_CI_ID, B.R_CI_ID, B.O_INDIRECT_ID, ";
						strSQL += " B.R_INDIRECT_ID, B.FEE_CI_ID,B.AMOUNT AS AMOUNT_ORG,B.CURRENCY AS CURRENCY_CODE_ORG,";
						strSQL += " B.SERIAL_NO AS SERIAL_NO_ORG,B.TRX_DATE AS TRX_DATE_ORG,B.TRX_TYPE AS TRX_TYPE_ORG,";
						strSQL += " 'ZZZZ' AS RESPONSE_CODE_ORG,C1.CI_CODE AS O_CI_CODE_ORG,B.O_CI_ID AS O_CI_ID_ORG,";
						strSQL += " C2.CI_CODE AS R_CI_CODE_ORG,B.R_CI_ID AS R_CI_ID_ORG ";
						strSQL += " FROM   TBLINQ_TRX A INNER JOIN   ";
						strSQL += " TBLTRANSACTIONMSG_ORG B ON A.TRX_DATE = B.TRX_DATE AND A.SERIAL_NO_ORG = B.SERIAL_NO LEFT JOIN ";
						strSQL += "  TBLCI_LIST C5 ON B.FEE_CI_ID = C5.CI_ID LEFT JOIN ";
						strSQL += "  TBLCI_LIST C4 ON B.R_INDIRECT_ID = C4.CI_ID LEFT JOIN ";
						strSQL += "  TBLCI_LIST C3 ON B.O_INDIRECT_ID = C3.CI_ID LEFT JOIN ";
						strSQL += "  TBLCI_LIST C2 ON B.R_CI_ID = C2.CI_ID LEFT JOIN";
						strSQL += "  TBLCI_LIST C1 ON B.O_CI_ID = C1.CI_ID ";
						strSQL = strSQL + " WHERE   (A.MSG_KEY = '" + strMsgKey.Replace("'", "''") + "')";
						break;
					#endregion

					#region N. Warning
					//Nostro Warning Balance, Nostro Warning Balance Reply
					case "WR":
                        // Reads TBLREG_WARNING_BALANCE and resolves only the originating CI code.
                        strSQL = "SELECT O.*, C.CI_CODE AS O_CI_CODE ";
                        strSQL += " FROM TBLREG_WARNING_BALANCE O LEFT OUTER JOIN ";
                        strSQL += "   TBLCI_LIST C ON O.O_CI_ID = C.CI_ID ";
                        strSQL = strSQL + " WHERE   (O.MSG_KEY = '" + strMsgKey.Replace("'", "''") + "')";
						break;


					case "WN":
						// Only R_CI_ID is resolved here; O_CI_ID and O_CI_CODE are added as the
						// constants 0 and an empty string, so the row still carries those column
						// names.
						strSQL = "SELECT O.*, C.CI_CODE AS R_CI_CODE, ";
						strSQL += "0 AS O_CI_ID,'' AS O_CI_CODE ";
						strSQL += " FROM TBLWARNING_BALANCE O LEFT OUTER JOIN ";
						strSQL += "   TBLCI_LIST C ON O.R_CI_ID = C.CI_ID ";
						strSQL = strSQL + " WHERE   (O.MSG_KEY = '" + strMsgKey.Replace("'", "''") + "')";
						break;
					#endregion

					#region N. Reject
					//Nostro Reject, Nostro Reject Reply	
                    case "HR":
                    case "LR":
						// Reads TBLFUND_RETURN. Some aliases join the same id: C3 and C6 on
						// O_INDIRECT_ORG, C4 and C9 on R_INDIRECT_ORG, C2 and C8 on R_CI_ID, so
						// each pair carries the same code. The derived table O is LEFT-joined on
						// four key columns, so a missing original leaves the address, reference
						// and currency null. The RET_ columns and REJECT_REASON are empty
						// literals.
						strSQL = "SELECT  A.*, C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, ";
						strSQL += "\tC3.CI_CODE AS O_INDIRECT_CODE, C4.CI_CODE AS R_INDIRECT_CODE ";
						strSQL += ",C6.CI_CODE AS O_INDIRECT_CODE_ORG,C7.CI_CODE AS O_CI_CODE_ORG,C8.CI_CODE AS R_CI_CODE_ORG,C9.CI_CODE AS R_INDIRECT_CODE_ORG";
						strSQL += ",O.SD_ADDR AS SD_ADDR_ORG,O.RV_ADDR AS RV_ADDR_ORG,O.REFERENCE AS REFERENCE_ORG,O.CURRENCY AS CURRENCY_CODE_ORG ";
						strSQL += ",'' AS RET_SERIAL_NO,'' AS RET_TRX_DATE,'' AS RET_TRX_TYPE,'' AS RET_O_CI_ID";
						strSQL += ",'' AS REJECT_REASON ";
						strSQL += " FROM TBLFUND_RETURN A LEFT OUTER JOIN ";
						strSQL += " TBLCI_LIST C1 ON C1.CI_ID = A.O_CI_ID LEFT JOIN ";
						strSQL += " TBLCI_LIST C2 ON C2.CI_ID = A.R_CI_ID LEFT JOIN ";
						strSQL += " TBLCI_LIST C3 ON A.O_INDIRECT_ORG = C3.CI_ID LEFT JOIN ";
						strSQL += " TBLCI_LIST C4 ON C4.CI_ID = A.R_INDIRECT_ORG LEFT JOIN ";
						strSQL += " TBLCI_LIST C6 On A.O_INDIRECT_ORG=C6.CI_ID LEFT JOIN ";
						strSQL += " TBLCI_LIST C7 On A.O_CI_ID_ORG=C7.CI_ID LEFT JOIN ";
						strSQL += " TBLCI_LIST C8 On A.R_CI_ID=C8.CI_ID LEFT JOIN ";
						strSQL += " TBLCI_LIST C9 On A.R_INDIRECT_ORG=C9.CI_ID LEFT JOIN ";
						strSQL += " (Select SD_ADDR,RV_ADDR,REFERENCE,CURRENCY";
						strSQL += ",SERIAL_NO,O_CI_ID,TRX_DATE,TRX_TYPE From TBLTRANSACTIONMSG_ORG) O ";
						strSQL += " On A.O_CI_ID_ORG=O.O_CI_ID And A.SERIAL_NO_ORG=O.SERIAL_NO And A.TRX_DATE_ORG=O.TRX_DATE And A.TRX_TYPE_ORG=O.TRX_TYPE";
						strSQL = strSQL + " WHERE   (A.MSG_KEY = '" + strMsgKey.Replace("'", "''") + "')";
						break;

					case "LE":
					case "HE":
					case "LT":
					case "HT":
						// Reads TBLFUND_RETURNX and requires a TBLFUND_RETURN row matching all
						// four RET_ columns, because the join is INNER. C1 and C2 come from A's
						// own ids; the other codes and all _ORG fields come from B, and address,
						// reference and currency come from TBLTRANSACTIONMSG_ORG via B's _ORG key.
						strSQL = "SELECT  A.*, C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, ";
						strSQL += "\tC3.CI_CODE AS O_Indirect_Code, C4.CI_CODE AS R_Indirect_Code, ";
						strSQL += "C6.CI_CODE AS O_INDIRECT_CODE_ORG,C7.CI_CODE AS O_CI_CODE_ORG,C8.CI_CODE AS R_CI_CODE_ORG,C9.CI_CODE AS R_INDIRECT_CODE_ORG, ";
						strSQL += "B.O_CI_ID, B.R_CI_ID, B.O_INDIRECT_ORG AS O_INDIRECT_ID, B.R_INDIRECT_ORG AS R_INDIRECT_ID, ";
						strSQL += "B.SERIAL_NO_ORG,B.TRX_DATE_ORG,B.TRX_TYPE_ORG,B.O_CI_ID_ORG,B.R_CI_ID_ORG,B.SD_TIME_ORG,";
						strSQL += "B.SD_CODE_ORG,B.RV_CODE_ORG,B.SD_NAME_ORG,B.RV_NAME_ORG,B.SD_ACCNT_ORG,B.RV_ACCNT_ORG,";
						strSQL += "B.SD_IDENTIFY_ORG,B.RV_IDENTIFY_ORG,B.AMOUNT_ORG,B.TAX_CODE_ORG,";
						strSQL += "B.O_INDIRECT_ORG,B.R_INDIRECT_ORG,B.RETURN_REASON,";
						strSQL += "O.SD_ADDR AS SD_ADDR_ORG,O.RV_ADDR AS RV_ADDR_ORG,O.REFERENCE AS REFERENCE_ORG,O.CURRENCY AS CURRENCY_CODE_ORG ";
						strSQL += " FROM TBLFUND_RETURNX A INNER JOIN ";
						strSQL += " TBLFUND_RETURN B ON A.RET_TRX_TYPE = B.TRX_TYPE AND A.RET_TRX_DATE = B.TRX_DATE AND ";
						strSQL += " A.RET_SERIAL_NO = B.SERIAL_NO AND A.RET_O_CI_ID = B.O_CI_ID  LEFT JOIN ";
						strSQL += " TBLCI_LIST C1 ON A.O_CI_ID = C1.CI_ID LEFT JOIN ";
						strSQL += " TBLCI_LIST C2 ON A.R_CI_ID = C2.CI_ID LEFT JOIN ";
						strSQL += " TBLCI_LIST C3 ON B.O_INDIRECT_ORG = C3.CI_ID LEFT JOIN  ";
						strSQL += " TBLCI_LIST C4 ON C4.CI_ID = B.R_INDIRECT_ORG LEFT JOIN ";
						strSQL += " TBLCI_LIST C6 On B.O_INDIRECT_ORG=C6.CI_ID LEFT JOIN ";
						strSQL += " TBLCI_LIST C7 On B.O_CI_ID_ORG=C7.CI_ID LEFT JOIN ";
						strSQL += " TBLCI_LIST C8 On B.R_CI_ID=C8.CI_ID LEFT JOIN ";
						strSQL += " TBLCI_LIST C9 On B.R_INDIRECT_ORG=C9.CI_ID LEFT JOIN ";
						strSQL += " (Select SD_ADDR,RV_ADDR,REFERENCE,CURRENCY";
						strSQL += ",SERIAL_NO,O_CI_ID,TRX_DATE,TRX_TYPE From TBLTRANSACTIONMSG_ORG) O ";
						strSQL += " On B.O_CI_ID_ORG=O.O_CI_ID And B.SERIAL_NO_ORG=O.SERIAL_NO And B.TRX_DATE_ORG=O.TRX_DATE And B.TRX_TYPE_ORG=O.TRX_TYPE ";
						strSQL = strSQL + " WHERE   (A.MSG_KEY = '" + strMsgKey.Replace("'", "''") + "')";
						break;
					#endregion

					#region N. Auth Message
					case "LM":
					case "HM":

						// Reads TBLLETTER_MSG and INNER-joins its original transaction on type,
						// originator, date and serial, so a letter without an existing original
						// returns null. C3, C4, C5 and C8 resolve ids of B; C6, C7 and C9 resolve
						// A's _ORG ids. The LET_ columns are empty literals.
						strSQL = "SELECT  A.*, C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, C3.CI_CODE AS O_Indirect_Code, ";
						strSQL += " C4.CI_CODE AS R_Indirect_Code, B.BALANCE_TIME, B.O_INDIRECT_ID, B.R_INDIRECT_ID, ";
						strSQL += " B.R_CI_ID AS R_CI_ID_ORG,B.FEE_CI_ID, C5.CI_CODE AS FEE_CI_CODE ";
						strSQL += ",C6.CI_CODE AS O_INDIRECT_CODE_ORG,C9.CI_CODE AS R_INDIRECT_CODE_ORG";
						strSQL += ",C7.CI_CODE AS O_CI_CODE_ORG,C8.CI_CODE AS R_CI_CODE_ORG";
						strSQL += ",'' AS LET_O_CI_ID,'' AS LET_SERIAL_NO,'' AS LET_TRX_DATE,'' AS LET_TRX_TYPE";
						strSQL += " FROM TBLLETTER_MSG A INNER JOIN ";
						strSQL += "  TBLTRANSACTIONMSG_ORG B ON A.TRX_TYPE_ORG = B.TRX_TYPE AND A.O_CI_ID_ORG = B.O_CI_ID AND ";
						strSQL += "  A.TRX_DATE_ORG = B.TRX_DATE AND A.SERIAL_NO_ORG = B.SERIAL_NO LEFT JOIN ";
						strSQL += "  TBLCI_LIST C1 ON A.O_CI_ID = C1.CI_ID LEFT JOIN ";
						strSQL += "  TBLCI_LIST C2 ON C2.CI_ID = A.R_CI_ID LEFT JOIN ";
						strSQL += "  TBLCI_LIST C3 ON C3.CI_ID = B.O_INDIRECT_ID LEFT JOIN ";
						strSQL += "  TBLCI_LIST C4 ON B.R_INDIRECT_ID = C4.CI_ID   LEFT JOIN ";
						strSQL += "  TBLCI_LIST C5 ON C5.CI_ID = B.FEE_CI_ID ";
						strSQL += " LEFT JOIN TBLCI_LIST C6 On A.O_INDIRECT_ORG = C6.CI_ID ";
						strSQL += " LEFT JOIN TBLCI_LIST C7 On A.O_CI_ID_ORG = C7.CI_ID ";
						strSQL += " LEFT JOIN TBLCI_LIST C8 On B.R_CI_ID = C8.CI_ID ";
						strSQL += " LEFT JOIN TBLCI_LIST C9 On A.R_INDIRECT_ORG = C9.CI_ID ";
						strSQL = strSQL + " WHERE   (A.MSG_KEY = '" + strMsgKey.Replace("'", "''") + "')";
						break;
					#endregion

					#region N. Letter
					case "LS":
					case "HS":
						// Two INNER hops: TBLLETTER_MSGX A finds its earlier letter A1 through the
						// four LET_ columns, and A1 finds the original transaction B through its
						// _ORG columns. If either link is missing, no row is returned.
						strSQL = "SELECT  A.*,C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, ";
						strSQL += " B.O_INDIRECT_ID, C3.CI_CODE AS O_Indirect_Code, B.R_INDIRECT_ID, C4.CI_CODE AS R_Indirect_Code, ";
						strSQL += " B.R_CI_ID AS R_CI_ID_ORG,B.BALANCE_TIME, B.FEE_CI_ID, C5.CI_CODE AS FEE_CI_CODE ";
						strSQL += ",C6.CI_CODE AS O_INDIRECT_CODE_ORG,C9.CI_CODE AS R_INDIRECT_CODE_ORG ";
						strSQL += ",C7.CI_CODE AS O_CI_CODE_ORG,C8.CI_CODE AS R_CI_CODE_ORG ";
						strSQL += ",A1.O_CI_ID_ORG,A1.SERIAL_NO_ORG,A1.TRX_DATE_ORG,A1.TRX_TYPE_ORG ";
						strSQL += ",A1.O_INDIRECT_ORG,A1.R_INDIRECT_ORG";
						strSQL += " FROM TBLLETTER_MSGX A INNER JOIN ";
						strSQL += "  TBLLETTER_MSG A1 ON A.LET_O_CI_ID=A1.O_CI_ID ";
						strSQL += "  And A.LET_SERIAL_NO= A1.SERIAL_NO ";
						strSQL += "  And A.LET_TRX_TYPE = A1.TRX_TYPE ";
						strSQL += "  And A.LET_TRX_DATE =A1.TRX_DATE INNER JOIN ";
						strSQL += "  TBLTRANSACTIONMSG_ORG B ON A1.TRX_TYPE_ORG = B.TRX_TYPE AND A1.O_CI_ID_ORG = B.O_CI_ID AND ";
						strSQL += "  A1.TRX_DATE_ORG =B.TRX_DATE AND A1.SERIAL_NO_ORG = B.SERIAL_NO LEFT JOIN ";
						strSQL += "  TBLCI_LIST C1 ON A.O_CI_ID = C1.CI_ID LEFT JOIN ";
						strSQL += "  TBLCI_LIST C2 ON A.R_CI_ID = C2.CI_ID LEFT JOIN ";
						strSQL += "  TBLCI_LIST C3 ON B.O_INDIRECT_ID = C3.CI_ID LEFT JOIN ";
						strSQL += "  TBLCI_LIST C4 ON B.R_INDIRECT_ID = C4.CI_ID LEFT JOIN ";
						strSQL += "  TBLCI_LIST C5 ON B.FEE_CI_ID = C5.CI_ID LEFT JOIN ";
						strSQL += "  TBLCI_LIST C6 On A1.O_INDIRECT_ORG=C6.CI_ID LEFT JOIN ";
						strSQL += "  TBLCI_LIST C7 On A1.O_CI_ID_ORG=C7.CI_ID LEFT JOIN ";
						strSQL += "  TBLCI_LIST C8 On B.R_CI_ID=C8.CI_ID LEFT JOIN ";
						strSQL += "  TBLCI_LIST C9 On A1.R_INDIRECT_ORG=C9.CI_ID ";
						strSQL = strSQL + " WHERE   (A.MSG_KEY = '" + strMsgKey.Replace("'", "''") + "')";
						break;
					#endregion

					#region N. Debit	
					//Nostro Authorized Debit
					case "HA":
					case "HU":
					case "LA":
					case "LU":

						// TBLPRE_AUTH_DEBITX is matched to its original on originator, date and
						// serial only, without TRX_TYPE. R_CI_CODE_ORG is filled from C1, the code
						// of A.O_CI_ID, and O_CI_CODE_ORG from C2, the code of A.R_CI_ID. C3 and
						// C4 each feed two output columns.
						strSQL = "SELECT  A.*, ";
						strSQL += " C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, B.O_INDIRECT_ID, ";
						strSQL += " C3.CI_CODE AS O_INDIRECT_CODE, B.R_INDIRECT_ID, C4.CI_CODE AS R_INDIRECT_CODE, B.BALANCE_TIME, ";
						strSQL += " C3.CI_CODE AS O_INDIRECT_CODE_ORG,C4.CI_CODE AS R_INDIRECT_CODE_ORG,";
						strSQL += " B.O_INDIRECT_ID AS O_INDIRECT_ORG,B.R_INDIRECT_ID AS R_INDIRECT_ORG, ";
						strSQL += " B.R_CI_ID AS R_CI_ID_ORG,B.BALANCE_TIME AS BALANCE_TIME_ORG, ";
						strSQL += " B.FEE_CI_ID, C5.CI_CODE AS FEE_CI_CODE, ";
						strSQL += " B.TRX_TYPE AS TRX_TYPE_ORG,B.SD_TIME AS SD_TIME_ORG,";
						strSQL += " B.SD_CODE AS SD_CODE_ORG,B.SD_NAME AS SD_NAME_ORG,B.SD_ADDR AS SD_ADDR_ORG,";
						strSQL += " B.SD_IDENTIFY AS SD_IDENTIFY_ORG,B.SD_ACCNT AS SD_ACCNT_ORG,";
						strSQL += " B.RV_CODE AS RV_CODE_ORG,B.RV_NAME AS RV_NAME_ORG,B.RV_ADDR AS RV_ADDR_ORG,";
						strSQL += " B.RV_IDENTIFY AS RV_IDENTIFY_ORG,B.RV_ACCNT AS RV_ACCNT_ORG,";
						strSQL += " B.AMOUNT AS AMOUNT_ORG,B.CURRENCY AS CURRENCY_CODE_ORG,";
						strSQL += " C1.CI_CODE AS R_CI_CODE_ORG,C2.CI_CODE AS O_CI_CODE_ORG ";
						strSQL += "  FROM TBLPRE_AUTH_DEBITX A INNER JOIN ";
						strSQL += "  TBLTRANSACTIONMSG_ORG B ON A.O_CI_ID_ORG = B.O_CI_ID AND A.TRX_DATE_ORG = B.TRX_DATE AND ";
						strSQL += "  A.SERIAL_NO_ORG = B.SERIAL_NO";
						strSQL += " LEFT JOIN TBLCI_LIST C1 ON A.O_CI_ID = C1.CI_ID ";
						strSQL += " LEFT JOIN TBLCI_LIST C2 ON A.R_CI_ID = C2.CI_ID  ";
						strSQL += " LEFT JOIN TBLCI_LIST C3 ON B.O_INDIRECT_ID = C3.CI_ID ";
						strSQL += " LEFT JOIN TBLCI_LIST C4 ON B.R_INDIRECT_ID = C4.CI_ID ";
						strSQL += " LEFT JOIN TBLCI_LIST C5 ON B.FEE_CI_ID = C5.CI_ID ";
						strSQL = strSQL + " WHERE   (A.MSG_KEY = '" + strMsgKey.Replace("'", "''") + "')";
						break;
					#endregion

					#region N. Overall Limit
					//Inquiry Overall Limit
					case "OI":
						// Reads TBLINQ_OVERALL_LIMIT and adds only the originating CI code.
						strSQL = "SELECT   A.*, C.CI_CODE AS O_CI_CODE ";
						strSQL += " FROM   TBLINQ_OVERALL_LIMIT A LEFT OUTER JOIN ";
						strSQL += "        TBLCI_LIST C ON A.O_CI_ID = C.CI_ID ";
						strSQL = strSQL + " WHERE   (A.MSG_KEY = '" + strMsgKey.Replace("'", "''") + "')";
						break;

					case "OW":
						// Like the WN branch, it resolves R_CI_ID and supplies O_CI_ID as 0 and
						// O_CI_CODE as an empty string.
						strSQL = "SELECT   A.*, C.CI_CODE AS R_CI_CODE, ";
						strSQL += "0 AS O_CI_ID,'' AS O_CI_CODE ";
						strSQL += " FROM   TBLWARNING_OVERALL_LIMIT A LEFT OUTER JOIN ";
						strSQL += "        TBLCI_LIST C ON A.R_CI_ID = C.CI_ID ";
						strSQL = strSQL + " WHERE   (A.MSG_KEY = '" + strMsgKey.Replace("'", "''") + "')";
						break;
					#endregion

					#region R. Inquiry Balance	
					case "BI":
						// Reads TBLINQ_BALANCE and adds the originating CI code through a LEFT
						// join, so an unknown CI id gives a null code.
						strSQL = "SELECT   A.*,C.CI_CODE AS O_CI_CODE ";
						strSQL += " FROM   TBLINQ_BALANCE A LEFT OUTER JOIN ";
						strSQL += "        TBLCI_LIST C ON A.O_CI_ID = C.CI_ID ";
						strSQL = strSQL + " WHERE   (A.MSG_KEY = '" + strMsgKey.Replace("'", "''") + "')";
						break;
					#endregion

					#region R. Recovery
					case "RC":
						// Reads TBLRECOVERY in the same way, adding only the originating CI code.
						strSQL = "SELECT   A.*,C.CI_CODE AS O_CI_CODE ";
						strSQL += " FROM   TBLRECOVERY A LEFT OUTER JOIN ";
						strSQL += "        TBLCI_LIST C ON A.O_CI_ID = C.CI_ID ";
						strSQL = strSQL + " WHERE   (A.MSG_KEY = '" + strMsgKey.Replace("'", "''") + "')";
						break;
					#endregion

					// An unhandled prefix returns null before any query runs, e.g. a key starting
					// with "XX".
					default:
						return null;
				}

				// Tables[0] assumes the DAL returns at least one table.
				objDS = objDAL.fcnExecQuery(strSQL);
				
				objDT = objDS.Tables[0];

				if(objDT == null)
				{
					return null;
				}

				// An empty result also returns null, so callers cannot tell a missing row from an
				// unhandled prefix.
				if(objDT.Rows.Count <= 0)
				{
					return null;
				}

				// No query has an ORDER BY, so when several rows match, the database decides which
				// one comes first.
				return objDT.Rows[0];
			}
			catch(Exception e)
			{
				// The error is logged first, then rethrown as a plain Exception that keeps only
				// the message; the original exception type and stack trace are not passed on.
				fcnWriteLogFile("clsCommon.fcnGetDataTrx",e.Message);
				throw new Exception(e.Message);
			}
		}

		/// <summary>
		/// Same lookup for HI, LI, HC and LC only, with the original transaction also limited to
		/// the originator in strO_CI_ID. Other prefixes return null here even if the first overload
		/// handles them.
		/// </summary>
		public static DataRow fcnGetDataTrx(string strMsgKey,string strO_CI_ID)
		{
			try
			{
				clsDAL objDAL = new clsDAL();
				DataSet objDS = new DataSet();
				DataTable objDT = new DataTable();

				string strSQL = "";

				// Runs before the id is parsed, so a key shorter than two characters throws even
				// when strO_CI_ID is invalid.
				string strTrxCode = strMsgKey.Substring(0,2);

				long lngO_CI_ID;
				// A null, empty or non-numeric id returns null without querying. With the default
				// number style, leading or trailing spaces and a sign are accepted, e.g. " -5 "
				// parses to -5.
				if(!long.TryParse(strO_CI_ID, out lngO_CI_ID))
				{
					return null;
				}

				// Only these two families are handled; every other prefix goes to default.
				switch(strTrxCode.ToUpper())
				{
						#region N. Inquiry
						//Nostro Inquiry, Nostro Inquiry Reply	
					case "HI":
					case "LI":
						// Same columns as the single-key inquiry query; the difference is the
						// originator condition added to the join below.
						strSQL = "SELECT  A.*, C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, C3.CI_CODE AS O_Indirect_Code, ";
						strSQL += " C4.CI_CODE AS R_Indirect_Code,C5.CI_CODE AS FEE_CI_CODE,";
						strSQL += " B.BALANCE_TIME, B.O_CI_ID, B.R_CI_ID, B.O_INDIRECT_ID, ";
						strSQL += " B.R_INDIRECT_ID, B.FEE_CI_ID,B.AMOUNT AS AMOUNT_ORG,B.CURRENCY AS CURRENCY_CODE_ORG,";
						strSQL += " B.SERIAL_NO AS SERIAL_NO_ORG,B.TRX_DATE AS TRX_DATE_ORG,B.TRX_TYPE AS TRX_TYPE_ORG,";
						strSQL += " 'ZZZZ' AS RESPONSE_CODE_ORG,C1.CI_CODE AS O_CI_CODE_ORG,B.O_CI_ID AS O_CI_ID_ORG,";
						strSQL += " C2.CI_CODE AS R_CI_CODE_ORG,B.R_CI_ID AS R_CI_ID_ORG ";
						strSQL += " FROM   TBLINQ_TRX A INNER JOIN ";
						strSQL += " TBLTRANSACTIONMSG_ORG B ON A.TRX_DATE = B.TRX_DATE ";
						strSQL += "   AND A.SERIAL_NO_ORG = B.SERIAL_NO ";
						// The parsed long is written back as plain digits, e.g. "0042" becomes 42.
						// Putting it in the INNER JOIN's ON clause keeps only originals from that
						// CI, so originals from other CIs that share the date and serial no longer
						// match.
						strSQL = strSQL + "   AND B.O_CI_ID = " + lngO_CI_ID.ToString() + " ";
						strSQL += " LEFT JOIN TBLCI_LIST C5 ON B.FEE_CI_ID = C5.CI_ID ";
						strSQL += " LEFT JOIN  TBLCI_LIST C4 ON B.R_INDIRECT_ID = C4.CI_ID ";
						strSQL += " LEFT JOIN  TBLCI_LIST C3 ON B.O_INDIRECT_ID = C3.CI_ID ";
						strSQL += " LEFT JOIN  TBLCI_LIST C2 ON B.R_CI_ID = C2.CI_ID ";
						strSQL += " LEFT JOIN  TBLCI_LIST C1 ON B.O_CI_ID = C1.CI_ID ";
						strSQL = strSQL + " WHERE   A.MSG_KEY = '" + strMsgKey.Replace("'", "''") + "' ";
						break;
						#endregion

						#region N. Cancel
						//Nostro Cancel Request, Nostro Cancel Advise
					case "HC":
					case "LC":
						// Same select list as the single-key cancel query, again narrowed to
						// originals whose O_CI_ID equals the parsed id.
						strSQL = "SELECT  A.*, C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, C3.CI_CODE AS O_Indirect_Code, ";
						strSQL += " C4.CI_CODE AS R_Indirect_Code, B.BALANCE_TIME AS BALANCE_TIME_ORG, B.O_CI_ID, B.R_CI_ID, B.O_INDIRECT_ID, ";
						strSQL += " B.R_INDIRECT_ID, B.FEE_CI_ID, C5.CI_CODE AS FEE_CI_CODE, ";
						strSQL += " B.SERIAL_NO AS SERIAL_NO_ORG,B.TRX_DATE AS TRX_DATE_ORG,B.TRX_TYPE AS TRX_TYPE_ORG,";
						strSQL += " B.SD_TIME AS SD_TIME_ORG,C1.CI_CODE AS O_CI_CODE_ORG,B.O_CI_ID AS O_CI_ID_ORG,B.SD_CODE AS SD_CODE_ORG,";
						strSQL += " B.SD_NAME AS SD_NAME_ORG,B.SD_ADDR AS SD_ADDR_ORG,B.SD_IDENTIFY AS SD_IDENTIFY_ORG,";
						strSQL += " B.SD_ACCNT AS SD_ACCNT_ORG,C3.CI_CODE AS O_INDIRECT_CODE_ORG,B.O_INDIRECT_ID AS O_INDIRECT_ORG,";
						strSQL += " C2.CI_CODE AS R_CI_CODE_ORG,B.R_CI_ID AS R_CI_ID_ORG,B.RV_CODE AS RV_CODE_ORG,";
						strSQL += " B.RV_NAME AS RV_NAME_ORG,B.RV_ADDR AS RV_ADDR_ORG,B.RV_IDENTIFY AS RV_IDENTIFY_ORG,";
						strSQL += " B.RV_ACCNT AS RV_ACCNT_ORG,C4.CI_CODE AS R_INDIRECT_CODE_ORG,B.R_INDIRECT_ID AS R_INDIRECT_ORG,";
						strSQL += " B.AMOUNT AS AMOUNT_ORG,B.CURRENCY AS CURRENCY_CODE_ORG ";
						strSQL += " FROM       TBLCANCEL_TRX A INNER JOIN ";
						strSQL += " TBLTRANSACTIONMSG_ORG B ON A.TRX_DATE = B.TRX_DATE ";
						strSQL += "   AND A.SERIAL_NO_ORG = B.SERIAL_NO ";
						// In the INNER JOIN this acts as a filter: if the cancel's original
						// belongs to a different CI, no row matches and the method returns null.
						strSQL = strSQL + "   AND (B.O_CI_ID=" + lngO_CI_ID.ToString() + ")";
						strSQL += " LEFT JOIN TBLCI_LIST C5 ON B.FEE_CI_ID = C5.CI_ID ";
						strSQL += " LEFT JOIN TBLCI_LIST C4 ON B.R_INDIRECT_ID = C4.CI_ID ";
						strSQL += " LEFT JOIN TBLCI_LIST C3 ON B.O_INDIRECT_ID = C3.CI_ID ";
						strSQL += " LEFT JOIN TBLCI_LIST C2 ON B.R_CI_ID = C2.CI_ID ";
						strSQL += " LEFT JOIN TBLCI_LIST C1 ON B.O_CI_ID = C1.CI_ID ";
						strSQL = strSQL + " WHERE   (A.MSG_KEY = '" + strMsgKey.Replace("'", "''") + "')";
						break;
						#endregion

					// Prefixes other than HI, LI, HC and LC return null without a query.
					default:
						return null;
				}

				// Execution and the null and empty checks below follow the same steps as the first
				// overload.
				objDS = objDAL.fcnExecQuery(strSQL);
				
				objDT = objDS.Tables[0];

				if(objDT == null)
				{
					return null;
				}

				if(objDT.Rows.Count <= 0)
				{
					return null;
				}

				// Only the first row is returned; the originator filter makes duplicates less
				// likely, but the query still has no ORDER BY.
				return objDT.Rows[0];
			}
			catch(Exception e)
			{
				fcnWriteLogFile("clsCommon.fcnGetDataTrx",e.Message);
				// As in the first overload, only the message text survives the rethrow.
				throw new Exception(e.Message);
			}
		}

	}
}
