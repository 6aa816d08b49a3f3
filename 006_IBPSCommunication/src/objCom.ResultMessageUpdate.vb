Imports Common.CommonUsing
Imports DBTools

Partial Public Class objCom


#Region "Cac Cap Nhat va Truyvan CSDL"

    ''' <summary>
    ''' For each row of dtMsgRet, reads fixed-position fields from the DATA text and writes the
    ''' response code into TBLMESSAGE_QUEUE. It then updates the table that fcnGetTable_Name4 maps
    ''' the transaction type to, and for some types also the linked original row in
    ''' TBLTRANSACTIONMSG_ORG. Finally it recomputes the MAC of the affected row. Each row runs in
    ''' its own transaction "T1", committed only when no recorded step returned False. Exceptions
    ''' are caught and logged here instead of reaching the caller.
    ''' </summary>
    Public Shared Sub subUpdateResultMsg(ByVal dtMsgRet As DataTable, ByVal objDAL As DAL)
        Try
            ' An empty table does nothing except the GC.Collect in Finally. A Nothing table raises
            ' a NullReferenceException, which the outer handler only logs.
            If dtMsgRet.Rows.Count > 0 Then
                Dim rowCur As DataRow
                Dim StrSQL As String = ""
                Dim lngRet As Boolean
                Dim sngData As String = ""
                Dim strOCIOrig As String = ""
                Dim strSerialOrig As String = ""
                Dim strTrxType As String = ""
                Dim strTrxDate As String = ""
                Dim strTrxTime As String = ""
                Dim strRspCode As String = ""
                Dim strTableName As String = ""
                Dim strMsgKey As String
                Dim arrRet As ArrayList

                ' Rows are independent. An exception inside the inner Try rolls back only the
                ' current row, and the loop goes on. An exception outside it, such as while
                ' parsing the type prefix, ends the loop through the outer handler and leaves the
                ' remaining rows unprocessed.
                For Each rowCur In dtMsgRet.Rows
                    ' Each log_beginblock is paired with a log_endblock whose text names the step
                    ' just done. Both run only when bWRITE_LOG_TEST is set, so they never change
                    ' what is written.
                    If bWRITE_LOG_TEST Then log_beginblock()
                    ' DATA is a fixed-layout message: every field is taken by position and length
                    ' from the C_INT_POS_* constants.
                    sngData = rowCur("DATA").ToString
                    ' Mid is 1-based and returns fewer characters, or an empty string, when DATA
                    ' is too short, so a truncated message gives short keys rather than an
                    ' exception. Single quotes are doubled because these values are pasted into
                    ' SQL string literals below.
                    strOCIOrig = Mid(sngData, C_INT_POS_O_CI_ID, 8).Replace("'", "''")
                    strTrxType = Mid(sngData, C_INT_POS_TRX_TYPE, 6).Replace("'", "''")
                    strSerialOrig = Mid(sngData, C_INT_POS_SERIAL_NO, 8).Replace("'", "''")
                    strTrxDate = Mid(sngData, C_INT_POS_TRX_DATE, 8).Replace("'", "''")
                    ' The response code is four characters. Later branches look at its first
                    ' character or at its characters from the second onward.
                    strRspCode = Mid(sngData, C_INT_POS_RESPONSE_CODE, 4).Replace("'", "''")

                    'Cap nhat gtri 0134) posting time neu khong la TH response tu 110002
                    If Not strTrxType.Substring(0, 2) = "10" Then
                        strTrxTime = Mid(sngData, C_INT_POS_POSTING_TIME_HV, 14).Replace("'", "''")
                    Else
                        strTrxTime = ""
                    End If
                    If bWRITE_LOG_TEST Then log_endblock("subUpdateResultMsg: Lấy các giá trị kết quả của message trả về từ RPC")

                    If bWRITE_LOG_TEST Then log_beginblock()
                    ' Trimmed and uppercased so the Select Case below can compare against the
                    ' uppercase table names exactly. A name matching no Case still gets the queue
                    ' update and the shared MAC step.
                    strTableName = fcnGetTable_Name4(strTrxType).Trim.ToUpper
                    If bWRITE_LOG_TEST Then log_endblock("subUpdateResultMsg.fcnGetTable_Name4: Lấy tên table tương tứng với GD từ TRX_TYPE")

                    ' With no table name, no transaction is started and the row is only logged as
                    ' skipped.
                    If strTableName.Length > 0 Then
                        Try
                            If bWRITE_LOG_TEST Then log_beginblock()
                            ' arrRet collects the Boolean result of every write that should decide
                            ' commit or rollback. A single False anywhere rolls back the whole
                            ' row.
                            arrRet = New ArrayList
                            ' The transaction is opened per row and ended in the block after the
                            ' Select, or by the Catch, so every update for one response succeeds
                            ' or fails together.
                            objDAL.StartTransaction("T1")
                            ' The queue row is found by the date, serial and type of the returned
                            ' message itself, not of any original transaction.
                            StrSQL = "UPDATE TBLMESSAGE_QUEUE SET  RESPONSE_CODE = '" & strRspCode & "' WHERE TRX_DATE = '" & strTrxDate & "' AND SERIAL_NO = '" & strSerialOrig & "' AND TRX_TYPE = '" & strTrxType & "'"
                            lngRet = objDAL.ExecNonQuery(StrSQL, False)
                            If bWRITE_LOG_TEST Then log_endblock("subUpdateResultMsg: update queue sau khi gửi")
                            ' Type 501001 stops after the queue update. Its result is never added
                            ' to arrRet, so arrRet stays empty and the row is committed whatever
                            ' the update returned.
                            If Not strTrxType = "501001" Then
                                arrRet.Add(lngRet)

                                Select Case strTableName
                                    Case "TBLTRANSACTIONMSG_ORG"
                                        If bWRITE_LOG_TEST Then log_beginblock()
                                        ' Nothing is written here for TBLTRANSACTIONMSG_ORG. Its
                                        ' response code, balance time, gateway flag and MAC are
                                        ' written together by the shared MAC step after the
                                        ' Select.
                                        If bWRITE_LOG_TEST Then log_endblock("subUpdateResultMsg: update GD sau khi gửi")
                                    Case "TBLCANCEL_TRX"
                                        ' Type 201006 is handled on its own. Every other type in
                                        ' TBLCANCEL_TRX is routed by the first character of the
                                        ' response code.
                                        If strTrxType = "201006" Then
                                            ' Mid without a length takes everything from the
                                            ' second character. "0000" and "8000" both give "000"
                                            ' and take the Else branch, while "2001" gives "001"
                                            ' and takes this one.
                                            If Not Mid(strRspCode, 2) = "000" Then 'Not Found Trx
                                                StrSQL = "UPDATE TBLCANCEL_TRX SET RESPONSE_CODE = '" & strRspCode & "'  WHERE SERIAL_NO = '" & strSerialOrig & "' AND  TRX_DATE = '" & strTrxDate & "'"
                                                lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                                arrRet.Add(lngRet)
                                            Else 'rspcode = '0000'
                                                ' The same update as in the other branch. Only this
                                                ' branch goes on to change the original transaction.
                                                StrSQL = "UPDATE TBLCANCEL_TRX SET RESPONSE_CODE =  '" & strRspCode & "' WHERE SERIAL_NO = '" & strSerialOrig & "' AND  TRX_DATE = '" & strTrxDate & "'"
                                                lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                                arrRet.Add(lngRet)

                                                ' The original is found through the cancel row's
                                                ' SERIAL_NO_ORG on the same TRX_DATE, and it must
                                                ' also belong to the same O_CI_ID as the response.
                                                StrSQL = "SELECT T.RESPONSE_CODE as RESPONSE_CODE_ORG, T.TRX_STATUS AS TRX_STATUS_10, T.SERIAL_NO AS SERIAL_NO_ORG  FROM TBLTRANSACTIONMSG_ORG T "
                                                StrSQL = StrSQL & " INNER JOIN TBLCANCEL_TRX C ON C.TRX_DATE=T.TRX_DATE AND C.SERIAL_NO_ORG=T.SERIAL_NO " & _
                                                                  "WHERE C.TRX_DATE='" & strTrxDate & "' AND C.SERIAL_NO='" & strSerialOrig & "' AND T.O_CI_ID='" & strOCIOrig & "'"
                                                Dim dtTmp As DataTable = objDAL.ExecQuery(StrSQL, "tbl")
                                                If dtTmp.Rows.Count > 0 Then
                                                    'Tim GD goc
                                                    Dim strRspCOrig As String = dtTmp.Rows(0)("RESPONSE_CODE_ORG").ToString.Trim
                                                    Dim strSerialNoOrg As String = dtTmp.Rows(0)("SERIAL_NO_ORG").ToString.Trim
                                                    Dim strTranOrgStt As String = dtTmp.Rows(0)("TRX_STATUS_10").ToString.Trim
                                                    ' Replaces the tenth character of TRX_STATUS with
                                                    ' "1" and keeps the rest. For example,
                                                    ' "ABCDEFGHIJKL" becomes "ABCDEFGHI1KL". A status
                                                    ' shorter than ten characters has "1" appended
                                                    ' instead, e.g. "ABC" becomes "ABC1".
                                                    strTranOrgStt = Mid(strTranOrgStt, 1, 9) & "1" & Mid(strTranOrgStt, 11)
                                                    ' In this branch the original always gets the fixed
                                                    ' code "8103", not the code that came back in the
                                                    ' message.
                                                    StrSQL = "UPDATE TBLTRANSACTIONMSG_ORG SET RESPONSE_CODE = '8103', TRX_STATUS='" & strTranOrgStt & "' WHERE TRX_DATE = '" & strTrxDate & "' AND SERIAL_NO = '" & strSerialNoOrg & "' AND O_CI_ID='" & strOCIOrig & "'"
                                                    lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                                    arrRet.Add(lngRet)

                                                    ' The original is read again in full after the
                                                    ' update, because the MAC inputs (MSG_KEY, MAC,
                                                    ' TRX_STATUS, PROCESS, APPR_IN_*) are not in the
                                                    ' join query above.
                                                    Dim strSQLMsg As String = "SELECT * FROM TBLTRANSACTIONMSG_ORG WHERE TRX_DATE='" & strTrxDate & "' AND SERIAL_NO='" & strSerialNoOrg & "' AND O_CI_ID='" & strOCIOrig & "'"
                                                    Dim dtMsg As DataTable = objDAL.ExecQuery(strSQLMsg, "tbl")
                                                    If dtMsg.Rows.Count > 0 Then
                                                        strMsgKey = dtMsg.Rows(0)("MSG_KEY").ToString
                                                        Dim strCurMac As String = ""
                                                        Dim strNewMac As String = ""
                                                        Dim strTrx_Status As String = ""
                                                        Dim strProcess As String = ""
                                                        Dim strQueue_reason As String = ""
                                                        Dim strApprIn As String = ""
                                                        Dim strMessage As Object

                                                        ' The message text for the MAC is rebuilt from the
                                                        ' original's MSG_KEY through fcnMakeMessage, so it
                                                        ' covers the stored message and not the returned
                                                        ' DATA.
                                                        strMessage = fcnMakeMessage(strMsgKey, objDAL)

                                                        ' The MAC is recomputed only when the selected table
                                                        ' has a MAC column. Otherwise the original keeps its
                                                        ' current MAC value.
                                                        If dtMsg.Columns.Contains("MAC") Then
                                                            strCurMac = dtMsg.Rows(0)("MAC").ToString
                                                            strTrx_Status = dtMsg.Rows(0)("TRX_STATUS").ToString
                                                            strProcess = dtMsg.Rows(0)("PROCESS").ToString
                                                            strApprIn = dtMsg.Rows(0)("APPR_IN_TIME").ToString()
                                                            strQueue_reason = dtMsg.Rows(0)("APPR_IN_ID").ToString()

                                                            ' The MAC input is message, then TRX_STATUS,
                                                            ' PROCESS, APPR_IN_ID and APPR_IN_TIME, in that
                                                            ' order. The other MAC computations in this method
                                                            ' use the same order. strMessage is an Object, so +
                                                            ' is resolved at run time as string concatenation.
                                                            strNewMac = fcnCreateMAC(strMessage + strTrx_Status + strProcess + strQueue_reason + strApprIn)

                                                            ' The WHERE clause includes the MAC just read. The
                                                            ' new MAC is written only if the row still carries
                                                            ' the value it was computed against.
                                                            StrSQL = "UPDATE TBLTRANSACTIONMSG_ORG SET MAC = '" & strNewMac & "' WHERE TRX_DATE = '" & strTrxDate & "' AND O_CI_ID = '" & strOCIOrig & "' AND SERIAL_NO = '" & strSerialNoOrg & "' AND MAC='" & strCurMac & "'"
                                                            lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                                            arrRet.Add(lngRet)
                                                        End If

                                                        ' The DataTables are disposed and cleared inside
                                                        ' each branch, so each lookup's memory is released
                                                        ' before the next row.
                                                        dtMsg.Dispose()
                                                        dtMsg = Nothing
                                                    End If

                                                    dtTmp.Dispose()
                                                    dtTmp = Nothing
                                                End If 'Found GD Cancel
                                            End If
                                        Else
                                            ' Codes starting with "2" are copied as they are.
                                            ' Codes starting with "8" also change the original.
                                            ' Any other first character leaves TBLCANCEL_TRX
                                            ' untouched, and only the queue update counts toward
                                            ' the commit.
                                            Select Case Mid(strRspCode, 1, 1)
                                                Case "2"
                                                    StrSQL = "UPDATE TBLCANCEL_TRX SET RESPONSE_CODE = '" & strRspCode & "' WHERE TRX_DATE = '" & strTrxDate & "' AND SERIAL_NO = '" & strSerialOrig & "'"
                                                    lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                                    arrRet.Add(lngRet)
                                                Case "8"
                                                    ' The cancel row is given the fixed code "2000",
                                                    ' while the original receives the code actually
                                                    ' returned (e.g. "8123"), with the same
                                                    ' tenth-character status change as the 201006 path.
                                                    StrSQL = "UPDATE TBLCANCEL_TRX SET RESPONSE_CODE = '2000' WHERE TRX_DATE = '" & strTrxDate & "' AND SERIAL_NO = '" & strSerialOrig & "'"
                                                    lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                                    arrRet.Add(lngRet)

                                                    StrSQL = "SELECT T.RESPONSE_CODE as RESPONSE_CODE_ORG, T.TRX_STATUS as TRX_STATUS_10, T.SERIAL_NO as SERIAL_NO_ORG  FROM TBLTRANSACTIONMSG_ORG T "
                                                    StrSQL = StrSQL & " INNER JOIN TBLCANCEL_TRX C ON C.TRX_DATE=T.TRX_DATE AND C.SERIAL_NO_ORG=T.SERIAL_NO " & _
                                                                      "WHERE C.TRX_DATE='" & strTrxDate & "' AND C.SERIAL_NO='" & strSerialOrig & "' AND T.O_CI_ID='" & strOCIOrig & "'"
                                                    Dim dtTmp As DataTable = objDAL.ExecQuery(StrSQL, "tbl")
                                                    If dtTmp.Rows.Count > 0 Then
                                                        'Tim GD goc
                                                        Dim strRspCOrig As String = dtTmp.Rows(0)("RESPONSE_CODE_ORG").ToString.Trim
                                                        Dim strSerialNoOrg As String = dtTmp.Rows(0)("SERIAL_NO_ORG").ToString.Trim
                                                        Dim strTranOrgStt As String = dtTmp.Rows(0)("TRX_STATUS_10").ToString.Trim
                                                        strTranOrgStt = Mid(strTranOrgStt, 1, 9) & "1" & Mid(strTranOrgStt, 11)
                                                        ' Unlike the 201006 path, the original takes
                                                        ' strRspCode here rather than a fixed code.
                                                        StrSQL = "UPDATE TBLTRANSACTIONMSG_ORG SET RESPONSE_CODE = '" & strRspCode & "', TRX_STATUS='" & strTranOrgStt & "' WHERE TRX_DATE = '" & strTrxDate & "' AND SERIAL_NO = '" & strSerialNoOrg & "' AND O_CI_ID='" & strOCIOrig & "'"
                                                        lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                                        arrRet.Add(lngRet)

                                                        Dim strSQLMsg As String = "SELECT * FROM TBLTRANSACTIONMSG_ORG WHERE TRX_DATE='" & strTrxDate & "' AND SERIAL_NO='" & strSerialNoOrg & "' AND O_CI_ID='" & strOCIOrig & "'"
                                                        Dim dtMsg As DataTable = objDAL.ExecQuery(strSQLMsg, "tbl")
                                                        If dtMsg.Rows.Count > 0 Then
                                                            strMsgKey = dtMsg.Rows(0)("MSG_KEY").ToString
                                                            Dim strCurMac As String = ""
                                                            Dim strNewMac As String = ""
                                                            Dim strTrx_Status As String = ""
                                                            Dim strProcess As String = ""
                                                            Dim strQueue_reason As String = ""
                                                            Dim strApprIn As String = ""
                                                            Dim strMessage As Object

                                                            ' The MAC is rebuilt from the original's stored
                                                            ' message and current status fields, as in the
                                                            ' 201006 path.
                                                            strMessage = fcnMakeMessage(strMsgKey, objDAL)

                                                            If dtMsg.Columns.Contains("MAC") Then
                                                                strCurMac = dtMsg.Rows(0)("MAC").ToString
                                                                strTrx_Status = dtMsg.Rows(0)("TRX_STATUS").ToString
                                                                strProcess = dtMsg.Rows(0)("PROCESS").ToString
                                                                strApprIn = dtMsg.Rows(0)("APPR_IN_TIME").ToString()
                                                                strQueue_reason = dtMsg.Rows(0)("APPR_IN_ID").ToString()

                                                                strNewMac = fcnCreateMAC(strMessage + strTrx_Status + strProcess + strQueue_reason + strApprIn)

                                                                StrSQL = "UPDATE TBLTRANSACTIONMSG_ORG SET MAC = '" & strNewMac & "' WHERE TRX_DATE = '" & strTrxDate & "' AND O_CI_ID = '" & strOCIOrig & "' AND SERIAL_NO = '" & strSerialNoOrg & "' AND MAC='" & strCurMac & "'"
                                                                lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                                                arrRet.Add(lngRet)
                                                            End If

                                                            ' Overwrites the queue code set at the start of the
                                                            ' row. The new value is the RESPONSE_CODE read back
                                                            ' from the original row after its update, not the
                                                            ' code in the returned message.
                                                            StrSQL = "UPDATE TBLMESSAGE_QUEUE SET RESPONSE_CODE='" & dtMsg.Rows(0)("RESPONSE_CODE").ToString() & "' WHERE TRX_DATE = '" & strTrxDate & "' AND SERIAL_NO = '" & strSerialOrig & "' AND TRX_TYPE = '" & strTrxType & "'"
                                                            lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                                            arrRet.Add(lngRet)

                                                            dtMsg.Dispose()
                                                            dtMsg = Nothing
                                                        End If

                                                        dtTmp.Dispose()
                                                        dtTmp = Nothing
                                                    End If
                                            End Select

                                        End If

                                    Case "TBLFUND_RETURN"
                                        ' Plain status tables just take the response code, keyed
                                        ' by date and serial. The shared MAC step after the Select
                                        ' then refreshes their MAC by MSG_KEY.
                                        StrSQL = "UPDATE TBLFUND_RETURN SET RESPONSE_CODE = '" & strRspCode & "' WHERE TRX_DATE = '" & strTrxDate & "' AND SERIAL_NO = '" & strSerialOrig & "'"
                                        lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                        arrRet.Add(lngRet)
                                    Case "TBLLETTER_MSG"
                                        StrSQL = "UPDATE TBLLETTER_MSG SET RESPONSE_CODE = '" & strRspCode & "' WHERE TRX_DATE = '" & strTrxDate & "' AND SERIAL_NO = '" & strSerialOrig & "'"
                                        lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                        arrRet.Add(lngRet)
                                    Case "TBLREG_WARNING_BALANCE"
                                        ' This table is also keyed by O_CI_ID, unlike the
                                        ' neighbouring plain updates.
                                        StrSQL = "UPDATE TBLREG_WARNING_BALANCE SET RESPONSE_CODE = '" & strRspCode & "' WHERE TRX_DATE = '" & strTrxDate & "' AND O_CI_ID = '" & strOCIOrig & "' AND SERIAL_NO = '" & strSerialOrig & "'"
                                        lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                        arrRet.Add(lngRet)
                                    Case "TBLINQ_OVERALL_LIMIT"
                                        Dim strTmpOverallLimitStr As String
                                        Dim strTmpCurrentLimitStr As String
                                        Dim decTmpOverallLimit As Decimal = 0
                                        Dim decTmpCurrentLimit As Decimal = 0
                                        ' Both limits are 22-character fields whose last two
                                        ' characters are dropped before conversion. For example,
                                        ' "0000000000000001234500" becomes 12345.
                                        strTmpOverallLimitStr = Mid(sngData, C_INT_POS_OVERALL_LIMIT, 22)
                                        strTmpCurrentLimitStr = Mid(sngData, C_INT_POS_CURRENT_LIMIT, 22)
                                        'lay Overall limit
                                        If strTmpOverallLimitStr.Length > 0 Then
                                            decTmpOverallLimit = Convert.ToDecimal(strTmpOverallLimitStr.Substring(0, strTmpOverallLimitStr.Length - 2))
                                        End If

                                        'lay Current limit
                                        If strTmpCurrentLimitStr.Length > 0 Then
                                            decTmpCurrentLimit = Convert.ToDecimal(strTmpCurrentLimitStr.Substring(0, strTmpCurrentLimitStr.Length - 2))
                                        End If

                                        ' The decimals are written as quoted strings produced by
                                        ' ToString under the current culture. The database
                                        ' therefore has to accept that text form for these
                                        ' columns.
                                        StrSQL = "UPDATE TBLINQ_OVERALL_LIMIT SET RESPONSE_CODE = '" & strRspCode & "', OVERALL_LIMIT = '" & decTmpOverallLimit.ToString() & "', CURRENT_LIMIT = '" & decTmpCurrentLimit.ToString() & "'  WHERE TRX_DATE = '" & strTrxDate & "' AND O_CI_ID = '" & strOCIOrig & "' AND SERIAL_NO = '" & strSerialOrig & "'"
                                        lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                        arrRet.Add(lngRet)
                                    Case "TBLWARNING_OVERALL_LIMIT"
                                        StrSQL = "UPDATE TBLWARNING_OVERALL_LIMIT SET RESPONSE_CODE = '" & strRspCode & "' WHERE TRX_DATE = '" & strTrxDate & "' AND SERIAL_NO = '" & strSerialOrig & "'"
                                        lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                        arrRet.Add(lngRet)
                                    Case "TBLINQ_TRX"

                                        Dim strOrignalResCode As String = ""
                                        Dim strOrignalResCodeLV As String = ""
                                        Dim strEnqueueReason As String = ""

                                        Dim strProcessTimeLv As String = ""

                                        Dim strSQLTrxHV_ORG As String = "SELECT * FROM TBLTRANSACTIONMSG_ORG WHERE TRX_DATE = '" & strTrxDate & "' AND O_CI_ID = '" & strOCIOrig & "' AND SERIAL_NO = '" & strSerialOrig & "'"

                                        ' The service code derived from the type decides which
                                        ' field positions are read: the *_HV layout for high-value
                                        ' services or the *_LV layout otherwise.
                                        Dim strServCode As String = fcnGetServ_Code2(strTrxType)
                                        Dim bIsHighService As Boolean = fcnIsHighService2(strServCode)

                                        Dim strResultReturn As String = ""

                                        Dim strSerialNoOrg As String = ""
                                        Dim strTrxDateOrg As String = ""

                                        If bIsHighService Then
                                            ' The high-value layout carries the original result
                                            ' code, an enqueue reason and a 14-character process
                                            ' time. The low-value branch reads only the result
                                            ' code.
                                            strOrignalResCode = Mid(sngData, C_INT_POS_ORG_RES_CODE_HV, 4).Replace("'", "''")
                                            strEnqueueReason = Mid(sngData, C_INT_POS_ENQUEUE_REASON_HV, 1).Replace("'", "''")
                                            strProcessTimeLv = Mid(sngData, C_INT_POS_PROCESS_TIME_HV, 14).Replace("'", "''")

                                            StrSQL = "UPDATE TBLINQ_TRX SET RESPONSE_CODE = '" & strRspCode & "', RESULT_PROCESS = '" & strOrignalResCode & "', QUEUE_REASON = '" & strEnqueueReason & "'  WHERE  TRX_DATE = '" & strTrxDate & "' AND SERIAL_NO = '" & strSerialOrig & "'"

                                            ' This update's result is not added to arrRet. If it
                                            ' returns False, the follow-up steps are skipped, but
                                            ' the row can still commit.
                                            If objDAL.ExecNonQuery(StrSQL, False) Then

                                                ' Characters two to four are compared. A code such
                                                ' as "8412" skips the lookup of the original, so no
                                                ' original row is changed by this branch.
                                                If Not Mid(strRspCode, 2, 3) = "412" Then

                                                    ' The original transaction is found through
                                                    ' TBLINQ_TRX.SERIAL_NO_ORG on the same date. Its
                                                    ' date and serial are kept for the MAC and queue
                                                    ' steps after the If.
                                                    strSQLTrxHV_ORG = "SELECT T.SERIAL_NO as SERIAL_NO_ORG, T.TRX_DATE as TRX_DATE_ORG FROM tblTRANSACTIONMSG_ORG T INNER JOIN TBLINQ_TRX I ON T.SERIAL_NO=I.SERIAL_NO_ORG AND T.TRX_DATE=I.TRX_DATE WHERE I.TRX_DATE='" & strTrxDate & "' AND I.SERIAL_NO='" & strSerialOrig & "'"

                                                    Dim dtOrigTrx As DataTable = objDAL.ExecQuery(strSQLTrxHV_ORG, "tbl")

                                                    If dtOrigTrx.Rows.Count > 0 Then

                                                        strSerialNoOrg = dtOrigTrx.Rows(0)("SERIAL_NO_ORG").ToString
                                                        strTrxDateOrg = dtOrigTrx.Rows(0)("TRX_DATE_ORG").ToString

                                                        ' The high-value original takes the result code and
                                                        ' also the process time as BALANCE_TIME.
                                                        strSQLTrxHV_ORG = "UPDATE TBLTRANSACTIONMSG_ORG SET RESPONSE_CODE ='" & strOrignalResCode & "', BALANCE_TIME = '" & strProcessTimeLv & "' WHERE TRX_DATE = '" & strTrxDateOrg & "' AND SERIAL_NO = '" & strSerialNoOrg & "' AND O_CI_ID= '" & strOCIOrig & "'"

                                                        lngRet = objDAL.ExecNonQuery(strSQLTrxHV_ORG, False)
                                                        arrRet.Add(lngRet)

                                                        dtOrigTrx.Dispose()
                                                        dtOrigTrx = Nothing

                                                    End If

                                                End If

                                            End If

                                            ' strResultReturn carries the original result code to
                                            ' the queue update of the original transaction after
                                            ' the If.
                                            strResultReturn = strOrignalResCode
                                        Else
                                            strOrignalResCodeLV = Mid(sngData, C_INT_POS_ORG_RES_CODE_LV, 4).Replace("'", "''")

                                            StrSQL = "UPDATE TBLINQ_TRX SET RESPONSE_CODE = '" & strRspCode & "', RESULT_PROCESS = '" & strOrignalResCodeLV & "' WHERE TRX_DATE = '" & strTrxDate & "' AND SERIAL_NO = '" & strSerialOrig & "'"

                                            If objDAL.ExecNonQuery(StrSQL, False) Then

                                                If Not Mid(strRspCode, 2, 3) = "412" Then

                                                    strSQLTrxHV_ORG = "SELECT T.SERIAL_NO as SERIAL_NO_ORG, T.TRX_DATE as TRX_DATE_ORG FROM tblTRANSACTIONMSG_ORG T INNER JOIN TBLINQ_TRX I ON T.SERIAL_NO=I.SERIAL_NO_ORG AND T.TRX_DATE=I.TRX_DATE WHERE I.TRX_DATE='" & strTrxDate & "' AND I.SERIAL_NO='" & strSerialOrig & "'"

                                                    Dim dtOrigTrx As DataTable = objDAL.ExecQuery(strSQLTrxHV_ORG, "tbl")

                                                    If dtOrigTrx.Rows.Count > 0 Then

                                                        strSerialNoOrg = dtOrigTrx.Rows(0)("SERIAL_NO_ORG").ToString
                                                        strTrxDateOrg = dtOrigTrx.Rows(0)("TRX_DATE_ORG").ToString

                                                        ' The low-value original gets only the result code,
                                                        ' with no BALANCE_TIME.
                                                        strSQLTrxHV_ORG = "UPDATE TBLTRANSACTIONMSG_ORG SET RESPONSE_CODE ='" & strOrignalResCodeLV & "' WHERE TRX_DATE = '" & strTrxDateOrg & "' AND SERIAL_NO = '" & strSerialNoOrg & "'  AND O_CI_ID= '" & strOCIOrig & "'"
                                                        lngRet = objDAL.ExecNonQuery(strSQLTrxHV_ORG, False)
                                                        arrRet.Add(lngRet)

                                                        dtOrigTrx.Dispose()
                                                        dtOrigTrx = Nothing

                                                    End If

                                                End If

                                            End If

                                            strResultReturn = strOrignalResCodeLV

                                        End If

                                        Dim strMsgKeyOrg As String

                                        ' When no original was found above, strTrxDateOrg and
                                        ' strSerialNoOrg still hold their initial values. The
                                        ' lookup then uses those values.
                                        strSQLTrxHV_ORG = "SELECT * FROM TBLTRANSACTIONMSG_ORG WHERE TRX_DATE = '" & strTrxDateOrg & "' AND O_CI_ID = '" & strOCIOrig & "' AND SERIAL_NO = '" & strSerialNoOrg & "'"

                                        Dim dtTrxHV As DataTable = objDAL.ExecQuery(strSQLTrxHV_ORG, "tbl")

                                        If dtTrxHV.Rows.Count > 0 Then

                                            Dim strMAC_ORG As String = ""
                                            Dim strNewMAC_ORG As String = ""
                                            Dim strTrx_Status_ORG As String
                                            Dim strProcess_ORG As String
                                            Dim strQueue_reason_ORG As String = ""
                                            Dim strApprIn_ORG As String = ""
                                            Dim strMsg_ORG As String

                                            Dim strTrxTypeOrig As String = ""

                                            ' MAC, status, process and approval fields are read
                                            ' only when MAC exists. strTrxTypeOrig is also filled
                                            ' only here, so without a MAC column the queue update
                                            ' below uses an empty type.
                                            If dtTrxHV.Columns.Contains("MAC") Then

                                                strMsgKeyOrg = dtTrxHV.Rows(0)("MSG_KEY").ToString

                                                strMAC_ORG = dtTrxHV.Rows(0)("MAC").ToString
                                                strTrx_Status_ORG = dtTrxHV.Rows(0)("TRX_STATUS").ToString
                                                strProcess_ORG = dtTrxHV.Rows(0)("PROCESS").ToString
                                                strApprIn_ORG = dtTrxHV.Rows(0)("APPR_IN_TIME").ToString()
                                                strQueue_reason_ORG = dtTrxHV.Rows(0)("APPR_IN_ID").ToString()
                                                'lay trx_type de update trong queue
                                                strTrxTypeOrig = dtTrxHV.Rows(0)("TRX_TYPE").ToString()

                                                strMsg_ORG = fcnMakeMessage(strMsgKeyOrg, objDAL)

                                                ' The same field order as the other MAC
                                                ' computations, joined with & on strings here rather
                                                ' than + on an Object.
                                                strNewMAC_ORG = fcnCreateMAC(strMsg_ORG & strTrx_Status_ORG & strProcess_ORG & strQueue_reason_ORG & strApprIn_ORG)

                                                StrSQL = "UPDATE TBLTRANSACTIONMSG_ORG SET MAC = '" & strNewMAC_ORG & "'  WHERE TRX_DATE = '" & strTrxDateOrg & "' AND O_CI_ID = '" & strOCIOrig & "' AND SERIAL_NO = '" & strSerialNoOrg & "' AND MAC='" & strMAC_ORG & "'"

                                                lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                                arrRet.Add(lngRet)

                                            End If

                                            ' Unlike the ToString reads, CType fails on a DBNull
                                            ' MSG_KEY. The resulting exception rolls back the row.
                                            Dim strMsgKey6 As String = CType(dtTrxHV.Rows(0)("MSG_KEY"), String)

                                            ' This updates the queue entry of the original
                                            ' transaction, found by its own MSG_KEY, date and
                                            ' type. It is separate from the inquiry's queue row
                                            ' updated at the start.
                                            StrSQL = "UPDATE TBLMESSAGE_QUEUE SET RESPONSE_CODE='" & strResultReturn & "' WHERE MSG_KEY ='" & strMsgKey6 & "' AND TRX_DATE = '" & strTrxDateOrg & "' AND TRX_TYPE = '" & strTrxTypeOrig & "'"

                                            lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                            arrRet.Add(lngRet)

                                            dtTrxHV.Dispose()
                                            dtTrxHV = Nothing

                                        End If
                                    Case "TBLINQ_BALANCE"
                                        Dim strABSTR As String
                                        Dim strAOTR As String
                                        Dim strADRS As String
                                        Dim strACRS As String
                                        Dim strAWCS As String
                                        Dim strAWDS As String


                                        Dim decABST As Decimal
                                        Dim decAOAT As Decimal
                                        Dim decADST As Decimal
                                        Dim decACST As Decimal
                                        Dim decAWCS As Decimal
                                        Dim decAWDS As Decimal

                                        ' Six 22-character amount fields, each converted below by
                                        ' dropping the last two characters.
                                        strABSTR = Mid(sngData, C_INT_POS_BALANCE_AMT, 22)
                                        strAOTR = Mid(sngData, C_INT_POS_OVERDRAF_AMT, 22)
                                        strADRS = Mid(sngData, C_INT_POS_DR_SUM, 22)
                                        strACRS = Mid(sngData, C_INT_POS_CR_SUM, 22)
                                        strAWCS = Mid(sngData, C_INT_POS_WAIT_CR_SUM, 22)
                                        strAWDS = Mid(sngData, C_INT_POS_WAIT_DR_SUM, 22)

                                        ' There is no length check here, unlike the limit inquiry.
                                        ' A field shorter than two characters or non-numeric text
                                        ' throws, and the inner Catch rolls the row back.
                                        decABST = Convert.ToDecimal(strABSTR.Substring(0, strABSTR.Length - 2))
                                        decAOAT = Convert.ToDecimal(strAOTR.Substring(0, strAOTR.Length - 2))
                                        decADST = Convert.ToDecimal(strADRS.Substring(0, strADRS.Length - 2))
                                        decACST = Convert.ToDecimal(strACRS.Substring(0, strACRS.Length - 2))
                                        decAWCS = Convert.ToDecimal(strAWCS.Substring(0, strAWCS.Length - 2))
                                        decAWDS = Convert.ToDecimal(strAWDS.Substring(0, strAWDS.Length - 2))

                                        ' All six amounts are written as culture-formatted strings
                                        ' together with the response code, keyed by date, O_CI_ID
                                        ' and serial.
                                        StrSQL = "UPDATE TBLINQ_BALANCE SET RESPONSE_CODE = '" & strRspCode & "', BALANCE_AMT = '" & decABST.ToString() & "', OVERDRAF_AMT = '" & decAOAT.ToString() & "', DR_SUM = '" & decADST.ToString() & "', CR_SUM = '" & decACST.ToString() & "', WAIT_CR_SUM = '" & decAWCS.ToString() & "', WAIT_DR_SUM = '" & decAWDS.ToString() & "'  WHERE TRX_DATE = '" & strTrxDate & "' AND O_CI_ID = '" & strOCIOrig & "' AND SERIAL_NO = '" & strSerialOrig & "'"
                                        lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                        arrRet.Add(lngRet)

                                    Case "TBLLETTER_MSGX"
                                        ' Another plain status copy. Its MAC is handled later by
                                        ' the shared MAC step.
                                        StrSQL = "UPDATE TBLLETTER_MSGX SET RESPONSE_CODE = '" & strRspCode & "' WHERE TRX_DATE = '" & strTrxDate & "' AND SERIAL_NO = '" & strSerialOrig & "'"
                                        lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                        arrRet.Add(lngRet)
                                    Case "TBLFUND_RETURNX"
                                        StrSQL = "UPDATE TBLFUND_RETURNX SET RESPONSE_CODE = '" & strRspCode & "' WHERE TRX_DATE = '" & strTrxDate & "' AND SERIAL_NO = '" & strSerialOrig & "'"
                                        lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                        arrRet.Add(lngRet)
                                    Case "TBLPRE_AUTH_DEBITX"
                                        ' The pre-authorisation row always gets the unmodified
                                        ' response code, before the substitution below.
                                        StrSQL = "UPDATE TBLPRE_AUTH_DEBITX SET RESPONSE_CODE = '" & strRspCode & "' WHERE TRX_DATE = '" & strTrxDate & "' AND SERIAL_NO = '" & strSerialOrig & "'"
                                        lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                        arrRet.Add(lngRet)

                                        ' For these two types, a code whose characters from the
                                        ' second onward are "000" is replaced by "5516". For
                                        ' example, "0000" becomes "5516". The replacement reaches
                                        ' only the original transaction updated below.
                                        If (strTrxType = "105004" Or strTrxType = "205004") Then
                                            If Mid(strRspCode, 2) = "000" Then
                                                strRspCode = "5516"
                                            End If
                                        End If

                                        Dim strOCIOrg As String = ""
                                        Dim strMacOrg As String = ""
                                        Dim strNewMacOrg As String = ""
                                        Dim strMsgOrg As String
                                        Dim strSerialNoOrg As String
                                        Dim strTrxDateOrg As String
                                        Dim strApprInOrg As String = ""
                                        Dim strApprTimeOrg As String = ""
                                        Dim strMsgKeyOrg As String


                                        ' The original is found through three link columns on
                                        ' TBLPRE_AUTH_DEBITX: serial, O_CI_ID and date. It can
                                        ' therefore lie on another date or belong to another
                                        ' O_CI_ID than the response.
                                        StrSQL = "SELECT T.SERIAL_NO as SERIAL_NO_ORG, T.TRX_DATE as TRX_DATE_ORG,  T.O_CI_ID as O_CI_ID_ORG FROM TBLTRANSACTIONMSG_ORG T INNER JOIN TBLPRE_AUTH_DEBITX P ON P.SERIAL_NO_ORG=T.SERIAL_NO AND P.O_CI_ID_ORG=T.O_CI_ID AND P.TRX_DATE_ORG=T.TRX_DATE WHERE P.TRX_DATE = '" & strTrxDate & "' AND P.SERIAL_NO = '" & strSerialOrig & "'"

                                        Dim dtMsgHV As DataTable = objDAL.ExecQuery(StrSQL, "tbl")

                                        If dtMsgHV.Rows.Count > 0 Then

                                            strSerialNoOrg = dtMsgHV.Rows(0)("SERIAL_NO_ORG").ToString
                                            strTrxDateOrg = dtMsgHV.Rows(0)("TRX_DATE_ORG").ToString()
                                            strOCIOrg = dtMsgHV.Rows(0)("O_CI_ID_ORG").ToString

                                            ' The original gets the possibly substituted
                                            ' strRspCode, located by its own date, O_CI_ID and
                                            ' serial.
                                            StrSQL = "UPDATE TBLTransactionMSG_ORG SET RESPONSE_CODE = '" & strRspCode & "' WHERE TRX_DATE = '" & strTrxDateOrg & "' AND O_CI_ID = '" & strOCIOrg & "' AND SERIAL_NO = '" & strSerialNoOrg & "'"

                                            lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                            arrRet.Add(lngRet)

                                            dtMsgHV.Dispose()
                                            dtMsgHV = Nothing

                                        End If
                                        'update TBLTransactionMSG_ORG
                                        StrSQL = "SELECT T.MSG_KEY as MSG_KEY_ORG, T.SERIAL_NO as SERIAL_NO_ORG, T.TRX_DATE as TRX_DATE_ORG, T.O_CI_ID as O_CI_ID_ORG , T.MAC as MAC_ORG, T.TRX_STATUS as TRX_STATUS_ORG, T.PROCESS  as PROCESS_ORG, T.APPR_IN_TIME AS APPR_IN_TIME_ORG, T.APPR_IN_ID AS APPR_IN_ID_ORG  FROM TBLTRANSACTIONMSG_ORG T INNER JOIN TBLPRE_AUTH_DEBITX P ON P.SERIAL_NO_ORG=T.SERIAL_NO AND P.O_CI_ID_ORG=T.O_CI_ID AND P.TRX_DATE_ORG=T.TRX_DATE WHERE P.TRX_DATE = '" & strTrxDate & "' AND P.SERIAL_NO = '" & strSerialOrig & "'"

                                        dtMsgHV = objDAL.ExecQuery(StrSQL, "tbl")

                                        If dtMsgHV.Rows.Count > 0 Then

                                            If dtMsgHV.Columns.Contains("MAC_ORG") Then
                                                strOCIOrg = dtMsgHV.Rows(0)("O_CI_ID_ORG").ToString
                                                strMsgKeyOrg = dtMsgHV.Rows(0)("MSG_KEY_ORG").ToString
                                                strMsgOrg = fcnMakeMessage(strMsgKeyOrg, objDAL)

                                                strMacOrg = dtMsgHV.Rows(0)("MAC_ORG").ToString

                                                Dim strTrx_StatusOrg As String = dtMsgHV.Rows(0)("TRX_STATUS_ORG").ToString
                                                'lay cac thong tin
                                                Dim strProcessNo As String = dtMsgHV.Rows(0)("PROCESS_ORG").ToString
                                                strSerialNoOrg = dtMsgHV.Rows(0)("SERIAL_NO_ORG").ToString
                                                strTrxDateOrg = dtMsgHV.Rows(0)("TRX_DATE_ORG").ToString
                                                strApprTimeOrg = dtMsgHV.Rows(0)("APPR_IN_TIME_ORG").ToString()
                                                strApprInOrg = dtMsgHV.Rows(0)("APPR_IN_ID_ORG").ToString()

                                                ' The MAC is rebuilt from the original's stored
                                                ' message. The approval ID comes before the time,
                                                ' matching the order used elsewhere.
                                                strNewMacOrg = fcnCreateMAC(strMsgOrg & strTrx_StatusOrg & strProcessNo & strApprInOrg & strApprTimeOrg)

                                                'update Mac cua giao dich goc
                                                StrSQL = "UPDATE TBLTRANSACTIONMSG_ORG SET MAC = '" & strNewMacOrg & "' WHERE TRX_DATE = '" & strTrxDateOrg & "' AND O_CI_ID = '" & strOCIOrg & "' AND SERIAL_NO = '" & strSerialNoOrg & "' AND MAC='" & strMacOrg & "'"

                                                lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                                arrRet.Add(lngRet)

                                            End If

                                            dtMsgHV.Dispose()
                                            dtMsgHV = Nothing

                                        End If
                                    Case "TBLRECOVERY"
                                        ' The recovery row takes the response code, keyed by date
                                        ' and serial.
                                        StrSQL = "UPDATE TBLRECOVERY SET RESPONSE_CODE = '" & strRspCode & "'  WHERE TRX_DATE = '" & strTrxDate & "' AND SERIAL_NO = '" & strSerialOrig & "'"
                                        lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                        arrRet.Add(lngRet)

                                End Select

                                If bWRITE_LOG_TEST Then log_beginblock()
                                ' The shared last step, run for every mapped table, fetches the
                                ' row belonging to this response's own type, date, O_CI_ID and
                                ' serial, and recomputes its MAC.
                                Dim dtDataTrx As DataTable = fcnGetDataTrx(strTrxType, strTrxDate, strOCIOrig, strSerialOrig, objDAL)
                                If bWRITE_LOG_TEST Then log_endblock("subUpdateResultMsg: select GD để tạo MAC")
                                If dtDataTrx.Rows.Count > 0 Then
                                    Dim strMessage As Object
                                    Dim strOrigMAC As String
                                    Dim strNewMAC As String
                                    Dim strQueue_reason As String
                                    Dim strApprIn As String

                                    If bWRITE_LOG_TEST Then log_beginblock()
                                    ' MSG_KEY is used both to rebuild the message and as the key
                                    ' of the final UPDATE.
                                    strMsgKey = dtDataTrx.Rows(0)("MSG_KEY").ToString
                                    strOrigMAC = ""
                                    strNewMAC = ""
                                    strApprIn = ""
                                    strQueue_reason = ""

                                    ' For TBLTRANSACTIONMSG_ORG the in-memory row is edited first,
                                    ' so the MAC is computed over the values that the UPDATE below
                                    ' writes.
                                    If strTableName = "TBLTRANSACTIONMSG_ORG" Then

                                        ' The row takes the values as received, without the quotes doubled for SQL.
                                        dtDataTrx.Rows(0)("BALANCE_TIME") = strTrxTime.Replace("''", "'")
                                        dtDataTrx.Rows(0)("RESPONSE_CODE") = strRspCode.Replace("''", "'")
                                        dtDataTrx.Rows(0)("GTW_FLAG") = "0"

                                    End If

                                    ' The edited row is passed in, so the values set above reach
                                    ' the message builder and not only the stored row.
                                    strMessage = fcnMakeMessage(strMsgKey, objDAL, dtDataTrx.Rows(0))
                                    If bWRITE_LOG_TEST Then log_endblock("subUpdateResultMsg.fcnMakeMessage: tạo Message để tạo MAC")

                                    If dtDataTrx.Columns.Contains("MAC") Then
                                        If bWRITE_LOG_TEST Then log_beginblock()
                                        strOrigMAC = dtDataTrx.Rows(0)("MAC").ToString
                                        Dim strTrx_Status1 As String = dtDataTrx.Rows(0)("TRX_STATUS").ToString
                                        Dim strProcess1 As String = dtDataTrx.Rows(0)("PROCESS").ToString
                                        'lay cac thong tin
                                        If dtDataTrx.Columns.Contains("APPR_IN_ID") Then
                                            strApprIn = dtDataTrx.Rows(0)("APPR_IN_TIME").ToString()
                                            strQueue_reason = dtDataTrx.Rows(0)("APPR_IN_ID").ToString()
                                        End If

                                        ' Same input order as the other MAC computations: message,
                                        ' status, process, APPR_IN_ID, APPR_IN_TIME.
                                        strNewMAC = fcnCreateMAC(strMessage + strTrx_Status1 + strProcess1 + strQueue_reason + strApprIn)

                                        If bWRITE_LOG_TEST Then log_endblock("subUpdateResultMsg.fcnCreateMAC: tạo MAC")
                                        If bWRITE_LOG_TEST Then log_beginblock()
                                        If strTableName = "TBLTRANSACTIONMSG_ORG" Then
                                            ' The response fields and the new MAC are written in
                                            ' one statement. The stored row then matches the data
                                            ' the MAC was computed over, with BALANCE_TIME empty
                                            ' for types starting "10".
                                            StrSQL = "UPDATE " & strTableName & " SET BALANCE_TIME='" & strTrxTime & "', RESPONSE_CODE= '" & strRspCode & "', GTW_FLAG='0' , MAC = '" & strNewMAC & "' WHERE MSG_KEY = '" & strMsgKey & "'"
                                        Else
                                            ' Other tables have their status columns set in the
                                            ' Select above and receive only the MAC here.
                                            StrSQL = "UPDATE " & strTableName & " SET MAC = '" & strNewMAC & "' WHERE MSG_KEY = '" & strMsgKey & "'"
                                        End If

                                        lngRet = objDAL.ExecNonQuery(StrSQL, False)
                                        arrRet.Add(lngRet)
                                        If bWRITE_LOG_TEST Then log_endblock("subUpdateResultMsg: update MAC cho GD sau khi gửi")
                                    End If
                                    dtDataTrx.Dispose()
                                    dtDataTrx = Nothing
                                End If
                            End If
                            If bWRITE_LOG_TEST Then log_beginblock()
                            ' Contains compares the boxed Booleans by value, so any False result
                            ' recorded for this row rolls back every write made since
                            ' StartTransaction.
                            If arrRet.Contains(False) Then
                                objDAL.RollbackTransaction("T1")
                            Else
                                objDAL.CommitTransaction()
                            End If
                            arrRet.Clear()
                            arrRet = Nothing
                            If bWRITE_LOG_TEST Then log_endblock("subUpdateResultMsg: commit transaction")
                        Catch ex As Exception
                            ' Any exception inside the row's processing undoes its writes. The
                            ' full exception text is logged, and the loop moves on to the next
                            ' row.
                            objDAL.RollbackTransaction("T1")
                            subWriteLog("subUpdateResultMsg 1 Exception", ex.ToString)
                        End Try
                    Else
                        ' The row is skipped without touching the database.
                        subWriteLog("frmCommunication.subUpdateResultMsg", "Khong xac pelroro duoc ten Table")
                    End If
                Next
            End If
        Catch ex As Exception
            ' Only the exception message is logged here, and the rows not yet processed are
            ' abandoned.
            subWriteLog("subUpdateResultMsg 2 Exception", ex.Message)
        Finally
            ' GC.Collect runs on every call, including the empty and failing cases.
            GC.Collect()
        End Try
    End Sub

#End Region

End Class
