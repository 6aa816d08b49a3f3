Imports DBTools
Imports System.Data.SqlClient
Imports Common.CommonUsing
Imports Common
''' <summary>
''' Lets the signed-in user change their password after checking the form against password hashes
''' held in session globals. isValidForm runs the checks, and subSave runs only when they all pass.
''' subSave writes the new MD5 hash and moves the older hashes down a three-slot history in tblUser.
''' On success it applies the same move to gPass, gPass1 and gPass2, so later checks in the session
''' use current values. Pressing Enter moves focus field by field, and Enter in the confirm box
''' saves.
''' </summary>
Public Class FrmDoiMatKhau
    ''' <summary>
    ''' Returns False at the first failing check and focuses the field to correct, so only one
    ''' message shows at a time.
    ''' </summary>
    Public Function isValidForm() As Boolean
        If MD5Hash(txtOldPass.Text) <> gPass Then
            MsgBox("Nhập lại mật khẩu hiện tại", MsgBoxStyle.Exclamation, Me.Text)
            txtOldPass.Focus()
            Return False
        End If

        ' The trimmed new password's hash must differ from the current hash and the two before it.
        If (MD5Hash(txtNewPass.Text.Trim) = gPass) Or (MD5Hash(txtNewPass.Text.Trim) = gPass1) Or (MD5Hash(txtNewPass.Text.Trim) = gPass2) Then
            MsgBox("Mật khẩu mới không trùng với mật khẩu 3 lần gần nhất", MsgBoxStyle.Exclamation, Me.Text)
            txtNewPass.Focus()
            Return False
        End If

        ' This runs after the history check, so an empty entry can fail that check first.
        If ((Me.txtNewPass.Text.Trim) = "") Then
            MsgBox("Nhập lại mật khẩu mới", MsgBoxStyle.Exclamation, Me.Text)
            txtNewPass.Focus()
            Return False
        ElseIf Not ((Me.txtNewPass.Text) = (Me.txtConfirm.Text)) Then
            MsgBox("Nhập lại mật khẩu mới", MsgBoxStyle.Exclamation, Me.Text)
            txtConfirm.Focus()
            Return False
        End If
       
        Return True
    End Function

    Public Sub subSave()
        If Not isValidForm() Then Exit Sub
        ' LAST_TIME_CHANGE is gTRX_DATE followed by the time, so 14:05:09 appends 140509. The
        ' history columns shift correctly because standard SQL evaluates each right-hand side
        ' against the row as it was before the update.
        Dim strSQL As String = "UPDATE tblUser SET Change_PassWord_At_Next_Login='F', LAST_TIME_CHANGE='" & Replace(gTRX_DATE, "'", "''") & _
            Now.ToString("HHmmss") & _
            "',PASSWORDS2=PASSWORDS1, PASSWORDS1=PASSWORDS,PASSWORDS='" & MD5Hash(Me.txtNewPass.Text.Trim) & _
            "' WHERE USER_ID='" & Replace(gUserName, "'", "''") & "'"
        If Not clsDAL.isConnected Then
            clsDAL.Connect()
        End If
        ' The globals shift only after the update succeeds, keeping them in line with the table.
        If clsDAL.ExecNonQuery(strSQL, True) Then
            gPass2 = gPass1
            gPass1 = gPass
            gPass = MD5Hash(Me.txtNewPass.Text.Trim)
            gIsLoginSucceed = 0
            MsgBox("Đổi mật khẩu thành công", MsgBoxStyle.Information, Me.Text)
            Me.Close()
        Else
            MsgBox("Đổi mật khẩu không thành công", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        subSave()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub FrmChangePass_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.txtTenDangNhap.Text = gUserName
        Me.txtOldPass.Focus()
    End Sub

#Region "Roi chuot"
    Private Sub txtTenDangNhap_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTenDangNhap.KeyDown
        If e.KeyCode = Keys.Enter Then
            Me.txtOldPass.Focus()
        End If
    End Sub

    Private Sub txlOldPass_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtOldPass.KeyDown
        If e.KeyCode = Keys.Enter Then
            Me.txtNewPass.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter in the confirm box saves directly, running validation first.
    ''' </summary>
    Private Sub txtConfirm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtConfirm.KeyDown
        If e.KeyCode = Keys.Enter Then
            subSave()
        End If
    End Sub

    Private Sub txtNewPass_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNewPass.KeyDown
        If e.KeyCode = Keys.Enter Then
            Me.txtConfirm.Focus()
        End If
    End Sub
#End Region
End Class
