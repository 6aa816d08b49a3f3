Imports CITAD.Controls
Imports CITAD.Data
Imports CITAD.Common
Imports CITAD.Core.Domain
Imports System.Security.Cryptography
Imports System.Text


Namespace CITAD.WEB.VB
''' <summary>
''' Lets the user whose login ID is held in session change their password. Page_Load resolves that
''' user and fills txtUserID. btnSave_Click then validates the form with fcnValidForm, checks the
''' old password's MD5 hash against the stored one, and passes the stored hashes to fcnComparePass.
''' fcnComparePass rejects a new password matching the current or either previous hash; otherwise
''' fcnUpdateUser rotates the hash history and saves it in a transaction. Redirects to login pass
''' False, so code after them still runs.
''' </summary>
Public Class PASSWORD_CHANGE
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shared module for the lookups in fcnLoadUser and btnSave_Click; fcnUpdateUser uses its own
    ''' instance for the transactional save.
    ''' </summary>
    Dim mdlTBLUSER As New TBLUSERModule
    ''' <summary>
    ''' Session key holding the login ID; when it is absent Page_Load sends the user back to login.
    ''' </summary>
    Const C_LOGINID As String = "gstrLoginID_ForChangePass"

#Region "METHOD"
    ''' <summary>
    ''' pass, pass1 and pass2 are the current and two previous stored hashes. Appending an empty
    ''' string turns a Nothing history value into "", so ToUpper cannot throw on it; pass gets no
    ''' such guard.
    ''' </summary>
    Private Sub fcnComparePass(ByVal pass As String, ByVal pass1 As String, ByVal pass2 As String)
        Try
            pass1 = pass1 & ""
            pass2 = pass2 & ""
            Dim passMD5Hash As String = MD5Hash(txtNewPass.Text.Trim())
            If passMD5Hash = pass.ToUpper() Or passMD5Hash = pass1.ToUpper() Or passMD5Hash = pass2.ToUpper() Then
                MessageBox1.Show("MORG135: " & clsCommon.fcnGetMessage("MORG135"), MessageBoxType.Error)

            Else
                fcnUpdateUser(Session(C_LOGINID).ToString())
            End If
        Catch ex As Exception
            MessageBox1.Show("MSG001: " & clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Hashes the ASCII bytes of the input and writes each of the 16 hash bytes as two uppercase
    ''' hex digits with no separator, giving 32 characters; a byte 0x0A becomes "0A". Returns "0" if
    ''' anything throws.
    ''' </summary>
    Public Function MD5Hash(ByVal InputStr As String) As String
        Try
            Dim md5Obj As New System.Security.Cryptography.MD5CryptoServiceProvider()
            Dim bytesToHash() As Byte = System.Text.Encoding.ASCII.GetBytes(InputStr)
            bytesToHash = md5Obj.ComputeHash(bytesToHash)
            Dim i As Integer
            ' Capacity hint only: 16*2 + 16/10 = 33.6, which CType rounds to 34.
            Dim MaxLen As Integer = CType((bytesToHash.Length * 2) + (bytesToHash.Length / 10), Integer)
            Dim sOutput As New System.Text.StringBuilder(MaxLen)
            For i = 0 To bytesToHash.Length - 1
                sOutput.Append(BitConverter.ToString(bytesToHash, i, 1))
            Next
            Return sOutput.ToString().TrimEnd(" "c)
        Catch ex As Exception
            MD5Hash = "0"
        End Try
    End Function

    ''' <summary>
    ''' Updates the user inside a transaction; if no row is found it returns without saving.
    ''' </summary>
    Private Sub fcnUpdateUser(ByVal User_id As String)
        Dim mdlTBL As New TBLUSERModule
        Try
            mdlTBL.BeginTransaction()
            Dim objUser As New TBLUSER
            objUser = mdlTBL.GetById(User_id, True)
            If objUser Is Nothing Then
                Exit Sub
            End If
            ' Each slot is copied before it is overwritten, so the oldest hash drops out and the
            ' current one becomes the first previous hash.
            objUser.PASSWORDS2 = objUser.PASSWORDS1
            objUser.PASSWORDS1 = objUser.PASSWORDS
            objUser.PASSWORDS = MD5Hash(txtNewPass.Text.Trim).ToString
            objUser.CHANGE_PASSWORD_AT_NEXT_LOGIN = "F"
            ' Application-level date string followed by the current time as HHmmss.
            objUser.LAST_TIME_CHANGE = Application("gstrCI_Date").ToString + Date.Now.ToString("HHmmss")
            mdlTBL.SaveOrUpdate(objUser)
            mdlTBL.Commit()
            MessageBox1.Show("Dbmsg22: " & clsCommon.fcnGetMessage("Dbmsg22"), MessageBoxType.Info)
        Catch ex As Exception
            If mdlTBL.HaveTransaction Then mdlTBL.Rollback()
            MessageBox1.Show("MSG001: " & clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error)
        End Try
    End Sub

    Private Sub fcnLoadUser(ByVal Userid As String)
        Try
            Dim lstUser As New List(Of TBLUSER)
            ' Apostrophes are doubled before the ID is placed in the quoted literal; with no match
            ' the page returns to login.
            lstUser = mdlTBLUSER.GetByQueryString("FROM TBLUSER WHERE USER_ID= '" & Userid.Replace("'", "''") & "'")
            If lstUser.Count > 0 Then
                txtUserID.Text = lstUser(0).ID
            Else
                Response.Redirect("frmLogin.aspx", False)
            End If
        Catch ex As Exception
            MessageBox1.Show("MSG001: " & clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Trims all four boxes in place, then requires the old, new and retyped passwords to be
    ''' non-empty and at least 6 characters, showing the first failing message and returning False.
    ''' </summary>
    Private Function fcnValidForm() As Boolean
        fcnValidForm = True
        txtUserID.Text = txtUserID.Text.Trim
        txtPasswords.Text = txtPasswords.Text.Trim
        txtNewPass.Text = txtNewPass.Text.Trim
        txtRetypeNewPass.Text = txtRetypeNewPass.Text.Trim
        If txtNewPass.Text.Trim.Length = 0 Then
            MessageBox1.Show("MUmsg10: " & clsCommon.fcnGetMessage("MUmsg10"), MessageBoxType.Error)
            Return False
        ElseIf txtPasswords.Text.Trim.Length = 0 Then
            MessageBox1.Show("MUmsg10: " & clsCommon.fcnGetMessage("MUmsg10"), MessageBoxType.Error)
            Return False
        ElseIf txtRetypeNewPass.Text.Trim.Length = 0 Then
            MessageBox1.Show("MUmsg10: " & clsCommon.fcnGetMessage("MUmsg10"), MessageBoxType.Error)
            Return False
        ElseIf txtPasswords.Text.Trim.Length < 6 Or txtNewPass.Text.Trim.Length < 6 Or txtRetypeNewPass.Text.Trim.Length < 6 Then
            MessageBox1.Show("UDMSG11: " & clsCommon.fcnGetMessage("UDMSG11"), MessageBoxType.Error)
            Return False
        End If
    End Function

    Public Sub fcnClearForm()
        txtNewPass.Text = ""
        txtPasswords.Text = ""
        txtRetypeNewPass.Text = ""
    End Sub
#End Region

    ''' <summary>
    ''' Runs on postbacks too, so txtUserID is refreshed from session before the button handlers
    ''' run.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            MessageBox1.ScriptManager1 = ScriptManager1
            If Session(C_LOGINID) IsNot Nothing Then
                fcnLoadUser(Session(C_LOGINID))
            Else
                Response.Redirect("frmLogin.aspx", False)
            End If
        Catch ex As Exception
            MessageBox1.Show("MSG001: " & clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error)
        End Try
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            If Not fcnValidForm() Then
                Exit Sub
            End If
            Dim lstUser As New List(Of TBLUSER)
            lstUser = mdlTBLUSER.GetByQueryString("FROM TBLUSER WHERE USER_ID= '" + txtUserID.Text.Trim().Replace("'", "''") & "'")
            If lstUser.Count > 0 Then
                ' The retype check runs first, so a mismatch is reported even when the old
                ' password is wrong.
                If txtNewPass.Text.Trim <> txtRetypeNewPass.Text.Trim Then
                    MessageBox1.Show("PWmsg1: " & clsCommon.fcnGetMessage("PWmsg1"), MessageBoxType.Error)
                ElseIf MD5Hash(txtPasswords.Text.Trim()) <> lstUser(0).PASSWORDS Then
                    MessageBox1.Show("PWmsg6: " & clsCommon.fcnGetMessage("PWmsg6"), MessageBoxType.Error)
                ElseIf MD5Hash(txtPasswords.Text.Trim()) = lstUser(0).PASSWORDS.ToString Then
                    fcnComparePass(lstUser(0).PASSWORDS, lstUser(0).PASSWORDS1, lstUser(0).PASSWORDS2)
                End If
            Else
                Response.Redirect("frmLogin.aspx", False)
            End If
        Catch ex As Exception
            MessageBox1.Show("MSG001: " & clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error)
        End Try
    End Sub

    Protected Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Response.Redirect("frmLogin.aspx", False)
    End Sub


    ''' <summary>
    ''' Applies the session language to both culture settings. Any exception, such as an unknown
    ''' culture name, is swallowed and the base call is then skipped.
    ''' </summary>
    Protected Overrides Sub InitializeCulture()
        Try
            If Session("gstrLanguage") IsNot Nothing Then
                Dim selectedLanguage As String = Session("gstrLanguage").ToString
                Dim ci As New System.Globalization.CultureInfo(selectedLanguage)
                System.Threading.Thread.CurrentThread.CurrentCulture = ci
                System.Threading.Thread.CurrentThread.CurrentUICulture = ci
            End If
            MyBase.InitializeCulture()
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
