#Region "Imports"
Imports CITAD.Common
Imports CITAD.Data
Imports CITAD.Core.Domain
Imports System.Globalization
Imports System.Security.Cryptography
Imports System.Threading
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
#End Region

Namespace CITAD.WEB.VB
''' <summary>
''' Page that creates or edits one user: it hashes the password, stores the password-change period
''' and the date of the last change, and keeps one TBLUSER_GROUP row per group for the user, marked
''' USED '1' or '0'. Between postbacks the pending group choice lives in two session ArrayLists of
''' group-ID strings, arlSelectedGroup and arlDeselectedGroup. Both grids and the permission preview
''' tree are rebuilt from these lists, and subSaveUser alone writes them to the database. The page
''' edits an existing user when the CITADSession named TaoNguoiSuDung holds an ID; otherwise it
''' creates a new one.
''' </summary>
Public Class UserDetail
    Inherits System.Web.UI.Page

#Region "Declare constants and variables"

    ''' <summary>
    ''' Page fields are not kept between requests, so Page_Load sets this again on every request. It
    ''' is UpdateState when the TaoNguoiSuDung session list has an entry and InsertState otherwise.
    ''' fcnValidFormUser and subSaveUser combine it with hidUserID to choose their branch.
    ''' </summary>
    Private Enum eFormMode
        InsertState
        UpdateState
    End Enum
    Private v_index As Int32 = 0
    ''' <summary>
    ''' Page_Load creates this on every request, and item 0 is the ID of the user being edited.
    ''' subSaveUser adds the ID again after an update, and btnClose_Click disposes it before leaving
    ''' the page.
    ''' </summary>
    Private m_objCITADSession As CITADSession
    Private m_arrSelectedGroup As CITADSession
    Private m_arrDeselectedGroup As CITADSession
    Private m_eFormMode As eFormMode
    ''' <summary>
    ''' These data modules are shared by the page's methods. In the update branch of subSaveUser,
    ''' m_mdlUSER also carries the transaction that is begun and then committed around the user and
    ''' group writes.
    ''' </summary>
    Private m_mdlUSER As New TBLUSERModule
    Private m_mdl_UserGroup As New TBLUSER_GROUPModule
    Private m_mdlMenuList As New TBLMENU_LISTModule

#End Region

#Region "Cac Ham Xu Ly"

#Region "Ham Khoi Tao - InitializeComponent va InitializeCulture"
    ''' <summary>
    ''' Initializes the culture.
    ''' </summary>
    Protected Overrides Sub InitializeCulture()
        ' When the session has no gstrLanguage entry, the page falls back to en-US. Any other
        ' value is handed to CultureInfo, and an unknown culture name makes that constructor
        ' throw.
        Dim stCultureSelect As String = "en-US" 'English

        If (Session("gstrLanguage") IsNot Nothing) Then
            stCultureSelect = CType(Session("gstrLanguage"), String)
        End If

        ' en-US is applied through the page's Culture and UICulture properties, while other
        ' cultures are set on the current thread. In both cases the culture is in place before the
        ' page parses and formats dates and numbers, because InitializeCulture runs early in the
        ' page lifecycle.
        If (stCultureSelect = "en-US") Then
            Me.Culture = stCultureSelect
            Me.UICulture = stCultureSelect
        Else
            Dim ci As CultureInfo = New CultureInfo(stCultureSelect)
            Thread.CurrentThread.CurrentCulture = ci
            Thread.CurrentThread.CurrentUICulture = ci
        End If

        MyBase.InitializeCulture()
    End Sub

    Protected Sub fcnInitClientEvent()
        Try

            ' ValidChars lets ftbRV_Code accept only ASCII letters, digits, the space and the
            ' characters - _ . , ( and ). Every other character is filtered from the input.
            Me.ftbRV_Code.ValidChars = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ -_.,()"

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

#Region "Nhom Ham xu ly Su Kien"

    ''' <summary>
    ''' Handles the Click event of the btnSave control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' All validation and persistence happen in subSaveUser. It decides between insert and
        ' update from hidUserID together with m_eFormMode, and does nothing for any other
        ' combination.
        subSaveUser()
    End Sub

    ''' <summary>
    ''' Handles the Click event of the btnClose control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Protected Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Removing both session lists keeps this edit's unsaved group choices from showing up the
        ' next time the page opens. Page_Load also clears them on a first request.
        Session.Remove("arlSelectedGroup")
        Session.Remove("arlDeselectedGroup")
        ' This disposes the CITADSession that Page_Load opened for the TaoNguoiSuDung list during
        ' this request.
        m_objCITADSession.Dispose()
        ' Passing False lets the current response finish normally instead of ending it with a
        ' thread abort during the redirect.
        Response.Redirect("~/Modules/TaoNguoiSuDung/UserList.aspx", False)

    End Sub

    ''' <summary>
    ''' Handles the PageIndexChanging event of the dgvGroup control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.Web.UI.WebControls.GridViewPageEventArgs"/> instance containing the event data.</param>
    Protected Sub dgvGroup_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles dgvGroup.PageIndexChanging

        ' The selected-groups grid is paged from the session list arlSelectedGroup rather than
        ' from the database. This way groups that were moved but not yet saved stay visible on
        ' every page.
        Dim strUserID As String
        strUserID = hidUserID.Value.ToString()
        subLoadGridGroup_Temp(strUserID, e.NewPageIndex)
    End Sub

    ''' <summary>
    ''' Each data row gets a running number that continues across pages, written into cell 1 in
    ''' place of whatever was bound there.
    ''' </summary>
    Protected Sub dgvGroup_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs)
        Try

            Dim intCurrentIndex As Int32 = 0

            If e.Row.RowType = DataControlRowType.DataRow Then
                intCurrentIndex = e.Row.RowIndex
                intCurrentIndex += 1
                ' For example, with PageSize 10 on PageIndex 2, the fourth row (RowIndex 3) shows
                ' 10 * 2 + 3 + 1 = 24.
                Dim iLoop As Int32 = dgvGroup.PageSize * dgvGroup.PageIndex + intCurrentIndex
                e.Row.Cells(1).Text = iLoop.ToString
            End If


        Catch ex As Exception
            Throw ex

        End Try
    End Sub
    ''' <summary>
    ''' The expiry date is recomputed whenever the period text changes. A failure is logged under
    ''' this page's name and rethrown as a new Exception that keeps only the message.
    ''' </summary>
    Protected Sub txtPERIOD_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            Test()

        Catch ex As Exception
            fcnWriteLogFile("CITAD.Modules.TaoNguoiSuDung.UserDetail.txtngay_TextChanged", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Validates txtPERIOD, then shows the CI date from Application("gstrCI_Date") plus that many
    ''' days in txtExpriteDate and hidExpiredDate. The expiry box is made writable for the update
    ''' and set back to read-only at the end.
    ''' </summary>
    Private Sub Test()
        txtExpriteDate.ReadOnly = False


        Dim vKey As String = hidUserID.Value
        Dim vMOLAP_RECORD As Double

        ' The PERIOD_TIME_CHANGE environment value is the upper bound for the period. Empty or
        ' non-numeric text fails the Double conversion and shows UDMSG9 without changing the date.
        vMOLAP_RECORD = clsCommon.fcnGetENVControl("PERIOD_TIME_CHANGE")
        Dim vRecordCount As Double = 0.0
        Try
            vRecordCount = CType(txtPERIOD.Text, Double)
        Catch ex As Exception
            MessageBox1.Show("UDMSG9: " + fcnGetMessage("UDMSG9"), MessageBoxType.Warning)
            Exit Sub

        End Try
        If vRecordCount < 0 Then
            MessageBox1.Show("MSG506: " + fcnGetMessage("MSG506"), MessageBoxType.Warning)
            Exit Sub
        End If
        ' Example: with a bound of 90, a period of 120 shows UDMSG5 with the bound in the text and
        ' leaves the previous expiry date in place.
        If vRecordCount > vMOLAP_RECORD Then
            MessageBox1.Show("UDMSG5: " & fcnGetMessage("UDMSG5") & " " & vMOLAP_RECORD & fcnGetMessage("MSG507"), MessageBoxType.Warning)
            Exit Sub
        End If

        ' Both branches yield the same date, the CI date plus the period formatted as dd/MM/yyyy;
        ' a period of 10 gives a date ten days after the CI date. The existing-user branch also
        ' loads the user and parses its LAST_TIME_CHANGE.
        If vKey.Length > 0 Then
            Dim objUser As TBLUSER
            objUser = m_mdlUSER.GetById(vKey)
            Dim vnewdate As String = CType(clsCommon.fcnDateExact(objUser.LAST_TIME_CHANGE), String)
            txtExpriteDate.Text = clsCommon.fcnShortDateExact(Application("gstrCI_Date").ToString).AddDays(Double.Parse(vRecordCount)).ToString("dd/MM/yyyy")
        Else

            txtExpriteDate.Text = clsCommon.fcnShortDateExact(Application("gstrCI_Date").ToString).AddDays(vRecordCount).ToString("dd/MM/yyyy")

        End If
        ' The shown date is copied into hidExpiredDate, which Page_Load resets to empty on every
        ' request.
        hidExpiredDate.Value = Me.txtExpriteDate.Text.Trim

        txtExpriteDate.ReadOnly = True


    End Sub

#End Region

