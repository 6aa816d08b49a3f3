' A configuration form for the communication settings: two server address/port pairs, connection
' type, block size, dial-up account, modem, message count, auto-connect time and key serial, all
' held in shared global variables. On load, subFormLoad fills the modem list from LDial and copies
' the globals into the controls. The connection-type radio buttons enable the dial-up fields and
' preset the block size. Saving validates the inputs and writes fourteen UPDATE statements against
' tblENV_CONTROL in one batch. Only when that batch reports success are the globals overwritten
' and the form closed.
Option Strict Off
Option Explicit On
Imports DBTools
Imports Common
Partial Public Class frmComConfig
    ''' <summary>
    ''' Created anew on each call to subViewFormIkey and disposed once its modal dialog returns.
    ''' </summary>
    Dim frmIKey As FrmChoose_KEY
    ''' <summary>
    ''' Device names returned by LDial.GetListDevice, copied one by one into cboModem.
    ''' </summary>
    Dim arrModerm() As String

    ''' <summary>
    ''' Errors are logged and swallowed, so form loading continues even if device enumeration fails.
    ''' </summary>
    Public Sub subInitComboModerm()
        Try
            Dim objCallCom232 As New LDial
            arrModerm = objCallCom232.GetListDevice()
            ' With no device list, gMODEM_TYPE is blanked and the combo stays empty, so a later
            ' save stores an empty MODEM_TYPE.
            If arrModerm Is Nothing = True Then
                gMODEM_TYPE = ""
                Exit Sub
            End If
            Dim i As Integer

            For i = 0 To arrModerm.Length - 1
                cboModem.Items.Add(arrModerm(i))
            Next
            objCallCom232 = Nothing

            ' The saved modem is preselected only if its name exactly matches one of the listed
            ' devices; otherwise the combo text is left unset.
            If cboModem.Items.Contains(gMODEM_TYPE) = True Then
                cboModem.Text = gMODEM_TYPE
            End If
        Catch ex As Exception
            CommonUsing.subWriteLog(New String() {"frmComConfig.subInitComboModerm", ex.ToString})
        End Try
    End Sub
    Public Sub subFormLoad()
        Dim BlockS As Decimal
        ' Called outside this method's Try because subInitComboModerm handles its own exceptions.
        subInitComboModerm()
        Try
            txtIP.Text = mdlIBPS_Tux.IP_SERVER
            txtPort.Text = mdlIBPS_Tux.PORT
            txtIP2.Text = mdlIBPS_Tux.IP2_SERVER
            txtPort2.Text = mdlIBPS_Tux.PORT2
            ' Only the upper bound is clamped, and the clamped value is written back to
            ' gBLOCK_SIZE, so the global matches what the control shows. For example, a stored
            ' 100000 with a Maximum of 80000 becomes 80000 in both places.
            If CLng(gBLOCK_SIZE) > nudRate.Maximum Then
                BlockS = nudRate.Maximum
                gBLOCK_SIZE = BlockS.ToString
            End If
            nudRate.Value = CInt(gBLOCK_SIZE)
            nudAuto.Value = gAuto_Connect
            txtDialupUser.Text = gDialup_User
            txtDialupPass.Text = gDialup_Password
            nudMessages_Num.Value = gMESSAGES_NUM
            ' Connection type codes: "1" leased line, "2" ADSL, "3" dial-up. Modem, phone, user
            ' and password are editable only for dial-up.
            rdoLeasedline.Checked = (gCONNECT_TYPE = "1")
            rdoADSL.Checked = (gCONNECT_TYPE = "2")
            rdoDialup.Checked = (gCONNECT_TYPE = "3")
            cboModem.Enabled = rdoDialup.Checked
            txtPhone.Enabled = rdoDialup.Checked
            txtDialupUser.Enabled = rdoDialup.Checked
            txtDialupPass.Enabled = rdoDialup.Checked
            ' Setting Checked in code does not raise the radio buttons' Click handlers, so
            ' subConnectOption is not run here. For an empty type, dial-up gets selected while its
            ' fields stay disabled from the lines above.
            If gCONNECT_TYPE = "" Then
                MsgBox("Chưa thiết lập tham số cho loại kết nối !", MsgBoxStyle.Exclamation, Me.Text)
                rdoDialup.Checked = True
            ElseIf gCONNECT_TYPE = "1" Then
                rdoLeasedline.Checked = True
                txtPhone.Enabled = False
                txtPhone.Text = ""
            ElseIf gCONNECT_TYPE = "2" Then
                rdoADSL.Checked = True
                txtPhone.Enabled = False
                txtPhone.Text = ""
            Else
                rdoDialup.Checked = True
                txtPhone.Enabled = True
                txtPhone.Text = ""
            End If
            ' The phone text cleared in each branch is replaced here, so the stored number is
            ' shown whatever the connection type.
            txtPhone.Text = gPHONE_NUMBER
            txtIKEY_SERIAL.Text = gIKEY_SERIAL
        Catch ex As Exception
            CommonUsing.subWriteLog(New String() {"frmComConfig.subFormLoad", ex.ToString})
        End Try
    End Sub

    Private Sub frmComConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        subFormLoad()
    End Sub
    ''' <summary>
    ''' Validation runs in a fixed order: address and port fields first, before any database object
    ''' exists. Then the dial-up fields, only when dial-up is selected. Then the message count.
    ''' PERIOD_NORMAL is not editable on this form and is rewritten with its current global value.
    ''' </summary>
    Public Sub subUpdateConfig()
        Dim strIP_ADD As String = ""
        Dim strPort As String = ""
        Dim strIP_ADD2 As String = ""
        Dim strPort2 As String = ""

        Dim strPERIOD_NORMAL As String = gPERIOD_NORMAL
        Dim strCONNECT_TYPE As String = ""
        Dim strBLOCK_SIZE As String = ""
        Dim strPHONE_NUMBER As String = ""
        Dim strMESSAGES_NUM As String = ""
        Dim strIKEY_SERIAL As String = ""
        Dim strDIALUP_PASS As String = ""
        Dim strDIALUP_USER As String = ""
        Dim strMODEM_TYPE As String = ""
        Dim iTime_Auto As Integer
        Dim sSQL(13) As String
        strIP_ADD = txtIP.Text.Trim
        strPort = txtPort.Text.Trim
        strIP_ADD2 = txtIP2.Text.Trim
        strPort2 = txtPort2.Text.Trim

        strBLOCK_SIZE = nudRate.Value.ToString
        strMODEM_TYPE = cboModem.Text

        iTime_Auto = CType(nudAuto.Value, Integer)
        ' All four address and port fields are required, including the second server pair.
        If (strIP_ADD = "" Or strIP_ADD2 = "" Or strPort = "" Or strPort2 = "") Then
            If CommonUsing.gLang = "VN" Then
                MsgBox("Kiểm tra lại số Địa chỉ kết nối", MsgBoxStyle.Exclamation, Me.Text)
            Else
                MsgBox("Address connection is invalid", MsgBoxStyle.Exclamation, Me.Text)
            End If
            txtPhone.Focus()
            Exit Sub
        End If
        ' Connection settings come from CommonUsing. The Finally below disconnects and disposes
        ' this object on every path, including the Exit Sub calls inside the Try.
        With New DBTools.DAL("SQL")
            .DBType = CommonUsing.DBType
            .DatabaseName = CommonUsing.DBDatabaseName
            .UserName = CommonUsing.DBUserName
            .Password = CommonUsing.DBPassword
            .ServerName = CommonUsing.DBServerName

            ' The connection is opened before the remaining validation, so a rejected dial-up or
            ' message-count input still opens and closes it.
            If .isConnected = False Then .Connect()
            Try

            If rdoLeasedline.Checked = True Then strCONNECT_TYPE = "1"
            If rdoADSL.Checked = True Then strCONNECT_TYPE = "2"
            If rdoDialup.Checked = True Then
                strCONNECT_TYPE = "3"
                If txtPhone.Text.Trim.Length = 0 Then
                    If CommonUsing.gLang = "VN" Then
                        MsgBox("Kiểm tra lại số điện thoại", MsgBoxStyle.Exclamation, Me.Text)
                    Else
                        MsgBox("Phone is invalid", MsgBoxStyle.Exclamation, Me.Text)
                    End If

                    txtPhone.Focus()
                    Exit Sub
                End If
                If txtDialupUser.Text.Trim.Length = 0 Then
                    If CommonUsing.gLang = "VN" Then
                        MsgBox("Kiểm tra lại Tên truy cập", MsgBoxStyle.Exclamation, Me.Text)
                    Else
                        MsgBox("User connect is invalid", MsgBoxStyle.Exclamation, Me.Text)
                    End If

                    txtDialupUser.Focus()
                    Exit Sub
                End If
                If txtDialupPass.Text.Trim.Length = 0 Then
                    If CommonUsing.gLang = "VN" Then
                        MsgBox("Kiểm tra lại Mật khẩu kết nối", MsgBoxStyle.Exclamation, Me.Text)
                    Else
                        MsgBox("Password connect is invalid", MsgBoxStyle.Exclamation, Me.Text)
                    End If

                    txtDialupPass.Focus()
                    Exit Sub
                End If

            End If
            ' Accepts 1 through 20 inclusive; for example, 0 and 21 are both rejected.
            If (CInt(nudMessages_Num.Value.ToString) <= 0 Or CInt(nudMessages_Num.Value.ToString) > 20) Then
                If CommonUsing.gLang = "VN" Then
                    MsgBox("Kiểm tra lại số tin điện", MsgBoxStyle.Exclamation, Me.Text)
                Else
                    MsgBox("Message num is invalid", MsgBoxStyle.Exclamation, Me.Text)
                End If

                nudMessages_Num.Focus()
                Exit Sub
            End If

            strPHONE_NUMBER = txtPhone.Text.Trim
            ' User and password are checked in trimmed form above but stored exactly as typed,
            ' while the phone number is stored trimmed.
            strDIALUP_USER = txtDialupUser.Text
            strDIALUP_PASS = txtDialupPass.Text
            strMESSAGES_NUM = nudMessages_Num.Value.ToString
            strIKEY_SERIAL = txtIKEY_SERIAL.Text

            ' Each setting is a row of tblENV_CONTROL, selected by TYPE, with its value stored as
            ' text. Free-text values have single quotes doubled. Values built from numeric
            ' controls or fixed codes are inserted without that step.
            sSQL(0) = "UPDATE tblENV_CONTROL SET VALUE='" & Replace(strIP_ADD, "'", "''") & "' WHERE TYPE = 'IP_ADDRESS'  "
            sSQL(1) = "UPDATE tblENV_CONTROL SET VALUE='" & Replace(strPort, "'", "''") & "' WHERE TYPE = 'PORT_NUMBER' "
            sSQL(2) = "UPDATE tblENV_CONTROL SET VALUE='" & strBLOCK_SIZE & "' WHERE TYPE = 'BLOCK_SIZE'"
            sSQL(3) = "UPDATE tblENV_CONTROL SET VALUE='" & strPERIOD_NORMAL & "' WHERE TYPE = 'PERIOD_NORMAL'"
            sSQL(4) = "UPDATE tblENV_CONTROL SET VALUE='" & strCONNECT_TYPE & "' WHERE TYPE = 'CONNECT_TYPE'"
            sSQL(5) = "UPDATE tblENV_CONTROL SET VALUE='" & Replace(strPHONE_NUMBER, "'", "''") & "' WHERE TYPE = 'PHONE_NUMBER'"
            sSQL(6) = "UPDATE tblENV_CONTROL SET VALUE='" & strMESSAGES_NUM & "' WHERE TYPE = 'MESSAGES_NUM'"
            sSQL(7) = "UPDATE tblENV_CONTROL SET VALUE='" & Replace(strIKEY_SERIAL, "'", "''") & "' WHERE TYPE = 'IKEY_SERIAL'"
            sSQL(8) = "UPDATE tblENV_CONTROL SET VALUE='" & Replace(strDIALUP_USER, "'", "''") & "' WHERE TYPE = 'DIALUP_USER'"
            ' Only the encrypted password is stored, while gDialup_Password below keeps the plain
            ' text typed by the user.
            sSQL(9) = "UPDATE tblENV_CONTROL SET VALUE='" & Replace(CommonUsing.EncryptText2(strDIALUP_PASS), "'", "''") & "' WHERE TYPE = 'DIALUP_PASS'"
            sSQL(10) = "UPDATE tblENV_CONTROL SET VALUE='" & Replace(strIP_ADD2, "'", "''") & "' WHERE TYPE = 'IP2_ADDRESS'"
            sSQL(11) = "UPDATE tblENV_CONTROL SET VALUE='" & Replace(strPort2, "'", "''") & "' WHERE TYPE = 'PORT2_NUMBER'"
            sSQL(12) = "UPDATE tblENV_CONTROL SET VALUE='" & Replace(strMODEM_TYPE, "'", "''") & "' WHERE TYPE = 'MODEM_TYPE'"
            sSQL(13) = "UPDATE tblENV_CONTROL SET VALUE='" & iTime_Auto.ToString & "' WHERE TYPE = 'TIME_AUTO'"

            Try
                If .isConnected = False Then .Connect()

                ' The globals are updated only when the batch returns True. On False or on an
                ' exception, they keep their old values and the form stays open for another
                ' attempt.
                If .ExecNonQueries(sSQL, True) = True Then
                    mdlIBPS_Tux.IP_SERVER = strIP_ADD
                    mdlIBPS_Tux.PORT = strPort
                    mdlIBPS_Tux.IP2_SERVER = strIP_ADD2
                    mdlIBPS_Tux.PORT2 = strPort2
                    gBLOCK_SIZE = strBLOCK_SIZE
                    gPERIOD_NORMAL = strPERIOD_NORMAL
                    gCONNECT_TYPE = strCONNECT_TYPE
                    gPHONE_NUMBER = strPHONE_NUMBER
                    gMESSAGES_NUM = CInt(strMESSAGES_NUM)
                    gIKEY_SERIAL = strIKEY_SERIAL
                    gDialup_User = strDIALUP_USER
                    gDialup_Password = strDIALUP_PASS
                    gMODEM_TYPE = strMODEM_TYPE
                    gAuto_Connect = iTime_Auto
                    ' The message object is created with "CI" if it does not exist yet, and its
                    ' isValidIkey flag is set to False after every successful save.
                    If clsMess_Con Is Nothing = True Then
                        clsMess_Con = New objMESSAGE("CI")
                    End If
                    clsMess_Con.isValidIkey = False
                    Me.Close()
                Else
                    If CommonUsing.gLang = "VN" Then
                        MsgBox("Cập nhật thông tin không thành công", MsgBoxStyle.Exclamation, Me.Text)
                    Else
                        MsgBox("Update data fail", MsgBoxStyle.Exclamation, Me.Text)
                    End If
                End If

            Catch ex As Exception
                CommonUsing.subWriteLog(New String() {"frmComConfig.subUpdateConfig", ex.ToString})
                If CommonUsing.gLang = "VN" Then
                    MsgBox("Cập nhật thông tin không thành công", MsgBoxStyle.Exclamation, Me.Text)
                Else
                    MsgBox("Update data fail", MsgBoxStyle.Exclamation, Me.Text)
                End If
            End Try
            Finally
                .Disconnect()
                .Dispose()
            End Try

        End With
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Saving goes through subUpdateConfig, which closes the form only on success.
        subUpdateConfig()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' Closes without saving, so unsaved edits in the controls are discarded.
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
        End Try
    End Sub
    ''' <summary>
    ''' Presets the block size for the chosen type: 4000 for dial-up, 10000 for ADSL and 80000 for
    ''' leased line. This overwrites any value the user typed. Each preset must lie within nudRate's
    ''' range, or the assignment throws, and nothing here catches it.
    ''' </summary>
    Public Sub subConnectOption()

        If rdoDialup.Checked = True Then nudRate.Value = 4000
        If rdoADSL.Checked = True Then nudRate.Value = 10000
        If rdoLeasedline.Checked = True Then nudRate.Value = 80000
        cboModem.Enabled = rdoDialup.Checked
        txtPhone.Enabled = rdoDialup.Checked
        txtDialupUser.Enabled = rdoDialup.Checked
        txtDialupPass.Enabled = rdoDialup.Checked
    End Sub
    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' After the modal key dialog closes, the text box is refreshed from gIKEY_SERIAL. The serial
    ''' reaches the database only when Save succeeds.
    ''' </summary>
    Public Sub subViewFormIkey()
        frmIKey = New FrmChoose_KEY
        frmIKey.ShowDialog()
        frmIKey.Dispose()
        txtIKEY_SERIAL.Text = gIKEY_SERIAL
    End Sub
    Private Sub btnIKEY_SERIAL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIKEY_SERIAL.Click
        subViewFormIkey()
    End Sub

    ''' <summary>
    ''' All three connection-type buttons route to subConnectOption, and only user clicks trigger
    ''' it.
    ''' </summary>
    Private Sub rdoADSL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles rdoADSL.Click

        subConnectOption()
    End Sub

    Private Sub rdoDialup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
           Handles rdoDialup.Click

        subConnectOption()
    End Sub

    Private Sub rdoLeasedline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles rdoLeasedline.Click

        subConnectOption()
    End Sub


End Class
