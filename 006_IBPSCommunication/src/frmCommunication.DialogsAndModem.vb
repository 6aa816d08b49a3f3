' Builds the auto-mode option table for cboAutoOption, opens the database, gateway, login and
' file-request dialogs, and dials or hangs up a modem connection when the connection type is "3".
' Both database-config dialogs follow the same path: pre-fill the dialog from globals, reread the
' ini file on OK, reconnect, reset the login state to -1 and reload the main form. The modem code
' keeps one shared DUN object across calls, and fcnDisconnectDevice relies on the entry name that
' subSetVal stored on it.
Imports System.Threading
Imports Common.CommonUsing
Imports DBTools
Imports FormCommon

Partial Public Class frmCommunication
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each row's AutoType code matches its row position ("00" is row 0, "03" is row 3), which
    ''' subViewAuto relies on; the VN and EN columns hold the display text for each language.
    ''' </summary>
    Public Function fcnCreateDataTableOption() As DataTable
        Dim dt As New DataTable
        Dim dc As DataColumn
        dc = New DataColumn("AutoType")
        dc.DataType = GetType(System.String)
        dc.DefaultValue = "00"
        dt.Columns.Add(dc)

        dc = New DataColumn("VN")
        dc.DataType = GetType(System.String)
        dc.DefaultValue = "Bằng tay"
        dt.Columns.Add(dc)

        dc = New DataColumn("EN")
        dc.DataType = GetType(System.String)
        dc.DefaultValue = "Manual"
        dt.Columns.Add(dc)

        Dim dr As DataRow
        dr = dt.NewRow()
        dr("AutoType") = "00"
        dr("VN") = "Bằng tay"
        dr("EN") = "Manual"
        dt.Rows.Add(dr)


        dr = dt.NewRow()
        dr("AutoType") = "01"
        dr("VN") = "Tự động gửi"
        dr("EN") = "Auto send"
        dt.Rows.Add(dr)

        dr = dt.NewRow()
        dr("AutoType") = "02"
        dr("VN") = "Tự động nhận"
        dr("EN") = "Auto receive"
        dt.Rows.Add(dr)

        dr = dt.NewRow()
        dr("AutoType") = "03"
        dr("VN") = "Tự động gửi & nhận"
        dr("EN") = "Auto send & receive"
        dt.Rows.Add(dr)

        Return dt
    End Function

    Public Sub subViewAuto(ByVal sAuto As String)
        Dim dr As DataRow
        ' The selected index is CInt(sAuto), so "02" selects row 2; a code with no matching row
        ' leaves the selection unchanged, and dtAuto must already be filled by
        ' subCreateDataTableOption.
        For Each dr In dtAuto.Rows
            If dr("AutoType").ToString = sAuto Then
                subSetComboSelectionCallback(cboAutoOption, CInt(sAuto))
            End If
        Next
    End Sub

    Public Sub subCreateDataTableOption()
        dtAuto = fcnCreateDataTableOption()
        cboAutoOption.DataSource = dtAuto
        ' gLang must be a column name ("VN" or "EN") for the combo to show text in that language.
        cboAutoOption.DisplayMember = gLang
    End Sub


    Public Sub subShowGatewayConfig()

        If isConnectDBGateway = True Then
            Dim frm As New frmGWConfig
            frm.ShowDialog()
            frm.Dispose()
        Else
            MsgBox("Can't connect DB", MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub


    Public Sub subShowGatewayProcess()
        ' Keeps only one gateway window; a new one is created only when none exists or the
        ' previous one was closed, and an open one is left as it is.
        If IsNothing(frmGW) Then
            frmGW = New frmGateway
            frmGW.Show()
        Else
            If frmGW.IsDisposed = True Then
                frmGW = New frmGateway
                frmGW.Show()
            End If
        End If
    End Sub

    Public Sub subShowConfigDB()
        Dim frm As New FormCommon.FrmDBConfig
        frm.DatabaseType = DBType
        frm.DBServer = DBServerName
        frm.DBName = DBDatabaseName
        frm.DBUser = DBUserName
        frm.DBPass = DBPassword

        frm.FileName = "DBConfig.ini"

        frm.Text = "CITAD " & frm.Text
        frm.ShowDialog()

        ' Values are reread from the ini file the dialog saved, not from the dialog's properties;
        ' the grids are cleared only when the new connection succeeds.
        If (frm.DialogResult = Windows.Forms.DialogResult.OK) Then
            subReadConfigDB("DBConfig.ini", DBType, DBServerName, DBDatabaseName, DBUserName, DBPassword)
            Dim sResult As Boolean = fcnConnectDB()
            If sResult Then
                dgvFileQueue.Rows.Clear()
                dgvFileReceive.Rows.Clear()
            End If
            ' Setting -1 forces a new login after the database changes, before the form reloads.
            gIsLoginSucceed = -1
            subForm_Load()
        End If
        frm.Dispose()
    End Sub

    Public Sub subShowConfigDBGW()
        Dim frm As New FormCommon.FrmDBConfig
        frm.DatabaseType = DBTypeGW
        frm.DBServer = DBServerNameGW
        frm.DBName = DBDatabaseNameGW
        frm.DBUser = DBUserNameGW
        frm.DBPass = DBPasswordGW
        frm.FileName = "DBConfigGW.ini"

        frm.Text = "Gateway " & frm.Text
        frm.ShowDialog()

        If (frm.DialogResult = Windows.Forms.DialogResult.OK) Then
            subReadConfigDB("DBConfigGW.ini", DBTypeGW, DBServerNameGW, DBDatabaseNameGW, DBUserNameGW, DBPasswordGW)
            ' The DAL object is built from the new settings only on first use; an existing one is
            ' disconnected and then reconnected by fcnConnectGatewayDB.
            If (clsDALGW Is Nothing) Then
                clsDALGW = New DAL("SQL")
                clsDALGW.DBType = DBTypeGW
                clsDALGW.ServerName = DBServerNameGW
                clsDALGW.DatabaseName = DBDatabaseNameGW
                clsDALGW.UserName = DBUserNameGW
                clsDALGW.Password = DBPasswordGW
            End If

            If (clsDALGW.isConnected()) Then
                clsDALGW.Disconnect()
            End If
            Dim sResult As Boolean = fcnConnectGatewayDB()
            gIsLoginSucceed = -1
            subForm_Load()
        End If
        frm.Dispose()
    End Sub

    Public Sub subDangNhap()
        ' A value of 0 means a user is already logged in, so nothing is shown; the login dialog is
        ' expected to set 0 on success before rights are applied.
        If gIsLoginSucceed = 0 Then

        Else
            ' dang nhap
            Dim frm As New FrmDangNhap
            frm.ShowDialog()
            frm.Dispose()

            If gIsLoginSucceed = 0 Then
                subSetActionRight()
            End If


        End If
    End Sub

    Public Sub subLogoff()
        gIsLoginSucceed = -1
        subSetActionRight()
    End Sub

    Public Sub subShowRequireReceiveFile()
        Dim frm As New FrmFileReceive
        frm.isConnectRPC = isConnectRPC
        frm.ShowDialog()
        frm.Dispose()
    End Sub

#Region "Modem"
    Private Sub subSetVal(ByVal sUserName As String, ByVal sPassword As String, ByVal sPhoneNum As String, ByVal sEntryName As String, ByVal sModerm_Type As String)
        DUN.sUserName = sUserName
        DUN.sPassword = sPassword
        DUN.sPhoneNum = sPhoneNum
        DUN.sEntryName = sEntryName

        ' The entry is created with the same values just stored on DUN, and sEntryName is later
        ' used by fcnDisconnectDevice.
        DUN.CreateEntryName_new(sEntryName, DUN.sPhoneNum, DUN.sUserName, DUN.sPassword, sModerm_Type)
    End Sub
    ''' <summary>
    ''' Returns 0 when already connected, newly dialled or not in dial-up mode (type not "3"), and
    ''' -1 on a failed dial or an exception.
    ''' </summary>
    Public Function fcnConnectDevice() As Integer
        Dim result As Integer = -1
        Dim sResult As Boolean = False

        Try
            If gCONNECT_TYPE = "3" Then
                If (Not DUN Is Nothing) Then
                    If (DUN.isConnect(sDialName) = True) Then
                        Return 0
                    End If
                Else
                    DUN = New LDial
                End If
                subSetVal(gDialup_User, gDialup_Password, gPHONE_NUMBER, sDialName, gMODEM_TYPE)

                ' Any existing session for the entry is hung up between one-second pauses before a
                ' fresh dial.
                Thread.Sleep(1000)
                DUN.Hangup(sDialName)
                Thread.Sleep(1000)
                If (DUN.Dialup(sDialName) = True) Then
                    result = 0
                Else
                    Threading.Thread.Sleep(10)
                    DUN.Hangup(sDialName)
                    ' Dropping DUN after a failed dial makes the next call create a new LDial.
                    DUN = Nothing
                    Threading.Thread.Sleep(10)
                End If
            Else
                result = 0
            End If
        Catch ex As Exception
            result = -1
            Dim sMsg As String
            If gLang = "VN" Then
                sMsg = "Kiểm tra lại kết nối Dialup"
            Else
                sMsg = "Check connection Dialup"
            End If

            subShowFormMessage(sMsg)

            subWriteLog(("fcnConnectDevice"), ex.ToString)
            If Not DUN Is Nothing Then
                DUN.Hangup(sDialName)
            End If

        End Try
        Return result
    End Function

    Public Function fcnDisconnectDevice() As Integer
        Dim result As Integer = -1
        If Not DUN Is Nothing Then
            ' Returns 0 only when a DUN object exists and Hangup reports success; with no DUN the
            ' result stays -1.
            If DUN.Hangup(DUN.sEntryName) Then
                result = 0
            End If
            Threading.Thread.Sleep(100)
        End If
        Return result
    End Function
#End Region

End Class
