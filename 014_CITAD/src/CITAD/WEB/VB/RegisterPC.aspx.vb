' Registers a computer as a TBLHDD_SERIAL row holding a computer name, a serial or MAC value and a
' lock flag. There are two paths. The button path reads the hidden fields hidComputerName and
' hidMAC, checks for a duplicate serial inside a transaction, saves an unlocked row and reports in
' lblResult. The manual path reads typed text boxes, sets the lock flag from radio buttons and
' reports through MessageBox1. InitializeCulture applies the session language to the request
' thread before the page handlers run.
#Region "Imports"

Imports CITAD.Controls
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Math
Imports CITAD.Data
Imports CITAD.Core.Domain
Imports CITAD.Common

#End Region

#Region "Translate Zone"
Namespace CITAD.WEB.VB
Partial Class RegisterPC
    Inherits System.Web.UI.Page

#Region "Functions"

    ''' <summary>
    ''' check information valid
    ''' </summary>
    Private Function fcnValidForm() As Boolean
        ' If either hidden value is an empty string, the red MSG504 text is shown and btnOK_Click
        ' skips registration.
        If (hidComputerName.Value = "" Or hidMAC.Value = "") Then
            lblResult.ForeColor = Drawing.Color.Red
            lblResult.Text = clsCommon.fcnGetMessage("MSG504")
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' register pc
    ''' </summary>
    Private Sub subRegisterPC(ByVal i_strComputerName As String, ByVal i_strMAC As String)

        Dim hddYourRegisterModule As New TBLHDD_SERIALModule
        hddYourRegisterModule.BeginTransaction()

        Try
            Dim hddRegister As New TBLHDD_SERIAL
            ' The serial is trimmed and each single quote is doubled, so a value like O'X becomes
            ' O''X inside the quoted literal. The lookup runs inside the transaction opened above.
            Dim lstHDD_SERIAL As List(Of TBLHDD_SERIAL) = hddYourRegisterModule.GetByQueryString("FROM TBLHDD_SERIAL WHERE HDD_SERIAL='" & i_strMAC.Trim().Replace("'", "''") & "'")
            If lstHDD_SERIAL.Count > 0 Then
                lblResult.ForeColor = Drawing.Color.Red
                lblResult.Text = clsCommon.fcnGetMessage("MSG200")
                ' Rolling back before Exit Sub closes the transaction opened above, because
                ' nothing was saved.
                hddYourRegisterModule.Rollback()
                Exit Sub
            End If

            ' The ID comes from fcnCreateID for this table name, and CLng requires a numeric
            ' result. HDD_SERIAL stores i_strMAC as passed, not the trimmed form used in the
            ' lookup.
            hddRegister.ID = CLng(clsCommon.fcnCreateID("TBLHDD_SERIAL"))
            hddRegister.HDD_SERIAL = i_strMAC
            hddRegister.COMPUTER_NAME = i_strComputerName
            ' Rows created by this path are always stored unlocked.
            hddRegister.IS_LOCKED = "0"
            hddYourRegisterModule.Save(hddRegister)
            hddYourRegisterModule.Commit()

            lblResult.Font.Bold = True
            lblResult.ForeColor = Drawing.Color.Green
            lblResult.Text = clsCommon.fcnGetMessage("MSG201")
            ' The values are HTML-encoded because lblResult.Text is built with <br /> markup and
            ' rendered as HTML.
            lblResult.Text &= "<br />" & clsCommon.fcnGetMessage("MSG202") & " : " & Server.HtmlEncode(hddRegister.COMPUTER_NAME)
            lblResult.Text &= "<br />MAC : " & Server.HtmlEncode(hddRegister.HDD_SERIAL)

        Catch ex As Exception
            ' The transaction is rolled back before the exception is passed on to btnOK_Click.
            hddYourRegisterModule.Rollback()
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' check information valid
    ''' </summary>
    Private Function fcnManualValidForm() As Boolean

        Dim oHDD_SERIALModule As New TBLHDD_SERIALModule
        ' Every row is loaded and compared in memory against the trimmed serial text.
        Dim lstHDD_SERIAL As List(Of TBLHDD_SERIAL) = oHDD_SERIALModule.GetAll
        For Each oItem As TBLHDD_SERIAL In lstHDD_SERIAL
            If oItem.HDD_SERIAL = txtManualHDD_SERIAL.Text.Trim Then
                MessageBox1.Show("PhysicalAddressAlreadyExisted: " & clsCommon.fcnGetMessage("PhysicalAddressAlreadyExisted"), MessageBoxType.Error)
                Return False
            End If
        Next

        ' The checks run in a fixed order: duplicate, then empty name, then empty serial. The
        ' first failure shows its message and stops the rest, so an empty serial that matches an
        ' existing empty serial reports the duplicate message.
        If txtManualCOMPUTER_NAME.Text.Trim = "" Then
            MessageBox1.Show("MORG133: " & clsCommon.fcnGetMessage("MORG133"), MessageBoxType.Error)
            Return False
        End If

        If txtManualHDD_SERIAL.Text.Trim = "" Then
            MessageBox1.Show("MORG134: " & clsCommon.fcnGetMessage("MORG134"), MessageBoxType.Error)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' clear information
    ''' </summary>
    Private Sub subClearManualForm()
        txtManualCOMPUTER_NAME.Text = ""
        txtManualHDD_SERIAL.Text = ""
        ' The radio choice goes back to the unlocked "use" option.
        rdbManualUse.Checked = True
    End Sub
    ''' <summary>
    ''' register pc
    ''' </summary>
    Private Sub subManualRegisterPC(ByVal computer_Name As String, ByVal hdd_Serial As String)
        ' Empty or whitespace-only arguments end the call silently, without any message.
        If (computer_Name.Trim().Length = 0 Or hdd_Serial.Trim.Length = 0) Then Exit Sub
        Dim IS_LOCKED As String

        Dim HDD_SERIALModule As New TBLHDD_SERIALModule
        Dim objHDD_SERIAL As New TBLHDD_SERIAL

        ' "1" means not in use and "0" means in use. If neither radio button is checked, the flag
        ' stays "".
        IS_LOCKED = ""
        If rdbManualNotUse.Checked Then
            IS_LOCKED = "1"
        End If
        If rdbManualUse.Checked Then
            IS_LOCKED = "0"
        End If

        HDD_SERIALModule.BeginTransaction()
        Try
            objHDD_SERIAL.COMPUTER_NAME = computer_Name
            objHDD_SERIAL.HDD_SERIAL = hdd_Serial
            objHDD_SERIAL.ID = CLng(clsCommon.fcnCreateID("TBLHDD_SERIAL"))
            objHDD_SERIAL.IS_LOCKED = IS_LOCKED

            HDD_SERIALModule.Save(objHDD_SERIAL)
            HDD_SERIALModule.Commit()
            MessageBox1.Show("MORG132: " & clsCommon.fcnGetMessage("MORG132"), MessageBoxType.Info)

            subClearManualForm()

        Catch ex As Exception
            ' Unlike the button path, errors are shown to the user and not rethrown. The form
            ' keeps its values because subClearManualForm is only reached after a successful
            ' commit.
            MessageBox1.Show("MSG001: " & clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error)
            HDD_SERIALModule.Rollback()
        End Try

    End Sub

#End Region

#Region "Event"
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' MessageBox1 is given the page's ScriptManager on every load, so Show works in the click
        ' handlers that run later.
        MessageBox1.ScriptManager1 = ScriptManager1
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Passing False lets the current response finish instead of ending it immediately.
        Response.Redirect("PCList.aspx", False)
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            If fcnValidForm() Then
                subRegisterPC(hidComputerName.Value, hidMAC.Value)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Protected Sub btnManualOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnManualOk.Click
        Dim oHDD_SERIALModule As New TBLHDD_SERIALModule
        If fcnManualValidForm() Then

            ' This repeats the duplicate scan in fcnManualValidForm with a fresh read of the
            ' table.
            Dim lstHDD_SERIAL As List(Of TBLHDD_SERIAL) = oHDD_SERIALModule.GetAll
            For Each oItem As TBLHDD_SERIAL In lstHDD_SERIAL
                If oItem.HDD_SERIAL = txtManualHDD_SERIAL.Text.Trim Then
                    MessageBox1.Show(clsCommon.fcnGetMessage("PhysicalAddressAlreadyExisted"))
                    Exit Sub
                End If
            Next

            subManualRegisterPC(txtManualCOMPUTER_NAME.Text.Trim, txtManualHDD_SERIAL.Text.Trim)
        End If
    End Sub

    Protected Sub btnManualCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnManualCancel.Click
        Response.Redirect("PCList.aspx", False)
    End Sub

    Private Sub TabPanel1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPanel1.Load
        ' Focus moves to the manual name box each time the tab panel loads.
        txtManualCOMPUTER_NAME.Focus()
    End Sub
#End Region

    Protected Overrides Sub InitializeCulture()
        Try
            ' The session value must be a valid culture name. An invalid name throws, the empty
            ' Catch swallows it, and MyBase.InitializeCulture is then skipped.
            If Not Session("gstrLanguage") Is Nothing Then
                Dim strLanguague As String = Session("gstrLanguage").ToString()
                Dim culture As New Globalization.CultureInfo(strLanguague)
                System.Threading.Thread.CurrentThread.CurrentCulture = culture
                System.Threading.Thread.CurrentThread.CurrentUICulture = culture
            End If
            MyBase.InitializeCulture()
        Catch ex As Exception

        End Try
    End Sub

End Class
End Namespace
#End Region