#Region "Nhom Ham xu ly chung"
    ''' <summary>
    ''' Returns the MD5 digest of the input's ASCII bytes as uppercase hex. Each byte passes through
    ''' BitConverter.ToString on its own, so it becomes two hex digits with no dash between bytes,
    ''' and the 16-byte digest turns into 32 characters. Any exception returns the string "0"
    ''' instead of a hash. subSaveUser stores this value in TBLUSER.PASSWORDS.
    ''' </summary>
    Private Function MD5Hash(ByVal InputStr As String) As String

        Try

            Dim i As Int32
            Dim MD5Service As New MD5CryptoServiceProvider
            Dim asciiEncoding As Byte() = Text.Encoding.ASCII.GetBytes(InputStr)
            Dim hashedBytes As Byte() = MD5Service.ComputeHash(asciiEncoding)
            ' This is only a capacity hint. For 16 bytes it evaluates to 16 * 2 + 16 / 10 = 33.6,
            ' which becomes 34 when stored in an Int32, and the builder grows if it needs more.
            Dim hashedByteStringLength As Int32 = hashedBytes.Length * 2 + hashedBytes.Length / 10

            Dim hashedByteStringBuilder As New System.Text.StringBuilder(hashedByteStringLength)
            For i = 0 To hashedBytes.Length - 1
                hashedByteStringBuilder.Append(BitConverter.ToString(hashedBytes, i, 1))
            Next i

            Return hashedByteStringBuilder.ToString().TrimEnd(" "c)

        Catch ex As Exception
            Return "0"
        End Try


    End Function

    ''' <summary>
    ''' Unchecks chkUsed1 in every row of dgvGroup. Rows holds only the rows of the page currently
    ''' bound, so checkboxes on other pages are not touched.
    ''' </summary>
    Private Sub subClearGroup()
        Try
            Dim row As GridViewRow
            For Each row In dgvGroup.Rows
                CType(row.FindControl("chkUsed1"), HtmlInputCheckBox).Checked = False
            Next
        Catch ex As Exception
            fcnWriteLogFile("TaoNguoiSuDung.UserDetail.subClearGroup", ex.Message)
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The form checks run in a fixed order and stop at the first failure, which shows its message
    ''' code in MessageBox1 and returns False. Unexpected exceptions are logged and rethrown with
    ''' their message only.
    ''' </summary>
    Private Function fcnValidFormUser() As Boolean
        Try
            Dim objUserModule As New TBLUSERModule
            Dim objUser As New TBLUSER
            Dim strCurrentID As String

            strCurrentID = hidUserID.Value.ToString

            If txtFullName.Text.Trim = "" Then
                MessageBox1.Show("Mmsg11: " + fcnGetMessage("Mmsg11"), MessageBoxType.Warning)
                Return False
            End If

            ' An empty period is rejected with UDMSG4 before any numeric test runs.
            If Me.txtPERIOD.Text = "" Then
                MessageBox1.Show("UDMSG4: " + fcnGetMessage("UDMSG4"), MessageBoxType.Warning)
                Return False
            End If


            Dim vdouPeriod As Double = 0.0
            Try
                ' The period has to convert to both Double and Integer. The Integer conversion
                ' rounds fractional text instead of failing, so "10.5" passes as 10 under banker's
                ' rounding. Text that is not a number shows UDMSG9.
                vdouPeriod = CType(Me.txtPERIOD.Text, Double)

                Dim Temp As Integer = CType(Me.txtPERIOD.Text, Integer)

            Catch ex As Exception
                MessageBox1.Show("UDMSG9: " + fcnGetMessage("UDMSG9"), MessageBoxType.Warning)
                Return False
            End Try

            ' The upper bound comes from the PERIOD_TIME_CHANGE row of TBLENV_CONTROL. For
            ' example, with VALUE "90", a period of 91 fails with UDMSG5 followed by 90. This
            ' check runs before the negative check.
            Dim vintPeriod As Integer = CType(Me.txtPERIOD.Text, Integer)
            Dim objEnvControlModule As New TBLENV_CONTROLModule
            Dim objEnvControl As TBLENV_CONTROL
            objEnvControl = objEnvControlModule.GetById("PERIOD_TIME_CHANGE")
            Dim vintEnvPeriodTimeChange As Integer = CType(objEnvControl.VALUE, Integer)
            If vintPeriod > vintEnvPeriodTimeChange Then
                MessageBox1.Show("UDMSG5: " + fcnGetMessage("UDMSG5") + " " + objEnvControl.VALUE + ".", MessageBoxType.Warning)
                Return False
            End If

            If vdouPeriod < 0 Then
                MessageBox1.Show("MORG137: " + fcnGetMessage("MORG137"), MessageBoxType.Warning)
                Return False
            End If

            ' The user ID is required, and the length limit below is counted after trimming, so 17
            ' or more visible characters fail with UDMSG1.
            If txtUserID.Text.Trim = "" Then
                MessageBox1.Show("MUmsg4: " + fcnGetMessage("MUmsg4"), MessageBoxType.Warning)
                Return False

            End If

            If txtUserID.Text.Trim.Length > 16 Then
                MessageBox1.Show("UDMSG1: " + fcnGetMessage("UDMSG1"), MessageBoxType.Warning)
                Return False

            End If

            ' A new user is one in insert mode with an empty hidUserID. It needs a password equal
            ' to the retyped one and at least 6 characters long after trimming. Its ID must also
            ' not exist yet in TBLUSER, and single quotes in the ID are doubled before it goes
            ' into the query text.
            If m_eFormMode = eFormMode.InsertState And strCurrentID = "" Then
                If txtPassWords.Text.Trim = "" Then
                    MessageBox1.Show("UDMSG2: " + fcnGetMessage("UDMSG2"), MessageBoxType.Warning)
                    Return False
                End If

                If txtReTypePassWords.Text.Trim = "" Or txtReTypePassWords.Text.Trim <> txtPassWords.Text.Trim Then
                    MessageBox1.Show("UDMSG3: " + fcnGetMessage("UDMSG3"), MessageBoxType.Warning)
                    Return False

                End If
                If txtPassWords.Text.Trim.Length < 6 Or txtReTypePassWords.Text.Trim.Length < 6 Then
                    MessageBox1.Show("UDMSG11: " + fcnGetMessage("UDMSG11"), MessageBoxType.Warning)
                    Return False
                End If
                Dim lstPositionUserId As List(Of TBLUSER)
                lstPositionUserId = m_mdlUSER.GetByQueryString("FROM TBLUSER WHERE USER_ID = '" & txtUserID.Text.Trim.Replace("'", "''") & "'")
                If lstPositionUserId.Count > 0 Then
                    MessageBox1.Show("UDMSG6: " + fcnGetMessage("UDMSG6"), MessageBoxType.Warning)
                    Return False
                End If

            ElseIf txtPassWords.Text.Trim <> "" And txtReTypePassWords.Text.Trim <> "" And txtPassWords.Text.Trim = txtReTypePassWords.Text.Trim Then
                If txtPassWords.Text.Trim.Length < 6 Or txtReTypePassWords.Text.Trim.Length < 6 Then
                    MessageBox1.Show("UDMSG11: " + fcnGetMessage("UDMSG11"), MessageBoxType.Warning)
                    Return False
                End If

            ElseIf txtPassWords.Text.Trim = "" And txtReTypePassWords.Text.Trim = "" Then

            ElseIf txtPassWords.Text.Trim <> txtReTypePassWords.Text.Trim Then
                If txtPassWords.Text.Trim.Length < 6 Or txtReTypePassWords.Text.Trim.Length < 6 Then
                    MessageBox1.Show("UDMSG11: " + fcnGetMessage("UDMSG11"), MessageBoxType.Warning)
                    Return False
                End If
            End If

            ' In update mode, an ID that differs from the stored one when compared
            ' case-insensitively must not already belong to another TBLUSER row.
            If m_eFormMode = eFormMode.UpdateState Then
                If strCurrentID.ToUpper <> txtUserID.Text.Trim.ToUpper() Then
                    Dim lstPositionUserId As List(Of TBLUSER)
                    lstPositionUserId = m_mdlUSER.GetByQueryString("FROM TBLUSER WHERE USER_ID = '" & txtUserID.Text.Trim.Replace("'", "''") & "'")
                    If lstPositionUserId.Count > 0 Then
                        MessageBox1.Show("UDMSG6: " + fcnGetMessage("UDMSG6"), MessageBoxType.Warning)
                        Return False

                    End If
                End If
            End If

            Try
                ' The expiry text needs '/' at positions 2 and 5, matching dd/MM/yyyy. A string
                ' that is too short makes Substring throw, and the catch shows UDMSG4. Other
                ' separators return False without showing any message.
                If Not (txtExpriteDate.Text.Substring(2, 1) = "/" And txtExpriteDate.Text.Substring(5, 1) = "/") Then
                    Return False

                End If

            Catch ex As Exception
                MessageBox1.Show("UDMSG4: " + fcnGetMessage("UDMSG4"), MessageBoxType.Warning)
                Return False

            End Try
            ' The date of birth is optional. When present, it gets the same position check with
            ' UDMSG10, and then the full date test from fcnValidDate with MORG138.
            If dtpDateOfBirth.Text.Trim <> "" Then
                Try
                    If Not (dtpDateOfBirth.Text.Substring(2, 1) = "/" And dtpDateOfBirth.Text.Substring(5, 1) = "/") Then
                        Return False

                    End If

                Catch ex As Exception
                    MessageBox1.Show("UDMSG10: " + fcnGetMessage("UDMSG10"), MessageBoxType.Warning)
                    Return False
                End Try
            End If
            Try
                Dim vPeriod As Double = CType(txtPERIOD.Text, Double)
            Catch ex As Exception
                MessageBox1.Show("UDMSG9: " + fcnGetMessage("UDMSG9"), MessageBoxType.Warning)
                Return False

            End Try


            If dtpDateOfBirth.Text.Trim <> "" Then
                If fcnValidDate(dtpDateOfBirth.Text.Trim) = False Then
                    MessageBox1.Show("MORG138: " + fcnGetMessage("MORG138"), MessageBoxType.Warning)
                    Return False
                End If

            End If

            Return True

        Catch ex As Exception
            fcnWriteLogFile("TaoNguoiSuDung.UserDetail.fcnValidFormUser", ex.Message)
            Throw New Exception(ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Resets the form to the defaults for a new user: empty texts, the rdbDangSuDung status,
    ''' RadioNam, a period of 10, and an expiry of the CI date plus 10 days. hidClearPass is set to
    ''' 1 here, while Page_Load sets it back to 0 on every request.
    ''' </summary>
    Private Sub fcnClearFormUser()
        Try

            txtUserID.Text = ""
            Me.hidClearPass.Value = "1"

            txtReTypePassWords.Text = ""

            txtPassWords.Text = ""


            txtExpriteDate.ReadOnly = False
            txtExpriteDate.ReadOnly = True


            txtFullName.Text = ""

            txtDESCRIPTION.Text = ""

            rdbKhongSuDung.Checked = False

            rdbDangSuDung.Checked = True

            dtpDateOfBirth.Text = ""

            RadioNam.Checked = True

            RadioNu.Checked = False

            txtPERIOD.Text = "10"
            ' The expiry is written as dd/MM/yyyy, the layout that fcnValidFormUser checks by the
            ' positions of its slashes.
            txtExpriteDate.Text = clsCommon.fcnShortDateExact(Application("gstrCI_Date").ToString).AddDays(Long.Parse(txtPERIOD.Text.Trim)).ToString("dd/MM/yyyy")

        Catch ex As Exception
            fcnWriteLogFile("TaoNguoiSuDung.UserDetail.fcnClearFormUser", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the form from the TBLUSER row with the given ID and makes the ID box read-only. The
    ''' stored PASSWORDS value is copied into both password boxes, so an edit that does not touch
    ''' them shows them as equal.
    ''' </summary>
    Private Sub subObjectToForm(ByVal User_id As String)
        Try
            Dim objUserModule As New TBLUSERModule
            Dim objUser As New TBLUSER

            objUser = objUserModule.GetById(User_id.Trim, False)

            txtUserID.Text = objUser.ID
            txtUserID.ReadOnly = True

            txtPassWords.Text = objUser.PASSWORDS

            txtReTypePassWords.Text = objUser.PASSWORDS

            txtPERIOD.Text = objUser.PERIOD_TIME_CHANGE
            txtExpriteDate.Text = ""
            ' Comparing a String with Nothing in VB treats Nothing as "", so both a null and an
            ' empty LAST_TIME_CHANGE skip this block and leave the expiry empty. Otherwise the
            ' expiry is that date plus PERIOD_TIME_CHANGE days.
            If objUser.LAST_TIME_CHANGE <> Nothing Then
                If objUser.LAST_TIME_CHANGE.Length > 0 Then
                    txtExpriteDate.Text = clsCommon.fcnDateExact(objUser.LAST_TIME_CHANGE).AddDays(Long.Parse(txtPERIOD.Text.Trim)).ToString("dd/MM/yyyy")
                End If
            End If
            ' The flag is stored as T or F. Any other value leaves the checkbox as it was.
            If objUser.CHANGE_PASSWORD_AT_NEXT_LOGIN.Trim = "T" Then
                chkCHANGEPASSWORDATNEXTLOGIN.Checked = True
            ElseIf objUser.CHANGE_PASSWORD_AT_NEXT_LOGIN.Trim = "F" Then
                chkCHANGEPASSWORDATNEXTLOGIN.Checked = False
            End If

            ' DATE_OF_BIRTH is written by subSaveUser as yyyyMMdd and shown here as dd/MM/yyyy.
            ' The same null-or-empty rule as LAST_TIME_CHANGE applies.
            If objUser.DATE_OF_BIRTH <> Nothing Then
                If objUser.DATE_OF_BIRTH.Length > 0 Then
                    dtpDateOfBirth.Text = clsCommon.fcnShortDateExact(objUser.DATE_OF_BIRTH).ToString("dd/MM/yyyy")
                End If
            End If

            ' An IS_LOCKED value of "0" selects rdbDangSuDung and "1" selects rdbKhongSuDung.
            ' subSaveUser writes the same mapping back.
            If objUser.IS_LOCKED = "0" Then
                rdbDangSuDung.Checked = True
            ElseIf objUser.IS_LOCKED = "1" Then
                rdbKhongSuDung.Checked = True
            End If

            txtFullName.Text = objUser.USER_NAME


            ' A MALE value of "1" selects RadioNam and "0" selects RadioNu. Any other value leaves
            ' both radio buttons as they were.
            If objUser.MALE = "1" Then
                RadioNam.Checked = True
                RadioNu.Checked = False
            ElseIf objUser.MALE = "0" Then
                RadioNu.Checked = True
                RadioNam.Checked = False
            End If

            txtDESCRIPTION.Text = objUser.DESCRIPTION
        Catch ex As Exception
            fcnWriteLogFile("TaoNguoiSuDung.UserDetail.subObjectToForm", ex.Message)
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Binds dgvGroup to the groups where the user has a USED '1' row, sorted by group name, and
    ''' shows the requested page. Errors are logged and swallowed, so the grid keeps its previous
    ''' content.
    ''' </summary>
    Private Sub subLoadGridGroup(ByVal i_strUserID As String, ByVal i_PageIndex As Integer)
        Try
            Dim objclsDAL As New clsDAL
            Dim objResult As DataSet
            Dim strQuery As String = ""
            strQuery = "SELECT TBLGROUP.GROUP_NAME, TBLGROUP.GROUP_ID, '' AS USED FROM TBLGROUP JOIN TBLUSER_GROUP ug " & _
                        " ON TBLGROUP.GROUP_ID = ug.GROUP_ID " & _
                        "WHERE ug.USER_ID = '" & i_strUserID.Replace("'", "''") & "' AND ug.USED = '1' ORDER BY TBLGROUP.GROUP_NAME "
            objResult = objclsDAL.fcnExecQuery(strQuery)
            ' DataSourceID is cleared first because ASP.NET does not allow both DataSourceID and
            ' DataSource to be set on the same grid.
            dgvGroup.DataSourceID = ""
            dgvGroup.DataSource = objResult
            dgvGroup.PageIndex = i_PageIndex
            dgvGroup.DataBind()

        Catch ex As Exception
            fcnWriteLogFile("TaoNguoiSuDung.UserDetail.subLoadGridGroup", ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' This overload binds a DataSet the caller has already prepared, with the same page index and
    ''' the same logging-only error handling.
    ''' </summary>
    Private Sub subLoadGridGroup(ByVal i_dsSelectedGroup As DataSet, ByVal i_PageIndex As Integer)
        Try
            dgvGroup.DataSource = i_dsSelectedGroup
            dgvGroup.PageIndex = i_PageIndex
            dgvGroup.DataBind()

        Catch ex As Exception
            fcnWriteLogFile("TaoNguoiSuDung.UserDetail.subLoadGridGroup", ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' After validation, this either updates an existing user (hidUserID set and update mode) or
    ''' inserts a new one (empty hidUserID and insert mode); any other combination does nothing.
    ''' Both paths make sure a TBLUSER_GROUP row exists for every group, set USED '1' for the IDs in
    ''' arlSelectedGroup and '0' for those in arlDeselectedGroup, and then commit.
    ''' </summary>
    Private Sub subSaveUser()
        Dim strCurrentID As String
        Try

            strCurrentID = hidUserID.Value.ToString
            If fcnValidFormUser() = False Then Exit Sub

            If strCurrentID.Length <> 0 And m_eFormMode = eFormMode.UpdateState Then
                'update
                Dim lstTblUser As List(Of TBLUSER)
                Dim lstTblLogin As List(Of TBLLOGIN)
                ' The transaction begun here covers the user row and all the group rows written
                ' below, and is committed after the deselected loop.
                m_mdlUSER.BeginTransaction()
                lstTblUser = m_mdlUSER.GetByQueryString("FROM TBLUSER WHERE USER_ID = '" & strCurrentID.Replace("'", "''") & "'")
                Dim objLoginModule As New TBLLOGINModule
                lstTblLogin = objLoginModule.GetByQueryString("FROM TBLLOGIN WHERE USERID = '" & strCurrentID.Replace("'", "''") & "'")
                ' When the user has any row in TBLLOGIN, the update stops with UserIsUsing before
                ' anything is written.
                If lstTblLogin.Count > 0 Then
                    MessageBox1.Show("UserIsUsing: " + fcnGetMessage("UserIsUsing"), MessageBoxType.Warning)
                    Exit Sub
                End If

                If lstTblUser.Count > 0 Then
                    Dim objUser As New TBLUSER
                    objUser = m_mdlUSER.GetById(strCurrentID)

                    If chkCHANGEPASSWORDATNEXTLOGIN.Checked = True Then
                        objUser.CHANGE_PASSWORD_AT_NEXT_LOGIN = "T"
                    Else
                        objUser.CHANGE_PASSWORD_AT_NEXT_LOGIN = "F"
                    End If
                    ' Two empty boxes keep the stored hash. Equal non-empty boxes store MD5Hash of
                    ' the trimmed text. Unequal boxes stop the save with Dbmsg4.
                    If txtPassWords.Text.Trim = "" And txtReTypePassWords.Text.Trim = "" Then

                    ElseIf txtPassWords.Text.Trim <> txtReTypePassWords.Text.Trim Then
                        MessageBox1.Show("Dbmsg4: " + fcnGetMessage("Dbmsg4"), MessageBoxType.Warning)
                        Exit Sub
                    ElseIf txtPassWords.Text.Trim = txtReTypePassWords.Text.Trim Then
                        objUser.PASSWORDS = MD5Hash(txtPassWords.Text.Trim)

                    End If

                    objUser.PERIOD_TIME_CHANGE = txtPERIOD.Text
                    Dim vTime As String
                    vTime = ""
                    vTime = Application("gstrCI_Date").ToString
                    ' The first 8 characters of the CI date string are followed by the server time
                    ' as HHmmss, giving a 14-character value. For example, a server time of
                    ' 14:05:09 contributes 140509.
                    objUser.LAST_TIME_CHANGE = vTime.Substring(0, 8) + Format(Now(), "HHmmss")

                    ' hidExpiredDate gets the CI date plus the period, in the same dd/MM/yyyy form
                    ' that Test produces.
                    hidExpiredDate.Value = clsCommon.fcnShortDateExact(Application("gstrCI_Date").ToString).AddDays(Double.Parse(Double.Parse(txtPERIOD.Text.Trim))).ToString("dd/MM/yyyy")

                    If rdbDangSuDung.Checked = True Then
                        objUser.IS_LOCKED = "0"
                    ElseIf rdbKhongSuDung.Checked = True Then
                        objUser.IS_LOCKED = "1"
                    End If

                    objUser.USER_NAME = txtFullName.Text.Trim

                    If dtpDateOfBirth.Text.Trim <> "" Then
                        Dim vDate_Of_Birth As String = dtpDateOfBirth.Text.Trim

                        ' The form's dd/MM/yyyy is reordered into yyyyMMdd by taking characters 6
                        ' to 9 (year), 3 to 4 (month) and 0 to 1 (day). subObjectToForm reads it
                        ' back in that order.
                        vDate_Of_Birth = vDate_Of_Birth.Substring(6, 4) & vDate_Of_Birth.Substring(3, 2) & vDate_Of_Birth.Substring(0, 2)

                        objUser.DATE_OF_BIRTH = vDate_Of_Birth
                    End If


                    If RadioNam.Checked = True Then
                        objUser.MALE = "1"
                    ElseIf RadioNu.Checked = True Then
                        objUser.MALE = "0"
                    End If

                    objUser.DESCRIPTION = txtDESCRIPTION.Text.Trim

                    m_mdlUSER.Save(objUser)
                    hidUserID.Value = strCurrentID.ToString()
                End If

                'Gan nguoi dung vao tat ca nhom
                Dim objGroupModule As New TBLGROUPModule
                ' Every group in TBLGROUP gets a TBLUSER_GROUP row for this user. The session
                ' lists below can then flag existing rows without having to create them.
                Dim lstAllGroup As List(Of TBLGROUP)


                lstAllGroup = objGroupModule.GetAll

                Dim iRowGroup As Integer = 0
                If lstAllGroup.Count > 0 Then
                    For iRowGroup = 0 To lstAllGroup.Count - 1
                        Dim lngGroupID As Long
                        Dim objListUserGroup As List(Of TBLUSER_GROUP)

                        lngGroupID = lstAllGroup.Item(iRowGroup).ID
                        objListUserGroup = m_mdl_UserGroup.GetByQueryString("FROM TBLUSER_GROUP WHERE USER_ID = '" & strCurrentID.Replace("'", "''") & "' AND GROUP_ID =" & lngGroupID.ToString)

                        ' An existing row is loaded by its (user, group) key and passed to
                        ' SaveOrUpdate.
                        If objListUserGroup.Count > 0 Then
                            Dim objUserGroup As New TBLUSER_GROUP
                            Dim objUserGroupID As New TBLUSER_GROUP.DomainObjectID(strCurrentID, lngGroupID)

                            objUserGroup.USED = "0"
                            objUserGroup = m_mdl_UserGroup.GetById(objUserGroupID)
                            m_mdl_UserGroup.SaveOrUpdate(objUserGroup)
                        Else
                            ' A missing row is built from the (user, group) key and saved as a new
                            ' row.
                            Dim objUserGroup As New TBLUSER_GROUP
                            Dim objUserGroupID As New TBLUSER_GROUP.DomainObjectID(strCurrentID, lngGroupID)

                            objUserGroup.USED = "0"
                            objUserGroup = New TBLUSER_GROUP(objUserGroupID)
                            m_mdl_UserGroup.Save(objUserGroup)
                        End If

                    Next
                End If

                ' Each group ID in arlSelectedGroup is placed into the query text as it is, and
                ' the matching row is set to USED '1'. Rows for IDs that match nothing are
                ' skipped.
                If Session("arlSelectedGroup") IsNot Nothing Then
                    If CType(Session("arlSelectedGroup"), ArrayList).Count > 0 Then
                        Dim iRowSelected As Integer = 0
                        Dim strGroupID As String

                        For iRowSelected = 0 To CType(Session("arlSelectedGroup"), ArrayList).Count - 1
                            strGroupID = CType(Session("arlSelectedGroup"), ArrayList).Item(iRowSelected).ToString()

                            Dim arlUserGroup As List(Of TBLUSER_GROUP)

                            arlUserGroup = m_mdl_UserGroup.GetByQueryString("FROM TBLUSER_GROUP WHERE GROUP_ID = " + strGroupID.ToString + " AND USER_ID ='" + txtUserID.Text.Trim.Replace("'", "''") + "'")
                            If arlUserGroup.Count > 0 Then
                                Dim objuserGroup As TBLUSER_GROUP
                                objuserGroup = arlUserGroup(0)
                                objuserGroup.USED = "1"
                                m_mdl_UserGroup.SaveOrUpdate(objuserGroup)
                            End If

                        Next
                    End If
                End If

                ' This pass runs after the selected pass, so an ID present in both lists ends up
                ' with USED '0'.
                If Session("arlDeselectedGroup") IsNot Nothing Then

                    If CType(Session("arlDeselectedGroup"), ArrayList).Count > 0 Then
                        Dim iRowDeselected As Integer = 0
                        Dim strGroupID1 As String

                        For iRowDeselected = 0 To CType(Session("arlDeselectedGroup"), ArrayList).Count - 1
                            strGroupID1 = CType(Session("arlDeselectedGroup"), ArrayList).Item(iRowDeselected).ToString()

                            Dim arlUserGroup1 As List(Of TBLUSER_GROUP)
                            arlUserGroup1 = m_mdl_UserGroup.GetByQueryString("FROM TBLUSER_GROUP WHERE GROUP_ID = " + strGroupID1.ToString + " AND USER_ID ='" + txtUserID.Text.Trim.Replace("'", "''") + "'")

                            If arlUserGroup1.Count > 0 Then

                                Dim objuserGroup As TBLUSER_GROUP
                                objuserGroup = arlUserGroup1(0)
                                objuserGroup.USED = "0"
                                m_mdl_UserGroup.SaveOrUpdate(objuserGroup)
                            End If

                        Next
                    End If

                End If

                ' After the commit, the grid is reloaded from the database, the ID is added to the
                ' CITADSession again, and the form is refilled from the saved row so it shows
                ' stored values.
                m_mdlUSER.Commit()
                subLoadGridGroup(strCurrentID, 0)
                hidUserID.Value = strCurrentID
                m_objCITADSession.Add(strCurrentID)

                subObjectToForm(strCurrentID)

            ElseIf strCurrentID.Length = 0 And m_eFormMode = eFormMode.InsertState Then
                'insert
                Dim objUser As New TBLUSER

                objUser.ID = txtUserID.Text.Trim


                If chkCHANGEPASSWORDATNEXTLOGIN.Checked = True Then
                    objUser.CHANGE_PASSWORD_AT_NEXT_LOGIN = "T"
                Else
                    objUser.CHANGE_PASSWORD_AT_NEXT_LOGIN = "F"
                End If
                ' The new password was already checked for presence, match and length in
                ' fcnValidFormUser, and it is stored only as its MD5 hex.
                objUser.PASSWORDS = MD5Hash(txtPassWords.Text.Trim)

                objUser.PERIOD_TIME_CHANGE = txtPERIOD.Text
                Dim vTime As String
                ' The CI date is formatted as dd/MM/yyyy and then reordered to yyyyMMdd. HHmmss is
                ' appended, giving the same 14-character layout as the update branch.
                Dim vnewdate As DateTime = clsCommon.fcnShortDateExact(Application("gstrCI_Date").ToString)
                vTime = vnewdate.ToString("dd/MM/yyyy")

                vTime = vTime.Substring(6, 4) + vTime.Substring(3, 2) + vTime.Substring(0, 2) + Format(Now(), "HHmmss").ToString

                objUser.LAST_TIME_CHANGE = vTime

                ' IS_LOCKED and MALE are set only when a matching radio button is checked. With
                ' neither checked, they keep the TBLUSER default.
                If rdbDangSuDung.Checked = True Then
                    objUser.IS_LOCKED = "0"
                End If

                If rdbKhongSuDung.Checked = True Then
                    objUser.IS_LOCKED = "1"
                End If

                objUser.USER_NAME = Me.txtFullName.Text.Trim

                If dtpDateOfBirth.Text.Trim <> "" Then
                    Dim vDate_Of_Birth As String = dtpDateOfBirth.Text.Trim

                    vDate_Of_Birth = vDate_Of_Birth.Substring(6, 4) & vDate_Of_Birth.Substring(3, 2) & vDate_Of_Birth.Substring(0, 2)

                    objUser.DATE_OF_BIRTH = vDate_Of_Birth
                End If

                If RadioNam.Checked = True Then
                    objUser.MALE = "1"
                End If

                If RadioNu.Checked = True Then
                    objUser.MALE = "0"
                End If

                objUser.DESCRIPTION = Me.txtDESCRIPTION.Text.Trim
                ' This separate TBLUSERModule instance holds the insert transaction, which is
                ' committed after the group rows are written.
                Dim objUserModule As New TBLUSERModule
                objUserModule.BeginTransaction()
                objUserModule.Save(objUser)


                'Gan nguoi dung vao tat ca nhom (khi insert)
                Dim objUserGroupModule As New TBLUSER_GROUPModule
                Dim objGroupModule As New TBLGROUPModule
                Dim lstAllGroup As List(Of TBLGROUP)
                lstAllGroup = objGroupModule.GetAll
                If lstAllGroup.Count > 0 Then

                    ' For the new ID, only groups that do not yet have a row receive a new USED
                    ' '0' row.
                    For iRowGroup As Integer = 0 To lstAllGroup.Count - 1
                        Dim lngGroupID As Long
                        Dim lstUserGroup As List(Of TBLUSER_GROUP)
                        lngGroupID = lstAllGroup.Item(iRowGroup).ID
                        lstUserGroup = m_mdl_UserGroup.GetByQueryString("FROM TBLUSER_GROUP WHERE GROUP_ID = " + lngGroupID.ToString + " AND USER_ID ='" + txtUserID.Text.Trim.Replace("'", "''") + "'")
                        If lstUserGroup.Count <= 0 Then
                            Dim objuserGroup As TBLUSER_GROUP
                            Dim objuserGroupID As New TBLUSER_GROUP.DomainObjectID(txtUserID.Text.Trim, lngGroupID)
                            objuserGroup = New TBLUSER_GROUP(objuserGroupID)
                            objuserGroup.USED = "0"
                            objUserGroupModule.Save(objuserGroup)
                        End If
                    Next
                End If


                If Session("arlSelectedGroup") IsNot Nothing Then
                    If CType(Session("arlSelectedGroup"), ArrayList).Count > 0 Then
                        Dim iRowSelected As Integer = 0
                        Dim strGroupID As String

                        For iRowSelected = 0 To CType(Session("arlSelectedGroup"), ArrayList).Count - 1
                            strGroupID = CType(Session("arlSelectedGroup"), ArrayList).Item(iRowSelected).ToString()
                            Dim arlUserGroup As List(Of TBLUSER_GROUP)
                            arlUserGroup = m_mdl_UserGroup.GetByQueryString("FROM TBLUSER_GROUP WHERE GROUP_ID = " + strGroupID.ToString + " AND USER_ID ='" + txtUserID.Text.Trim.Replace("'", "''") + "'")
                            If arlUserGroup.Count > 0 Then
                                Dim objuserGroup As TBLUSER_GROUP
                                objuserGroup = arlUserGroup(0)
                                objuserGroup.USED = "1"
                                m_mdl_UserGroup.SaveOrUpdate(objuserGroup)
                            End If

                        Next
                    End If
                End If

                If Session("arlDeselectedGroup") IsNot Nothing Then
                    If CType(Session("arlDeselectedGroup"), ArrayList).Count > 0 Then

                        Dim iRowDeselected As Integer = 0
                        Dim strGroupID1 As String

                        For iRowDeselected = 0 To CType(Session("arlDeselectedGroup"), ArrayList).Count - 1
                            strGroupID1 = CType(Session("arlDeselectedGroup"), ArrayList).Item(iRowDeselected).ToString()
                            Dim arlUserGroup As List(Of TBLUSER_GROUP)
                            arlUserGroup = m_mdl_UserGroup.GetByQueryString("FROM TBLUSER_GROUP WHERE GROUP_ID = " + strGroupID1.ToString + " AND USER_ID ='" + txtUserID.Text.Trim.Replace("'", "''") + "'")
                            If arlUserGroup.Count > 0 Then
                                Dim objuserGroup As TBLUSER_GROUP
                                objuserGroup = arlUserGroup(0)
                                objuserGroup.USED = "0"
                                m_mdl_UserGroup.SaveOrUpdate(objuserGroup)
                            End If

                        Next
                    End If
                End If


                ' After the commit, the form resets for the next new user. arlSelectedGroup is
                ' dropped, both grids and the check marks are reset, and the permission tree is
                ' emptied. arlDeselectedGroup stays in the session as it is.
                objUserModule.Commit()

                Session.Remove("arlSelectedGroup")
                chkMULTI_APP.Visible = False
                hidUserID.Value = ""
                m_eFormMode = eFormMode.InsertState
                subClearGroup()

                fcnClearFormUser()
                ' With an empty ID, the join matches only rows whose USER_ID is empty.
                subLoadGridGroup("", 0)
                subLoadGridGroup2_NewUser("", 0)
                tvwPermission.Nodes.Clear()

            End If

        Catch ex As Exception
            fcnWriteLogFile("TaoNguoiSuDung.UserDetail.subSaveUser", ex.Message)
            Throw New Exception(ex.Message)
        End Try

    End Sub

#End Region

#End Region

#Region "Event Page"
    ''' <summary>
    ''' Handles the Load event of the Page control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


        ' This runs on every request, postbacks included. It resets the hidden date and
        ' clear-password flags, wires MessageBox1 to the page's ScriptManager, and reopens the
        ' TaoNguoiSuDung session to restore the edited ID and m_eFormMode, since page fields are
        ' not kept between requests.
        Try
            hidExpiredDate.Value = ""
            hidClearPass.Value = "0"

            MessageBox1.ScriptManager1 = ScriptManager1
            m_objCITADSession = New CITADSession("TaoNguoiSuDung")
            Dim strCurrentID As String
            strCurrentID = ""
            If m_objCITADSession.Count > 0 Then
                strCurrentID = m_objCITADSession.Item(0)
                hidUserID.Value = strCurrentID
                m_eFormMode = eFormMode.UpdateState

            Else
                m_eFormMode = eFormMode.InsertState

            End If


            ' On a first request both session lists are cleared. For an existing user, the form
            ' and both lists are loaded from the database and the grids are bound from those
            ' lists. For a new user, every group goes into arlDeselectedGroup and the right-hand
            ' grid lists all groups.
            If Not Page.IsPostBack Then
                Session.Remove("arlSelectedGroup")
                Session.Remove("arlDeselectedGroup")
                chkMULTI_APP.Visible = False
                If strCurrentID.Length > 0 Then
                    subObjectToForm(strCurrentID)
                    subLoadSelectedGroup_Temp(hidUserID.Value)
                    subLoadDeselectedGroup_Temp(hidUserID.Value)
                    subLoadGridGroup_Temp(hidUserID.Value, 0)
                    subLoadGridGroup2_Temp(hidUserID.Value, 0)

                Else
                    fcnClearFormUser()
                    subLoadDeselectedGroup()
                    subLoadGridGroup2_NewUser("", 0)

                End If

                ' The permission tree is built for the saved user and then pruned. Empty menu
                ' nodes are removed first, and then root nodes with no children.
                subLoadTreeView()
                subValidTreeView(Me.tvwPermission)
                subValidTreeView_Root(Me.tvwPermission)

            End If
            ' hidPwd and hidRePwd receive the texts of the password boxes. btnDeselect_Click1
            ' writes these back into the boxes after rebuilding the page.
            Me.txtExpriteDate.ReadOnly = True
            hidPwd.Value = txtPassWords.Text
            hidRePwd.Value = txtReTypePassWords.Text
        Catch ex As Exception
            Throw ex

        End Try

    End Sub

#End Region

#Region "tao danh sach nhom ma nguoi chua hoac da co"
    ''' <summary>
    ''' Binds dgvDeselectedGroup to the groups where the user has a USED '0' row, in whatever order
    ''' the database returns them. Errors are only logged.
    ''' </summary>
    Private Sub subLoadGridGroup2(ByVal i_strUserID As String, ByVal i_PageIndex As Integer)
        Try
            Dim objclsDAL As New clsDAL
            Dim objResult As DataSet
            Dim strQuery As String = ""
            strQuery = "SELECT TBLGROUP.GROUP_NAME, TBLGROUP.GROUP_ID, '' AS USED FROM TBLGROUP JOIN TBLUSER_GROUP  ug " & _
                        " ON TBLGROUP.GROUP_ID = ug.GROUP_ID " & _
                        "WHERE ug.USER_ID = '" & i_strUserID.Replace("'", "''") & "' AND ug.USED = '0' "
            objResult = objclsDAL.fcnExecQuery(strQuery)
            dgvDeselectedGroup.DataSource = objResult
            dgvDeselectedGroup.PageIndex = i_PageIndex
            dgvDeselectedGroup.DataBind()

        Catch ex As Exception
            fcnWriteLogFile("TaoNguoiSuDung.UserDetail.subLoadGridGroup2", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Lists every group in TBLGROUP by name in dgvDeselectedGroup. It is used when there is no
    ''' saved membership to read from.
    ''' </summary>
    Private Sub subLoadGridGroup2_NewUser(ByVal i_strUserID As String, ByVal i_PageIndex As Integer)
        Try
            Dim objclsDAL As New clsDAL
            Dim objResult As DataSet
            Dim strQuery As String = ""

            strQuery = "SELECT GROUP_ID, GROUP_NAME, DESCRIPTION, DATE_CREATED, IS_LOCKED, '' AS USED " & _
                      " FROM  TBLGROUP ORDER BY GROUP_NAME "
            objResult = objclsDAL.fcnExecQuery(strQuery)
            dgvDeselectedGroup.DataSource = objResult
            dgvDeselectedGroup.PageIndex = i_PageIndex
            dgvDeselectedGroup.DataBind()

        Catch ex As Exception
            fcnWriteLogFile("TaoNguoiSuDung.UserDetail.subLoadGridGroup2", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Binds dgvDeselectedGroup to the groups in arlDeselectedGroup. When the list is missing or
    ''' empty, Nothing is bound and the grid shows its empty state instead of stale rows.
    ''' </summary>
    Private Sub subLoadGridGroup2_Temp(ByVal i_strUserID As String, ByVal i_PageIndex As Integer)
        Try
            Dim objclsDAL As New clsDAL
            Dim objResult As DataSet
            Dim strQuery As String = ""
            Dim strGroup As String = ""


            If Session("arlDeselectedGroup") Is Nothing Then

                dgvDeselectedGroup.DataSource = Nothing
                dgvDeselectedGroup.DataBind()
                Exit Sub
            End If
            If CType(Session("arlDeselectedGroup"), ArrayList).Count = 0 Then

                dgvDeselectedGroup.DataSource = Nothing
                dgvDeselectedGroup.DataBind()
                Exit Sub
            End If


            Dim iRow As Integer
            For iRow = 0 To CType(Session("arlDeselectedGroup"), ArrayList).Count - 1
                strGroup = strGroup & CType(Session("arlDeselectedGroup"), ArrayList).Item(iRow) & ","
            Next
            ' The trailing comma is cut and the list is wrapped in parentheses. For example,
            ' "3,7," becomes "(3,7)" for the IN clause.
            strGroup = strGroup.Substring(0, strGroup.LastIndexOf(","))
            strGroup = "(" & strGroup & ")"

            strQuery = "SELECT     GROUP_ID, GROUP_NAME, DESCRIPTION, DATE_CREATED, IS_LOCKED" & _
                        " FROM TBLGROUP  WHERE GROUP_ID IN  " & strGroup & _
                        " ORDER BY GROUP_NAME "


            objResult = objclsDAL.fcnExecQuery(strQuery)

            dgvDeselectedGroup.DataSource = objResult
            dgvDeselectedGroup.PageIndex = i_PageIndex
            dgvDeselectedGroup.DataBind()


        Catch ex As Exception
            fcnWriteLogFile("TaoNguoiSuDung.UserDetail.subLoadGridGroup2", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' This mirrors subLoadGridGroup2_Temp for arlSelectedGroup and dgvGroup. The page index is
    ''' applied after the data is bound, and errors are logged.
    ''' </summary>
    Private Sub subLoadGridGroup_Temp(ByVal i_strUserID As String, ByVal i_PageIndex As Integer)
        Try
            Dim objclsDAL As New clsDAL
            Dim objResult As DataSet
            Dim strQuery As String = ""
            Dim strGroup As String = ""


            If Session("arlSelectedGroup") Is Nothing Then

                dgvGroup.DataSource = Nothing
                dgvGroup.DataBind()
                Exit Sub
            End If
            If CType(Session("arlSelectedGroup"), ArrayList).Count = 0 Then

                dgvGroup.DataSource = Nothing
                dgvGroup.DataBind()
                Exit Sub
            End If


            Dim iRow As Integer
            For iRow = 0 To CType(Session("arlSelectedGroup"), ArrayList).Count - 1
                strGroup = strGroup & CType(Session("arlSelectedGroup"), ArrayList).Item(iRow) & ","
            Next
            strGroup = strGroup.Substring(0, strGroup.LastIndexOf(","))
            strGroup = "(" & strGroup & ")"

            strQuery = "SELECT     GROUP_ID, GROUP_NAME, DESCRIPTION, DATE_CREATED, IS_LOCKED" & _
                        " FROM TBLGROUP  WHERE GROUP_ID IN  " & strGroup & _
                        " ORDER BY GROUP_NAME "


            objResult = objclsDAL.fcnExecQuery(strQuery)

            dgvGroup.DataSource = objResult
            dgvGroup.PageIndex = i_PageIndex
            dgvGroup.DataBind()

        Catch ex As Exception
            fcnWriteLogFile("TaoNguoiSuDung.UserDetail.subLoadGridGroup2", ex.Message)

        End Try
    End Sub

#End Region


#Region "Menu Quyen man hinh"

    ''' <summary>
    ''' Selecting a node in the tree rebinds both grids from the session lists, which discards page
    ''' positions and returns each grid to its first page.
    ''' </summary>
    Protected Sub tvwPermission_SelectedNodeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        subLoadGridGroup_Temp(hidUserID.Value, 0)
        subLoadGridGroup2_Temp(hidUserID.Value, 0)
    End Sub

    ''' <summary>
    ''' Returns the TBLSERVICE_LIST rows whose TRX_TYPE is in the comma list that
    ''' clsCommon.fcnGetTRX_TYPE_Access gives for the user and menu. An empty list returns Nothing,
    ''' which subDeQuy treats as a node with no service children.
    ''' </summary>
    Private Function fcnGetService_Access(ByVal strUserID As String, ByVal i_strMENU_ID As Integer) As DataSet
        Dim Dset As New DataSet
        Dim objclsDAL As New clsDAL
        Dim strTRX_TYPE As String
        Dim strQuery As String
        strTRX_TYPE = clsCommon.fcnGetTRX_TYPE_Access(strUserID, i_strMENU_ID)
        If strTRX_TYPE = "" Then
            Return Nothing
        End If
        strQuery = " SELECT SERV_CODE, TRX_TYPE, NAME_E, NAME_V  FROM TBLSERVICE_LIST WHERE TRX_TYPE in (" & strTRX_TYPE & ")"
        Dset = objclsDAL.fcnExecQuery(strQuery)
        Return Dset
    End Function

    ''' <summary>
    ''' Builds tvwPermission from TBLMENU_LIST roots (PARENT_ID 0, VISIBLE '1', RUN_AT 'C'), and
    ''' subDeQuy expands each one. The node text is MENU_NAME_V when the session language is vi-VN
    ''' and MENU_NAME_E otherwise. The node Value is the menu ID, which the recursion uses to query
    ''' children.
    ''' </summary>
    Private Sub subLoadTreeView()
        Try
            tvwPermission.Nodes.Clear()
            Dim lstTblMenuList_Root As List(Of TBLMENU_LIST)
            lstTblMenuList_Root = m_mdlMenuList.GetByQueryString("FROM TBLMENU_LIST WHERE PARENT_ID=0 AND VISIBLE='1' AND RUN_AT='C' ORDER BY MENU_NAME_V ")

            For Each objMenuList_Root As TBLMENU_LIST In lstTblMenuList_Root
                Dim objTreeNode As TreeNode
                If Session("gstrLanguage") = "vi-VN" Then
                    objTreeNode = New TreeNode(objMenuList_Root.MENU_NAME_V.ToString, objMenuList_Root.ID.ToString)
                Else
                    objTreeNode = New TreeNode(objMenuList_Root.MENU_NAME_E.ToString, objMenuList_Root.ID.ToString)
                End If

                subDeQuy(objTreeNode)
                ' A NavigateUrl of javascript:void(0); makes clicking a node neither navigate nor
                ' post back, so this tree is display-only.
                objTreeNode.NavigateUrl = "javascript:void(0);"
                tvwPermission.Nodes.Add(objTreeNode)

            Next
        Catch ex As Exception
            fcnWriteLogFile("UserDetail.subLoadTreeView", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Expands one menu node recursively. A node with visible child menus gets one child per menu
    ''' and recurses into it. A leaf menu instead gets the saved user's rights: for MENU_TYPE '1',
    ''' service names from fcnGetService_Access; for MENU_TYPE '0', action names from
    ''' clsCommon.fcnGetActionRight.
    ''' </summary>
    Private Sub subDeQuy(ByVal i_objTreeNode As TreeNode)
        Try
            Dim lstTblMenuList As List(Of TBLMENU_LIST)
            Dim strUserID As String
            strUserID = hidUserID.Value
            Dim strAction_Right As String
            strAction_Right = ""
            lstTblMenuList = m_mdlMenuList.GetByQueryString("FROM TBLMENU_LIST WHERE  VISIBLE='1' and RUN_AT='C' and PARENT_ID=" & i_objTreeNode.Value.ToString & " ORDER BY MENU_NAME_V  ")
            If lstTblMenuList.Count = 0 Then
                'TBLMENU_LIST xu ly
                Dim objSubNode As New TreeNode

                Dim objMenuList As New TBLMENU_LIST
                Dim objMenuListModule As New TBLMENU_LISTModule
                objMenuList = objMenuListModule.GetById(Long.Parse(i_objTreeNode.Value))

                If CStr(objMenuList.MENU_TYPE) = "1" Then
                    Dim dsTRX_TYPE As New DataSet

                    Dim t As Integer
                    dsTRX_TYPE = fcnGetService_Access(Me.hidUserID.Value.ToString, Integer.Parse(i_objTreeNode.Value.ToString))
                    If dsTRX_TYPE Is Nothing Then Exit Sub

                    If dsTRX_TYPE.Tables(0).Rows.Count > 0 Then
                        t = 0
                        ' Only vi-VN and en-US add service children. Under any other language the
                        ' leaf stays empty and is pruned later by subValidTreeView_DeQuy.
                        If Session("gstrLanguage").ToString = "vi-VN" Then


                            For t = 0 To dsTRX_TYPE.Tables(0).Rows.Count - 1

                                objSubNode = New TreeNode(CType(dsTRX_TYPE.Tables(0).Rows(t).Item("NAME_V"), String))
                                objSubNode.NavigateUrl = "javascript:void(0);"
                                i_objTreeNode.ChildNodes.Add(objSubNode)


                            Next

                        End If

                        If Session("gstrLanguage").ToString = "en-US" Then


                            For t = 0 To dsTRX_TYPE.Tables(0).Rows.Count - 1

                                objSubNode = New TreeNode(CType(dsTRX_TYPE.Tables(0).Rows(t).Item("NAME_E"), String))
                                objSubNode.NavigateUrl = "javascript:void(0);"
                                i_objTreeNode.ChildNodes.Add(objSubNode)


                            Next

                        End If

                    End If

                ElseIf CStr(objMenuList.MENU_TYPE) = "0" Then
                    ' Action IDs come '|'-separated, for example "2|5". Each ID found in TBLACTION
                    ' adds its name and a comma. The trailing comma is then cut and the names are
                    ' split again, giving one child node per name.
                    strAction_Right = clsCommon.fcnGetActionRight(strUserID, Integer.Parse(i_objTreeNode.Value.ToString))
                    Dim iCount_Action As Integer
                    Dim arr_Action_Right() As String = strAction_Right.Split("|")
                    iCount_Action = 0
                    Dim strArr_Action_Right As String
                    strArr_Action_Right = ""
                    If strAction_Right <> "" Then

                        For iCount_Action = 0 To arr_Action_Right.Length - 1
                            Dim objAction As New TBLACTION
                            Dim objActionModule As New TBLACTIONModule

                            objAction = objActionModule.GetById(arr_Action_Right(iCount_Action))
                            If Not objAction Is Nothing Then
                                If Session("gstrLanguage").ToString = "vi-VN" Then
                                    strArr_Action_Right = strArr_Action_Right & objAction.NAME_V & ","
                                End If
                                If Session("gstrLanguage").ToString = "en-US" Then
                                    strArr_Action_Right = strArr_Action_Right & objAction.NAME_E & ","
                                End If
                            End If

                        Next

                        strArr_Action_Right = strArr_Action_Right.Substring(0, strArr_Action_Right.LastIndexOf(","))


                        Dim arr_Action() As String
                        arr_Action = strArr_Action_Right.Split(",")

                        Dim k As Integer
                        k = 0

                        For k = 0 To arr_Action.Length - 1

                            ' The right nodes are created from text only, so their Value falls
                            ' back to the text. Names that are not numeric are therefore kept by
                            ' the pruning, which removes only childless nodes with a numeric
                            ' Value.
                            objSubNode = New TreeNode(arr_Action(k))
                            objSubNode.NavigateUrl = "javascript:void(0);"
                            i_objTreeNode.ChildNodes.Add(objSubNode)
                        Next

                    End If

                End If

            ElseIf lstTblMenuList.Count > 0 Then

                For Each objMenuList As TBLMENU_LIST In lstTblMenuList
                    Dim objSubNode As TreeNode
                    If Session("gstrLanguage") = "vi-VN" Then
                        objSubNode = New TreeNode(objMenuList.MENU_NAME_V.ToString, objMenuList.ID.ToString)
                    Else
                        objSubNode = New TreeNode(objMenuList.MENU_NAME_E.ToString, objMenuList.ID.ToString)
                    End If

                    subDeQuy(objSubNode)
                    objSubNode.NavigateUrl = "javascript:void(0);"
                    i_objTreeNode.ChildNodes.Add(objSubNode)

                Next
            End If
        Catch ex As Exception
            fcnWriteLogFile("UserDetail.subDeQuy", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the same tree as subLoadTreeView, but the rights come from the groups now in
    ''' arlSelectedGroup, so the tree previews unsaved choices. These nodes keep the default
    ''' NavigateUrl, and the whole tree is expanded.
    ''' </summary>
    Private Sub subLoadTreeView_Temp()

        Try
            tvwPermission.Nodes.Clear()
            Dim lstTblMenuList_Root As List(Of TBLMENU_LIST)
            lstTblMenuList_Root = m_mdlMenuList.GetByQueryString("FROM TBLMENU_LIST WHERE PARENT_ID=0 AND VISIBLE='1' AND RUN_AT='C'   ORDER BY MENU_NAME_V ")
            For Each objMenuList_Root As TBLMENU_LIST In lstTblMenuList_Root
                Dim objTreeNode As TreeNode
                If Session("gstrLanguage") = "vi-VN" Then
                    objTreeNode = New TreeNode(objMenuList_Root.MENU_NAME_V.ToString, objMenuList_Root.ID.ToString)
                Else
                    objTreeNode = New TreeNode(objMenuList_Root.MENU_NAME_E.ToString, objMenuList_Root.ID.ToString)
                End If


                subDeQuy_Temp(objTreeNode)

                tvwPermission.Nodes.Add(objTreeNode)

            Next
            tvwPermission.ExpandAll()
        Catch ex As Exception
            fcnWriteLogFile("UserDetail.subLoadTreeView_Temp", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' This is the group-based counterpart of subDeQuy. For a leaf menu it merges the rights of
    ''' every group in arlSelectedGroup, so a right held by any selected group shows once.
    ''' </summary>
    Private Sub subDeQuy_Temp(ByVal i_objTreeNode As TreeNode)
        Try
            Dim lstTblMenuList As List(Of TBLMENU_LIST)
            Dim strUserID As String
            strUserID = hidUserID.Value
            Dim strAction_Right, Tmp_1, strGroupID As String
            Dim int_index As Integer
            Tmp_1 = ""
            strGroupID = ""
            int_index = 0

            strAction_Right = ""
            lstTblMenuList = m_mdlMenuList.GetByQueryString("FROM TBLMENU_LIST WHERE  VISIBLE='1' and RUN_AT='C' and PARENT_ID=" & i_objTreeNode.Value.ToString & "  ORDER BY MENU_NAME_V  ")
            If lstTblMenuList.Count = 0 Then
                'TBLMENU_LIST xu ly
                Dim objSubNode As TreeNode
                Dim Tmp As String
                Tmp = ""

                Dim objMenuList As New TBLMENU_LIST
                Dim objMenuListModule As New TBLMENU_LISTModule
                objMenuList = objMenuListModule.GetById(Long.Parse(i_objTreeNode.Value))


                ' Xu ly cay menu khac cay menu chuc nang, tim transtype rut gon
                Dim arrMenuIDList As ArrayList
                arrMenuIDList = New ArrayList
                If CStr(objMenuList.MENU_TYPE) = "1" Then
                    Dim dsTRX_TYPE As New DataSet
                    If (Not Session("arlSelectedGroup") Is Nothing) And CType(Session("arlSelectedGroup"), ArrayList).Count > 0 Then
                        Dim iRow As Integer
                        For iRow = 0 To CType(Session("arlSelectedGroup"), ArrayList).Count - 1

                            Tmp_1 = ""
                            Tmp_1 = fcnGetTRX_TYPE_Access_Temp(CType(Session("arlSelectedGroup"), ArrayList).Item(iRow).ToString(), Integer.Parse(i_objTreeNode.Value))
                            If Not Tmp_1 = "" Then
                                Dim arr_act() As String = Tmp_1.Split(",")
                                Dim iRowGroup As Integer = 0
                                For iRowGroup = 0 To arr_act.Length - 1
                                    ' Tmp collects the TRX_TYPE values of all selected groups as
                                    ' one comma list. A value is added only when String.Contains
                                    ' does not already find it in the list gathered so far.
                                    If Tmp = "" Then
                                        Tmp = arr_act(iRowGroup)
                                    Else

                                        If Tmp.Contains(arr_act(iRowGroup)) = False Then
                                            Tmp = Tmp & "," & arr_act(iRowGroup)
                                        End If
                                    End If

                                Next


                            End If
                        Next

                    End If

                    ' When no selected group grants any service, the leaf stays childless and the
                    ' pruning removes it.
                    If Tmp = "" Then
                        Exit Sub
                    End If

                    Dim ArrListGroup() As String
                    ArrListGroup = Tmp.Split(",")

                    Dim t As Integer
                    t = 0
                    Dim objService As New TBLSERVICE_LIST
                    Dim objSeriviceModule As New TBLSERVICE_LISTModule

                    For t = 0 To ArrListGroup.Length - 1
                        ' Each merged TRX_TYPE is used as a TBLSERVICE_LIST ID, and only entries
                        ' that are found add a child in vi-VN or en-US.
                        objService = objSeriviceModule.GetById(ArrListGroup(t))


                        If Not objService Is Nothing Then
                            If Session("gstrLanguage").ToString = "vi-VN" Then

                                objSubNode = New TreeNode(CType(objService.NAME_V, String))
                                i_objTreeNode.ChildNodes.Add(objSubNode)
                            End If

                            If Session("gstrLanguage").ToString = "en-US" Then
                                objSubNode = New TreeNode(objService.NAME_E)

                                i_objTreeNode.ChildNodes.Add(objSubNode)
                            End If

                        End If

                    Next


                ElseIf CStr(objMenuList.MENU_TYPE) = "0" Then

                    ' Action IDs from every selected group are merged into arrMenuIDList.
                    ' ArrayList.Contains makes the match exact, so each ID appears once in its
                    ' first-seen order.
                    If (Not Session("arlSelectedGroup") Is Nothing) And CType(Session("arlSelectedGroup"), ArrayList).Count > 0 Then
                        Dim iRow As Integer
                        For iRow = 0 To CType(Session("arlSelectedGroup"), ArrayList).Count - 1
                            strGroupID = CType(Session("arlSelectedGroup"), ArrayList).Item(iRow).ToString()
                            strAction_Right = fcnGetActionRight_Temp(Long.Parse(strGroupID), Integer.Parse(i_objTreeNode.Value))
                            Dim iCount_Action As Integer = 0
                            If strAction_Right <> "" Then
                                Dim arr_Action_Right() As String = strAction_Right.Split("|")
                                For iCount_Action = 0 To arr_Action_Right.Length - 1
                                    If arrMenuIDList.Contains(arr_Action_Right(iCount_Action)) = False Then
                                        arrMenuIDList.Add(arr_Action_Right(iCount_Action).ToString)
                                    End If

                                Next
                            End If
                        Next
                    End If


                    If arrMenuIDList.Count > 0 Then
                        Dim arrActionRight(arrMenuIDList.Count) As String
                        arrActionRight = arrMenuIDList.ToArray(Type.GetType("System.String"))
                        Dim objActionModule As New TBLACTIONModule
                        Dim strArr_Action_Right As String
                        strArr_Action_Right = ""
                        Dim iCount_Action As Integer
                        For iCount_Action = 0 To arrActionRight.Length - 1
                            Dim objAction1 As New TBLACTION
                            objAction1 = objActionModule.GetById(arrActionRight(iCount_Action))
                            If Not objAction1 Is Nothing Then
                                If Session("gstrLanguage").ToString = "vi-VN" Then
                                    strArr_Action_Right = strArr_Action_Right & objAction1.NAME_V & ","
                                End If
                                If Session("gstrLanguage").ToString = "en-US" Then
                                    strArr_Action_Right = strArr_Action_Right & objAction1.NAME_E & ","
                                End If
                            End If
                        Next
                        ' This check avoids the comma cut when no action ID resolved to a
                        ' TBLACTION row.
                        If strArr_Action_Right <> "" Then
                            strArr_Action_Right = strArr_Action_Right.Substring(0, strArr_Action_Right.LastIndexOf(","))
                            Dim arr_Action() As String
                            arr_Action = strArr_Action_Right.Split(",")
                            Dim k As Integer
                            k = 0
                            For k = 0 To arr_Action.Length - 1
                                objSubNode = New TreeNode(arr_Action(k))
                                i_objTreeNode.ChildNodes.Add(objSubNode)

                            Next
                        End If


                    End If

                End If


            ElseIf lstTblMenuList.Count > 0 Then

                For Each objMenuList As TBLMENU_LIST In lstTblMenuList
                    Dim objSubNode As TreeNode
                    If Session("gstrLanguage") = "vi-VN" Then
                        objSubNode = New TreeNode(objMenuList.MENU_NAME_V.ToString, objMenuList.ID.ToString)
                    Else
                        objSubNode = New TreeNode(objMenuList.MENU_NAME_E.ToString, objMenuList.ID.ToString)
                    End If

                    subDeQuy_Temp(objSubNode)

                    i_objTreeNode.ChildNodes.Add(objSubNode)

                Next
            End If
        Catch ex As Exception
            fcnWriteLogFile("UserDetail.subDeQuy_Temp", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Starts the pruning of empty menu nodes from each root. Roots themselves have no Parent and
    ''' are handled by subValidTreeView_Root.
    ''' </summary>
    Private Sub subValidTreeView(ByRef i_objTreeView As TreeView)
        If i_objTreeView.Nodes.Count = 0 Then
            Exit Sub
        End If
        Dim objTreeNode As TreeNode
        For Each objTreeNode In i_objTreeView.Nodes
            subValidTreeView_DeQuy(objTreeNode)
        Next
    End Sub
    Private Sub subValidTreeView_DeQuy(ByRef i_objTreeNode As TreeNode)
        Try
            Dim ParentNode As TreeNode
            ' A childless node with a numeric Value is a menu node that got no rights. It is
            ' removed from its parent, and the parent is checked again so that a parent emptied
            ' this way is removed too. Errors are swallowed.
            If i_objTreeNode.ChildNodes.Count = 0 And IsNumeric(i_objTreeNode.Value) Then
                ParentNode = i_objTreeNode.Parent
                If Not ParentNode Is Nothing Then
                    ParentNode.ChildNodes.Remove(i_objTreeNode)
                    subValidTreeView_DeQuy(ParentNode)
                End If
            ElseIf i_objTreeNode.ChildNodes.Count > 0 Then
                Dim i As Integer
                For i = 0 To i_objTreeNode.ChildNodes.Count - 1
                    Dim objNode As TreeNode = i_objTreeNode.ChildNodes(i)
                    subValidTreeView_DeQuy(objNode)
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Removes the first root with no children, then calls itself again until a pass removes
    ''' nothing. For example, roots A (empty), B and C (empty) take three passes: A is removed, then
    ''' C, then nothing changes.
    ''' </summary>
    Private Sub subValidTreeView_Root(ByRef i_tvwTreeView As TreeView)
        Dim iIndex As Integer = 0
        Dim iDelete As Integer = 0
        If i_tvwTreeView.Nodes.Count = 0 Then
            Exit Sub
        End If
        For iIndex = 0 To i_tvwTreeView.Nodes.Count - 1
            If i_tvwTreeView.Nodes(iIndex).ChildNodes.Count = 0 Then
                i_tvwTreeView.Nodes.RemoveAt(iIndex)
                iDelete = iDelete + 1
                Exit For
            End If
        Next
        If iDelete = 0 Then
            Exit Sub
        End If
        subValidTreeView_Root(i_tvwTreeView)
    End Sub

#End Region


#Region " Kiem tra dk exist cua tblservice list"
    ''' <summary>
    ''' This is the group-based counterpart of fcnGetService_Access. It returns Nothing when
    ''' fcnGetTRX_TYPE_Access_Temp finds no TRX_TYPE for the group and menu.
    ''' </summary>
    Private Function fcnGetService_Access_Temp(ByVal strGroupID As String, ByVal intMenuID As Integer) As DataSet
        Dim Dset As New DataSet
        Dim objclsDAL As New clsDAL
        Dim strTRX_TYPE As String
        Dim strQuery As String
        strTRX_TYPE = fcnGetTRX_TYPE_Access_Temp(strGroupID, intMenuID)
        If strTRX_TYPE = "" Then
            Return Nothing
        End If
        strQuery = " SELECT SERV_CODE, TRX_TYPE, NAME_E, NAME_V  FROM TBLSERVICE_LIST WHERE TRX_TYPE in (" & strTRX_TYPE & ")"
        Dset = objclsDAL.fcnExecQuery(strQuery)
        Return Dset
    End Function


#End Region

#Region "Tim Quyen cho nhom cho truong hop Add thanh cong"
    ''' <summary>
    ''' Returns, as a comma list such as "A,B", the TRX_TYPE values of TBLMENU_SERVICE rows for the
    ''' menu whose RIGHT_ID is granted with USED '1' to this group in TBLGROUP_RIGHT. The group must
    ''' have IS_LOCKED '0' and appear in TBLUSER_GROUP. No rows gives "".
    ''' </summary>
    Private Function fcnGetTRX_TYPE_Access_Temp(ByVal strGroupID As String, ByVal intMenuID As Integer) As String
        Dim strTrx As String = ""
        Dim strQuery As String
        strQuery = " SELECT TRX_TYPE  FROM TBLMENU_SERVICE " & _
                    " WHERE (RIGHT_ID IN  " & _
                    "(SELECT RIGHT_ID FROM TBLGROUP_RIGHT " & _
                    "WHERE USED = '1' AND GROUP_ID IN  " & _
                    " (SELECT TBLUSER_GROUP.GROUP_ID FROM TBLGROUP RIGHT OUTER JOIN   " & _
                   " TBLUSER_GROUP ON TBLGROUP.GROUP_ID = TBLUSER_GROUP.GROUP_ID  " & _
                  " WHERE (TBLGROUP.IS_LOCKED = '0') " & _
                  " AND (TBLUSER_GROUP.GROUP_ID = " & strGroupID & "))))  " & _
                  " AND (MENU_ID = " & intMenuID & ")"

        Dim objclsDAL As New clsDAL
        Dim objResultSet As New DataSet
        objResultSet = objclsDAL.fcnExecQuery(strQuery)   ' Truyen vao mot cau query, thuc hien cau Query


        If objResultSet Is Nothing Or objResultSet.Tables(0).Rows.Count = 0 Then
            Return ""
        End If

        Dim row As DataRow
        For Each row In objResultSet.Tables(0).Rows
            strTrx = strTrx & row.Item("TRX_TYPE").ToString & ","
        Next
        ' Only the trailing comma is removed here, so "A,B," becomes "A,B".
        If strTrx.Length > 0 Then
            strTrx = strTrx.Remove(strTrx.Length - 1)
        End If
        Return strTrx
    End Function
    ''' <summary>
    ''' Merges the '|'-separated ACTION_RIGHT values of TBLMENU_GROUP rows with USED 1 for this
    ''' group and menu into one '|' list. For example, rows "1|2" and "2|3" give "1|2|3". No rows,
    ''' or any error, gives "". The caller's Long argument is converted to the String parameter.
    ''' </summary>
    Private Function fcnGetActionRight_Temp(ByVal strGroupID As String, ByVal intMenuID As Integer) As String
        Try
            Dim strQuery As String
            strQuery = "SELECT DISTINCT MG.ACTION_RIGHT" & _
                        " FROM TBLUSER_GROUP UG" & _
                        " INNER JOIN TBLMENU_GROUP MG ON UG.GROUP_ID = MG.GROUP_ID" & _
                        " WHERE (UG.GROUP_ID = " & Long.Parse(strGroupID) & ") " & _
                        " AND (MG.USED = 1) " & _
                        " and MG.MENU_ID='" & intMenuID & "' "
            Dim ObjDst As New DataSet
            Dim objDAL As New clsDAL
            ObjDst = objDAL.fcnExecQuery(strQuery)
            If Not ObjDst Is Nothing And ObjDst.Tables(0).Rows.Count > 0 Then
                Dim allActionRight As String
                allActionRight = ""
                For Each row As DataRow In ObjDst.Tables(0).Rows
                    If Not row.Item(0) Is Nothing Then
                        Dim arrActionRight() As String
                        arrActionRight = row.Item(0).ToString.Split("|".ToCharArray()(0))
                        For Each str As String In arrActionRight
                            ' Each piece is appended with a leading '|' when IndexOf does not find
                            ' it, and Substring(1) later drops the first '|'.
                            If allActionRight.IndexOf(str) < 0 Then
                                allActionRight = allActionRight + "|" + str
                            End If
                        Next
                    End If
                Next
                If allActionRight <> "" Then
                    Return allActionRight.Substring(1)
                Else
                    Return allActionRight
                End If
            Else
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Builds a parenthesised comma list of distinct action IDs from the TBLMENU_LIST rows of the
    ''' given menus. A first row "1|2" gives "(1,2,", a later row "2|3" adds "3,", and the final cut
    ''' turns the last comma into ")", giving "(1,2,3)". DBNull rows are skipped. Errors are logged,
    ''' MSG001 is shown and "" is returned.
    ''' </summary>
    Private Function subGetAction_Right(ByVal sMenuIdList As String) As String
        Dim strActionRight As String = ""

        Dim objclsDAL As New clsDAL
        Dim strQuery As String = "SELECT DISTINCT(ACTION_RIGHT) FROM TBLMENU_LIST WHERE MENU_ID IN (" & sMenuIdList & ")"
        Dim objResultSet As New DataSet
        Try
            objResultSet = objclsDAL.fcnExecQuery(strQuery)
            If objResultSet.Tables(0).Rows.Count = 0 Then
                strActionRight = ""
                subGetAction_Right = strActionRight
                Exit Function
            End If
            Dim row As DataRow
            For Each row In objResultSet.Tables(0).Rows

                If Convert.IsDBNull(row.Item("ACTION_RIGHT")) Then
                    strActionRight = strActionRight
                ElseIf strActionRight = "" Then
                    strActionRight = strActionRight & "(" & row.Item("ACTION_RIGHT").ToString.Replace("|", ",") & ","
                Else
                    Dim aActionRight() As String
                    aActionRight = row.Item("ACTION_RIGHT").ToString.Split("|")

                    Dim i As Integer
                    For i = 0 To aActionRight.Length - 1
                        If strActionRight.IndexOf(aActionRight(i)) < 0 Then
                            strActionRight = strActionRight & aActionRight(i) & ","
                        End If
                    Next
                End If

            Next
            strActionRight = strActionRight.Substring(0, strActionRight.LastIndexOf(",")) & ")"
            strActionRight = strActionRight.Trim
            subGetAction_Right = strActionRight

        Catch ex As Exception
            clsCommon.fcnWriteLogFile("UserDetail.subGetAction_Right", ex.Message)

            MessageBox1.Show("MSG001: " + fcnGetMessage("MSG001"), MessageBoxType.Warning)
            Return ""

        End Try
    End Function
    ''' <summary>
    ''' Returns True when the user has a USED '1' membership in a group named exactly
    ''' ADMINISTRATORS. No rows, or any error, returns False.
    ''' </summary>
    Private Function isInAdminGroup(ByVal i_strUSER_ID As String) As Boolean
        Dim strQuery As String = " SELECT TBLGROUP.GROUP_NAME FROM TBLGROUP JOIN TBLUSER_GROUP ON TBLGROUP.GROUP_ID = TBLUSER_GROUP.GROUP_ID " & _
                                  " WHERE TBLUSER_GROUP.USER_ID = '" & i_strUSER_ID.Replace("'", "''") & "' AND TBLUSER_GROUP.USED = '1' "
        Dim objDAL As New clsDAL
        Dim dsResult As New DataSet
        Try
            dsResult = objDAL.fcnExecQuery(strQuery)
            If dsResult Is Nothing Or dsResult.Tables(0).Rows.Count = 0 Then
                Return False
            End If
            For Each row As DataRow In dsResult.Tables(0).Rows
                If row.Item("GROUP_NAME").ToString = "ADMINISTRATORS" Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds arlSelectedGroup from the GROUP_ID data keys of the rows dgvGroup currently holds,
    ''' which are only the page being shown.
    ''' </summary>
    Private Sub subLoadSelectedGroup()
        Dim aSelectedGroup As ArrayList
        aSelectedGroup = New ArrayList
        If dgvGroup.Rows.Count > 0 Then

            Dim row As GridViewRow
            For Each row In dgvGroup.Rows
                aSelectedGroup.Add(dgvGroup.DataKeys(row.RowIndex)("GROUP_ID").ToString)
            Next
        End If
        Session("arlSelectedGroup") = aSelectedGroup
    End Sub
    ''' <summary>
    ''' Loads the user's USED '1' group IDs into arlSelectedGroup. The list is stored only when it
    ''' is not empty, so after Page_Load's Remove a user without groups leaves the entry as Nothing.
    ''' </summary>
    Private Sub subLoadSelectedGroup_Temp(ByVal i_strUserID As String)
        Dim aSelectedGroup As ArrayList
        aSelectedGroup = New ArrayList

        Dim strQuery As String = " SELECT distinct(GROUP_ID) FROM   TBLUSER_GROUP WHERE USER_ID='" & i_strUserID.Replace("'", "''") & "' AND USED='1' "
        Dim objDAL As New clsDAL
        Dim dsResult As New DataSet
        dsResult = objDAL.fcnExecQuery(strQuery)
        If dsResult IsNot Nothing Then
            For Each row As DataRow In dsResult.Tables(0).Rows
                aSelectedGroup.Add(row("GROUP_ID").ToString)
            Next
        End If
        If aSelectedGroup.Count > 0 Then
            Session("arlSelectedGroup") = aSelectedGroup
        End If
    End Sub
    ''' <summary>
    ''' Works the same way for USED '0' rows and arlDeselectedGroup, again leaving the entry unset
    ''' when there are none.
    ''' </summary>
    Private Sub subLoadDeselectedGroup_Temp(ByVal i_strUserID As String)
        Dim aDeselectedGroup As ArrayList
        aDeselectedGroup = New ArrayList

        Dim strQuery As String = " SELECT  distinct(GROUP_ID)  FROM   TBLUSER_GROUP WHERE USER_ID='" & i_strUserID.Replace("'", "''") & "' AND USED='0' "
        Dim objDAL As New clsDAL
        Dim dsResult As New DataSet
        dsResult = objDAL.fcnExecQuery(strQuery)
        If dsResult IsNot Nothing Then
            For Each row As DataRow In dsResult.Tables(0).Rows
                aDeselectedGroup.Add(row("GROUP_ID").ToString)
            Next
        End If
        If aDeselectedGroup.Count > 0 Then
            Session("arlDeselectedGroup") = aDeselectedGroup
        End If

    End Sub
    ''' <summary>
    ''' For a new user every group starts out deselected. All TBLGROUP IDs go into
    ''' arlDeselectedGroup, which is stored even when it is empty.
    ''' </summary>
    Private Sub subLoadDeselectedGroup()
        Dim aDeselectedGroup As ArrayList
        aDeselectedGroup = New ArrayList
        Dim strQuery As String = " SELECT GROUP_ID, GROUP_NAME, DESCRIPTION, DATE_CREATED, IS_LOCKED, '' AS USED" & _
                                 "  FROM  TBLGROUP "

        Dim objDAL As New clsDAL
        Dim dsResult As New DataSet
        dsResult = objDAL.fcnExecQuery(strQuery)

        If dsResult IsNot Nothing Then
            For Each row As DataRow In dsResult.Tables(0).Rows
                aDeselectedGroup.Add(row("GROUP_ID").ToString)
            Next
        End If

        Session("arlDeselectedGroup") = aDeselectedGroup

    End Sub

#Region "PHanh trang cho gridviews"
    ''' <summary>
    ''' Numbers the rows of the right-hand grid the same way as dgvGroup: PageSize * PageIndex +
    ''' RowIndex + 1, written into cell 1.
    ''' </summary>
    Protected Sub dgvDeselectedGroup_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs)
        Dim intCurrentIndex As Int32 = 0

        If e.Row.RowType = DataControlRowType.DataRow Then
            intCurrentIndex = e.Row.RowIndex
            intCurrentIndex += 1

            Dim iLoop As Int32 = dgvDeselectedGroup.PageSize * dgvDeselectedGroup.PageIndex + intCurrentIndex
            e.Row.Cells(1).Text = iLoop.ToString
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Moves the groups checked with chkUsed2 in dgvDeselectedGroup out of arlDeselectedGroup and
    ''' into arlSelectedGroup without duplicates. It then rebuilds both grids and the preview tree.
    ''' Nothing reaches the database until btnSave.
    ''' </summary>
    Protected Sub btnSelect_Click1(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSelect.Click


        Dim strGroupID As String = ""
        Dim objUserGroup As New TBLUSER_GROUP
        Dim LenItemSelected As Integer = 0

        Dim objGroup As New TBLGROUP
        Dim objGroupModule As New TBLGROUPModule

        If Session("arlSelectedGroup") IsNot Nothing Then
            ' The starting count of arlSelectedGroup is kept so the handler can tell afterwards
            ' whether anything was actually added.
            LenItemSelected = CType(Session("arlSelectedGroup"), ArrayList).Count
        Else
            LenItemSelected = 0
        End If

        Try
            If dgvDeselectedGroup.Rows.Count > 0 Then
                Dim row As GridViewRow
                For Each row In dgvDeselectedGroup.Rows
                    If CType(row.Cells(0).FindControl("chkUsed2"), HtmlInputCheckBox).Checked = True Then
                        strGroupID = dgvDeselectedGroup.DataKeys(row.RowIndex)("GROUP_ID").ToString
                        ' For the user ID ADMIN, in any case, checking a group other than
                        ' ADMINISTRATORS stops the handler with MORG161. Rows handled earlier in
                        ' the same loop have already been moved in the session.
                        If (hidUserID.Value).ToUpper() = "ADMIN" Then
                            objGroup = objGroupModule.GetById(Long.Parse(strGroupID))
                            If (objGroup.GROUP_NAME <> "ADMINISTRATORS") Then
                                MessageBox1.Show("MORG161: " & fcnGetMessage("MORG161"), MessageBoxType.Warning)

                                Exit Sub
                            End If
                        End If
                        CType(Session("arlDeselectedGroup"), ArrayList).Remove(strGroupID)

                        If Session("arlSelectedGroup") Is Nothing Then
                            Dim arl As New ArrayList
                            arl.Add(strGroupID)
                            Session("arlSelectedGroup") = arl
                        Else
                            If Not CType(Session("arlSelectedGroup"), ArrayList).Contains(strGroupID) Then
                                CType(Session("arlSelectedGroup"), ArrayList).Add(strGroupID)
                            End If
                        End If

                    End If
                Next row
            End If

            ' A missing list, or a count equal to the starting count, means nothing new was moved.
            ' MORG139 is shown and the grids are not rebuilt; for example, starting with 2 and
            ' checking a group already selected leaves 2.
            If Session("arlSelectedGroup") Is Nothing Then

                MessageBox1.Show("MORG139: " & fcnGetMessage("MORG139"), MessageBoxType.Warning)

                Exit Sub
            End If
            If LenItemSelected = CType(Session("arlSelectedGroup"), ArrayList).Count Then
                MessageBox1.Show("MORG139: " & fcnGetMessage("MORG139"), MessageBoxType.Warning)

                Exit Sub
            End If
        Catch ex As Exception

        End Try

        subLoadGridGroup_Temp(hidUserID.Value, 0)
        subLoadGridGroup2_Temp(hidUserID.Value, 0)
        subLoadTreeView_Temp()
        subValidTreeView(Me.tvwPermission)
        subValidTreeView_Root(Me.tvwPermission)

    End Sub

    ''' <summary>
    ''' The reverse of btnSelect_Click1. Groups checked with chkUsed1 in dgvGroup move from
    ''' arlSelectedGroup to arlDeselectedGroup, and then both grids and the preview tree are
    ''' rebuilt.
    ''' </summary>
    Protected Sub btnDeselect_Click1(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDeselect.Click
        Dim objUserGroup As New TBLUSER_GROUP
        Dim LenItemDeselected As Integer = 0
        If Session("arlDeselectedGroup") IsNot Nothing Then
            LenItemDeselected = CType(Session("arlDeselectedGroup"), ArrayList).Count
        Else
            LenItemDeselected = 0
        End If

        Try
            If dgvGroup.Rows.Count > 0 Then
                Dim strGroupID As String = ""

                Dim row As GridViewRow
                For Each row In dgvGroup.Rows
                    If CType(row.Cells(0).FindControl("chkUsed1"), HtmlInputCheckBox).Checked = True Then
                        strGroupID = dgvGroup.DataKeys(row.RowIndex)("GROUP_ID").ToString
                        ' The user ID ADMIN cannot give up the ADMINISTRATORS group, and trying
                        ' shows MORG152 and stops the handler.
                        If (hidUserID.Value).ToUpper() = "ADMIN" Then
                            Dim objGroup As TBLGROUP
                            Dim objGroupModule As New TBLGROUPModule
                            objGroup = objGroupModule.GetById(Long.Parse(strGroupID))
                            If Not objGroup Is Nothing Then
                                If objGroup.GROUP_NAME = "ADMINISTRATORS" Then
                                    MessageBox1.Show("MORG152: " & fcnGetMessage("MORG152"), MessageBoxType.Warning)
                                    Exit Sub
                                End If
                            End If
                        End If
                        CType(Session("arlSelectedGroup"), ArrayList).Remove(strGroupID)

                        If Session("arlDeselectedGroup") Is Nothing Then
                            Dim arl As New ArrayList
                            arl.Add(strGroupID)
                            Session("arlDeselectedGroup") = arl
                        Else
                            If Not CType(Session("arlDeselectedGroup"), ArrayList).Contains(strGroupID) Then
                                CType(Session("arlDeselectedGroup"), ArrayList).Add(strGroupID)
                            End If
                        End If

                    End If
                Next row
            End If
            ' An unchanged count of arlDeselectedGroup means no group moved, so MORG139 is shown
            ' and nothing is rebuilt.
            If LenItemDeselected = CType(Session("arlDeselectedGroup"), ArrayList).Count Then
                MessageBox1.Show("MORG139: " & fcnGetMessage("MORG139"), MessageBoxType.Warning)
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        subLoadGridGroup_Temp(hidUserID.Value, 0)
        subLoadGridGroup2_Temp(hidUserID.Value, 0)
        subLoadTreeView_Temp()
        subValidTreeView(Me.tvwPermission)
        subValidTreeView_Root(Me.tvwPermission)
        ' The password boxes are rewritten from hidPwd and hidRePwd, which Page_Load filled from
        ' these same boxes earlier in this request.
        txtPassWords.Text = hidPwd.Value
        txtReTypePassWords.Text = hidRePwd.Value

    End Sub

    ''' <summary>
    ''' When a new user has no selected groups, the right-hand grid pages through all groups.
    ''' Otherwise it pages through the session list arlDeselectedGroup.
    ''' </summary>
    Protected Sub dgvDeselectedGroup_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs)
        Dim strUserID As String = hidUserID.Value
        ''Nhom  danh sach nguoi chua dang ky nhom nao
        If strUserID = "" And dgvGroup.Rows.Count = 0 Then
            subLoadGridGroup2_NewUser("", e.NewPageIndex)
            Exit Sub
        End If


        subLoadGridGroup2_Temp(strUserID, e.NewPageIndex)
    End Sub

    Protected Sub txtUserID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Shows chkMULTI_APP only when TBLCERT_INFO has a row whose APPROVER_ID is the typed user ID
    ''' and whose CI_CODE is the BANK_CODE environment value. A MULTI_APP of "1" checks the box,
    ''' while "0", Nothing or a missing user leaves it unchecked.
    ''' </summary>
    Private Sub subCheckMULTI_APP(ByVal i_strUserID As String)
        Dim objUser As New TBLUSER
        Dim objUserModule As New TBLUSERModule
        objUser = objUserModule.GetById(i_strUserID)

        Dim objCert_InfoModule As New TBLCERT_INFOModule
        Dim objCert_Info As New TBLCERT_INFO
        Dim strQuery As String


        strQuery = ""


        ' The typed ID has its single quotes doubled, and BANK_CODE is trimmed, before both are
        ' placed into the query text.
        strQuery = "SELECT APPROVER_ID, CI_CODE, SERIAL_NUMBER, CERT_STATUS, TIME_REVOKED, CONTENTS, CERT_TYPE, MAC FROM TBLCERT_INFO WHERE APPROVER_ID='" & txtUserID.Text.Trim.Replace("'", "''") & "' AND CI_CODE = '" & clsCommon.fcnGetENVControl("BANK_CODE").Trim & "' "
        Dim objDAL As New clsDAL
        Dim dsResult As New DataSet
        Try
            dsResult = objDAL.fcnExecQuery(strQuery)
        Catch ex As Exception
            MessageBox1.Show("MSG001: " & fcnGetMessage("MSG001"), MessageBoxType.Warning)
        End Try


        If dsResult IsNot Nothing Then
            If dsResult.Tables(0).Rows.Count > 0 Then
                chkMULTI_APP.Visible = True

                If objUser Is Nothing Then
                    chkMULTI_APP.Checked = False


                ElseIf objUser.MULTI_APP Is Nothing Then
                    chkMULTI_APP.Checked = False


                ElseIf objUser.MULTI_APP = "1" Then
                    chkMULTI_APP.Checked = True

                ElseIf objUser.MULTI_APP = "0" Then
                    chkMULTI_APP.Checked = False

                End If

            Else
                chkMULTI_APP.Visible = False

            End If
        End If


    End Sub


    ''' <summary>
    ''' When the user being edited has the ID ADMIN (trimmed, any case), choosing rdbKhongSuDung is
    ''' undone by checking rdbDangSuDung again. That account is therefore saved with IS_LOCKED '0'.
    ''' </summary>
    Protected Sub rdbKhongSuDung_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objUserModule As New TBLUSERModule
        Dim objUser As New TBLUSER
        If hidUserID.Value.Trim <> "" Then
            objUser = objUserModule.GetById(hidUserID.Value.Trim)

            If Not (objUser.ID Is Nothing) Then
                If objUser.ID.Trim.ToUpper = "ADMIN" Then
                    rdbDangSuDung.Checked = True
                    rdbKhongSuDung.Checked = False
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Access check that runs before Load. The login's menu list from clsCommon.fcnGetMenuAccess is
    ''' wrapped in commas and must contain ",13,". Wrapping stops 13 from matching inside 113 or
    ''' 130. Any failure, including a missing gstrLoginID, redirects to Default.aspx.
    ''' </summary>
    Private Sub UserDetail_PreLoad(sender As Object, e As EventArgs) Handles Me.PreLoad
        Try
            Dim vstrUserid As String = Session("gstrLoginID").ToString()

            Dim vintMenuID As Integer = 13

            Dim vstrMenuAccess As String = "," + clsCommon.fcnGetMenuAccess(vstrUserid) + ","
            If vstrMenuAccess.Contains("," & vintMenuID & ",") = False Then
                Response.Redirect("~/Default.aspx")
            End If
        Catch ex As Exception
            Response.Redirect("~/Default.aspx")
        End Try
    End Sub
End Class
End Namespace
