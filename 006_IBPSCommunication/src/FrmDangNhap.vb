Imports Common.CommonUsing

''' <summary>
''' Log-in: the user and password are checked against TBLUSER (passwords kept as MD5Hash, the
''' last three in PASSWORDS, PASSWORDS1, PASSWORDS2, as FrmDoiMatKhau rotates them). On success the
''' session globals are set and gIsLoginSucceed is 0; a user who must change the password at this
''' log-in is logged in only once FrmDoiMatKhau has saved a new one.
''' </summary>
Public Class FrmDangNhap

    Private Sub FrmDangNhap_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If gLang = "EN" Then
            Me.Text = "Log in"
            lblUserName.Text = "User name"
            lblPassword.Text = "Password"
            btnLogin.Text = "Log in"
            btnClose.Text = "Close"
        End If
        txtUserName.Text = gUserName
    End Sub

    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        subLogin()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub txtUserName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUserName.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            Me.txtPassword.Focus()
        End If
    End Sub

    Public Sub subLogin()
        Dim sUserName As String = txtUserName.Text.Trim.ToUpper
        If sUserName = "" Then
            MsgBox(IIf(gLang = "EN", "Enter the user name", "Nhập tên đăng nhập"), MsgBoxStyle.Exclamation, Me.Text)
            txtUserName.Focus()
            Exit Sub
        End If
        Try
            If Not clsDAL.isConnected Then
                clsDAL.Connect()
            End If
            ' The DAL takes SQL as plain text only, so the user is picked out of the rows here
            ' rather than by a value in the statement.
            Dim dtUser As DataTable = clsDAL.ExecQuery("SELECT USER_ID, PASSWORDS, PASSWORDS1, PASSWORDS2, CHANGE_PASSWORD_AT_NEXT_LOGIN FROM TBLUSER", "TBLUSER")
            Dim drUser As DataRow = Nothing
            For Each dr As DataRow In dtUser.Rows
                If dr("USER_ID").ToString.Trim.ToUpper = sUserName Then
                    drUser = dr
                    Exit For
                End If
            Next
            If drUser Is Nothing OrElse drUser("PASSWORDS").ToString.Trim <> MD5Hash(txtPassword.Text) Then
                gIsLoginSucceed = -1
                MsgBox(IIf(gLang = "EN", "Wrong user name or password", "Tên đăng nhập hoặc mật khẩu không đúng"), MsgBoxStyle.Exclamation, Me.Text)
                txtPassword.SelectAll()
                txtPassword.Focus()
                Exit Sub
            End If

            gUserName = sUserName
            gPass = drUser("PASSWORDS").ToString.Trim
            gPass1 = drUser("PASSWORDS1").ToString.Trim
            gPass2 = drUser("PASSWORDS2").ToString.Trim
            If drUser("CHANGE_PASSWORD_AT_NEXT_LOGIN").ToString.Trim.ToUpper = "T" Then
                ' FrmDoiMatKhau sets gIsLoginSucceed to 0 once the new password is saved.
                gIsLoginSucceed = -1
                Me.Hide()
                Dim frmDoiMK As New FrmDoiMatKhau
                frmDoiMK.ShowDialog()
                frmDoiMK.Dispose()
            Else
                gIsLoginSucceed = 0
            End If
            Me.Close()
        Catch ex As Exception
            subWriteLog("FrmDangNhap.subLogin", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        End Try
    End Sub

End Class
