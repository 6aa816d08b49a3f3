' Marks a message as being sent by updating its queue row, and its transaction row when it has
' one, inside one database transaction before the message goes out on the socket.
' fcnGetTable_Name3 picks the target table from the message key and transaction type, and that
' choice sets the path. A queue-only message gets a single queue update. Any other message is
' first checked through its status string, then its status, process flag, send time and MAC are
' rewritten together. Every write's result goes into a list, and the transaction is committed only
' when no write returned False.
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports Common
Imports DBTools
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports System.Collections
Imports System.Net.Sockets

Partial Public Class objCom

#Region "Update send info to message queue before sending to socket - [Updated 20090517]"
    ''' <summary>
    ''' Returns True only when the commit runs. It returns False when the message was already sent,
    ''' when no matching row is found, when any write fails, or when an exception is thrown. The
    ''' caller supplies the DAL, which is reused and connected here if needed.
    ''' </summary>
    Public Shared Function fcnUpdateMsgSend(ByVal sMSG_KEY As String, ByVal strTrx_Type As String, ByVal strSDTime As String, ByVal strContent As String, ByVal objDAL As DAL) As Boolean
        ' bResult starts False, so any path that never reaches a commit returns False.
        Dim bResult, bResult_Msg, bResult_Trx As Boolean
        bResult = False
        bResult_Msg = False
        bResult_Trx = False

        Dim strSQL As String
        Dim strTable_Name As String
        Dim objDT As DataTable
        Dim strMsg_Type As String
        Dim lstExecQueue As ArrayList
        Try
            If bWRITE_LOG_TEST Then log_beginblock()
            'Kiểm tra tình trạng trx trước khi update dưới msg table - để tránh update session trước đó nó là 'ReadStart' ---> sau đó xử lý không phải là 'ReadStart' nữa --> Lặp lại lỗi
            Dim strTrx_Status_Request As String
            strTrx_Status_Request = ""
            strTable_Name = ""
            If objDAL.isConnected = False Then
                objDAL.Connect()
            End If

            ' The returned table name is used both for the comparison below and as raw text inside
            ' the SQL statements that follow.
            strTable_Name = fcnGetTable_Name3(sMSG_KEY, strTrx_Type)

            If bWRITE_LOG_TEST Then log_endblock("fcnUpdateMsgSend.fcnGetTable_Name3: Lấy tên table từ MSGKEY")

            ' The comparison ignores case. A queue-only message has no status row to check, so
            ' only the queue is marked 'P' with a placeholder response code.
            If strTable_Name.ToUpper = "TBLMESSAGE_QUEUE" Then
                If bWRITE_LOG_TEST Then log_beginblock()
                lstExecQueue = New ArrayList
                objDAL.StartTransaction("T2")
                'begin trans 2
                'UPDATE TBLMESSAGE_QUEUE
                strSQL = "UPDATE TBLMESSAGE_QUEUE SET PROCESS = 'P', SD_TIME='" & Replace(strSDTime, "'", "''") & "', RESPONSE_CODE = '????' WHERE MSG_KEY= '" & Replace(sMSG_KEY, "'", "''") & "' and TRX_TYPE ='" & Replace(strTrx_Type, "'", "''") & "'"
                bResult_Msg = objDAL.ExecNonQuery(strSQL, False)
                lstExecQueue.Add(bResult_Msg)
                ' With one write in the list, this commits exactly when that one UPDATE reported
                ' success.
                If lstExecQueue.Contains(False) = False Then
                    objDAL.CommitTransaction()
                    bResult = True
                Else
                    bResult = False
                    objDAL.RollbackTransaction("T2")
                End If
                If bWRITE_LOG_TEST Then log_endblock("fcnUpdateMsgSend: update queue trước khi gửi")
            Else

                'Kiểm tra trạng thái giao dịch đã được xử lý chưa tránh lặp lại lỗi bị lặp?!
                'Kiểm tra dựa trên tây Trx_Status trong table cần update, tìm ở client
                If bWRITE_LOG_TEST Then log_beginblock()
                ' The join on MSG_KEY means a row is found only when the message exists both in
                ' its own table and in the queue.
                strSQL = "SELECT T1.TRX_STATUS AS TRX_STATUS_14 " & _
                            " FROM " & strTable_Name & " T1 " & _
                            "INNER JOIN TBLMESSAGE_QUEUE T2 ON T1.MSG_KEY = T2.MSG_KEY " & _
                            "WHERE T2.MSG_KEY = '" & Replace(sMSG_KEY, "'", "''") & "'"

                objDT = objDAL.ExecQuery(strSQL, "tbl")

                ' When no row comes back, bResult stays False and the attempt is only logged.
                If objDT.Rows.Count > 0 Then
                    'ktr trans_stt thứ 14
                    If Mid(objDT.Rows(0)("TRX_STATUS_14").ToString, 14, 1) = "1" Then
                        ' Mid is 1-based, so this tests the 14th status character. When it is "1",
                        ' the message is treated as already handled and nothing is written, which
                        ' prevents a repeat send.
                        bResult = False
                    Else
                        bResult = True
                        Try
                            If bWRITE_LOG_TEST Then log_endblock("fcnUpdateMsgSend: Kiểm tra tình trạng của GD")

                            If bWRITE_LOG_TEST Then log_beginblock()
                            'BEGIN TRANS 2
                            lstExecQueue = New ArrayList
                            ' From here on, every write shares transaction "T2". The inner Catch
                            ' rolls it back when anything throws.
                            objDAL.StartTransaction("T2")
                            strSQL = "UPDATE TBLMESSAGE_QUEUE SET PROCESS = 'P', SD_TIME='" & Replace(strSDTime, "'", "''") & "', RESPONSE_CODE = '????' WHERE MSG_KEY= '" & Replace(sMSG_KEY, "'", "''") & "' and TRX_TYPE ='" & Replace(strTrx_Type, "'", "''") & "'"
                            bResult_Msg = objDAL.ExecNonQuery(strSQL, False)
                            lstExecQueue.Add(bResult_Msg)
                            If bWRITE_LOG_TEST Then log_endblock("fcnUpdateMsgSend: update queue trước khi gửi")

                            '=================

                            If bWRITE_LOG_TEST Then log_beginblock()
                            'UPDATE TRX in table .....
                            Dim strTrx_Status As String
                            Dim strTrx_Status_New As String
                            strTrx_Status = objDT.Rows(0)("TRX_STATUS_14").ToString

                            ' Sets the 8th status character to "1" and keeps characters 1 to 7 and
                            ' 9 to 15. For example, "000000000000000" becomes "000000010000000".
                            ' Characters past the 15th are dropped, and a status shorter than 15
                            ' characters makes Substring throw, which the inner Catch turns into a
                            ' rollback.
                            strTrx_Status_New = strTrx_Status.Substring(0, 7) & "1" & strTrx_Status.Substring(8, 7)

                            'dont update tran_status for TDS_Credit response from Banks (501001)
                            If strTrx_Type = "501001" Then
                            Else
                                'UPDATE TRX STATUS AND PROCESS
                                If Not strTable_Name.ToUpper = "TBLTRANSACTIONMSG_ORG" Then
                                    'EXEC
                                    strSQL = "UPDATE " & strTable_Name & " SET TRX_STATUS= '" & Replace(strTrx_Status_New, "'", "''") & "', PROCESS = '9', SD_TIME= '" & Replace(strSDTime, "'", "''") & "', RESPONSE_CODE = '????' WHERE MSG_KEY='" & Replace(sMSG_KEY, "'", "''") & "' and TRX_TYPE ='" & Replace(strTrx_Type, "'", "''") & "'"

                                    ' This update matches on MSG_KEY and TRX_TYPE, unlike the MAC
                                    ' update below, which matches on MSG_KEY alone.
                                    bResult_Trx = objDAL.ExecNonQuery(strSQL, False)
                                    lstExecQueue.Add(bResult_Trx)
                                End If
                                If bWRITE_LOG_TEST Then log_endblock("fcnUpdateMsgSend: update tình trạng GD trước khi gửi")


                                If bWRITE_LOG_TEST Then log_beginblock()
                                Dim dr As DataRow
                                ' The row is reloaded and then edited only in memory. The message
                                ' and MAC are built from it, so they match the values about to be
                                ' written.
                                dr = fcnGetDataTrx(sMSG_KEY, objDAL)
                                If bWRITE_LOG_TEST Then log_endblock("fcnUpdateMsgSend: select GD để tạo MAC")

                                If Not dr Is Nothing Then
                                    If bWRITE_LOG_TEST Then log_beginblock()
                                    Dim strMAC As String
                                    Dim strAPPR_IN_ID As String
                                    Dim strAPPR_IN_TIME As String
                                    Dim strMSG As Object
                                    Dim strProcess As String
                                    Dim strRowTrx_Status As String
                                    Dim strMAC_New As String
                                    strMAC = ""
                                    strAPPR_IN_TIME = ""
                                    strAPPR_IN_ID = ""
                                    strProcess = ""
                                    strRowTrx_Status = ""
                                    strMAC_New = ""

                                    ' These in-memory values mirror the UPDATE above. PROCESS is
                                    ' set to the number 9, so its ToString below gives "9".
                                    dr("TRX_STATUS") = strTrx_Status_New
                                    dr("PROCESS") = 9
                                    dr("SD_TIME") = strSDTime
                                    dr("RESPONSE_CODE") = "????"
                                    strMSG = fcnMakeMessage(sMSG_KEY, objDAL, dr)
                                    If bWRITE_LOG_TEST Then log_endblock("fcnUpdateMsgSend.fcnMakeMessage: tạo Message để tạo MAC")
                                    ' A MAC is only recomputed and written when the row has a MAC
                                    ' column. Otherwise the earlier status update stands alone.
                                    If dr.Table.Columns.Contains("MAC") Then
                                        If bWRITE_LOG_TEST Then log_beginblock()
                                        strMAC = dr("MAC").ToString
                                        strProcess = dr("PROCESS").ToString
                                        strRowTrx_Status = dr("TRX_STATUS").ToString

                                        ' The approval time is read only when APPR_IN_ID exists.
                                        ' Without that column, both approval parts go into the MAC
                                        ' input as empty strings.
                                        If dr.Table.Columns.Contains("APPR_IN_ID") Then
                                            strAPPR_IN_TIME = dr("APPR_IN_TIME").ToString
                                            strAPPR_IN_ID = dr("APPR_IN_ID").ToString
                                        End If

                                        ' The MAC input is the built message, followed by the new
                                        ' status, the process value and the approval id and time,
                                        ' in that order. Changing the order or any part changes
                                        ' the MAC.
                                        strMAC_New = fcnCreateMAC(strMSG + strRowTrx_Status + strProcess + strAPPR_IN_ID + strAPPR_IN_TIME)
                                        If bWRITE_LOG_TEST Then log_endblock("fcnUpdateMsgSend.fcnCreateMAC: tạo MAC")
                                        ' thêm trường mac

                                        If bWRITE_LOG_TEST Then log_beginblock()
                                        ' Rewrites the status fields together with the new MAC, so
                                        ' this row is written even when the table is
                                        ' TBLTRANSACTIONMSG_ORG and the earlier update was
                                        ' skipped.
                                        strSQL = "UPDATE " & strTable_Name & " SET TRX_STATUS= '" & Replace(strTrx_Status_New, "'", "''") & "', PROCESS = '9', SD_TIME= '" & Replace(strSDTime, "'", "''") & "', RESPONSE_CODE = '????', MAC = '" & Replace(strMAC_New, "'", "''") & "' WHERE MSG_KEY = '" & Replace(sMSG_KEY, "'", "''") & "'"
                                        bResult_Trx = objDAL.ExecNonQuery(strSQL, False)
                                        lstExecQueue.Add(bResult_Trx)
                                        If bWRITE_LOG_TEST Then log_endblock("fcnUpdateMsgSend: update MAC cho GD")
                                    End If
                                End If
                            End If
                            If bWRITE_LOG_TEST Then log_beginblock()
                            ' All writes made since StartTransaction succeed or fail together. For
                            ' TRX_TYPE 501001, only the queue update is in the list.
                            If lstExecQueue.Contains(False) = False Then
                                objDAL.CommitTransaction()
                                bResult = True
                            Else
                                bResult = False
                                objDAL.RollbackTransaction("T2")
                            End If
                            ' The list is cleared and released after each attempt. A later call
                            ' builds a new one.
                            lstExecQueue.Clear()
                            lstExecQueue = Nothing
                            If bWRITE_LOG_TEST Then log_endblock("fcnUpdateMsgSend: commit transaction")
                        Catch ex As Exception
                            ' Covers failures after the transaction starts, including a status
                            ' string that is too short and failed message or MAC building.
                            bResult = False
                            subWriteLog("objCom.fcnUpdateMsgSend", "1", ex.ToString)
                            objDAL.RollbackTransaction("T2")
                        End Try
                    End If
                Else
                    ' The log text joins "trong" directly to the table name, with no space between
                    ' them.
                    subWriteLog("fcnUpdateMsgSend", "Khong ton tai [" & sMSG_KEY & "] trong" & strTable_Name)
                End If
            End If

            ' On the already-sent path this returns False with no writes and no open transaction.
            Return bResult
        Catch ex As Exception
            subWriteLog("objCom.fcnUpdateMsgSend", "2", ex.ToString)
            ' The outer handler only logs and returns False. It does not roll back, so the inner
            ' handler is the only one here that ends "T2".
            Return False
        Finally
            ' GC.Collect runs on every exit path, including successful returns.
            GC.Collect()
        End Try
    End Function

#End Region

End Class
