' Connects the communication form to its database at startup, then sets the form's language, grid
' columns and login-based menu rights around that connection. subForm_Load sets the order: read
' language and auto settings, connect through fcnConnectDB, read config, apply language and
' rights, optionally open the gateway database, fill the views, then start the timers.
' fcnConnectDB reads DBConfig.ini into shared fields and copies them into clsDAL and five more
' shared DAL objects, so later queries all target one server and database. fcnTestConnectDB probes
' the main or gateway settings with a throwaway DAL, and subClose asks for confirmation before
' disconnecting shared DAL objects and ending the process.
Imports FormCommon
Imports Common.CommonUsing
Imports System.IO
Imports System.Threading
Imports libwscdnet
Imports libwscdnet.MyCIPDllComponent
Imports DBTools

Partial Public Class frmCommunication
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True once clsDAL has connected, either on the first try or after the user edits the
    ''' settings in FrmDBConfig. A second failure calls Application.Exit and returns False. Only
    ''' clsDAL is connected here; the other five DAL objects just receive the settings.
    ''' </summary>
    Public Function fcnConnectDB() As Boolean
        fcnConnectDB = False
        ' Fills the shared DBType/DBServerName/... fields, which subViewFileListInTRX_DATE also
        ' reads for its own connection.
        subReadConfigDB("DBConfig.ini", DBType, DBServerName, DBDatabaseName, DBUserName, DBPassword)

        ' An existing instance is reused, so calling this again only refreshes its settings.
        If clsDAL Is Nothing Then
            clsDAL = New DAL("SQL")
        End If

        clsDAL.DBType = DBType
        clsDAL.ServerName = DBServerName
        clsDAL.DatabaseName = DBDatabaseName
        clsDAL.UserName = DBUserName
        clsDAL.Password = DBPassword
        tsbDisConnect.Enabled = False

        Try
            If clsDAL.isConnected = False Then
                clsDAL.Connect()
            End If
        Catch ex As Exception
            If gLang = "EN" Then
                MsgBox("Can't connect Database", MsgBoxStyle.Exclamation, Me.Text)
            Else
                MsgBox("Không kết nối được với Cơ sở dữ liệu", MsgBoxStyle.Exclamation, Me.Text)
            End If

            ' The dialog gets the current values and the same file name, so what the user saves
            ' there is what the re-read below picks up.
            Dim frm As New FrmDBConfig
            frm.DatabaseType = DBType
            frm.DBServer = DBServerName
            frm.DBName = DBDatabaseName
            frm.DBUser = DBUserName
            frm.DBPass = DBPassword
            frm.FileName = "DBConfig.ini"
            frm.Text = "CITAD " & frm.Text
            frm.ShowDialog()


            Try
                ' The file is re-read however the dialog closed; if nothing was saved, the retry
                ' uses the same values as the failed attempt.
                subReadConfigDB("DBConfig.ini", DBType, DBServerName, DBDatabaseName, DBUserName, DBPassword)
                clsDAL.DBType = DBType
                clsDAL.ServerName = DBServerName
                clsDAL.DatabaseName = DBDatabaseName
                clsDAL.UserName = DBUserName
                clsDAL.Password = DBPassword

                If clsDAL.isConnected = False Then
                    clsDAL.Connect()
                End If
            Catch exx As Exception
                If gLang = "EN" Then
                    MsgBox("Can't connect Database", MsgBoxStyle.Exclamation, Me.Text)
                Else
                    MsgBox("Không kết nối được với Cơ sở dữ liệu", MsgBoxStyle.Exclamation, Me.Text)
                End If
                Application.Exit()
                ' Returning False lets subForm_Load skip the rest of its startup.
                Return False
            End Try
        End Try

        ' The result is set before the remaining objects are configured; none of them is connected
        ' here.
        fcnConnectDB = True
        If clsDALMessage Is Nothing Then
            clsDALMessage = New DAL("SQL")
        End If

        clsDALMessage.DBType = DBType
        clsDALMessage.ServerName = DBServerName
        clsDALMessage.DatabaseName = DBDatabaseName
        clsDALMessage.UserName = DBUserName
        clsDALMessage.Password = DBPassword

        If clsDALQueue Is Nothing Then
            clsDALQueue = New DAL("SQL")
        End If

        clsDALQueue.DBType = DBType
        clsDALQueue.ServerName = DBServerName
        clsDALQueue.DatabaseName = DBDatabaseName
        clsDALQueue.UserName = DBUserName
        clsDALQueue.Password = DBPassword

        'File data file
        If clsDALFileDownload Is Nothing Then
            clsDALFileDownload = New DAL("SQL")
        End If

        clsDALFileDownload.DBType = DBType
        clsDALFileDownload.ServerName = DBServerName
        clsDALFileDownload.DatabaseName = DBDatabaseName
        clsDALFileDownload.UserName = DBUserName
        clsDALFileDownload.Password = DBPassword

        If clsDALUpdateFile Is Nothing Then
            clsDALUpdateFile = New DAL("SQL")
        End If

        clsDALUpdateFile.DBType = DBType
        clsDALUpdateFile.ServerName = DBServerName
        clsDALUpdateFile.DatabaseName = DBDatabaseName
        clsDALUpdateFile.UserName = DBUserName
        clsDALUpdateFile.Password = DBPassword

        If clsDALUpdateHeaderTrailerFile Is Nothing Then
            clsDALUpdateHeaderTrailerFile = New DAL("SQL")
        End If

        clsDALUpdateHeaderTrailerFile.DBType = DBType
        clsDALUpdateHeaderTrailerFile.ServerName = DBServerName
        clsDALUpdateHeaderTrailerFile.DatabaseName = DBDatabaseName
        clsDALUpdateHeaderTrailerFile.UserName = DBUserName
        clsDALUpdateHeaderTrailerFile.Password = DBPassword
    End Function

    ''' <summary>
    ''' sOption "1" tests DBConfigGW.ini and labels errors "CITADGW"; any other value tests
    ''' DBConfig.ini. A local DAL is used, so the shared connections are untouched. Returns True
    ''' only when Connect succeeded; on failure it logs the message, shows which configuration
    ''' failed and returns False.
    ''' </summary>
    Public Function fcnTestConnectDB(ByVal sOption As String) As Boolean
        fcnTestConnectDB = False
        Dim sFILE_NAME As String = "DBConfig.ini"
        Dim sCombineName As String = "CITAD"
        Dim clsTestDB As DAL = Nothing
        Dim sDBType As String = ""
        Dim sDBServerName As String = ""
        Dim sDBDatabaseName As String = ""
        Dim sDBUserName As String = ""
        Dim sDBPassword As String = ""

        If sOption = "1" Then
            sFILE_NAME = "DBConfigGW.ini"
            sCombineName = "CITADGW"
        End If

        ' clsTestDB is always Nothing at this point, so a new DAL is created on every call.
        If clsTestDB Is Nothing Then
            clsTestDB = New DAL("SQL")
        End If

        subReadConfigDB(sFILE_NAME, sDBType, sDBServerName, sDBDatabaseName, sDBUserName, sDBPassword)
        clsTestDB.DBType = sDBType
        clsTestDB.ServerName = sDBServerName
        clsTestDB.DatabaseName = sDBDatabaseName
        clsTestDB.UserName = sDBUserName
        clsTestDB.Password = sDBPassword

        Try
            clsTestDB.Disconnect()

            If clsTestDB.isConnected = False Then
                clsTestDB.Connect()
            End If

            ' The probe connection is closed and disposed on success, so a test leaves no
            ' connection open.
            If clsTestDB IsNot Nothing Then
                If clsTestDB.isConnected = True Then
                    clsTestDB.Disconnect()
                End If
                clsTestDB.Dispose()
            End If
        Catch ex As Exception
            subWriteLog("DevUser", "TestConnectDB:", ex.Message)

            If gLang = "EN" Then
                MsgBox("Can't connect Database: " & sCombineName, MsgBoxStyle.Exclamation, Me.Text)
            Else
                MsgBox("Không kết nối được với Cơ sở dữ liệu: " & sCombineName, MsgBoxStyle.Exclamation, Me.Text)
            End If

            If clsTestDB IsNot Nothing Then
                If clsTestDB.isConnected = True Then
                    clsTestDB.Disconnect()
                End If
                clsTestDB.Dispose()
            End If
            Return False
        End Try

        fcnTestConnectDB = True
    End Function

    ''' <summary>
    ''' gLang "VN" shows the Vietnamese column of each pair; any other value shows the English one.
    ''' Code columns are hidden in all cases. An error, such as a missing column name, is logged and
    ''' stops the method, so columns after that point keep their previous visibility.
    ''' </summary>
    Public Sub subSetVisibleColumn()
        Dim isVN As Boolean = (gLang = "VN")

        Try
            dgvMsgQueue.Columns("TRX_TYPE_NAME").Visible = isVN
            dgvMsgQueue.Columns("TRX_TYPE_NAME_EN").Visible = Not isVN
            dgvMsgQueue.Columns("TRX_TYPE").Visible = False
            dgvMsgQueue.Columns("MSG_CONTENT").Visible = False
            dgvMsgQueue.Columns("R_CI_CODE").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill


            dgvMsgResult.Columns("TRX_TYPE_NAME1").Visible = isVN
            dgvMsgResult.Columns("TRX_TYPE_NAME_EN1").Visible = Not isVN

            dgvMsgResult.Columns("DESCRIPTION").Visible = isVN
            dgvMsgResult.Columns("DESCRIPTION").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            dgvMsgResult.Columns("DESCRIPTION_EN").Visible = Not isVN
            dgvMsgResult.Columns("DESCRIPTION_EN").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            dgvMsgResult.Columns("TRX_TYPE1").Visible = False

            dgvFileQueue.Columns("DESCRIPTION_V").Visible = isVN
            dgvFileQueue.Columns("DESCRIPTION_E").Visible = Not isVN

            dgvFileQueue.Columns("FILE_STATUS").Visible = isVN
            dgvFileQueue.Columns("FILE_STATUS").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            dgvFileQueue.Columns("FILE_STATUS_EN").Visible = Not isVN
            dgvFileQueue.Columns("FILE_STATUS_EN").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            dgvFileQueue.Columns("FILE_KEY").Visible = False

            dgvFileReceive.Columns("DESCRIPTION_V1").Visible = isVN
            dgvFileReceive.Columns("DESCRIPTION_E1").Visible = Not isVN

            dgvFileReceive.Columns("FILE_STATUS1").Visible = isVN
            dgvFileReceive.Columns("FILE_STATUS1").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            dgvFileReceive.Columns("FILE_STATUS_EN1").Visible = Not isVN
            dgvFileReceive.Columns("FILE_STATUS_EN1").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            dgvFileReceive.Columns("FILE_STATUS_CODE").Visible = False
        Catch ex As Exception
            subWriteLog(Me.Name & "subSetVisibleColumn", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' "EN" selects en-US; any other value selects vi-VN and the Vietnamese title. The culture is
    ''' set before subChangeLanguage runs, and column visibility is reapplied afterwards because it
    ''' depends on gLang.
    ''' </summary>
    Public Sub subSetLang()
        If gLang = "EN" Then
            Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US")
            mnuEnglish.CheckState = CheckState.Checked
            mnuVietNam.CheckState = CheckState.Unchecked
            Me.Text = "Communication - Bank code " & gBANK_CODE & " - Version " & gCI_VERSION & " - " & gUPDATE_VERSION_DATE
        Else
            Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("vi-VN")
            mnuEnglish.CheckState = CheckState.Unchecked
            mnuVietNam.CheckState = CheckState.Checked
            Me.Text = "Chương trình truyền thông - Ngân hàng " & gBANK_CODE & " - Phiên bản " & gCI_VERSION & " - " & gUPDATE_VERSION_DATE
        End If


        subChangeLanguage(Me)
        subSetVisibleColumn()
    End Sub

    ''' <summary>
    ''' Startup sequence; each step relies on globals filled by the steps before it.
    ''' </summary>
    Public Sub subForm_Load()
        ' Fills gLang, sAUTO_TYPE and gOrder_Type; gOrder_Type "01" checks order-by-transaction,
        ' "00" checks FIFO, and any other value leaves both unchecked.
        subReadLangConfig(gLang, sAUTO_TYPE, gOrder_Type)
        Call subCreateDataTableOption()
        mnuOrderByTrx.Checked = (gOrder_Type = "01")
        mnuOrderByFIFO.Checked = (gOrder_Type = "00")

        Call subViewAuto(sAUTO_TYPE)

        ' Until a connection is made, only Connect is enabled; sending and receiving stay off.
        tsbConnect.Enabled = True
        tsbDisConnect.Enabled = False
        tsbSend.Enabled = False
        btnReceive.Enabled = False

        ' Without a database connection the form cannot load its data, so startup stops here.
        If Not fcnConnectDB() Then
            Application.Exit()
            Exit Sub
        End If

        subReadConfigInfo()

        _TRX_DATE = gTRX_DATE

        ' Plain concatenation: a _Version of "2.1" and bank code "01" give "2.101".
        gCI_CHECK_VERSION = _Version & gBANK_CODE
        subSetLang()
        subSetActionRight()

        ' The gateway is used only when gUseGateway is "1". isConnectDBGateway becomes True only
        ' if both the gateway database connects and subInitGW succeeds; otherwise it keeps its
        ' prior value.
        If gUseGateway = "1" Then
            If fcnConnectGatewayDB() Then
                If objGWCITAD Is Nothing Then
                    objGWCITAD = New clsGWCITAD("", "")
                End If

                If objGWCITAD.subInitGW Then
                    isConnectDBGateway = True
                End If
            End If
        End If

        subBackGroundViewMessageInQueue()
        subBackGroundViewMessageInResult()
        subDangNhap()
        subGetBankInfo()
        ' Mono lays the tool strip out before the form is shown as if the date box had no width,
        ' and the text box inside keeps that width: it gets the box's size back here.
        txtTRX_DATE.TextBox.Size = txtTRX_DATE.Size
        ' fcnGetDate converts gTRX_DATE to a date, which is shown as day/month/year, e.g.
        ' "05/03/2021".
        txtTRX_DATE.Text = fcnGetDate(gTRX_DATE).ToString("dd/MM/yyyy")

        ' gIsLoginSucceed 0 means logged in (as in subSetActionRight), and sAUTO_TYPE "00" turns
        ' auto-connect off, so the remote connection opens at load only for a logged-in user in an
        ' auto mode.
        If gIsLoginSucceed = 0 And sAUTO_TYPE <> "00" Then
            subConnectRPC2()
        End If

        TimerGateway.Start()
        TimerConnect.Start()

        ' The letter timer runs only when gIMP_LETTER is "1"; the gateway and connect timers
        ' always start.
        If gIMP_LETTER = "1" Then
            TimerLetter.Start()
        End If
    End Sub

    ''' <summary>
    ''' Answering No returns and leaves the form running. Answering Yes requests exit, drops the
    ''' worker references, disconnects clsDAL, clsDALGW, clsDALMessage and clsDALUpdateFile, then
    ''' End stops the process. Any exception is swallowed.
    ''' </summary>
    Public Sub subClose()
        Try
            Dim sMsg As String
            If gLang = "VN" Then
                sMsg = "Kết thúc chương trình?"
            Else
                sMsg = "Exit program?"
            End If

            If MsgBox(sMsg, MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.No Then
                Exit Sub
            End If

            Application.ExitThread()
            Application.Exit()

            If objMsgQueue IsNot Nothing Then
                objMsgQueue = Nothing
            End If

            If objMsgSend IsNot Nothing Then
                objMsgSend = Nothing
            End If

            If objFileDownload IsNot Nothing Then
                objFileDownload = Nothing
            End If

            If objFileProcess IsNot Nothing Then
                objFileProcess = Nothing
            End If

            If clsDAL IsNot Nothing Then
                clsDAL.Disconnect()
            End If

            If clsDALGW IsNot Nothing Then
                clsDALGW.Disconnect()
            End If

            If clsDALMessage IsNot Nothing Then
                clsDALMessage.Disconnect()
            End If

            If clsDALUpdateFile IsNot Nothing Then
                clsDALUpdateFile.Disconnect()
            End If

            End
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The local clsDAL shadows the shared field, so this query opens and closes its own connection
    ''' and leaves the shared one alone. sCri is appended after the WHERE clause, so it must begin
    ''' with its own " AND ...". Rows match when SD_TIME begins with gTRX_DATE.
    ''' </summary>
    Public Sub subViewFileListInTRX_DATE(Optional ByVal sCri As String = "")
        Dim sCI_Type_Name_V, sCI_Type_Name_E, sFILE_MEMO_V, sFILE_MEMO_E, sMsg As String
        Dim i As Integer = 0
        Dim bFILE_ERR As Boolean = False

        sCI_Type_Name_V = ""
        sCI_Type_Name_E = ""
        sFILE_MEMO_V = ""
        sFILE_MEMO_E = ""

        Dim clsDAL As New DAL("SQL")
        clsDAL.DBType = DBType
        clsDAL.ServerName = DBServerName
        clsDAL.DatabaseName = DBDatabaseName
        clsDAL.UserName = DBUserName
        clsDAL.Password = DBPassword

        If clsDAL.isConnected = False Then clsDAL.Connect()

        Dim sSQL As String
        sSQL = "SELECT TRX_FILE_NAME, SD_TIME, TRX_DATE, UPDATE_SUCC, FILE_STATUS, FILE_SIZE "
        sSQL += " FROM tblFILE_LIST "
        sSQL += " WHERE SD_TIME LIKE '" & gTRX_DATE & "%' "

        If sCri <> "" Then
            sSQL += sCri
        End If
        sSQL += " ORDER BY SD_TIME ASC"

        Dim tbl As DataTable = Nothing
        Try
            tbl = clsDAL.ExecQuery(sSQL, "tbl")
        Finally
            ' Finally closes the connection even when the query throws.
            clsDAL.Disconnect()
        End Try

        Dim FILE_STATUS_CODE As String = ""
        dgvFileReceive.Rows.Clear()
        If tbl.Rows.Count > 0 Then
            For i = 0 To tbl.Rows.Count - 1
                ' Codes 00 and 01 are successes; 02 and 03 mark the row as an error. An unlisted
                ' code keeps the memo and error flag from the previous row, or empty text and
                ' False on the first row.
                FILE_STATUS_CODE = tbl.Rows(i)("FILE_STATUS").ToString().ToUpper()

                Select Case FILE_STATUS_CODE
                    Case "00"
                        sFILE_MEMO_V = "Nhận file thành công"
                        sFILE_MEMO_E = "File received"
                        bFILE_ERR = False
                    Case "01"
                        sFILE_MEMO_V = "Đã cập nhật dữ liệu thành công"
                        sFILE_MEMO_E = "Updated file succeed"
                        bFILE_ERR = False
                    Case "02"
                        sFILE_MEMO_V = "Giải mã không thành công"
                        sFILE_MEMO_E = "Decrypted file fail"
                        bFILE_ERR = True
                    Case "03"
                        sFILE_MEMO_V = "Lỗi không cập nhật được dữ liệu"
                        sFILE_MEMO_E = "Updated file fail"
                        bFILE_ERR = True
                End Select

                ' Fills the Vietnamese and English type names by reference from the file name; its
                ' return value becomes the row's description.
                sMsg = fcnGetDescriptionFile_Type(tbl.Rows(i)("TRX_FILE_NAME").ToString(), sCI_Type_Name_V, sCI_Type_Name_E)
                subAddRow2FileReceive(dgvFileReceive, False, tbl.Rows(i)("TRX_FILE_NAME").ToString(), sMsg, sCI_Type_Name_V, sCI_Type_Name_E, tbl.Rows(i)("FILE_SIZE").ToString(), sFILE_MEMO_V, sFILE_MEMO_E, FILE_STATUS_CODE, bFILE_ERR)
            Next
        End If

        ' Shows the number of rows just added to the grid.
        lblFileProcessTotal.Text = dgvFileReceive.Rows.Count.ToString()
    End Sub

    ''' <summary>
    ''' gIsLoginSucceed 0 means logged in. While logged out, only the login menu shows and the
    ''' control box is hidden, so the title bar cannot close the form. Gateway menus also need
    ''' gUseGateway "1", and the config button is only for user "ADMIN".
    ''' </summary>
    Public Sub subSetActionRight()
        Dim isLoginSucceed As Boolean = (gIsLoginSucceed = 0)

        mnuDangNhap.Visible = Not isLoginSucceed
        ControlBox = isLoginSucceed

        tsbControl.Enabled = isLoginSucceed
        cboAutoOption.Enabled = isLoginSucceed
        pnlMsgControl.Enabled = isLoginSucceed
        pnlFile.Enabled = isLoginSucceed

        mnuLogoff.Visible = isLoginSucceed
        mnuPhienBan.Visible = isLoginSucceed
        mnuConfigDB.Visible = isLoginSucceed
        mnuKetThuc.Visible = isLoginSucceed
        mnuDoiMatKhau.Visible = isLoginSucceed

        mnuCongViecKhac.Visible = isLoginSucceed
        mnuConfigGatewayDir.Visible = isLoginSucceed And gUseGateway = "1"
        mnuConfigDBGateway.Visible = isLoginSucceed And gUseGateway = "1"
        tsbConfig.Enabled = isLoginSucceed And gUserName = "ADMIN"
        btnRefreshSent.Enabled = isLoginSucceed

        mnuOption.Visible = isLoginSucceed
        ' The view-job menu stays hidden whatever the login state.
        mnuViewJob.Visible = False
        mnuWRITELOGTEST.Checked = bWRITE_LOG_TEST
    End Sub

    ''' <summary>
    ''' Opens the remote connection, then refreshes the queue grid to show what is waiting.
    ''' </summary>
    Private Sub tsbConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbConnect.Click
        subConnectRPC()
        subViewMsgInQueue()
    End Sub

    ''' <summary>
    ''' Goes through subClose, so exiting from the tool strip also asks for confirmation.
    ''' </summary>
    Private Sub tsbExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbExit.Click
        subClose()
    End Sub
End Class
