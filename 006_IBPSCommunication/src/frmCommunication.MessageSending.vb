' Handles the outgoing side of the communication form: it removes finished rows from the queue
' grids, checks for downloadable files on demand, sends queued messages to the RPC service in
' batches, and opens the Gateway database. Sending runs on a background thread.
' subRunThreadSendMessage2 starts subSendMessage, which runs subSendMultiMsg. The shared flag
' isProcessSend lets only one send pass run at a time. A send pass builds two tables with
' fcnCreateDataTableMSG, takes a batch from dgvMsgQueue, stamps and journals each message, sends
' the journaled ones in one service call, stores the reply, and then clears the batch rows from
' the grid. fcnConnectGatewayDB reads DBConfigGW.ini into shared fields, and if the first connect
' fails it shows a settings dialog and retries once.
Imports System.IO
Imports libwscdnet
Imports System.ServiceProcess
Imports System.Threading
Imports DBTools
Imports CICompress.Compress
Imports Common
Imports Common.CommonUsing
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Partial Public Class frmCommunication
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Removes the first download-grid row whose second cell (index 1) holds sFileName. If nothing
    ''' matches, nothing happens, and any exception is logged rather than raised.
    ''' </summary>
    Public Sub subRemoveRowFromFileQueue(ByVal sFileName As String)
        'Remove bên lưới Download File từ bảng FILE_QUEUE
        Dim iRowIndex As Integer = -1
        Try
            For vi As Integer = 0 To dgvFileQueue.Rows.Count - 1
                ' Both sides are trimmed and lower-cased, so " Data.TXT" matches "data.txt".
                If dgvFileQueue.Rows(vi).Cells(1).Value.ToString.Trim.ToLower = sFileName.Trim.ToLower Then
                    iRowIndex = vi
                    Exit For
                End If
            Next
            If iRowIndex >= 0 Then
                subRemoveRowGrid(dgvFileQueue, iRowIndex)
            End If
        Catch ex As Exception
            Call subWriteLog("subRemoveRowFromFileQueue", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Does the same for the upload grid, keyed on the first cell (index 0), which holds the
    ''' message key. subSendMultiMsg calls it for every row of a batch.
    ''' </summary>
    Public Sub subRemoveRowFromMSGQueue(ByVal sMSG_KEY As String)
        'Remove bên lưới Upload File từ bảng MSG_QUEUE
        Dim iRowIndex As Integer = -1
        Try
            For vi As Integer = 0 To dgvMsgQueue.Rows.Count - 1
                If dgvMsgQueue.Rows(vi).Cells(0).Value.ToString.Trim.ToLower = sMSG_KEY.Trim.ToLower Then
                    iRowIndex = vi
                    Exit For
                End If
            Next
            ' Only the first matching row is removed, so a duplicated key leaves its later rows in
            ' the grid.
            If iRowIndex >= 0 Then subRemoveRowGrid(dgvMsgQueue, iRowIndex)
        Catch ex As Exception
            Call subWriteLog("subRemoveRowFromMSGQueue", ex.ToString)
        End Try
    End Sub
#Region "Kiem tra file dowload"
    ''' <summary>
    ''' Does nothing without an RPC connection. If the download grid has rows, they are received
    ''' first, and the list of files available from RPC is refreshed only when a queue error was
    ''' flagged and downloading is enabled. An empty grid goes straight to the refresh when
    ''' downloading is enabled.
    ''' </summary>
    Public Sub subManualReceiveFile()
        If Me.isConnectRPC = True Then
            If dgvFileQueue.Rows.Count > 0 Then
                subReceive()
                If Me.isExistFileQueueError And Me.isDownLoadFile = True Then
                    subShowFileCanRecvFromRPC()
                End If
            Else
                If Me.isDownLoadFile = True Then
                    subShowFileCanRecvFromRPC()
                End If
            End If
        End If
    End Sub
#End Region
#Region "Send Message"
    ''' <summary>
    ''' Builds an empty table of eleven string columns. subSendMultiMsg uses two tables with this
    ''' identical layout, which is what lets it copy rows column by column by index.
    ''' </summary>
    Public Function fcnCreateDataTableMSG() As DataTable
        Dim xColumn As DataColumn
        Dim xTableMSG As New DataTable
        xColumn = New DataColumn("MSG_KEY")
        xColumn.DataType = GetType(String)
        xTableMSG.Columns.Add(xColumn)
        Dim PrimaryKeyColumns(1) As DataColumn
        ' MSG_KEY is the primary key, so adding a second row with the same key to one batch table
        ' raises an error that subSendMultiMsg's handler logs.
        PrimaryKeyColumns(0) = xTableMSG.Columns("MSG_KEY")
        xTableMSG.PrimaryKey = PrimaryKeyColumns

        xColumn = New DataColumn("SHGD")
        xColumn.DataType = GetType(String)
        xTableMSG.Columns.Add(xColumn)

        xColumn = New DataColumn("TGTao")
        xColumn.DataType = GetType(String)
        xTableMSG.Columns.Add(xColumn)

        xColumn = New DataColumn("TGGui")
        xColumn.DataType = GetType(String)
        xTableMSG.Columns.Add(xColumn)

        xColumn = New DataColumn("LoaiDV")
        xColumn.DataType = GetType(String)
        xTableMSG.Columns.Add(xColumn)

        xColumn = New DataColumn("LoaiDV_EN")
        xColumn.DataType = GetType(String)
        xTableMSG.Columns.Add(xColumn)

        xColumn = New DataColumn("NHNhan")
        xColumn.DataType = GetType(String)
        xTableMSG.Columns.Add(xColumn)

        xColumn = New DataColumn("TinhTrang")
        xColumn.DataType = GetType(String)
        xTableMSG.Columns.Add(xColumn)

        xColumn = New DataColumn("TinhTrang_EN")
        xColumn.DataType = GetType(String)
        xTableMSG.Columns.Add(xColumn)

        xColumn = New DataColumn("TRX_TYPE")
        xColumn.DataType = GetType(String)
        xTableMSG.Columns.Add(xColumn)

        xColumn = New DataColumn("MSG_CONTENT")
        xColumn.DataType = GetType(String)
        xTableMSG.Columns.Add(xColumn)

        Return xTableMSG
    End Function
    ''' <summary>
    ''' Starts a send thread only when the previous pass has finished (isProcessSend True), the RPC
    ''' link is up and the upload grid has rows. The flag is cleared before the thread starts, so a
    ''' second call in between starts no second thread.
    ''' </summary>
    Public Sub subRunThreadSendMessage2()
        Try
            If Me.isProcessSend = True And Me.isConnectRPC = True And Me.dgvMsgQueue.RowCount > 0 Then
                Me.isProcessSend = False
                mThreadProcessSend = New System.Threading.Thread(AddressOf subSendMessage)
                mThreadProcessSend.Start()
            End If
        Catch ex As Exception
            ' If the thread cannot be created or started, the flag is restored so that a later
            ' call can try again.
            Me.isProcessSend = True
        End Try
    End Sub
    ''' <summary>
    ''' Thread body. The flag stays False while sending and returns to True after a normal finish or
    ''' an exception, which lets subRunThreadSendMessage2 start the next pass.
    ''' </summary>
    Public Sub subSendMessage()
        Try
            Me.isProcessSend = False
            subSendMultiMsg()
            Me.isProcessSend = True
        Catch ex As Exception
            Call subWriteLog("frmCommunication.subSendMessage", ex.Message)
            Me.isProcessSend = True
        End Try
    End Sub

    ''' <summary>
    ''' Sends one batch per call. The batch is taken from the top of dgvMsgQueue, each message gets
    ''' a fresh timestamp and is journaled through objCom, the journaled ones go out in one
    ''' ibps_call32, the reply is stored, and every batch row is removed from the grid.
    ''' </summary>
    Public Sub subSendMultiMsg()
        '------------------------------------------------------
        'Description: Thực hiện gửi danh sách các giao dịch theo lô
        '------------------------------------------------------
        If bWRITE_LOG_TEST Then log_beginprocess()
        If bWRITE_LOG_TEST Then log_beginblock()

        Dim isPartial_of_batch As Boolean = False
        Dim iResult As Integer = 0

        Dim dtTable As DataTable = Nothing
        Dim dtTable2 As DataTable = Nothing
        Dim drMsgQueue As DataRow
        Dim drMsgQueue2 As DataRow
        Dim drGWQueue As DataRow

        Dim iCount As Integer

        Try
            ' If the connection object reports code 2340, nothing is sent. The auto mode steps
            ' down ("01" to "00", "03" to "02", while "00" and "02" stay as they are), then the
            ' view and connection controls are refreshed and the method returns. Finally still
            ' runs, with both tables still Nothing.
            If Not clsMess_Con Is Nothing Then
                'Chuyển Bác bỏ
                '0 Đồng bộ hội sở
                '1 Đồng bộ NHTW-NHCT
                '2 COM - NHTW
                '    0 Xác thực
                '    1 CTDT
                '    2 CTDT + Xác thực
                If clsMess_Con.CI_URCODE = 2340 Then
                    Select Case sAUTO_TYPE
                        Case "00"
                        Case "01"
                            sAUTO_TYPE = "00"
                        Case "02"

                        Case "03"
                            sAUTO_TYPE = "02"
                    End Select
                    subViewAuto(sAUTO_TYPE)
                    subControlConnect()
                    Return
                End If
            End If

            ' dtTable holds the whole batch taken from the grid. dtTable2 receives only the rows
            ' whose journal update succeeded, and only those rows are sent.
            dtTable = fcnCreateDataTableMSG()
            dtTable2 = fcnCreateDataTableMSG()
            Thread.Sleep(1)

            'Lấy các giao dịch cần gửi
            Dim sTRX_TYPE As String
            ' The grid is scanned from the top. Types 101001 and 105001 are batched up to
            ' gMESSAGES_NUM rows, and only with rows of the same type as the first row. Any other
            ' type is sent alone, and only when it comes first. Example with gMESSAGES_NUM = 2 and
            ' grid rows 101001, 101001, 101001: the third row fails the count test, falls to Case
            ' Else with two rows already taken, and ends the scan. Grid rows X, 101001 give a
            ' batch of X alone.
            For iCount = 0 To dgvMsgQueue.Rows.Count - 1
                sTRX_TYPE = dgvMsgQueue.Rows(iCount).Cells("TRX_TYPE").Value
                Select Case True
                    Case sTRX_TYPE = "101001" And dtTable.Rows.Count < gMESSAGES_NUM
                        'Bo qua san dung de tinh tong tien
                        If dtTable.Rows.Count > 0 Then
                            If dtTable.Rows(0).Item("TRX_TYPE").ToString <> "101001" Then
                                Exit For
                            End If
                        End If

                    Case sTRX_TYPE = "105001" And dtTable.Rows.Count < gMESSAGES_NUM
                        'Bo qua san dung de tinh tong tien
                        If dtTable.Rows.Count > 0 Then
                            If dtTable.Rows(0).Item("TRX_TYPE").ToString <> "105001" Then
                                Exit For
                            End If
                        End If
                    ' Case Else always takes the first row when the table is empty, so even with
                    ' gMESSAGES_NUM at zero a non-empty grid yields a batch of one.
                    Case Else
                        If dtTable.Rows.Count > 0 Then
                            Exit For
                        End If
                End Select

                ' Grid cells are copied into the batch row: SERIAL_NO goes to SHGD and SQ goes to
                ' TGTao. TinhTrang starts at "-1", meaning not journaled, and becomes "0" once
                ' journaling succeeds.
                drMsgQueue = dtTable.NewRow
                drMsgQueue("MSG_KEY") = dgvMsgQueue.Rows(iCount).Cells("MSG_KEY").Value
                drMsgQueue("SHGD") = dgvMsgQueue.Rows(iCount).Cells("SERIAL_NO").Value
                drMsgQueue("TGTao") = dgvMsgQueue.Rows(iCount).Cells("SQ").Value
                drMsgQueue("TGGui") = ""
                drMsgQueue("LoaiDV") = dgvMsgQueue.Rows(iCount).Cells("TRX_TYPE_NAME").Value
                drMsgQueue("LoaiDV_EN") = dgvMsgQueue.Rows(iCount).Cells("TRX_TYPE_NAME_EN").Value
                drMsgQueue("NHNhan") = dgvMsgQueue.Rows(iCount).Cells("R_CI_CODE").Value
                drMsgQueue("TinhTrang") = "-1"
                drMsgQueue("TinhTrang_EN") = "-1"
                drMsgQueue("TRX_TYPE") = dgvMsgQueue.Rows(iCount).Cells("TRX_TYPE").Value

                drMsgQueue("MSG_CONTENT") = dgvMsgQueue.Rows(iCount).Cells("MSG_CONTENT").Value
                dtTable.Rows.Add(drMsgQueue)
            Next
            'Lấy các giao dịch cần gửi

            If bWRITE_LOG_TEST Then log_endblock("subSendMultiMsg: Lấy danh sách các GD cần gửi")
            If bWRITE_LOG_TEST Then log_beginblock()
            'Chuyển dịch vụ sang bảng tạm chờ gửi
            Dim sMSG_CONTENT As String
            Dim sTRX_DATETIME As String
            Dim sMsgContent_old As String = ""
            Dim bResult As Boolean = False
            ' The message database is connected once, before the journaling loop that uses it for
            ' every row.
            If Not clsDALMessage.isConnected Then clsDALMessage.Connect()
            If dtTable.Rows.Count > 0 Then
                For iCount = 0 To dtTable.Rows.Count - 1
                    drMsgQueue = dtTable.Rows(iCount)
                    ' The timestamp is gTRX_DATE followed by the current time as HHmmss. It is
                    ' recomputed for each message, so rows in one batch can differ by seconds.
                    sTRX_DATETIME = gTRX_DATE & Date.Now.ToString("HHmmss")
                    'MSG_CONTENT
                    sMSG_CONTENT = drMsgQueue("MSG_CONTENT").ToString
                    sMsgContent_old = sMSG_CONTENT
                    ' Mid is 1-based. The first gPOS_TRX_DATE characters are kept, the stamp is
                    ' inserted, and copying resumes at gPOS_TRX_DATE+15. A fixed 14-character
                    ' field is therefore replaced. With gPOS_TRX_DATE = 10, characters 11 to 24
                    ' become the stamp and text from character 25 onward is kept. A stamp that is
                    ' not 14 characters long changes the message length.
                    sMSG_CONTENT = Mid(sMSG_CONTENT, 1, gPOS_TRX_DATE) & sTRX_DATETIME & Mid(sMSG_CONTENT, gPOS_TRX_DATE + 15, sMSG_CONTENT.Length)
                    ' The converted, stamped text is what gets sent. The journal call below
                    ' receives the unstamped original (sMsgContent_old) together with the new
                    ' timestamp.
                    drMsgQueue("MSG_CONTENT") = ibps_UTF8ToString(sMSG_CONTENT)

                    If bWRITE_LOG_TEST Then log_endblock("subSendMultiMsg: Bổ sung thông tin cho GD")

                    'Đưa thông tin cần gửi vào bảng tạm và đảm bảo sao lưu nhật ký trước khi gửi đi
                    bResult = objCom.fcnUpdateMsgSend(drMsgQueue("MSG_KEY").ToString, drMsgQueue("TRX_TYPE").ToString, sTRX_DATETIME, _
                                                      sMsgContent_old, clsDALMessage)
                    If bWRITE_LOG_TEST Then log_beginblock()

                    ' Only rows the journal update accepted are marked "0" and copied to dtTable2.
                    ' Rejected rows keep "-1", are logged and are never sent, but they are still
                    ' removed from the grid further down.
                    If bResult = True Then
                        drMsgQueue("TinhTrang") = "0"

                        drMsgQueue2 = dtTable2.NewRow
                        For i As Integer = 0 To dtTable.Columns.Count - 1
                            drMsgQueue2(i) = drMsgQueue(i)
                        Next
                        dtTable2.Rows.Add(drMsgQueue2)
                    Else
                        Call subWriteLog("frmCommunication.subSendMultiMsg", "Không cập nhật được tình trạng gửi giao dịch: MSGKEY:" & drMsgQueue("MSG_KEY").ToString)
                    End If

                    If bWRITE_LOG_TEST Then log_endblock("subSendMultiMsg: Chuyển GD vào bảng tạm chờ gửi")
                Next
            End If
            'Chuyển dịch vụ sang bảng tạm chờ gửi

            If dtTable2.Rows.Count > 0 Then
                If bWRITE_LOG_TEST Then log_beginblock()

                ' The service name comes from the first row's type. This holds for the whole batch
                ' because the selection rule keeps a batch to a single type.
                sTRX_TYPE = dtTable2.Rows(0).Item("TRX_TYPE").ToString

                'Gửi danh sách dịch vụ lên GW: Thuc hien gui giao dich len RPC
                Dim dtbOPEN_MSG As New DataTable
                Dim ObjectUIData As New objUIData
                Dim sSerVice As String

                ObjectUIData.ROUTING_CODE = gROUTING_CODE ' ROUTING_CODE
                ObjectUIData.ERROR_CODE = gERROR_CODE
                ObjectUIData.OPTION_CODE = gOPTION_CODE

                sSerVice = fcnGetServiceName2(sTRX_TYPE)

                ' A return value of 0 means the MSG_CONTENT column was packed into ObjectUIData.
                ' Any other value sends nothing and logs nothing.
                If ibps_putDataTable2UIData(dtTable2, "MSG_CONTENT", ObjectUIData) = 0 Then

                    If bWRITE_LOG_TEST Then log_endblock("ibps_putDataTable2UIData: chuẩn bị gửi GD lên RPC")
                    If bWRITE_LOG_TEST Then log_beginblock()
                    ' The same object carries the request and receives the reply, and a return
                    ' value of 0 means the call succeeded.
                    If ibps_call32(sSerVice, ObjectUIData, ObjectUIData, IBPS_FLAGS.TPFlags.TPSIGRSTRT) = 0 Then
                        If bWRITE_LOG_TEST Then log_endblock("ibps_call32: Gửi GD lên RPC")
                        If bWRITE_LOG_TEST Then log_beginblock()
                        ' MSG_COUNT is set to the number of rows sent before the reply is unpacked
                        ' from "FMLdata" into dtbOPEN_MSG. That table is what subUpdateResultMsg
                        ' writes back to the database.
                        ObjectUIData.MSG_COUNT = dtTable2.Rows.Count
                        If ibps_getDataTableFromUIData(ObjectUIData, dtbOPEN_MSG, "FMLdata") = 0 Then
                            If bWRITE_LOG_TEST Then log_endblock("ibps_getDataTableFromUIData: Lấy kết quả gửi GD")
                            'Cap nhat lai ket qua truyen tin xuong CSDL
                            objCom.subUpdateResultMsg(dtbOPEN_MSG, clsDALMessage)
                        Else
                            Call subWriteLog("getDataTableFromUIData:", "lay KQ gui GD loi")
                        End If
                    Else
                        Call subWriteLog("SendMulti MSG", "Khong ket noi duoc voi Service:" & sSerVice)

                        Dim _MessageErr As String = ""
                        ' Only error code "1XXX" triggers a disconnect, a localized network
                        ' message and a reconnect. Other failures of the call are only logged.
                        If ObjectUIData.ERROR_CODE = "1XXX" Then
                            Call subDisConnectRPC2()
                            If gLang = "VN" Then
                                _MessageErr &= "Kiểm tra lại mạng kết nối !"
                            Else
                                _MessageErr &= "Check network connection !"
                            End If
                            Call subWriteLog("SendMulti MSG", _MessageErr)
                            subShowFormMessage(_MessageErr)

                            Call subConnectRPC2()
                        End If
                    End If
                End If
                If Not dtbOPEN_MSG Is Nothing Then
                    dtbOPEN_MSG.Dispose()
                    dtbOPEN_MSG = Nothing
                End If
                If Not ObjectUIData Is Nothing Then
                    ObjectUIData = Nothing
                End If
                'Gửi danh sách dịch vụ lên GW
            End If

            If bWRITE_LOG_TEST Then log_beginblock()
            Dim nSeq As Integer
            Dim sDESC As String = ""
            Dim sDESC_TRX_ERROR_EN As String = ""
            Dim sSD_TIME As String
            Dim sTRX_TYPE_GW As String
            ' Walks the whole batch, sent or not. Rows still at "-1" get a fixed failure text, and
            ' the others get a description looked up from their response code. Each row is then
            ' removed from dgvMsgQueue, so the next pass starts with the following messages.
            For nSeq = 0 To dtTable.Rows.Count - 1
                'Cap nhat ket qua len
                'Lay mo ta phan hoi tu ket qua truyen tin.
                drGWQueue = dtTable.Rows(nSeq)

                sTRX_TYPE_GW = drGWQueue("TRX_TYPE").ToString
                sSD_TIME = objCom.fcnGetSD_TIME(drGWQueue("MSG_KEY").ToString, sTRX_TYPE_GW, clsDALMessage)
                If drGWQueue("TinhTrang") = "-1" Then
                    sDESC = "Không gửi được giao dịch "
                    sDESC_TRX_ERROR_EN = "Message sent false "
                Else
                    'Lay mo ta phan hoi tu ma loi duoc tra ve
                    objCom.subGetDescription_of_ResponseCode(drGWQueue("MSG_KEY").ToString, _
                                                             sTRX_TYPE_GW, sDESC, sDESC_TRX_ERROR_EN, _
                                                             clsDALMessage)
                End If

                'Xoa dong trong Grid gui GD
                subRemoveRowFromMSGQueue(drGWQueue("MSG_KEY").ToString)
            Next
            If bWRITE_LOG_TEST Then log_endblock("subSendMultiMsg: Hiển thị kết quả gửi GD lên lưới")
            If bWRITE_LOG_TEST Then log_endprocess("subSendMultiMsg: Tổng thời gian xử lý 1 GD HV hoặc 1 lô LV")
            If bWRITE_LOG_TEST Then log_write()
        Catch ex As Exception
            Call subWriteLog("SendMulti MSG Exception", ex.ToString)
        Finally
            ' Runs on every path, including the early return and exceptions. Both tables are
            ' disposed, and a garbage collection is forced after each pass.
            If Not dtTable Is Nothing Then
                dtTable.Dispose()
                dtTable = Nothing
            End If

            If Not dtTable2 Is Nothing Then
                dtTable2.Dispose()
                dtTable2 = Nothing
            End If
            GC.Collect()
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Opens the connection settings dialog modally. Any error is logged and also shown to the
    ''' user.
    ''' </summary>
    Public Sub subConfigConnectRPC()
        Dim frmConf As frmComConfig = Nothing
        Try
            frmConf = New frmComConfig
            frmConf.ShowDialog()
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed below.
        Catch ex As Exception
            Call subWriteLog("subConfigConnectRPC", ex.ToString)
            MsgBox(ex.Message, vbCritical, Me.Text)
        Finally
            If Not frmConf Is Nothing Then frmConf.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Loads DBConfigGW.ini into the shared Gateway fields, creates clsDALGW as an "SQL" DAL only
    ''' on first use, applies the settings and connects if not already connected. If that fails, it
    ''' shows a localized message and a settings dialog, then re-reads the file and retries once.
    ''' </summary>
    Public Function fcnConnectGatewayDB() As Boolean
        Dim bResultConnectDB As Boolean = False
        'Kiem tra thong tin ket noi den Co so du lieu Gateway
        subReadConfigDB("DBConfigGW.ini", DBTypeGW, DBServerNameGW, DBDatabaseNameGW, DBUserNameGW, DBPasswordGW)
        'DB gateway
        If clsDALGW Is Nothing Then clsDALGW = New DAL("SQL")
        clsDALGW.DBType = DBTypeGW
        clsDALGW.ServerName = DBServerNameGW
        clsDALGW.DatabaseName = DBDatabaseNameGW
        clsDALGW.UserName = DBUserNameGW
        clsDALGW.Password = DBPasswordGW
        Try
            If Not clsDALGW.isConnected Then clsDALGW.Connect()
        Catch ex As Exception
            If gLang = "EN" Then
                MsgBox("Can't connect Database Gateway", MsgBoxStyle.Exclamation, Me.Text)
            Else
                MsgBox("Không kết nối được với Cơ sở dữ liệu Gateway", MsgBoxStyle.Exclamation, Me.Text)
            End If
            ' The dialog is prefilled with the current values and pointed at the same file, so
            ' whatever it saves is what the retry below reads back.
            Dim frmDBC As New FormCommon.FrmDBConfig
            frmDBC.DatabaseType = DBTypeGW
            frmDBC.DBServer = DBServerNameGW
            frmDBC.DBName = DBDatabaseNameGW
            frmDBC.DBUser = DBUserNameGW
            frmDBC.DBPass = DBPasswordGW
            frmDBC.FileName = "DBConfigGW.ini"
            frmDBC.Text = "Gateway " & frmDBC.Text
            frmDBC.ShowDialog()
            'Ket noi lai
            Try
                'Doc lai file config CSDL cua Gateway
                subReadConfigDB("DBConfigGW.ini", DBTypeGW, DBServerNameGW, DBDatabaseNameGW, DBUserNameGW, DBPasswordGW)
                'ket noi lai
                clsDALGW.DBType = DBTypeGW
                clsDALGW.ServerName = DBServerNameGW
                clsDALGW.DatabaseName = DBDatabaseNameGW
                clsDALGW.UserName = DBUserNameGW
                clsDALGW.Password = DBPasswordGW
                If Not clsDALGW.isConnected Then clsDALGW.Connect()
            Catch exn As Exception
                If gLang = "EN" Then
                    MsgBox("Can't connect Database Gateway", MsgBoxStyle.Exclamation, Me.Text)
                Else
                    MsgBox("Không kết nối được với Cơ sở dữ liệu Gateway", MsgBoxStyle.Exclamation, Me.Text)
                End If
                ' The retry also failed. Exit Function returns the default False.
                Exit Function
            End Try
        End Try
        ' Reached after the first connect or the retry succeeds.
        bResultConnectDB = True
        Return bResultConnectDB
    End Function
End Class
