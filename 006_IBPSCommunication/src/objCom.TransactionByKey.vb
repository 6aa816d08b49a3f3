' Looks up the stored database row for one message key, picking the query from the key's first two
' characters. Each branch builds a SELECT on one message table and joins TBLCI_LIST under several
' aliases to turn numeric CI_ID columns into CI_CODE values. Most branches also pull columns of
' the original transaction from TBLTRANSACTIONMSG_ORG, renamed with an _ORG suffix. The text runs
' through the caller's DBTools.DAL and only the first returned row is handed back. An unknown
' prefix, no match or any exception gives Nothing, and an exception is first written to the shared
' log.
Partial Public Class objCom

    ''' <summary>
    ''' Returns the first row found for strMsgKey, or Nothing. The caller owns objDAL and supplies
    ''' an open, usable data layer. The columns of the row differ from branch to branch, so code
    ''' reading it must know which prefix it asked for.
    ''' </summary>
    Public Shared Function fcnGetDataTrx(ByVal strMsgKey As String, ByVal objDAL As DBTools.DAL) As DataRow
        Dim sql As String
        Dim tblData As New DataTable, drData As DataRow = Nothing
        ' An empty sql is the marker for "no branch matched" that the check after the Select
        ' relies on.
        sql = ""
        Dim strMsgType As String
        Try
            ' Only the two-character prefix is upper-cased, so "pn0001" selects the same branch as
            ' "PN0001". The WHERE clauses still compare against the key exactly as passed. A key
            ' shorter than two characters, or Nothing, throws here and ends in the Catch, which
            ' returns Nothing.
            strMsgType = strMsgKey.Substring(0, 2).ToUpper
            Select Case strMsgType
                ' These prefixes read the transaction table directly, with no second message table
                ' involved.
                Case "PN", "HF", "HP", "LF", "HN", "PA"
                    ' The nested RIGHT OUTER JOINs all keep TBLTRANSACTIONMSG_ORG as the preserved
                    ' side. Every O row matching the key comes back, and a CI code is NULL
                    ' wherever its ID has no TBLCI_LIST entry.
                    sql = " SELECT  O.*, C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, C3.CI_CODE AS O_Indirect_Code, "
                    sql = sql & vbTab & "    C4.CI_CODE AS R_Indirect_Code, C5.CI_CODE AS FEE_CI_CODE "
                    sql = sql & " FROM  TBLCI_LIST C2 RIGHT OUTER JOIN "
                    sql = sql & "       TBLCI_LIST C3 RIGHT OUTER JOIN "
                    sql = sql & "       TBLCI_LIST C5 RIGHT OUTER JOIN "
                    sql = sql & "       TBLTRANSACTIONMSG_ORG O ON C5.CI_ID = O.FEE_CI_ID LEFT OUTER JOIN "
                    sql = sql & "       TBLCI_LIST C4 ON O.R_INDIRECT_ID = C4.CI_ID ON C3.CI_ID = O.O_INDIRECT_ID ON C2.CI_ID = O.R_CI_ID LEFT OUTER JOIN "
                    sql = sql & "       TBLCI_LIST C1 ON O.O_CI_ID = C1.CI_ID "
                    ' Each embedded single quote is doubled, so a key such as A'B is written as
                    ' 'A''B' and stays inside one SQL string literal.
                    sql = sql & " WHERE (O.MSG_KEY = '" & strMsgKey.ToString.Replace("'", "''") & "')"
                ' Cancellation messages: the TBLCANCEL_TRX row plus the cancelled transaction's
                ' parties, accounts, amount and currency under _ORG names.
                Case "HC", "LC"
                    sql = "SELECT A.*, C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, C3.CI_CODE AS O_Indirect_Code, "
                    sql = sql & " C4.CI_CODE AS R_Indirect_Code, B.BALANCE_TIME AS BALANCE_TIME_ORG, B.O_CI_ID, B.R_CI_ID, B.O_INDIRECT_ID, "
                    sql = sql & " B.R_INDIRECT_ID, B.FEE_CI_ID, C5.CI_CODE AS FEE_CI_CODE, "
                    sql = sql & " B.SERIAL_NO AS SERIAL_NO_ORG,B.TRX_DATE AS TRX_DATE_ORG,B.TRX_TYPE AS TRX_TYPE_ORG,"
                    sql = sql & " B.SD_TIME AS SD_TIME_ORG,C1.CI_CODE AS O_CI_CODE_ORG,B.O_CI_ID AS O_CI_ID_ORG,B.SD_CODE AS SD_CODE_ORG,"
                    sql = sql & " B.SD_NAME AS SD_NAME_ORG,B.SD_ADDR AS SD_ADDR_ORG,B.SD_IDENTIFY AS SD_IDENTIFY_ORG,"
                    sql = sql & " B.SD_ACCNT AS SD_ACCNT_ORG,C3.CI_CODE AS O_INDIRECT_CODE_ORG,B.O_INDIRECT_ID AS O_INDIRECT_ORG,"
                    sql = sql & " C2.CI_CODE AS R_CI_CODE_ORG,B.R_CI_ID AS R_CI_ID_ORG,B.RV_CODE AS RV_CODE_ORG,"
                    sql = sql & " B.RV_NAME AS RV_NAME_ORG,B.RV_ADDR AS RV_ADDR_ORG,B.RV_IDENTIFY AS RV_IDENTIFY_ORG,"
                    sql = sql & " B.RV_ACCNT AS RV_ACCNT_ORG,C4.CI_CODE AS R_INDIRECT_CODE_ORG,B.R_INDIRECT_ID AS R_INDIRECT_ORG,"
                    sql = sql & " B.AMOUNT AS AMOUNT_ORG,B.CURRENCY AS CURRENCY_CODE_ORG "
                    sql = sql & " FROM      TBLCANCEL_TRX A INNER JOIN "
                    ' The INNER JOIN drops the row entirely when no original transaction shares
                    ' TRX_DATE and SERIAL_NO. In that case the function returns Nothing even
                    ' though the cancel record exists.
                    sql = sql & " TBLTRANSACTIONMSG_ORG B ON A.TRX_DATE = B.TRX_DATE "
                    sql = sql & " AND A.SERIAL_NO_ORG = B.SERIAL_NO "
                    ' Only original transactions whose originator is this bank's ID
                    ' (mdlCommon.gBANK_ID) are matched, since the serial number is joined without
                    ' the originator.
                    sql = sql & " AND (B.O_CI_ID=" & mdlCommon.gBANK_ID & ")"
                    sql = sql & " LEFT JOIN TBLCI_LIST C5 ON B.FEE_CI_ID = C5.CI_ID "
                    sql = sql & " LEFT JOIN TBLCI_LIST C4 ON B.R_INDIRECT_ID = C4.CI_ID "
                    sql = sql & " LEFT JOIN TBLCI_LIST C3 ON B.O_INDIRECT_ID = C3.CI_ID "
                    sql = sql & " LEFT JOIN TBLCI_LIST C2 ON B.R_CI_ID = C2.CI_ID "
                    sql = sql & " LEFT JOIN TBLCI_LIST C1 ON B.O_CI_ID = C1.CI_ID "
                    sql = sql & " WHERE (A.MSG_KEY = '" & strMsgKey.ToString.Replace("'", "''") & "')"
                ' Inquiry messages, built in the same shape as the cancel branch over TBLINQ_TRX
                ' and limited to originals sent by this bank.
                Case "LI", "HI"
                    sql = "SELECT A.*, C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, C3.CI_CODE AS O_Indirect_Code, "
                    sql = sql & " C4.CI_CODE AS R_Indirect_Code,C5.CI_CODE AS FEE_CI_CODE,"
                    sql = sql & " B.BALANCE_TIME, B.O_CI_ID, B.R_CI_ID, B.O_INDIRECT_ID, "
                    sql = sql & " B.R_INDIRECT_ID, B.FEE_CI_ID,B.AMOUNT AS AMOUNT_ORG,B.CURRENCY AS CURRENCY_CODE_ORG,"
                    sql = sql & " B.SERIAL_NO AS SERIAL_NO_ORG,B.TRX_DATE AS TRX_DATE_ORG,B.TRX_TYPE AS TRX_TYPE_ORG,"
                    ' RESPONSE_CODE_ORG is a fixed literal here and is the same for every inquiry
                    ' row, not read from any table.
                    sql = sql & " 'ZZZZ' AS RESPONSE_CODE_ORG,C1.CI_CODE AS O_CI_CODE_ORG,B.O_CI_ID AS O_CI_ID_ORG,"
                    sql = sql & " C2.CI_CODE AS R_CI_CODE_ORG,B.R_CI_ID AS R_CI_ID_ORG "
                    sql = sql & " FROM TBLINQ_TRX A INNER JOIN "
                    sql = sql & " TBLTRANSACTIONMSG_ORG B ON A.TRX_DATE = B.TRX_DATE "
                    sql = sql & " AND A.SERIAL_NO_ORG = B.SERIAL_NO "
                    sql = sql & " AND B.O_CI_ID = " & mdlCommon.gBANK_ID & " "
                    sql = sql & " LEFT JOIN TBLCI_LIST C5 ON B.FEE_CI_ID = C5.CI_ID "
                    sql = sql & " LEFT JOIN TBLCI_LIST C4 ON B.R_INDIRECT_ID = C4.CI_ID "
                    sql = sql & " LEFT JOIN TBLCI_LIST C3 ON B.O_INDIRECT_ID = C3.CI_ID "
                    sql = sql & " LEFT JOIN TBLCI_LIST C2 ON B.R_CI_ID = C2.CI_ID "
                    sql = sql & " LEFT JOIN TBLCI_LIST C1 ON B.O_CI_ID = C1.CI_ID "
                    sql = sql & " WHERE A.MSG_KEY = '" & strMsgKey.ToString.Replace("'", "''") & "' "
                ' Balance-warning registration, keyed on the originator.
                Case "WR"
                    sql = "SELECT O.*, C.CI_CODE AS O_CI_CODE "
                    sql = sql & " FROM TBLREG_WARNING_BALANCE O LEFT OUTER JOIN "
                    sql = sql & "   TBLCI_LIST C ON O.O_CI_ID = C.CI_ID "
                    sql = sql & " WHERE   (O.MSG_KEY = '" & strMsgKey.ToString.Replace("'", "''") & "')"
                ' Warning messages are joined on the receiver ID only.
                Case "WN"
                    sql = "SELECT O.*, C.CI_CODE AS R_CI_CODE, "
                    ' Constant O_CI_ID and O_CI_CODE columns give the row those names anyway, with
                    ' the values 0 and an empty string.
                    sql = sql & "0 AS O_CI_ID,'' AS O_CI_CODE "
                    sql = sql & " FROM TBLWARNING_BALANCE O LEFT OUTER JOIN "
                    sql = sql & "   TBLCI_LIST C ON O.R_CI_ID = C.CI_ID "
                    sql = sql & " WHERE   (O.MSG_KEY = '" & strMsgKey.ToString.Replace("'", "''") & "')"
                ' Fund-return messages. The originals are reached through a derived table of
                ' TBLTRANSACTIONMSG_ORG.
                Case "LR", "HR"
                    sql = "SELECT  A.*, C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, "
                    sql = sql & vbTab & "C3.CI_CODE AS O_INDIRECT_CODE, C4.CI_CODE AS R_INDIRECT_CODE "
                    ' C3/C6 and C4/C9 join on the same columns of A, and C2/C8 as well. The plain
                    ' and _ORG indirect and receiver codes therefore carry the same value.
                    sql = sql & ",C6.CI_CODE AS O_INDIRECT_CODE_ORG,C7.CI_CODE AS O_CI_CODE_ORG,C8.CI_CODE AS R_CI_CODE_ORG,C9.CI_CODE AS R_INDIRECT_CODE_ORG"
                    sql = sql & ",O.SD_ADDR AS SD_ADDR_ORG,O.RV_ADDR AS RV_ADDR_ORG,O.REFERENCE AS REFERENCE_ORG,O.CURRENCY AS CURRENCY_CODE_ORG "
                    ' Empty RET_* and REJECT_REASON columns give a TBLFUND_RETURN row the same
                    ' names the LE/LT branch reads from TBLFUND_RETURNX.
                    sql = sql & ",'' AS RET_SERIAL_NO,'' AS RET_TRX_DATE,'' AS RET_TRX_TYPE,'' AS RET_O_CI_ID"
                    sql = sql & ",'' AS REJECT_REASON "
                    sql = sql & " FROM TBLFUND_RETURN A LEFT OUTER JOIN "
                    sql = sql & " TBLCI_LIST C1 ON C1.CI_ID = A.O_CI_ID LEFT JOIN "
                    sql = sql & " TBLCI_LIST C2 ON C2.CI_ID = A.R_CI_ID LEFT JOIN "
                    sql = sql & " TBLCI_LIST C3 ON A.O_INDIRECT_ORG = C3.CI_ID LEFT JOIN "
                    sql = sql & " TBLCI_LIST C4 ON C4.CI_ID = A.R_INDIRECT_ORG LEFT JOIN "
                    sql = sql & " TBLCI_LIST C6 On A.O_INDIRECT_ORG=C6.CI_ID LEFT JOIN "
                    sql = sql & " TBLCI_LIST C7 On A.O_CI_ID_ORG=C7.CI_ID LEFT JOIN "
                    sql = sql & " TBLCI_LIST C8 On A.R_CI_ID=C8.CI_ID LEFT JOIN "
                    sql = sql & " TBLCI_LIST C9 On A.R_INDIRECT_ORG=C9.CI_ID LEFT JOIN "
                    ' The derived table exposes only the columns needed for the join and the four
                    ' copied fields. Because it is a LEFT JOIN, a missing original leaves
                    ' SD_ADDR_ORG, RV_ADDR_ORG, REFERENCE_ORG and CURRENCY_CODE_ORG as NULL rather
                    ' than dropping the row.
                    sql = sql & " (Select SD_ADDR,RV_ADDR,REFERENCE,CURRENCY"
                    sql = sql & ",SERIAL_NO,O_CI_ID,TRX_DATE,TRX_TYPE From TBLTRANSACTIONMSG_ORG) O "
                    ' The original is matched on all four key parts: originator, serial number,
                    ' date and type.
                    sql = sql & " On A.O_CI_ID_ORG=O.O_CI_ID And A.SERIAL_NO_ORG=O.SERIAL_NO And A.TRX_DATE_ORG=O.TRX_DATE And A.TRX_TYPE_ORG=O.TRX_TYPE"
                    sql = sql & " WHERE   (A.MSG_KEY = '" & strMsgKey.ToString.Replace("'", "''") & "')"
                ' Replies to a fund return. A TBLFUND_RETURNX row points, through its RET_*
                ' columns, at the TBLFUND_RETURN row it answers.
                Case "LE", "HE", "LT", "HT"
                    sql = "SELECT  A.*, C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, "
                    sql = sql & vbTab & "C3.CI_CODE AS O_Indirect_Code, C4.CI_CODE AS R_Indirect_Code, "
                    sql = sql & "C6.CI_CODE AS O_INDIRECT_CODE_ORG,C7.CI_CODE AS O_CI_CODE_ORG,C8.CI_CODE AS R_CI_CODE_ORG,C9.CI_CODE AS R_INDIRECT_CODE_ORG, "
                    ' Party IDs come from the referenced return, B, not from the reply row itself.
                    ' B's indirect columns are renamed to the *_INDIRECT_ID names used by the
                    ' other branches.
                    sql = sql & "B.O_CI_ID, B.R_CI_ID, B.O_INDIRECT_ORG AS O_INDIRECT_ID, B.R_INDIRECT_ORG AS R_INDIRECT_ID, "
                    sql = sql & "B.SERIAL_NO_ORG,B.TRX_DATE_ORG,B.TRX_TYPE_ORG,B.O_CI_ID_ORG,B.R_CI_ID_ORG,B.SD_TIME_ORG,"
                    sql = sql & "B.SD_CODE_ORG,B.RV_CODE_ORG,B.SD_NAME_ORG,B.RV_NAME_ORG,B.SD_ACCNT_ORG,B.RV_ACCNT_ORG,"
                    sql = sql & "B.SD_IDENTIFY_ORG,B.RV_IDENTIFY_ORG,B.AMOUNT_ORG,B.TAX_CODE_ORG,"
                    sql = sql & "B.O_INDIRECT_ORG,B.R_INDIRECT_ORG,B.RETURN_REASON,"
                    sql = sql & "O.SD_ADDR AS SD_ADDR_ORG,O.RV_ADDR AS RV_ADDR_ORG,O.REFERENCE AS REFERENCE_ORG,O.CURRENCY AS CURRENCY_CODE_ORG "
                    sql = sql & " FROM TBLFUND_RETURNX A INNER JOIN "
                    ' INNER JOIN: with no matching return on all four RET_* keys, nothing is
                    ' returned.
                    sql = sql & " TBLFUND_RETURN B ON A.RET_TRX_TYPE = B.TRX_TYPE AND A.RET_TRX_DATE = B.TRX_DATE AND "
                    sql = sql & " A.RET_SERIAL_NO = B.SERIAL_NO AND A.RET_O_CI_ID = B.O_CI_ID  LEFT JOIN "
                    sql = sql & " TBLCI_LIST C1 ON A.O_CI_ID = C1.CI_ID LEFT JOIN "
                    sql = sql & " TBLCI_LIST C2 ON A.R_CI_ID = C2.CI_ID LEFT JOIN "
                    sql = sql & " TBLCI_LIST C3 ON B.O_INDIRECT_ORG = C3.CI_ID LEFT JOIN  "
                    sql = sql & " TBLCI_LIST C4 ON C4.CI_ID = B.R_INDIRECT_ORG LEFT JOIN "
                    sql = sql & " TBLCI_LIST C6 On B.O_INDIRECT_ORG=C6.CI_ID LEFT JOIN "
                    sql = sql & " TBLCI_LIST C7 On B.O_CI_ID_ORG=C7.CI_ID LEFT JOIN "
                    sql = sql & " TBLCI_LIST C8 On B.R_CI_ID=C8.CI_ID LEFT JOIN "
                    sql = sql & " TBLCI_LIST C9 On B.R_INDIRECT_ORG=C9.CI_ID LEFT JOIN "
                    ' Second hop of the chain: the return's own _ORG keys locate the first
                    ' transaction, which supplies the address, reference and currency columns.
                    sql = sql & " (Select SD_ADDR,RV_ADDR,REFERENCE,CURRENCY"
                    sql = sql & ",SERIAL_NO,O_CI_ID,TRX_DATE,TRX_TYPE From TBLTRANSACTIONMSG_ORG) O "
                    sql = sql & " On B.O_CI_ID_ORG=O.O_CI_ID And B.SERIAL_NO_ORG=O.SERIAL_NO And B.TRX_DATE_ORG=O.TRX_DATE And B.TRX_TYPE_ORG=O.TRX_TYPE "
                    sql = sql & " WHERE   (A.MSG_KEY = '" & strMsgKey.ToString.Replace("'", "''") & "')"
                ' Letter messages about an original transaction, joined on type, originator, date
                ' and serial number. A missing original gives no row.
                Case "HM", "LM"
                    sql = "SELECT  A.*, C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, C3.CI_CODE AS O_Indirect_Code, "
                    sql = sql & " C4.CI_CODE AS R_Indirect_Code, B.BALANCE_TIME, B.O_INDIRECT_ID, B.R_INDIRECT_ID, "
                    sql = sql & " B.R_CI_ID AS R_CI_ID_ORG,B.FEE_CI_ID, C5.CI_CODE AS FEE_CI_CODE "
                    sql = sql & ",C6.CI_CODE AS O_INDIRECT_CODE_ORG,C9.CI_CODE AS R_INDIRECT_CODE_ORG"
                    sql = sql & ",C7.CI_CODE AS O_CI_CODE_ORG,C8.CI_CODE AS R_CI_CODE_ORG"
                    ' Empty LET_* columns give the letter row the same names the LS/HS branch
                    ' reads from TBLLETTER_MSGX.
                    sql = sql & ",'' AS LET_O_CI_ID,'' AS LET_SERIAL_NO,'' AS LET_TRX_DATE,'' AS LET_TRX_TYPE"
                    sql = sql & " FROM TBLLETTER_MSG A INNER JOIN "
                    sql = sql & "  TBLTRANSACTIONMSG_ORG B ON A.TRX_TYPE_ORG = B.TRX_TYPE AND A.O_CI_ID_ORG = B.O_CI_ID AND "
                    sql = sql & "  A.TRX_DATE_ORG = B.TRX_DATE AND A.SERIAL_NO_ORG = B.SERIAL_NO LEFT JOIN "
                    sql = sql & "  TBLCI_LIST C1 ON A.O_CI_ID = C1.CI_ID LEFT JOIN "
                    sql = sql & "  TBLCI_LIST C2 ON C2.CI_ID = A.R_CI_ID LEFT JOIN "
                    sql = sql & "  TBLCI_LIST C3 ON C3.CI_ID = B.O_INDIRECT_ID LEFT JOIN "
                    sql = sql & "  TBLCI_LIST C4 ON B.R_INDIRECT_ID = C4.CI_ID   LEFT JOIN "
                    sql = sql & "  TBLCI_LIST C5 ON C5.CI_ID = B.FEE_CI_ID "
                    sql = sql & " LEFT JOIN TBLCI_LIST C6 On A.O_INDIRECT_ORG = C6.CI_ID "
                    sql = sql & " LEFT JOIN TBLCI_LIST C7 On A.O_CI_ID_ORG = C7.CI_ID "
                    sql = sql & " LEFT JOIN TBLCI_LIST C8 On B.R_CI_ID = C8.CI_ID "
                    sql = sql & " LEFT JOIN TBLCI_LIST C9 On A.R_INDIRECT_ORG = C9.CI_ID "
                    sql = sql & " WHERE   (A.MSG_KEY = '" & strMsgKey.ToString.Replace("'", "''") & "')"
                ' Replies to a letter. TBLLETTER_MSGX points through its LET_* columns to a
                ' TBLLETTER_MSG row, which in turn points to the original transaction.
                Case "LS", "HS"
                    sql = "SELECT  A.*,C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, "
                    sql = sql & " B.O_INDIRECT_ID, C3.CI_CODE AS O_Indirect_Code, B.R_INDIRECT_ID, C4.CI_CODE AS R_Indirect_Code, "
                    sql = sql & " B.R_CI_ID AS R_CI_ID_ORG,B.BALANCE_TIME, B.FEE_CI_ID, C5.CI_CODE AS FEE_CI_CODE "
                    sql = sql & ",C6.CI_CODE AS O_INDIRECT_CODE_ORG,C9.CI_CODE AS R_INDIRECT_CODE_ORG "
                    sql = sql & ",C7.CI_CODE AS O_CI_CODE_ORG,C8.CI_CODE AS R_CI_CODE_ORG "
                    sql = sql & ",A1.O_CI_ID_ORG,A1.SERIAL_NO_ORG,A1.TRX_DATE_ORG,A1.TRX_TYPE_ORG "
                    sql = sql & ",A1.O_INDIRECT_ORG,A1.R_INDIRECT_ORG"
                    ' Both joins are INNER, so a row appears only when the reply, its letter and
                    ' the letter's original transaction all exist.
                    sql = sql & " FROM TBLLETTER_MSGX A INNER JOIN "
                    sql = sql & "  TBLLETTER_MSG A1 ON A.LET_O_CI_ID=A1.O_CI_ID "
                    sql = sql & "  And A.LET_SERIAL_NO= A1.SERIAL_NO "
                    sql = sql & "  And A.LET_TRX_TYPE = A1.TRX_TYPE "
                    sql = sql & "  And A.LET_TRX_DATE =A1.TRX_DATE INNER JOIN "
                    sql = sql & "  TBLTRANSACTIONMSG_ORG B ON A1.TRX_TYPE_ORG = B.TRX_TYPE AND A1.O_CI_ID_ORG = B.O_CI_ID AND "
                    sql = sql & "  A1.TRX_DATE_ORG =B.TRX_DATE AND A1.SERIAL_NO_ORG = B.SERIAL_NO LEFT JOIN "
                    ' C1 and C2 describe the reply row, while C3 to C9 come from the letter and
                    ' the original transaction.
                    sql = sql & "  TBLCI_LIST C1 ON A.O_CI_ID = C1.CI_ID LEFT JOIN "
                    sql = sql & "  TBLCI_LIST C2 ON A.R_CI_ID = C2.CI_ID LEFT JOIN "
                    sql = sql & "  TBLCI_LIST C3 ON B.O_INDIRECT_ID = C3.CI_ID LEFT JOIN "
                    sql = sql & "  TBLCI_LIST C4 ON B.R_INDIRECT_ID = C4.CI_ID LEFT JOIN "
                    sql = sql & "  TBLCI_LIST C5 ON B.FEE_CI_ID = C5.CI_ID LEFT JOIN "
                    sql = sql & "  TBLCI_LIST C6 On A1.O_INDIRECT_ORG=C6.CI_ID LEFT JOIN "
                    sql = sql & "  TBLCI_LIST C7 On A1.O_CI_ID_ORG=C7.CI_ID LEFT JOIN "
                    sql = sql & "  TBLCI_LIST C8 On B.R_CI_ID=C8.CI_ID LEFT JOIN "
                    sql = sql & "  TBLCI_LIST C9 On A1.R_INDIRECT_ORG=C9.CI_ID "
                    sql = sql & " WHERE   (A.MSG_KEY = '" & strMsgKey.ToString.Replace("'", "''") & "')"
                ' Pre-authorised debit messages, joined to the original on originator, date and
                ' serial number only, without the transaction type.
                Case "HA", "HU", "LA", "LU"
                    sql = "SELECT  A.*, "
                    sql = sql & " C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, B.O_INDIRECT_ID, "
                    sql = sql & " C3.CI_CODE AS O_INDIRECT_CODE, B.R_INDIRECT_ID, C4.CI_CODE AS R_INDIRECT_CODE, B.BALANCE_TIME, "
                    ' C3 and C4 are each aliased twice, so the plain and _ORG indirect codes are
                    ' identical here.
                    sql = sql & " C3.CI_CODE AS O_INDIRECT_CODE_ORG,C4.CI_CODE AS R_INDIRECT_CODE_ORG,"
                    sql = sql & " B.O_INDIRECT_ID AS O_INDIRECT_ORG,B.R_INDIRECT_ID AS R_INDIRECT_ORG, "
                    sql = sql & " B.R_CI_ID AS R_CI_ID_ORG,B.BALANCE_TIME AS BALANCE_TIME_ORG, "
                    sql = sql & " B.FEE_CI_ID, C5.CI_CODE AS FEE_CI_CODE, "
                    sql = sql & " B.TRX_TYPE AS TRX_TYPE_ORG,B.SD_TIME AS SD_TIME_ORG,"
                    sql = sql & " B.SD_CODE AS SD_CODE_ORG,B.SD_NAME AS SD_NAME_ORG,B.SD_ADDR AS SD_ADDR_ORG,"
                    sql = sql & " B.SD_IDENTIFY AS SD_IDENTIFY_ORG,B.SD_ACCNT AS SD_ACCNT_ORG,"
                    sql = sql & " B.RV_CODE AS RV_CODE_ORG,B.RV_NAME AS RV_NAME_ORG,B.RV_ADDR AS RV_ADDR_ORG,"
                    sql = sql & " B.RV_IDENTIFY AS RV_IDENTIFY_ORG,B.RV_ACCNT AS RV_ACCNT_ORG,"
                    sql = sql & " B.AMOUNT AS AMOUNT_ORG,B.CURRENCY AS CURRENCY_CODE_ORG,"
                    ' The reply's originator code is returned as R_CI_CODE_ORG and its receiver
                    ' code as O_CI_CODE_ORG, the reverse of the plain O_CI_CODE and R_CI_CODE.
                    sql = sql & " C1.CI_CODE AS R_CI_CODE_ORG,C2.CI_CODE AS O_CI_CODE_ORG "
                    sql = sql & "  FROM TBLPRE_AUTH_DEBITX A INNER JOIN "
                    sql = sql & "  TBLTRANSACTIONMSG_ORG B ON A.O_CI_ID_ORG = B.O_CI_ID AND A.TRX_DATE_ORG = B.TRX_DATE AND "
                    sql = sql & "  A.SERIAL_NO_ORG = B.SERIAL_NO"
                    sql = sql & " LEFT JOIN TBLCI_LIST C1 ON A.O_CI_ID = C1.CI_ID "
                    sql = sql & " LEFT JOIN TBLCI_LIST C2 ON A.R_CI_ID = C2.CI_ID  "
                    sql = sql & " LEFT JOIN TBLCI_LIST C3 ON B.O_INDIRECT_ID = C3.CI_ID "
                    sql = sql & " LEFT JOIN TBLCI_LIST C4 ON B.R_INDIRECT_ID = C4.CI_ID "
                    sql = sql & " LEFT JOIN TBLCI_LIST C5 ON B.FEE_CI_ID = C5.CI_ID "
                    sql = sql & " WHERE   (A.MSG_KEY = '" & strMsgKey.ToString.Replace("'", "''") & "')"
                ' The remaining branches each read one table and resolve a single CI code through
                ' a LEFT OUTER JOIN, so a row is returned whenever the key exists.
                Case "OI"
                    sql = "SELECT   A.*, C.CI_CODE AS O_CI_CODE "
                    sql = sql & " FROM   TBLINQ_OVERALL_LIMIT A LEFT OUTER JOIN "
                    sql = sql & "        TBLCI_LIST C ON A.O_CI_ID = C.CI_ID "
                    sql = sql & " WHERE   (A.MSG_KEY = '" & strMsgKey.ToString.Replace("'", "''") & "')"
                Case "OW"
                    ' The same constant O_CI_ID and O_CI_CODE columns as the WN branch, since this
                    ' table is also joined on the receiver.
                    sql = "SELECT   A.*, C.CI_CODE AS R_CI_CODE, "
                    sql = sql & "0 AS O_CI_ID,'' AS O_CI_CODE "
                    sql = sql & " FROM   TBLWARNING_OVERALL_LIMIT A LEFT OUTER JOIN "
                    sql = sql & "        TBLCI_LIST C ON A.R_CI_ID = C.CI_ID "
                    sql = sql & " WHERE   (A.MSG_KEY = '" & strMsgKey.ToString.Replace("'", "''") & "')"
                Case "BI"
                    sql = "SELECT   A.*,C.CI_CODE AS O_CI_CODE "
                    sql = sql & " FROM   TBLINQ_BALANCE A LEFT OUTER JOIN "
                    sql = sql & "        TBLCI_LIST C ON A.O_CI_ID = C.CI_ID "
                    sql = sql & " WHERE   (A.MSG_KEY = '" & strMsgKey.ToString.Replace("'", "''") & "')"
                Case "RC"
                    sql = "SELECT   A.*,C.CI_CODE AS O_CI_CODE "
                    sql = sql & " FROM   TBLRECOVERY A LEFT OUTER JOIN "
                    sql = sql & "        TBLCI_LIST C ON A.O_CI_ID = C.CI_ID "
                    sql = sql & " WHERE   (A.MSG_KEY = '" & strMsgKey.ToString.Replace("'", "''") & "')"
                ' An unrecognised prefix leaves sql empty, so no query runs and the result is
                ' Nothing.
                Case Else
                    drData = Nothing
            End Select
            ' The database is contacted only when one of the branches produced text.
            If sql <> "" Then
                ' The second argument is the name given to the result table.
                tblData = objDAL.ExecQuery(sql, "tbl")
                ' An empty result leaves drData as Nothing.
                If tblData.Rows.Count > 0 Then
                    ' Without an ORDER BY, which row comes first is up to the database when
                    ' several rows share the key. Every later row is ignored.
                    drData = tblData.Rows(0)
                    tblData.Dispose()
                End If
            End If
        Catch ex As Exception
            ' The log call takes a two-element array: the location name, then the full exception
            ' text.
            Dim writeMsg(1) As String
            writeMsg(0) = "objCom.fcnGetDataTrx"
            writeMsg(1) = ex.ToString
            Global.Common.CommonUsing.subWriteLog(writeMsg)

            ' Whatever happened before the failure, the caller receives Nothing, so an error looks
            ' the same as "not found".
            drData = Nothing
        End Try

        ' Reached on every path: the found row, or Nothing for an unknown prefix, no match or an
        ' exception.
        Return drData
    End Function
End Class
