Imports CITAD.Common
Imports CITAD.Core
Imports System.Globalization
Imports System.Threading
Imports CITAD.Data
Imports CITAD.Core.Domain
Imports System.Data

Namespace CITAD.WEB.VB
Partial Class ChangePass
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Page Load of the Web Form.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Button state is recomputed from the user's rights on every request, postbacks included,
        ' so it is already set before any click handler runs.
        subSetButtons()

    End Sub
    ''' <summary>
    ''' Compute MD5 hash.
    ''' </summary>
    ''' <param name="InputStr">The input string.</param>
    ''' <returns>The hash string.</returns>
    Public Function MD5Hash(ByVal InputStr As String) As String
        Try
            Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider()
            Dim bytValue() As Byte
            Dim bytHash() As Byte
            ' ASCII encoding turns any non-ASCII character into '?', so passwords that differ only
            ' in such characters produce the same hash.
            bytValue = System.Text.Encoding.ASCII.GetBytes(InputStr)
            bytHash = md5.ComputeHash(bytValue)
            ' This is only a capacity hint: MD5 yields 16 bytes, so 16*2 + 16/10 = 33.6, which
            ' CInt rounds to 34.
            Dim HashSize As Integer = CInt(bytHash.Length * 2 + bytHash.Length / 10)
            Dim sb As New System.Text.StringBuilder(HashSize)
            Dim i As Integer
            For i = 0 To bytHash.Length - 1
                ' BitConverter.ToString on a single byte gives two uppercase hex digits with no
                ' dash (byte 0x0A appends "0A"), so the result is a 32-character uppercase hex
                ' string.
                sb.Append(System.BitConverter.ToString(bytHash, i, 1))
            Next i
            Return sb.ToString().TrimEnd(" "c)
        Catch ex As Exception
            ' Any failure yields the literal "0", which callers then compare like any other hash.
            Return "0"
        End Try
    End Function
    ''' <summary>
    ''' Check 3 lastest password
    ''' </summary>
    ''' <param name="pass">Password current</param>
    ''' <param name="pass1">Password 1</param>
    ''' <param name="pass2">Password 2</param>
    ''' <returns>Boolean</returns>
    Private Function fcnComparePass(ByVal pass As String, ByVal pass1 As String, ByVal pass2 As String) As Boolean
        Try
            ' Appending "" turns a Nothing history value into an empty string, so ToUpper below
            ' works when the user has fewer than three stored passwords.
            pass1 = pass1 & ""
            pass2 = pass2 & ""
            ' The new password is read from the text box here, not passed in, so this function
            ' depends on the posted form.
            Dim strSecPass As String = MD5Hash(txtPassNew.Text.Trim())
            ' Stored values are uppercased to match MD5Hash's uppercase hex, and a match with the
            ' current or either of the two previous hashes rejects the new password.
            If strSecPass = pass.ToUpper() Or strSecPass = pass1.ToUpper() Or strSecPass = pass2.ToUpper() Then
                MessageBox1.Show("MORG125: " & clsCommon.fcnGetMessage("MORG125"), MessageBoxType.Error)
                Return False
            End If
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Save data
    ''' </summary>
    Private Sub subSave()
        ' The login ID must be in Session. This line runs outside the Try, so a missing value is
        ' not rolled back here but is caught by btnSave_Click.
        Dim strLoginID As String = Session("gstrLoginID").ToString()
        Dim objTBLUSERModule As New TBLUSERModule
        Try
            ' The transaction opens before validation, so each early exit below rolls back before
            ' leaving.
            objTBLUSERModule.BeginTransaction()
            Dim objTBLUSER As New TBLUSER
            objTBLUSER = objTBLUSERModule.GetById(strLoginID)


            'Neu mat khau nhap lai khong dung
            If (txtPassNew.Text.Trim() <> txtPassNewReInput.Text.Trim()) Then
                MessageBox1.Show("PWmsg1: " & clsCommon.fcnGetMessage("PWmsg1"), MessageBoxType.Error)
                If (objTBLUSERModule.HaveTransaction = True) Then
                    objTBLUSERModule.Rollback()
                End If
                Exit Sub
            End If

            'Neu mat khau sai
            If (MD5Hash(txtPassword.Text.Trim()) <> objTBLUSER.PASSWORDS) Then
                MessageBox1.Show("PWMSG6: " & clsCommon.fcnGetMessage("PWmsg6"), MessageBoxType.Error)
                If (objTBLUSERModule.HaveTransaction = True) Then
                    objTBLUSERModule.Rollback()
                End If
                Exit Sub
            End If

            'Neu trong le thu 3 lan gan nhat 
            'ap dung mat khau cu
            If (MD5Hash(txtPassword.Text.Trim()) = objTBLUSER.PASSWORDS.ToString()) Then
                ' This passes the current hash and the two previous ones, so the new password must
                ' differ from all three.
                If (fcnComparePass(objTBLUSER.PASSWORDS, objTBLUSER.PASSWORDS1, objTBLUSER.PASSWORDS2) = False) Then
                    If (objTBLUSERModule.HaveTransaction = True) Then
                        objTBLUSERModule.Rollback()
                    End If
                    Exit Sub
                End If
            End If

            'Cap nha pass trong database
            objTBLUSER.PASSWORDS2 = objTBLUSER.PASSWORDS1
            objTBLUSER.PASSWORDS1 = objTBLUSER.PASSWORDS
            objTBLUSER.PASSWORDS = MD5Hash(txtPassNew.Text.Trim)


            objTBLUSERModule.SaveOrUpdate(objTBLUSER)

            ' Commit happens only after SaveOrUpdate succeeds. Any exception rolls back and is
            ' rethrown to btnSave_Click.
            objTBLUSERModule.Commit()

            MessageBox1.Show("DBMSG22: " & clsCommon.fcnGetMessage("Dbmsg22"), MessageBoxType.Error)

        Catch ex As Exception

            If (objTBLUSERModule.HaveTransaction = True) Then
                objTBLUSERModule.Rollback()
            End If

            Throw ex

        End Try
    End Sub
    ''' <summary>
    ''' Check if the form is valid.
    ''' </summary>
    ''' <returns>True if the form is valid.</returns>
    Private Function fcnValidForm() As Boolean
        ' The untrimmed text is tested, so a field of only spaces passes here even though subSave
        ' trims it to an empty string before hashing.
        If txtPassword.Text = "" Or txtPassNew.Text = "" Or txtPassNewReInput.Text = "" Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Saving the data.
    ''' </summary>
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' When a field is empty, the handler returns with no message.
            If (fcnValidForm()) Then
                subSave()
            End If
        Catch ex As Exception

            ' Every exception from subSave ends here as the generic MSG001 message, including the
            ' rethrown database errors.
            MessageBox1.Show("MSG001: " & clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error)

        End Try
    End Sub
    ''' <summary>
    ''' Closing the form.
    ''' </summary>
    Protected Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Response.Redirect("~/Default.aspx")
    End Sub
    ''' <summary>
    ''' Setting the buttons.
    ''' </summary>
    Private Sub subSetButtons()
        Dim strLoginID As String = CStr(Session("gstrLoginID"))
        ' Rights are looked up for function 74 and this login.
        Dim intFunctionID As Integer = 74
        Dim strRight As String = clsCommon.fcnGetActionRight(strLoginID, intFunctionID)
        ' Substring matching decides the outcome: without "EDIT", Save is disabled; with "EDIT"
        ' anywhere in the string, Save is enabled regardless of "VIEW". Close is enabled in every
        ' case.
        If (strRight.IndexOf("VIEW") < 0 And strRight.IndexOf("EDIT") < 0) Then
            btnSave.Enabled = False
            btnClose.Enabled = True
        End If
        If (strRight.IndexOf("VIEW") > -1 And strRight.IndexOf("EDIT") < 0) Then
            btnSave.Enabled = False
            btnClose.Enabled = True
        End If
        If (strRight.IndexOf("EDIT") > -1) Then
            btnSave.Enabled = True
            btnClose.Enabled = True
        End If
    End Sub


    'Set the culture
    Protected Overrides Sub InitializeCulture()
        Try
            ' The session language is applied before the base call so the page renders in that
            ' culture. An invalid culture name throws, and the empty Catch swallows it, which
            ' leaves the default culture and skips MyBase.InitializeCulture.
            If Not (Session("gstrLanguage") Is Nothing) Then
                Dim strLanguage As String = Session("gstrLanguage").ToString
                Dim culture As New CultureInfo(strLanguage)
                Thread.CurrentThread.CurrentCulture = culture
                Thread.CurrentThread.CurrentUICulture = culture
            End If
            MyBase.InitializeCulture()
        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace
