' Fetches one transaction record, chosen by transaction date, originating CI id and serial number,
' as a DataTable. The transaction type code picks the source table and join shape. Every branch
' resolves CI ids to CI_CODE values through TBLCI_LIST. Follow-up messages (cancels, inquiries,
' fund returns, letters, pre-authorised debits and their replies) are also joined back to the
' original row, whose columns come out with an _ORG suffix. The query runs on the caller's DAL; an
' unknown type code or any exception leaves an empty table, and exceptions are logged.
Imports DBTools.BD
Imports Common.CommonUsing

Imports DBTools
Imports libwscdnet


Partial Public Class objCom
#Region "Variables"

#End Region

#Region "Open conection"
#End Region

#Region "Functions"
    ''' <summary>
    ''' strTRX_TYPE alone picks the query. strTRX_DATE and strSERIAL_NO filter every branch, but
    ''' strO_CI_ID is ignored by the 201006/101006, 101002/201002, 202002 and 104003 branches. At
    ''' most one query is built and run per call.
    ''' </summary>
    Public Shared Function fcnGetDataTrx(ByVal strTRX_TYPE As String, ByVal strTRX_DATE As String, ByVal strO_CI_ID As String, ByVal strSERIAL_NO As String, ByVal objDAL As DBTools.DAL) As DataTable
        ' Starts as an empty, non-Nothing table, so a caller gets zero rows rather than Nothing
        ' when no branch matches or the query throws (unless ExecQuery itself returns Nothing).
        Dim dtb As New DataTable
        Dim strQuery As String = ""

        Try
            ' Trimming lets a padded code such as "302009 " still match. A Nothing type code
            ' throws here, inside the Try, so it ends in the log and an empty result.
            Select Case strTRX_TYPE.Trim
                ' Base message rows from TBLTRANSACTIONMSG_ORG, with no link to another message.
                Case "302009", "201001", "205001", "101001", "302007", "105001" 'tblTransactionMsg_ORG 

                    ' The nested RIGHT OUTER JOINs bind inside-out: C5 to FEE_CI_ID, C4 to
                    ' R_INDIRECT_ID, C3 to O_INDIRECT_ID, C2 to R_CI_ID, then C1 to O_CI_ID. The
                    ' message row O stays the preserved side throughout, so a CI id with no list
                    ' entry yields a NULL code, not a lost row.
                    strQuery = " SELECT  O.*, C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, C3.CI_CODE AS O_Indirect_Code, "
                    strQuery &= "	    C4.CI_CODE AS R_Indirect_Code, C5.CI_CODE AS FEE_CI_CODE "
                    strQuery &= " FROM  TBLCI_LIST C2 RIGHT OUTER JOIN "
                    strQuery &= "       TBLCI_LIST C3 RIGHT OUTER JOIN "
                    strQuery &= "       TBLCI_LIST C5 RIGHT OUTER JOIN "
                    strQuery &= "       TBLTRANSACTIONMSG_ORG O ON C5.CI_ID = O.FEE_CI_ID LEFT OUTER JOIN "
                    strQuery &= "       TBLCI_LIST C4 ON O.R_INDIRECT_ID = C4.CI_ID ON C3.CI_ID = O.O_INDIRECT_ID ON C2.CI_ID = O.R_CI_ID LEFT OUTER JOIN "
                    strQuery &= "       TBLCI_LIST C1 ON O.O_CI_ID = C1.CI_ID "
                    ' Each single quote is doubled before the value goes into a quoted SQL
                    ' literal, e.g. a serial AB'1 is written as 'AB''1'. The same treatment is
                    ' repeated in every branch below.
                    strQuery &= " WHERE O.TRX_DATE = '" & Replace(strTRX_DATE, "'", "''") & "' AND O.O_CI_ID = '" & Replace(strO_CI_ID, "'", "''") & "' AND O.SERIAL_NO = '" & Replace(strSERIAL_NO, "'", "''") & "'"

                ' A cancel row A from TBLCANCEL_TRX is joined to the original transaction B. Most
                ' of B's descriptive columns are returned under _ORG aliases, and all CI codes are
                ' resolved from B's ids, not A's.
                Case "201006", "101006"
                    strQuery = "SELECT A.*, C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, C3.CI_CODE AS O_Indirect_Code, "
                    strQuery &= " C4.CI_CODE AS R_Indirect_Code, B.BALANCE_TIME AS BALANCE_TIME_ORG, B.O_CI_ID, B.R_CI_ID, B.O_INDIRECT_ID, "
                    strQuery &= " B.R_INDIRECT_ID, B.FEE_CI_ID, C5.CI_CODE AS FEE_CI_CODE, "
                    strQuery &= " B.SERIAL_NO AS SERIAL_NO_ORG,B.TRX_DATE AS TRX_DATE_ORG,B.TRX_TYPE AS TRX_TYPE_ORG,"
                    strQuery &= " B.SD_TIME AS SD_TIME_ORG,C1.CI_CODE AS O_CI_CODE_ORG,B.O_CI_ID AS O_CI_ID_ORG,B.SD_CODE AS SD_CODE_ORG,"
                    strQuery &= " B.SD_NAME AS SD_NAME_ORG,B.SD_ADDR AS SD_ADDR_ORG,B.SD_IDENTIFY AS SD_IDENTIFY_ORG,"
                    strQuery &= " B.SD_ACCNT AS SD_ACCNT_ORG,C3.CI_CODE AS O_INDIRECT_CODE_ORG,B.O_INDIRECT_ID AS O_INDIRECT_ORG,"
                    strQuery &= " C2.CI_CODE AS R_CI_CODE_ORG,B.R_CI_ID AS R_CI_ID_ORG,B.RV_CODE AS RV_CODE_ORG,"
                    strQuery &= " B.RV_NAME AS RV_NAME_ORG,B.RV_ADDR AS RV_ADDR_ORG,B.RV_IDENTIFY AS RV_IDENTIFY_ORG,"
                    strQuery &= " B.RV_ACCNT AS RV_ACCNT_ORG,C4.CI_CODE AS R_INDIRECT_CODE_ORG,B.R_INDIRECT_ID AS R_INDIRECT_ORG,"
                    strQuery &= " B.AMOUNT AS AMOUNT_ORG,B.CURRENCY AS CURRENCY_CODE_ORG "
                    strQuery &= " FROM      TBLCANCEL_TRX A INNER JOIN "
                    ' The INNER JOIN requires the original to share the cancel's own TRX_DATE and
                    ' to have SERIAL_NO equal to A.SERIAL_NO_ORG. If no such original exists, no
                    ' row comes back at all.
                    strQuery &= " TBLTRANSACTIONMSG_ORG B ON A.TRX_DATE = B.TRX_DATE "
                    strQuery &= " AND A.SERIAL_NO_ORG = B.SERIAL_NO "
                    ' The originating CI of the original is compared with gBANK_ID rather than
                    ' strO_CI_ID. This is why this branch filters A only by date and serial.
                    strQuery &= " AND (B.O_CI_ID=" & gBANK_ID & ")"
                    strQuery &= " LEFT JOIN TBLCI_LIST C5 ON B.FEE_CI_ID = C5.CI_ID "
                    strQuery &= " LEFT JOIN TBLCI_LIST C4 ON B.R_INDIRECT_ID = C4.CI_ID "
                    strQuery &= " LEFT JOIN TBLCI_LIST C3 ON B.O_INDIRECT_ID = C3.CI_ID "
                    strQuery &= " LEFT JOIN TBLCI_LIST C2 ON B.R_CI_ID = C2.CI_ID "
                    strQuery &= " LEFT JOIN TBLCI_LIST C1 ON B.O_CI_ID = C1.CI_ID "
                    strQuery &= " WHERE A.TRX_DATE = '" & Replace(strTRX_DATE, "'", "''") & "' AND A.SERIAL_NO = '" & Replace(strSERIAL_NO, "'", "''") & "'"
                ' Same pattern as the cancel branch, but for TBLINQ_TRX inquiry rows: the original
                ' is again matched on the same date, A.SERIAL_NO_ORG and gBANK_ID.
                Case "101002", "201002"
                    strQuery = "SELECT A.*, C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, C3.CI_CODE AS O_Indirect_Code, "
                    strQuery &= " C4.CI_CODE AS R_Indirect_Code,C5.CI_CODE AS FEE_CI_CODE,"
                    strQuery &= " B.BALANCE_TIME, B.O_CI_ID, B.R_CI_ID, B.O_INDIRECT_ID, "
                    strQuery &= " B.R_INDIRECT_ID, B.FEE_CI_ID,B.AMOUNT AS AMOUNT_ORG,B.CURRENCY AS CURRENCY_CODE_ORG,"
                    strQuery &= " B.SERIAL_NO AS SERIAL_NO_ORG,B.TRX_DATE AS TRX_DATE_ORG,B.TRX_TYPE AS TRX_TYPE_ORG,"
                    ' RESPONSE_CODE_ORG is the literal 'ZZZZ' on every returned row, not a value
                    ' read from the original.
                    strQuery &= " 'ZZZZ' AS RESPONSE_CODE_ORG,C1.CI_CODE AS O_CI_CODE_ORG,B.O_CI_ID AS O_CI_ID_ORG,"
                    strQuery &= " C2.CI_CODE AS R_CI_CODE_ORG,B.R_CI_ID AS R_CI_ID_ORG "
                    strQuery &= " FROM TBLINQ_TRX A INNER JOIN "
                    strQuery &= " TBLTRANSACTIONMSG_ORG B ON A.TRX_DATE = B.TRX_DATE "
                    strQuery &= " AND A.SERIAL_NO_ORG = B.SERIAL_NO "
                    strQuery &= " AND B.O_CI_ID = " & gBANK_ID & " "
                    strQuery &= " LEFT JOIN TBLCI_LIST C5 ON B.FEE_CI_ID = C5.CI_ID "
                    strQuery &= " LEFT JOIN TBLCI_LIST C4 ON B.R_INDIRECT_ID = C4.CI_ID "
                    strQuery &= " LEFT JOIN TBLCI_LIST C3 ON B.O_INDIRECT_ID = C3.CI_ID "
                    strQuery &= " LEFT JOIN TBLCI_LIST C2 ON B.R_CI_ID = C2.CI_ID "
                    strQuery &= " LEFT JOIN TBLCI_LIST C1 ON B.O_CI_ID = C1.CI_ID "
                    strQuery &= " WHERE A.TRX_DATE = '" & Replace(strTRX_DATE, "'", "''") & "' AND A.SERIAL_NO = '" & Replace(strSERIAL_NO, "'", "''") & "'"

                ' Single-table lookup: one balance-warning registration row with its originator's
                ' code.
                Case "202001"
                    strQuery = "SELECT O.*, C.CI_CODE AS O_CI_CODE "
                    strQuery &= " FROM TBLREG_WARNING_BALANCE O LEFT OUTER JOIN "
                    strQuery &= "   TBLCI_LIST C ON O.O_CI_ID = C.CI_ID "
                    strQuery &= " WHERE O.TRX_DATE = '" & Replace(strTRX_DATE, "'", "''") & "' AND O.O_CI_ID = '" & Replace(strO_CI_ID, "'", "''") & "' AND O.SERIAL_NO = '" & Replace(strSERIAL_NO, "'", "''") & "'"
                ' This warning row is matched only by date and serial.
                Case "202002"
                    strQuery = "SELECT O.*, C.CI_CODE AS R_CI_CODE, "
                    ' Constant columns O_CI_ID = 0 and O_CI_CODE = '' are added, so the result
                    ' still carries originator columns that the table itself does not supply.
                    strQuery &= "0 AS O_CI_ID,'' AS O_CI_CODE "
                    strQuery &= " FROM TBLWARNING_BALANCE O LEFT OUTER JOIN "
                    strQuery &= "   TBLCI_LIST C ON O.R_CI_ID = C.CI_ID "
                    strQuery &= " WHERE O.TRX_DATE = '" & Replace(strTRX_DATE, "'", "''") & "' AND O.SERIAL_NO = '" & Replace(strSERIAL_NO, "'", "''") & "'"

                ' Fund-return rows. The original message is attached through a LEFT JOIN on four
                ' keys (O_CI_ID, SERIAL_NO, TRX_DATE, TRX_TYPE), so a return whose original is
                ' absent still comes back, with NULL address, reference and currency.
                Case "109001", "209001"
                    strQuery = "SELECT  A.*, C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, "
                    strQuery &= "	C3.CI_CODE AS O_INDIRECT_CODE, C4.CI_CODE AS R_INDIRECT_CODE "
                    strQuery &= ",C6.CI_CODE AS O_INDIRECT_CODE_ORG,C7.CI_CODE AS O_CI_CODE_ORG,C8.CI_CODE AS R_CI_CODE_ORG,C9.CI_CODE AS R_INDIRECT_CODE_ORG"
                    strQuery &= ",O.SD_ADDR AS SD_ADDR_ORG,O.RV_ADDR AS RV_ADDR_ORG,O.REFERENCE AS REFERENCE_ORG,O.CURRENCY AS CURRENCY_CODE_ORG "
                    ' The RET_* link fields and REJECT_REASON are returned as empty constants.
                    ' Their presence gives this result the same column names the reply branch
                    ' fills with real values.
                    strQuery &= ",'' AS RET_SERIAL_NO,'' AS RET_TRX_DATE,'' AS RET_TRX_TYPE,'' AS RET_O_CI_ID"
                    strQuery &= ",'' AS REJECT_REASON "
                    strQuery &= " FROM TBLFUND_RETURN A LEFT OUTER JOIN "
                    strQuery &= " TBLCI_LIST C1 ON C1.CI_ID = A.O_CI_ID LEFT JOIN "
                    strQuery &= " TBLCI_LIST C2 ON C2.CI_ID = A.R_CI_ID LEFT JOIN "
                    strQuery &= " TBLCI_LIST C3 ON A.O_INDIRECT_ORG = C3.CI_ID LEFT JOIN "
                    strQuery &= " TBLCI_LIST C4 ON C4.CI_ID = A.R_INDIRECT_ORG LEFT JOIN "
                    strQuery &= " TBLCI_LIST C6 On A.O_INDIRECT_ORG=C6.CI_ID LEFT JOIN "
                    strQuery &= " TBLCI_LIST C7 On A.O_CI_ID_ORG=C7.CI_ID LEFT JOIN "
                    strQuery &= " TBLCI_LIST C8 On A.R_CI_ID=C8.CI_ID LEFT JOIN "
                    strQuery &= " TBLCI_LIST C9 On A.R_INDIRECT_ORG=C9.CI_ID LEFT JOIN "
                    strQuery &= " (Select SD_ADDR,RV_ADDR,REFERENCE,CURRENCY"
                    strQuery &= ",SERIAL_NO,O_CI_ID,TRX_DATE,TRX_TYPE From TBLTRANSACTIONMSG_ORG) O "
                    strQuery &= " On A.O_CI_ID_ORG=O.O_CI_ID And A.SERIAL_NO_ORG=O.SERIAL_NO And A.TRX_DATE_ORG=O.TRX_DATE And A.TRX_TYPE_ORG=O.TRX_TYPE"
                    strQuery &= " WHERE A.TRX_DATE = '" & Replace(strTRX_DATE, "'", "''") & "' AND A.O_CI_ID = '" & Replace(strO_CI_ID, "'", "''") & "' AND A.SERIAL_NO = '" & Replace(strSERIAL_NO, "'", "''") & "'"
                ' Replies to fund returns form a three-step chain. Reply A links through its RET_*
                ' keys to the return B, and B's _ORG keys link to the original message. The first
                ' link is an INNER JOIN, so a reply without its return row yields nothing.
                Case "109002", "209002", "109003", "209003"
                    strQuery = "SELECT  A.*, C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, "
                    strQuery &= "	C3.CI_CODE AS O_Indirect_Code, C4.CI_CODE AS R_Indirect_Code, "
                    strQuery &= "C6.CI_CODE AS O_INDIRECT_CODE_ORG,C7.CI_CODE AS O_CI_CODE_ORG,C8.CI_CODE AS R_CI_CODE_ORG,C9.CI_CODE AS R_INDIRECT_CODE_ORG, "
                    ' Originator, receiver and indirect ids come from the return row B, with B's
                    ' indirect columns renamed to the *_INDIRECT_ID names the other branches use.
                    strQuery &= "B.O_CI_ID, B.R_CI_ID, B.O_INDIRECT_ORG AS O_INDIRECT_ID, B.R_INDIRECT_ORG AS R_INDIRECT_ID, "
                    strQuery &= "B.SERIAL_NO_ORG,B.TRX_DATE_ORG,B.TRX_TYPE_ORG,B.O_CI_ID_ORG,B.R_CI_ID_ORG,B.SD_TIME_ORG,"
                    strQuery &= "B.SD_CODE_ORG,B.RV_CODE_ORG,B.SD_NAME_ORG,B.RV_NAME_ORG,B.SD_ACCNT_ORG,B.RV_ACCNT_ORG,"
                    strQuery &= "B.SD_IDENTIFY_ORG,B.RV_IDENTIFY_ORG,B.AMOUNT_ORG,B.TAX_CODE_ORG,"
                    strQuery &= "B.O_INDIRECT_ORG,B.R_INDIRECT_ORG,B.RETURN_REASON,"
                    strQuery &= "O.SD_ADDR AS SD_ADDR_ORG,O.RV_ADDR AS RV_ADDR_ORG,O.REFERENCE AS REFERENCE_ORG,O.CURRENCY AS CURRENCY_CODE_ORG "
                    strQuery &= " FROM TBLFUND_RETURNX A INNER JOIN "
                    strQuery &= " TBLFUND_RETURN B ON A.RET_TRX_TYPE = B.TRX_TYPE AND A.RET_TRX_DATE = B.TRX_DATE AND "
                    strQuery &= " A.RET_SERIAL_NO = B.SERIAL_NO AND A.RET_O_CI_ID = B.O_CI_ID  LEFT JOIN "
                    strQuery &= " TBLCI_LIST C1 ON A.O_CI_ID = C1.CI_ID LEFT JOIN "
                    strQuery &= " TBLCI_LIST C2 ON A.R_CI_ID = C2.CI_ID LEFT JOIN "
                    strQuery &= " TBLCI_LIST C3 ON B.O_INDIRECT_ORG = C3.CI_ID LEFT JOIN  "
                    strQuery &= " TBLCI_LIST C4 ON C4.CI_ID = B.R_INDIRECT_ORG LEFT JOIN "
                    strQuery &= " TBLCI_LIST C6 On B.O_INDIRECT_ORG=C6.CI_ID LEFT JOIN "
                    strQuery &= " TBLCI_LIST C7 On B.O_CI_ID_ORG=C7.CI_ID LEFT JOIN "
                    strQuery &= " TBLCI_LIST C8 On B.R_CI_ID=C8.CI_ID LEFT JOIN "
                    strQuery &= " TBLCI_LIST C9 On B.R_INDIRECT_ORG=C9.CI_ID LEFT JOIN "
                    strQuery &= " (Select SD_ADDR,RV_ADDR,REFERENCE,CURRENCY"
                    strQuery &= ",SERIAL_NO,O_CI_ID,TRX_DATE,TRX_TYPE From TBLTRANSACTIONMSG_ORG) O "
                    ' The original message stays a LEFT JOIN here too. Missing originals only
                    ' blank the four address, reference and currency columns.
                    strQuery &= " On B.O_CI_ID_ORG=O.O_CI_ID And B.SERIAL_NO_ORG=O.SERIAL_NO And B.TRX_DATE_ORG=O.TRX_DATE And B.TRX_TYPE_ORG=O.TRX_TYPE "
                    strQuery &= " WHERE A.TRX_DATE = '" & Replace(strTRX_DATE, "'", "''") & "' AND A.O_CI_ID = '" & Replace(strO_CI_ID, "'", "''") & "' AND A.SERIAL_NO = '" & Replace(strSERIAL_NO, "'", "''") & "'"
                ' Letter messages, tied to the original through an INNER JOIN on type, originator,
                ' date and serial, all four taken from A's _ORG columns. The original must exist
                ' for a row to return.
                Case "206001", "106001"
                    strQuery = "SELECT  A.*, C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, C3.CI_CODE AS O_Indirect_Code, "
                    strQuery &= " C4.CI_CODE AS R_Indirect_Code, B.BALANCE_TIME, B.O_INDIRECT_ID, B.R_INDIRECT_ID, "
                    strQuery &= " B.R_CI_ID AS R_CI_ID_ORG,B.FEE_CI_ID, C5.CI_CODE AS FEE_CI_CODE "
                    strQuery &= ",C6.CI_CODE AS O_INDIRECT_CODE_ORG,C9.CI_CODE AS R_INDIRECT_CODE_ORG"
                    strQuery &= ",C7.CI_CODE AS O_CI_CODE_ORG,C8.CI_CODE AS R_CI_CODE_ORG"
                    ' The LET_* link columns, filled for real only in the letter-reply branch, are
                    ' returned as empty constants here.
                    strQuery &= ",'' AS LET_O_CI_ID,'' AS LET_SERIAL_NO,'' AS LET_TRX_DATE,'' AS LET_TRX_TYPE"
                    strQuery &= " FROM TBLLETTER_MSG A INNER JOIN "
                    strQuery &= "  TBLTRANSACTIONMSG_ORG B ON A.TRX_TYPE_ORG = B.TRX_TYPE AND A.O_CI_ID_ORG = B.O_CI_ID AND "
                    strQuery &= "  A.TRX_DATE_ORG = B.TRX_DATE AND A.SERIAL_NO_ORG = B.SERIAL_NO LEFT JOIN "
                    strQuery &= "  TBLCI_LIST C1 ON A.O_CI_ID = C1.CI_ID LEFT JOIN "
                    strQuery &= "  TBLCI_LIST C2 ON C2.CI_ID = A.R_CI_ID LEFT JOIN "
                    strQuery &= "  TBLCI_LIST C3 ON C3.CI_ID = B.O_INDIRECT_ID LEFT JOIN "
                    strQuery &= "  TBLCI_LIST C4 ON B.R_INDIRECT_ID = C4.CI_ID   LEFT JOIN "
                    strQuery &= "  TBLCI_LIST C5 ON C5.CI_ID = B.FEE_CI_ID "
                    strQuery &= " LEFT JOIN TBLCI_LIST C6 On A.O_INDIRECT_ORG = C6.CI_ID "
                    strQuery &= " LEFT JOIN TBLCI_LIST C7 On A.O_CI_ID_ORG = C7.CI_ID "
                    strQuery &= " LEFT JOIN TBLCI_LIST C8 On B.R_CI_ID = C8.CI_ID "
                    strQuery &= " LEFT JOIN TBLCI_LIST C9 On A.R_INDIRECT_ORG = C9.CI_ID "
                    strQuery &= " WHERE A.TRX_DATE = '" & Replace(strTRX_DATE, "'", "''") & "' AND A.O_CI_ID = '" & Replace(strO_CI_ID, "'", "''") & "' AND A.SERIAL_NO = '" & Replace(strSERIAL_NO, "'", "''") & "'"
                ' Letter replies chain through two INNER JOINs. The reply A's LET_* keys find the
                ' letter A1, and A1's _ORG keys find the original B. Both the letter and the
                ' original must exist.
                Case "106002", "206002"
                    strQuery = "SELECT  A.*,C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, "
                    strQuery &= " B.O_INDIRECT_ID, C3.CI_CODE AS O_Indirect_Code, B.R_INDIRECT_ID, C4.CI_CODE AS R_Indirect_Code, "
                    strQuery &= " B.R_CI_ID AS R_CI_ID_ORG,B.BALANCE_TIME, B.FEE_CI_ID, C5.CI_CODE AS FEE_CI_CODE "
                    strQuery &= ",C6.CI_CODE AS O_INDIRECT_CODE_ORG,C9.CI_CODE AS R_INDIRECT_CODE_ORG "
                    strQuery &= ",C7.CI_CODE AS O_CI_CODE_ORG,C8.CI_CODE AS R_CI_CODE_ORG "
                    ' The original's identifying keys come from the letter row A1, not from the
                    ' reply, so they describe the first transaction in the chain.
                    strQuery &= ",A1.O_CI_ID_ORG,A1.SERIAL_NO_ORG,A1.TRX_DATE_ORG,A1.TRX_TYPE_ORG "
                    strQuery &= ",A1.O_INDIRECT_ORG,A1.R_INDIRECT_ORG"
                    strQuery &= " FROM TBLLETTER_MSGX A INNER JOIN "
                    strQuery &= "  TBLLETTER_MSG A1 ON A.LET_O_CI_ID=A1.O_CI_ID "
                    strQuery &= "  And A.LET_SERIAL_NO= A1.SERIAL_NO "
                    strQuery &= "  And A.LET_TRX_TYPE = A1.TRX_TYPE "
                    strQuery &= "  And A.LET_TRX_DATE =A1.TRX_DATE INNER JOIN "
                    strQuery &= "  TBLTRANSACTIONMSG_ORG B ON A1.TRX_TYPE_ORG = B.TRX_TYPE AND A1.O_CI_ID_ORG = B.O_CI_ID AND "
                    strQuery &= "  A1.TRX_DATE_ORG =B.TRX_DATE AND A1.SERIAL_NO_ORG = B.SERIAL_NO LEFT JOIN "
                    strQuery &= "  TBLCI_LIST C1 ON A.O_CI_ID = C1.CI_ID LEFT JOIN "
                    strQuery &= "  TBLCI_LIST C2 ON A.R_CI_ID = C2.CI_ID LEFT JOIN "
                    strQuery &= "  TBLCI_LIST C3 ON B.O_INDIRECT_ID = C3.CI_ID LEFT JOIN "
                    strQuery &= "  TBLCI_LIST C4 ON B.R_INDIRECT_ID = C4.CI_ID LEFT JOIN "
                    strQuery &= "  TBLCI_LIST C5 ON B.FEE_CI_ID = C5.CI_ID LEFT JOIN "
                    strQuery &= "  TBLCI_LIST C6 On A1.O_INDIRECT_ORG=C6.CI_ID LEFT JOIN "
                    strQuery &= "  TBLCI_LIST C7 On A1.O_CI_ID_ORG=C7.CI_ID LEFT JOIN "
                    strQuery &= "  TBLCI_LIST C8 On B.R_CI_ID=C8.CI_ID LEFT JOIN "
                    strQuery &= "  TBLCI_LIST C9 On A1.R_INDIRECT_ORG=C9.CI_ID "
                    strQuery &= " WHERE A.TRX_DATE = '" & Replace(strTRX_DATE, "'", "''") & "' AND A.O_CI_ID = '" & Replace(strO_CI_ID, "'", "''") & "' AND A.SERIAL_NO = '" & Replace(strSERIAL_NO, "'", "''") & "'"
                ' Pre-authorised debit follow-ups. The original is matched on originator, date and
                ' serial only; unlike the letter branches, TRX_TYPE is not part of the join.
                Case "205003", "205004", "105003", "105004"
                    strQuery = "SELECT  A.*, "
                    strQuery &= " C1.CI_CODE AS O_CI_CODE, C2.CI_CODE AS R_CI_CODE, B.O_INDIRECT_ID, "
                    strQuery &= " C3.CI_CODE AS O_INDIRECT_CODE, B.R_INDIRECT_ID, C4.CI_CODE AS R_INDIRECT_CODE, B.BALANCE_TIME, "
                    ' C3 and C4 each feed two output columns, so the plain and _ORG indirect codes
                    ' are always equal in this branch.
                    strQuery &= " C3.CI_CODE AS O_INDIRECT_CODE_ORG,C4.CI_CODE AS R_INDIRECT_CODE_ORG,"
                    strQuery &= " B.O_INDIRECT_ID AS O_INDIRECT_ORG,B.R_INDIRECT_ID AS R_INDIRECT_ORG, "
                    strQuery &= " B.R_CI_ID AS R_CI_ID_ORG,B.BALANCE_TIME AS BALANCE_TIME_ORG, "
                    strQuery &= " B.FEE_CI_ID, C5.CI_CODE AS FEE_CI_CODE, "
                    strQuery &= " B.TRX_TYPE AS TRX_TYPE_ORG,B.SD_TIME AS SD_TIME_ORG,"
                    strQuery &= " B.SD_CODE AS SD_CODE_ORG,B.SD_NAME AS SD_NAME_ORG,B.SD_ADDR AS SD_ADDR_ORG,"
                    strQuery &= " B.SD_IDENTIFY AS SD_IDENTIFY_ORG,B.SD_ACCNT AS SD_ACCNT_ORG,"
                    strQuery &= " B.RV_CODE AS RV_CODE_ORG,B.RV_NAME AS RV_NAME_ORG,B.RV_ADDR AS RV_ADDR_ORG,"
                    strQuery &= " B.RV_IDENTIFY AS RV_IDENTIFY_ORG,B.RV_ACCNT AS RV_ACCNT_ORG,"
                    strQuery &= " B.AMOUNT AS AMOUNT_ORG,B.CURRENCY AS CURRENCY_CODE_ORG,"
                    strQuery &= " C1.CI_CODE AS R_CI_CODE_ORG,C2.CI_CODE AS O_CI_CODE_ORG "
                    strQuery &= "  FROM TBLPRE_AUTH_DEBITX A INNER JOIN "
                    strQuery &= "  TBLTRANSACTIONMSG_ORG B ON A.O_CI_ID_ORG = B.O_CI_ID AND A.TRX_DATE_ORG = B.TRX_DATE AND "
                    strQuery &= "  A.SERIAL_NO_ORG = B.SERIAL_NO"
                    strQuery &= " LEFT JOIN TBLCI_LIST C1 ON A.O_CI_ID = C1.CI_ID "
                    strQuery &= " LEFT JOIN TBLCI_LIST C2 ON A.R_CI_ID = C2.CI_ID  "
                    strQuery &= " LEFT JOIN TBLCI_LIST C3 ON B.O_INDIRECT_ID = C3.CI_ID "
                    strQuery &= " LEFT JOIN TBLCI_LIST C4 ON B.R_INDIRECT_ID = C4.CI_ID "
                    strQuery &= " LEFT JOIN TBLCI_LIST C5 ON B.FEE_CI_ID = C5.CI_ID "
                    strQuery &= " WHERE A.TRX_DATE = '" & Replace(strTRX_DATE, "'", "''") & "' AND A.O_CI_ID = '" & Replace(strO_CI_ID, "'", "''") & "' AND A.SERIAL_NO = '" & Replace(strSERIAL_NO, "'", "''") & "'"


                ' Overall-limit inquiry: a single-table lookup by date, originator and serial.
                Case "104002"
                    strQuery = "SELECT   A.*, C.CI_CODE AS O_CI_CODE "
                    strQuery &= " FROM   TBLINQ_OVERALL_LIMIT A LEFT OUTER JOIN "
                    strQuery &= "        TBLCI_LIST C ON A.O_CI_ID = C.CI_ID "
                    strQuery &= " WHERE A.TRX_DATE = '" & Replace(strTRX_DATE, "'", "''") & "' AND A.O_CI_ID = '" & Replace(strO_CI_ID, "'", "''") & "' AND A.SERIAL_NO = '" & Replace(strSERIAL_NO, "'", "''") & "'"
                ' Overall-limit warning: filtered by date and serial only. Like the balance
                ' warning, it gets constant O_CI_ID = 0 and O_CI_CODE = ''.
                Case "104003"
                    strQuery = "SELECT   A.*, C.CI_CODE AS R_CI_CODE, "
                    strQuery &= "0 AS O_CI_ID,'' AS O_CI_CODE "
                    strQuery &= " FROM   TBLWARNING_OVERALL_LIMIT A LEFT OUTER JOIN "
                    strQuery &= "        TBLCI_LIST C ON A.R_CI_ID = C.CI_ID "
                    strQuery &= " WHERE A.TRX_DATE = '" & Replace(strTRX_DATE, "'", "''") & "' AND A.SERIAL_NO = '" & Replace(strSERIAL_NO, "'", "''") & "'"
                ' Balance inquiry: a single-table lookup with the originator's code.
                Case "204001"
                    strQuery = "SELECT   A.*,C.CI_CODE AS O_CI_CODE "
                    strQuery &= " FROM   TBLINQ_BALANCE A LEFT OUTER JOIN "
                    strQuery &= "        TBLCI_LIST C ON A.O_CI_ID = C.CI_ID "
                    strQuery &= " WHERE A.TRX_DATE = '" & Replace(strTRX_DATE, "'", "''") & "' AND A.O_CI_ID = '" & Replace(strO_CI_ID, "'", "''") & "' AND A.SERIAL_NO = '" & Replace(strSERIAL_NO, "'", "''") & "'"
                ' Recovery rows: a single-table lookup with the originator's code.
                Case "909090"
                    strQuery = "SELECT   A.*,C.CI_CODE AS O_CI_CODE "
                    strQuery &= " FROM   TBLRECOVERY A LEFT OUTER JOIN "
                    strQuery &= "        TBLCI_LIST C ON A.O_CI_ID = C.CI_ID "
                    strQuery &= " WHERE A.TRX_DATE = '" & Replace(strTRX_DATE, "'", "''") & "' AND A.O_CI_ID = '" & Replace(strO_CI_ID, "'", "''") & "' AND A.SERIAL_NO = '" & Replace(strSERIAL_NO, "'", "''") & "'"

                ' Unrecognised codes build no query. strQuery stays empty and the function returns
                ' the empty table created at the start.
                Case Else

            End Select

            ' Guards against sending an empty statement when the Case Else path was taken.
            If strQuery <> "" Then
                ' Runs the assembled statement through the caller's DAL and takes its table, named
                ' "tbl", as the result.
                dtb = objDAL.ExecQuery(strQuery, "tbl")
            End If
        Catch ex As Exception
            ' The full exception text is logged under this function's name and not rethrown.
            ' Callers therefore see a failure exactly as they see a missing record: an empty
            ' table.
            subWriteLog("objCom.fcnGetDataTrx", ex.ToString)
        End Try
        ' Returns whichever table is current: the DAL result after a successful run, otherwise the
        ' empty one created at the start.
        Return dtb
    End Function
#End Region

End Class
