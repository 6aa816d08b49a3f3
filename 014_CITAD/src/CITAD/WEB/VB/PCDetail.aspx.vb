' Edits one machine record in TBLHDD_SERIAL; its ID arrives in the session key
' HDD_ID_MayThamGiaHeThong. On first load, Page_Load enables Save from the user's rights and fills
' the name, serial and usage radio buttons, or warns if the ID is missing. Saving checks the name
' and the session ID again. fcnUpdateHDDserial then reloads the record, applies the edited name
' and lock flag in a transaction, and commits. Close returns to PCList.aspx.
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CITAD.Common
Imports CITAD.Data
Imports CITAD.Core.Domain
Imports System.Collections.Generic

Namespace CITAD.WEB.VB
Partial Class PCDetail
    Inherits System.Web.UI.Page

    Protected Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Passing False lets the current request finish instead of ending the response at once.
        Response.Redirect("~/Modules/MayThamGiaHeThong/PCList.aspx", False)
    End Sub

    Protected Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        fcnSave()
    End Sub

    '-------------SUB InitializeCulture----------------
    'Chuc nang: Set culture code
    '--------------------------------------------------
    Protected Overloads Overrides Sub InitializeCulture()
        Dim strLanguage As String
        strLanguage = "en-US"
        If Session("gstrLanguage") IsNot Nothing Then
            strLanguage = Session("gstrLanguage")
        End If
        ' The en-US default sets the page's Culture properties. Any other session value builds a
        ' CultureInfo and sets the thread cultures directly; an unknown culture name makes that
        ' constructor throw.
        If strLanguage = "en-US" Then
            Culture = strLanguage
            UICulture = strLanguage
        Else
            Dim Info As New System.Globalization.CultureInfo(strLanguage)
            System.Threading.Thread.CurrentThread.CurrentCulture = Info
            System.Threading.Thread.CurrentThread.CurrentUICulture = Info
        End If
        MyBase.InitializeCulture()
    End Sub

    Public Sub subSetControls()
        Try
            Dim strUser_ID As String
            Dim intMenu_ID As Integer
            Dim strRight As String

            strUser_ID = CStr(Session("gstrLoginID"))
            intMenu_ID = CitadMenuID.MayThamGiaHeThong
            strRight = clsCommon.fcnGetActionRight(strUser_ID, intMenu_ID)
            ' The right is found by a substring search, so any right string that contains EDIT
            ' enables Save.
            If strRight.IndexOf("EDIT") > -1 Then
                btnSave.Enabled = True
            Else
                btnSave.Enabled = False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Sub fcnLoadHddSerial(ByVal HDD_ID As Integer)
        Try
            Dim objHDD_SERIAL As New TBLHDD_SERIALModule
            Dim objMay As New TBLHDD_SERIAL


            objMay = objHDD_SERIAL.GetById(HDD_ID)
            txtCOMPUTER_NAME.Text = objMay.COMPUTER_NAME
            ' The serial is shown in the NIC box, but only the name and the lock state are written
            ' back on save.
            txtNICInfo.Text = objMay.HDD_SERIAL
            ' IS_LOCKED "0" means in use; any other value selects the not-in-use button.
            If objMay.IS_LOCKED = "0" Then
                rdbDangSuDung.Checked = True
            Else
                rdbKhongSuDung.Checked = True
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Sub fcnUpdateHDDserial(ByVal Hdd_id As Integer)
        Dim objHDD_SERIAL As New TBLHDD_SERIALModule
        objHDD_SERIAL.BeginTransaction()
        Try
            Dim objMay As New TBLHDD_SERIAL
            ' The record is read again inside the transaction, so the fields this page doesn't
            ' edit keep their stored values.
            objMay = objHDD_SERIAL.GetById(Hdd_id)
            objMay.COMPUTER_NAME = txtCOMPUTER_NAME.Text
            ' If neither radio button is checked, IS_LOCKED keeps its stored value.
            If rdbDangSuDung.Checked Then
                objMay.IS_LOCKED = "0"
            ElseIf rdbKhongSuDung.Checked Then
                objMay.IS_LOCKED = "1"
            End If
            objHDD_SERIAL.SaveOrUpdate(objMay)
            objHDD_SERIAL.Commit()
        Catch ex As Exception
            ' On any failure the transaction is rolled back before the exception goes back to the
            ' caller.
            objHDD_SERIAL.Rollback()
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Each string becomes one list item; an empty list shows an empty list in the popup.
    ''' </summary>
    Private Sub subShowMessage(ByVal listStr As List(Of String))
        Dim strMessage = "<ul>"
        For Each item In listStr
            strMessage = strMessage + "<li>" + item + "</li>"
        Next
        strMessage = strMessage + "</ul>"
        lblMessage.Text = strMessage
        ModalPopupExtenderPCDetail.Show()
    End Sub

    Private Sub subShowMessage(ByVal strMessage As String)
        lblMessage.Text = strMessage
        ModalPopupExtenderPCDetail.Show()
    End Sub

    Sub fcnSave()
        Try
            ' A blank or whitespace-only name stops the save with warning IGB00R17 before the
            ' database is touched.
            If txtCOMPUTER_NAME.Text.Trim = "" Then
                MessageBox1.Show("IGB00R17: " + clsCommon.fcnGetMessage("IGB00R17"), Global.CITAD.Common.MessageBoxType.Warning)
                Return
            End If
            ' The ID is read from session again at save time; Nothing or an empty value shows
            ' warning IGB00R15 and saves nothing.
            Dim objHddId As Object = Session("HDD_ID_MayThamGiaHeThong")
            If objHddId Is Nothing OrElse objHddId.ToString = "" Then
                MessageBox1.Show("IGB00R15: " + clsCommon.fcnGetMessage("IGB00R15"), Global.CITAD.Common.MessageBoxType.Warning)
                Return
            End If
            fcnUpdateHDDserial(CInt(objHddId.ToString))

            ' The success message appears only after fcnUpdateHDDserial returns without an
            ' exception.
            MessageBox1.Show("IGB00R16: " + clsCommon.fcnGetMessage("IGB00R16"), Global.CITAD.Common.MessageBoxType.Info)
        Catch ex As Exception
            Throw (ex)
        End Try

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' The page's ScriptManager is handed to the message box on every request, postbacks
            ' included, because Page_Load runs before the button handlers that call Show.
            MessageBox1.ScriptManager1 = ScriptManager1
            If Not Page.IsPostBack Then 'First load page
                'Set control from UserRight
                subSetControls()
                ' A missing or empty value leaves the form unfilled and shows warning IGB00R15.
                If Not CStr(Session("HDD_ID_MayThamGiaHeThong")) = "" Then
                    ' The value passes through CLng and then CInt, so a number outside the Integer
                    ' range throws OverflowException.
                    fcnLoadHddSerial(CInt(CLng(Session("HDD_ID_MayThamGiaHeThong").ToString)))
                Else
                    subShowMessage("Phải chọn Mã cần sửa")
                    MessageBox1.Show("IGB00R15: " + clsCommon.fcnGetMessage("IGB00R15"), Global.CITAD.Common.MessageBoxType.Warning)
                End If
                ' Focus lands on the name box whether or not the record loaded.
                txtCOMPUTER_NAME.Focus()
            End If
        Catch ex As Exception
            Throw ex

        End Try
    End Sub
End Class
End Namespace
