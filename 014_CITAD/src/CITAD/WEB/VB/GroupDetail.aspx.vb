' Serves an ASP.NET page for creating or editing a user group and choosing which users belong to
' it. Page_Load picks the mode from a CITADSession keyed "TaoNhomNguoiSuDung": a stored group ID
' loads that group into the form, and no ID clears the form for a new group. Membership is edited
' in two ArrayLists of user IDs kept in Session("arlSelectedUser") and
' Session("arlDeselectedUser"). The select and deselect buttons move IDs between these lists and
' rebind dgvUser and dgvDeselectedUser from TBLUSER. Saving validates the form, then inside one
' transaction on the group module either updates the group and its existing user links, or inserts
' the group with default menu, service and user rows.
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Globalization
Imports System.Threading
Imports NHibernate

Imports System.Web
Imports System.IO.StringWriter
Imports System.Data.SqlClient
Imports System.Web.HttpContext


Imports CITAD.Web
Imports CITAD.Common
Imports CITAD.Data
Imports CITAD.Core.Domain

Namespace CITAD.WEB.VB
Public Class GroupDetail
    Inherits System.Web.UI.Page

    '----------------------------------------------------------------------------------------------'
    '                                                                                              '
    '                                                                                              '
    '                                    Variable Declaration                                      '
    '                                                                                              '
    '                                                                                              '
    Private m_mdlGroup As New TBLGROUPModule
    ''' <summary>
    ''' Rebuilt in Page_Load on every request, so it is set before any click handler runs. Its first
    ''' item, when present, is the ID of the group being edited.
    ''' </summary>
    Private m_objCITADSession As CITADSession

    'Neutral Variables 
    Private Enum eFormMode As Integer
        InsertState
        UpdateState
    End Enum

    Private m_eFormMode As eFormMode


    '----------------------------------------------------------------------------------------------'
    '                                                                                              '
    '                                                                                              '
    '                                    User Defined Subroutine                                   '
    '                                                                                              '
    '                                                                                              '
    '----------------------------------------------------------------------------------------------'

    Protected Overrides Sub InitializeCulture()
        ' Runs before controls are created, so the culture chosen here governs how this request
        ' parses and formats dates and numbers. With no language in session it defaults to en-US,
        ' which is applied through the page's Culture and UICulture. Any other name becomes a
        ' CultureInfo set on the current thread, and an unrecognised name makes that constructor
        ' throw.
        Dim selectedLanguage As String = "en-US"

        If Session("gstrLanguage") IsNot Nothing Then
            selectedLanguage = CStr(Session("gstrLanguage"))
        End If

        If selectedLanguage = "en-US" Then
            Me.Culture = selectedLanguage
            Me.UICulture = selectedLanguage
        Else
            Dim objCulture As CultureInfo
            objCulture = New CultureInfo(selectedLanguage)
            Thread.CurrentThread.CurrentCulture = objCulture
            Thread.CurrentThread.CurrentUICulture = objCulture
        End If

        MyBase.InitializeCulture()
    End Sub

#Region "NHOM TAO TAI KHOAN NGUOI DUNG"
    ''' <summary>
    ''' Both branches amount to the same call, because subLoadGridUser never reads its group ID
    ''' argument; paging shows only what the session's selected list holds.
    ''' </summary>
    Protected Sub dgvUser_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs)
        Dim strGroupID As String = hidGroupID.Value.ToString
        If strGroupID <> "" Then
            subLoadGridUser(strGroupID, e.NewPageIndex)
        Else
            subLoadGridUser("", e.NewPageIndex)
        End If
    End Sub

    ''' <summary>
    ''' Adds hover script to each data row. When a group ID is held, chkUsed mirrors the row's USED
    ''' value. Column 1 gets a number counted within the current page only, so the first row of
    ''' every page shows 1, unlike the numbering in dgvUser_RowDataBound1.
    ''' </summary>
    Protected Sub dgvUser_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs)
        Try
            Dim nRowIndex As Integer

            If e.Row.RowType = DataControlRowType.DataRow Then
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);")
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);")

                Dim strGroupID As String = hidGroupID.Value.ToString


                If strGroupID.Length > 0 Then
                    If (DataBinder.Eval(e.Row.DataItem, "USED").ToString = "1") Then
                        CType(e.Row.FindControl("chkUsed"), System.Web.UI.HtmlControls.HtmlInputCheckBox).Checked = True
                    Else
                        CType(e.Row.FindControl("chkUsed"), System.Web.UI.HtmlControls.HtmlInputCheckBox).Checked = False
                    End If
                End If


                nRowIndex = e.Row.RowIndex + 1
                e.Row.Cells(1).Text = nRowIndex.ToString
            End If
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

    ''' <summary>
    ''' The date text must pass clsCommon.fcnValidDate first; on failure the BCIMSG02 message is
    ''' shown and neither validation nor save runs.
    ''' </summary>
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If clsCommon.fcnValidDate(dtpDateCreated.Text) = False Then
            MessageBox1.Show("BCIMSG02: " & clsCommon.fcnGetMessage("chkDate"), MessageBoxType.Info)
            Exit Sub
        End If
        subSaveData()
    End Sub

    Protected Sub BtnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Both membership lists are removed from session so a later visit does not start from this
        ' group's selections.
        m_objCITADSession.Dispose()
        Session.Remove("arlSelectedUser")
        Session.Remove("arlDeselectedUser")
        Response.Redirect("GroupList.aspx")
    End Sub

    ''' <summary>
    ''' Shows the text in the modal popup driven by ModalPopupExtender1 and moves focus to its OK
    ''' button.
    ''' </summary>
    Private Sub subShowMessage(ByVal strMessage As String) ' ShowMessage For MessageDialog
        lblMessage.Text = strMessage
        ModalPopupExtender1.Show()
        CType(Me.ScriptManager1, System.Web.UI.ScriptManager).SetFocus(Me.OkButton)
    End Sub

    ''' <summary>
    ''' Resets the form for a new group: empty name and description, with the in-use radio on. The
    ''' creation date is refilled from the application-level gstrCI_Date value, parsed by
    ''' fcnShortDateExact and shown as dd/MM/yyyy, only when no group ID is held, so an edited group
    ''' keeps its date.
    ''' </summary>
    Public Sub fcnClearFormGroup()
        Try
            txtGroupName.Text = ""
            If Me.hidGroupID.Value.Length = 0 Then
                dtpDateCreated.Text = clsCommon.fcnShortDateExact(Application("gstrCI_Date").ToString()).ToString("dd/MM/yyyy")
            End If
            rdbDangSuDung.Checked = True
            rdbKhongSuDung.Checked = False
            txtDescription.Text = ""

            CType(Me.ScriptManager1, System.Web.UI.ScriptManager).SetFocus(Me.txtGroupName)
        Catch ex As Exception
            ' Errors are logged under this method's name and rethrown as a new Exception that
            ' carries only the message text; the other helpers follow the same pattern.
            clsCommon.fcnWriteLogFile("TaoNhomNguoiSuDung.GroupDetail.fcnClearFormGroup", ex.Message)
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns False for an empty name, for a name longer than 16 characters after trimming
    ''' (MORG140), or for a name that already exists in TBLGROUP (GDMSG01). An empty name returns
    ''' without any message.
    ''' </summary>
    Public Function fcnValidFormGroup() As Boolean
        Try
            If txtGroupName.Text.Trim = "" Then
                Return False
            End If

            Try
                ' Checks for slashes at positions 2 and 5, as in dd/MM/yyyy; text shorter than six
                ' characters makes Substring throw, which shows GDMSG03.
                If dtpDateCreated.Text.Substring(2, 1) = "/" And dtpDateCreated.Text.Substring(5, 1) = "/" Then
                    fcnValidFormGroup = True
                End If
            Catch ex As Exception
                MessageBox1.Show("GDMSG03: " & clsCommon.fcnGetMessage("GDMSG03"), MessageBoxType.warning)
                fcnValidFormGroup = False
            End Try

            If txtGroupName.Text.Trim.Length > 16 Then
                MessageBox1.Show("MORG140: " & clsCommon.fcnGetMessage("MORG140"), MessageBoxType.warning)
                Return False
            End If

            'Kieem tra xem nhom da ton tai hay chua
            Dim strGroupName As String
            Dim objDAL As New clsDAL
            Dim dsGroupName As New DataSet
            Dim strQuery As String = ""

            strGroupName = txtGroupName.Text.Trim()

            ' A new group is always checked for a name collision. An existing group is checked
            ' only when the typed name differs from the stored one, so keeping its own name is not
            ' reported as a duplicate. Embedded quotes are doubled so the SQL string literal stays
            ' well formed.
            If Me.hidGroupID.Value = "" Then
                strQuery = "SELECT * FROM TBLGROUP WHERE GROUP_NAME ='" & strGroupName.Replace("'", "''") & "'"
            Else
                Dim objGroup As TBLGROUP
                ' hidGroupID must hold an Int64-parsable ID here, or Convert.ToInt64 throws and
                ' the error is logged and rethrown.
                objGroup = m_mdlGroup.GetById(Convert.ToInt64(Me.hidGroupID.Value))
                If strGroupName <> objGroup.GROUP_NAME Then
                    strQuery = "SELECT * FROM TBLGROUP WHERE GROUP_NAME ='" & strGroupName.Replace("'", "''") & "'"
                End If
            End If

            ' An empty query means the name is unchanged and the lookup is skipped; any returned
            ' row means the name is taken.
            If strQuery.Length > 0 Then
                dsGroupName = objDAL.fcnExecQuery(strQuery)
                If dsGroupName.Tables(0).Rows.Count > 0 Then
                    MessageBox1.Show("GDMSG01: " & clsCommon.fcnGetMessage("GDMSG01"), MessageBoxType.warning)
                    Return False
                End If
            End If

            Return True
        Catch ex As Exception
            clsCommon.fcnWriteLogFile("TaoNhomNguoiSuDung.GroupDetail.fcnValidFormGroup", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Fills the form from the TBLGROUP row whose ID is given; the ID must parse as Int64.
    ''' DATE_CREATED is stored text converted by fcnShortDateExact and shown as dd/MM/yyyy.
    ''' </summary>
    Public Sub subObjectToForm(ByVal i_strGroupID As String)
        Try
            Dim lngGroupID As Long
            lngGroupID = Convert.ToInt64(i_strGroupID)

            Dim objTBLGroup As New TBLGROUP
            objTBLGroup = m_mdlGroup.GetById(lngGroupID)

            txtGroupName.Text = objTBLGroup.GROUP_NAME

            dtpDateCreated.Text = clsCommon.fcnShortDateExact(objTBLGroup.DATE_CREATED).ToString("dd/MM/yyyy")

            ' IS_LOCKED "0" selects the in-use radio and "1" selects the not-in-use radio; any
            ' other value leaves both radios as they were.
            If objTBLGroup.IS_LOCKED = "0" Then
                rdbDangSuDung.Checked = True
            ElseIf objTBLGroup.IS_LOCKED = "1" Then
                rdbKhongSuDung.Checked = True
            End If

            If objTBLGroup.DESCRIPTION Is Nothing Then
                txtDescription.Text = ""
            Else
                txtDescription.Text = objTBLGroup.DESCRIPTION.ToString
            End If

            ' Writing the ID back and disabling the name box keeps the name read-only while a
            ' group is being edited.
            Me.hidGroupID.Value = i_strGroupID

            txtGroupName.Enabled = False

        Catch ex As Exception
            clsCommon.fcnWriteLogFile("TaoNhomNguoiSuDung.GroupDetail.subObjectToForm", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Binds dgvUser, at the given page, to the TBLUSER rows whose USER_ID is in the session's
    ''' selected list. The list must already exist, because its Count is read without a null check;
    ''' subLoadUserByGroupID or subLoadUser create it on first load.
    ''' </summary>
    Private Sub subLoadGridUser(ByVal i_strGroupID As String, ByVal i_PageIndex As Integer)
        Try
            Dim objDAL As New clsDAL
            Dim ds As New DataSet
            Dim strQuery As String = ""
            Dim strUserList As String = ""
            Dim i As Integer

            ' Builds a quoted, comma-separated IN list with embedded quotes doubled: IDs a and o'b
            ' give 'a','o''b',, the trailing comma is cut at LastIndexOf, and the result is
            ' wrapped as ('a','o''b'). An empty list becomes ('') so the statement is still valid
            ' SQL.
            If CType(Session("arlSelectedUser"), ArrayList).Count > 0 Then
                For i = 0 To CType(Session("arlSelectedUser"), ArrayList).Count - 1 Step 1
                    strUserList = strUserList & "'" & CType(Session("arlSelectedUser"), ArrayList)(i).ToString.Replace("'", "''") & "',"
                Next
                strUserList = strUserList.Substring(0, strUserList.LastIndexOf(","))
            End If
            If strUserList.Trim.Length > 0 Then
                strUserList = "(" & strUserList & ")"
            Else
                strUserList = "('')"
            End If
            strQuery = "SELECT     USER_ID, USER_NAME, DESCRIPTION, CHANGE_PASSWORD_AT_NEXT_LOGIN, " & _
                        " PERIOD_TIME_CHANGE, LAST_TIME_CHANGE, IS_LOCKED, " & _
                        "  MULTI_APP  FROM   TBLUSER  WHERE  USER_ID IN " & strUserList & " "
            ds = objDAL.fcnExecQuery(strQuery)

            Me.dgvUser.DataSource = ds.Tables(0)
            ' PageIndex is set before DataBind so the grid renders the requested page of the full
            ' result table.
            Me.dgvUser.PageIndex = i_PageIndex
            Me.dgvUser.DataBind()
        Catch ex As Exception
            clsCommon.fcnWriteLogFile("TaoNhomNguoiSuDung.GroupDetail.subLoadGridUser", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Chooses update or insert by whether hidGroupID holds an ID. A validation failure exits
    ''' before any transaction opens. On any exception, the group module's open transaction is
    ''' rolled back, then the error is logged and rethrown.
    ''' </summary>
    Private Sub subSaveData()
        Try

            Dim lngGroupID As Long
            Dim strGroupID As String
            strGroupID = Me.hidGroupID.Value.ToString
            If fcnValidFormGroup() = False Then
                Exit Sub
            End If

            If strGroupID.Length <> 0 Then ' UPDATE GROUP

                m_mdlGroup.BeginTransaction()
                Dim intUsed As Integer
                Dim strDateCreated As String

                Dim _objGroup As New TBLGROUP

                lngGroupID = Convert.ToInt64(strGroupID)

                _objGroup = m_mdlGroup.GetById(lngGroupID)
                _objGroup.GROUP_NAME = txtGroupName.Text.Trim

                ' Converts dd/MM/yyyy text to the stored yyyyMMdd form by taking characters 6-9,
                ' then 3-4, then 0-1. Text shorter than 10 characters falls back to the
                ' application's gstrCI_Date value.
                If dtpDateCreated.Text.Length >= 10 Then
                    strDateCreated = dtpDateCreated.Text.Substring(6, 4) & _
                                       dtpDateCreated.Text.Substring(3, 2) & _
                                           dtpDateCreated.Text.Substring(0, 2)
                    _objGroup.DATE_CREATED = strDateCreated
                Else
                    _objGroup.DATE_CREATED = Application("gstrCI_Date").ToString()
                End If

                ' IS_LOCKED changes only when exactly one radio is checked; if both or neither are
                ' checked, the stored value is kept.
                If rdbDangSuDung.Checked = True And rdbKhongSuDung.Checked = False Then
                    _objGroup.IS_LOCKED = "0"
                ElseIf rdbDangSuDung.Checked = False And rdbKhongSuDung.Checked = True Then
                    _objGroup.IS_LOCKED = "1"
                End If

                _objGroup.DESCRIPTION = txtDescription.Text.Trim

                m_mdlGroup.SaveOrUpdate(_objGroup)

                ' cap nhat dang su dung cho user.
                Dim mdlUserGroup As New TBLUSER_GROUPModule

                Dim strUserID As String
                Dim i As Integer

                intUsed = 0
                strUserID = ""


                ' For each selected ID, the group's existing TBLUSER_GROUP row is found by HQL and
                ' its USED flag set to "1". IDs without a row are skipped, so this branch changes
                ' flags on existing links but creates none.
                If Not CType(Session("arlSelectedUser"), ArrayList) Is Nothing Then

                    If CType(Session("arlSelectedUser"), ArrayList).Count > 0 Then
                        For i = 0 To CType(Session("arlSelectedUser"), ArrayList).Count - 1 Step 1
                            strUserID = CType(Session("arlSelectedUser"), ArrayList)(i).ToString
                            Dim lstUserGroup As List(Of TBLUSER_GROUP)
                            lstUserGroup = mdlUserGroup.GetByQueryString("FROM TBLUSER_GROUP WHERE USER_ID = '" & strUserID.Replace("'", "''") & "' AND GROUP_ID =" & lngGroupID.ToString)
                            If lstUserGroup.Count > 0 Then ' da ton tai trong bang user_group.
                                Dim _objUserGroupID As New TBLUSER_GROUP.DomainObjectID(strUserID, lngGroupID)
                                Dim _objUserGroup As TBLUSER_GROUP = mdlUserGroup.GetById(_objUserGroupID)
                                _objUserGroup.USED = "1"
                                mdlUserGroup.SaveOrUpdate(_objUserGroup)
                            End If

                        Next
                    End If

                End If

                ' Same lookup for the deselected IDs, setting USED to "0" on rows that already
                ' exist.
                If Not CType(Session("arlDeselectedUser"), ArrayList) Is Nothing Then
                    If CType(Session("arlDeselectedUser"), ArrayList).Count > 0 Then
                        For i = 0 To CType(Session("arlDeselectedUser"), ArrayList).Count - 1 Step 1
                            strUserID = CType(Session("arlDeselectedUser"), ArrayList)(i).ToString
                            Dim lstUserGroup As List(Of TBLUSER_GROUP)
                            lstUserGroup = mdlUserGroup.GetByQueryString("FROM TBLUSER_GROUP WHERE USER_ID = '" & strUserID.Replace("'", "''") & "' AND GROUP_ID =" & lngGroupID.ToString)
                            If lstUserGroup.Count > 0 Then ' da ton tai trong bang user_group.
                                Dim _objUserGroupID As New TBLUSER_GROUP.DomainObjectID(strUserID, lngGroupID)
                                Dim _objUserGroup As TBLUSER_GROUP = mdlUserGroup.GetById(_objUserGroupID)
                                _objUserGroup.USED = "0"
                                mdlUserGroup.SaveOrUpdate(_objUserGroup)
                            End If

                        Next
                    End If
                End If

                m_mdlGroup.Commit()

                Me.hidGroupID.Value = strGroupID

                ' After commit, the ID is added to the CITADSession and the IGB00R28 message is
                ' shown; hidGroupID still holds the ID, so the page stays in edit mode.
                m_objCITADSession.Add(strGroupID)
                MessageBox1.Show("IGB00R28: " & clsCommon.fcnGetMessage("IGB00R28"), MessageBoxType.Info)


            ElseIf strGroupID.Length = 0 Then 'INSERT GROUP
                Dim objGroup As New TBLGROUP

                m_mdlGroup.BeginTransaction()
                ' The new ID comes from clsCommon.fcnCreateID for TBLGROUP and passes through CInt
                ' before widening to Long, so it must fit in an Int32.
                lngGroupID = CInt(clsCommon.fcnCreateID("TBLGROUP"))

                objGroup.ID = lngGroupID
                ' The name is stored upper-cased on insert; the update branch stores it trimmed
                ' only.
                objGroup.GROUP_NAME = txtGroupName.Text.Trim.ToUpper

                Dim strDateCreated As String
                ' Same dd/MM/yyyy to yyyyMMdd conversion and gstrCI_Date fallback as the update
                ' branch.
                If dtpDateCreated.Text.Length >= 10 Then
                    strDateCreated = dtpDateCreated.Text.Substring(6, 4) & _
                                        dtpDateCreated.Text.Substring(3, 2) & _
                                            dtpDateCreated.Text.Substring(0, 2)
                    objGroup.DATE_CREATED = strDateCreated
                Else
                    objGroup.DATE_CREATED = Application("gstrCI_Date").ToString()
                End If

                ' The radios are tested in turn, so "1" wins if both are checked; if neither is
                ' checked, IS_LOCKED is left unset.
                If rdbDangSuDung.Checked = True Then
                    objGroup.IS_LOCKED = "0"
                End If
                If rdbKhongSuDung.Checked = True Then
                    objGroup.IS_LOCKED = "1"
                End If

                objGroup.DESCRIPTION = txtDescription.Text.Trim

                m_mdlGroup.Save(objGroup)
                ' Flush sends the new group row to the database before the menu, right and user
                ' rows keyed by its ID are saved through the other modules.
                m_mdlGroup.Flush()

                'Add menu_group
                Dim mdlMenuList As New TBLMENU_LISTModule
                Dim mdlMenuGroup As New TBLMENU_GROUPModule
                Dim iMenu As Integer
                Dim lstMenuList As List(Of TBLMENU_LIST)
                ' Creates one TBLMENU_GROUP row for each menu with MENU_TYPE "0" and RUN_AT "C",
                ' each with USED "0" and an empty ACTION_RIGHT, so the new group starts with those
                ' menus present but switched off.
                lstMenuList = mdlMenuList.GetByQueryString("FROM TBLMENU_LIST WHERE MENU_TYPE = '0' AND RUN_AT = 'C'")
                iMenu = 0

                If lstMenuList.Count > 0 Then
                    For iMenu = 0 To lstMenuList.Count - 1 Step 1
                        Dim lngMenuID As Long = Convert.ToInt64(lstMenuList(iMenu).ID)
                        Dim _objMenuGroupID As New TBLMENU_GROUP.DomainObjectID(lngMenuID, lngGroupID)
                        Dim _objMenuGroup As New TBLMENU_GROUP(_objMenuGroupID)
                        _objMenuGroup.USED = "0"
                        _objMenuGroup.ACTION_RIGHT = ""

                        mdlMenuGroup.Save(_objMenuGroup)
                    Next
                End If

                'Add  group_right
                Dim mdlMenuService As New TBLMENU_SERVICEModule
                Dim mdlGroupRight As New TBLGROUP_RIGHTModule
                Dim iService As Integer
                Dim lstMenuService As List(Of TBLMENU_SERVICE)
                ' Likewise creates one TBLGROUP_RIGHT row for each TBLMENU_SERVICE record, all
                ' with USED "0".
                lstMenuService = mdlMenuService.GetAll
                iService = 0

                If lstMenuService.Count > 0 Then
                    Dim SERVICE_ID As Long = 0
                    For iService = 0 To lstMenuService.Count - 1 Step 1
                        SERVICE_ID = lstMenuService(iService).ID
                        Dim _objGroupRightID As New TBLGROUP_RIGHT.DomainObjectID(SERVICE_ID, lngGroupID)
                        Dim _objGroupRight As New TBLGROUP_RIGHT(_objGroupRightID)
                        _objGroupRight.USED = "0"

                        mdlGroupRight.Save(_objGroupRight)
                    Next
                End If

                ' cap nhat dang su dung cho user.

                Dim mdlUserGroup As New TBLUSER_GROUPModule
                Dim mdlUser As New TBLUSERModule
                Dim strUserID As String
                Dim i As Integer

                i = 0
                strUserID = ""
                Dim lstUser As List(Of TBLUSER)
                lstUser = mdlUser.GetAll

                ' Unlike the update branch, this one creates new TBLUSER_GROUP rows: USED "1" for
                ' each selected ID and "0" for each deselected ID. Both use the same (user, group)
                ' key, which relies on the select and deselect handlers keeping the two lists
                ' disjoint.
                If Not CType(Session("arlSelectedUser"), ArrayList) Is Nothing Then

                    If CType(Session("arlSelectedUser"), ArrayList).Count > 0 Then
                        For i = 0 To CType(Session("arlSelectedUser"), ArrayList).Count - 1 Step 1
                            strUserID = CType(Session("arlSelectedUser"), ArrayList)(i).ToString
                            Dim _objUserGroupID As New TBLUSER_GROUP.DomainObjectID(strUserID, lngGroupID)
                            Dim _objUserGroup As New TBLUSER_GROUP(_objUserGroupID)
                            _objUserGroup.USED = "1"
                            mdlUserGroup.Save(_objUserGroup)
                        Next

                    End If

                End If

                If Not CType(Session("arlDeselectedUser"), ArrayList) Is Nothing Then

                    If CType(Session("arlDeselectedUser"), ArrayList).Count > 0 Then
                        For i = 0 To CType(Session("arlDeselectedUser"), ArrayList).Count - 1 Step 1
                            strUserID = CType(Session("arlDeselectedUser"), ArrayList)(i).ToString
                            Dim _objUserGroupID As New TBLUSER_GROUP.DomainObjectID(strUserID, lngGroupID)
                            Dim _objUserGroup As New TBLUSER_GROUP(_objUserGroupID)
                            _objUserGroup.USED = "0"
                            mdlUserGroup.Save(_objUserGroup)
                        Next
                    End If

                End If

                m_mdlGroup.Commit()


                ' Resets the form for another new group. subLoadUser rebuilds both session lists,
                ' which also replaces the selected list removed here, and both grids are rebound
                ' at page 0. hidGroupID stays empty, so the next save inserts again.
                Session.Remove("arlSelectedUser")

                fcnClearFormGroup()
                subLoadUser()
                subLoadSelectedUser_Temp(0)
                subLoadDeselectedUser_Temp(0)
                MessageBox1.Show("IGB00R27: " & clsCommon.fcnGetMessage("IGB00R27"), MessageBoxType.Info)

            End If

        Catch ex As Exception
            If m_mdlGroup.HaveTransaction Then
                m_mdlGroup.Rollback()
            End If
            clsCommon.fcnWriteLogFile("TaoNhomNguoiSuDung.GroupDetail.subSaveData", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
   
#End Region

    '----------------------------------------------------------------------------------------------'
    '                                                                                              '
    '                                                                                              '
    '                                     Form Event Handle                                        '
    '                                                                                              '
    '                                                                                              '
    '----------------------------------------------------------------------------------------------'

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs on every request, including postbacks. The MessageBox control gets the page's
        ' ScriptManager before any handler can show a message.
        Try
            MessageBox1.ScriptManager1 = ScriptManager1
            m_objCITADSession = New CITADSession("TaoNhomNguoiSuDung")

            Dim strGroupID As String = ""
            ' The CITADSession's first item, if any, is the group being edited and overwrites any
            ' posted hidGroupID value; no item means insert mode.
            If m_objCITADSession.Count > 0 Then
                strGroupID = m_objCITADSession.Item(0)
                Me.hidGroupID.Value = strGroupID
            Else
                Me.hidGroupID.Value = ""
            End If

            ' Data is loaded only on the first GET. An existing group fills the form and builds
            ' the lists from TBLUSER_GROUP; a new group clears the form and starts with every user
            ' in the deselected list. Postbacks rely on the session lists built here.
            If Not Page.IsPostBack() Then

                If Not Page.IsPostBack() Then
                    If strGroupID.Length > 0 Then

                        subObjectToForm(strGroupID)

                        subLoadUserByGroupID(strGroupID)
                        subLoadGridUser(strGroupID, 0)
                    Else
                        fcnClearFormGroup()
                        subLoadUser()
                        subLoadGridUser("", 0)
                    End If

                    ' subLoadSelectedUser_Temp runs the same query as subLoadGridUser, so dgvUser
                    ' ends up bound to the selected list at page 0.
                    subLoadSelectedUser_Temp(0)
                    subLoadDeselectedUser_Temp(0)

                End If
            End If
          
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds both session lists from the group's TBLUSER_GROUP rows: USED "1" goes to the
    ''' selected list, "0" to the deselected list, and any other value to neither. Users with no row
    ''' for this group appear in neither grid. Both session entries are replaced even when no rows
    ''' return, which leaves them empty rather than Nothing.
    ''' </summary>
    Private Sub subLoadUserByGroupID(ByVal i_strGroupID As String)
        Dim strSQL As String = ""
        Dim arlSelectedUser As New ArrayList
        Dim arlDeselectedUser As New ArrayList

        strSQL = "SELECT USER_ID, GROUP_ID, USED FROM TBLUSER_GROUP" & _
                    " WHERE GROUP_ID = '" & i_strGroupID.Replace("'", "''") & "'  "
        Dim ds As New DataSet
        Dim objDal As New clsDAL

        ds = objDal.fcnExecQuery(strSQL)
        If ds Is Nothing = False Then
            If ds.Tables(0).Rows.Count > 0 Then
                For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                    If ds.Tables(0).Rows(i).Item("USED").ToString = "1" Then
                        arlSelectedUser.Add(ds.Tables(0).Rows(i).Item("USER_ID").ToString)
                    End If
                    If ds.Tables(0).Rows(i).Item("USED").ToString = "0" Then
                        arlDeselectedUser.Add(ds.Tables(0).Rows(i).Item("USER_ID").ToString)
                    End If
                Next
            End If
        End If

        Session("arlSelectedUser") = arlSelectedUser
        Session("arlDeselectedUser") = arlDeselectedUser
    End Sub

    ''' <summary>
    ''' Collects the IDs of all TBLUSER rows and stores that filled list as the deselected list,
    ''' with an empty list as the selected list. Example: with users A and B, arlSelectedUser is
    ''' empty and arlDeselectedUser holds A and B, so both appear in dgvDeselectedUser.
    ''' </summary>
    Private Sub subLoadUser()
        Dim lstUser As New List(Of TBLUSER)
        Dim mdlUser As New TBLUSERModule
        Dim arlSelectedUser As New ArrayList
        Dim arlDeselectedUser As New ArrayList

        lstUser = mdlUser.GetAll
        If lstUser.Count > 0 Then
            For i As Integer = 0 To lstUser.Count - 1
                arlSelectedUser.Add(lstUser(i).ID)
            Next
        End If
        Session("arlSelectedUser") = arlDeselectedUser
        Session("arlDeselectedUser") = arlSelectedUser
    End Sub

    ''' <summary>
    ''' Moves the checked rows of dgvDeselectedUser into the selected list. The group is loaded only
    ''' when an ID is held; otherwise objTBLGROUP stays a fresh TBLGROUP.
    ''' </summary>
    Protected Sub btnSelect_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Dim intSelectedNum As Integer = 0
        Dim strUserID As String = ""

        Dim objTBLGROUP As New TBLGROUP
        Dim mdlTBLGROUP As New TBLGROUPModule
        If hidGroupID.Value.Trim <> "" Then
            objTBLGROUP = mdlTBLGROUP.GetById(Long.Parse(hidGroupID.Value.Trim))
        End If

        If Not Session("arlSelectedUser") Is Nothing Then
            intSelectedNum = CType(Session("arlSelectedUser"), ArrayList).Count
        Else
            intSelectedNum = 0
        End If

        If dgvDeselectedUser.Rows.Count > 0 Then
            For Each grd As GridViewRow In dgvDeselectedUser.Rows

                If CType(grd.Cells(0).FindControl("chkUsed2"), System.Web.UI.HtmlControls.HtmlInputCheckBox).Checked = True Then
                    strUserID = dgvDeselectedUser.DataKeys(grd.RowIndex).Item("USER_ID").ToString

                    ' The ADMIN user, matched case-insensitively, may only be added to the group
                    ' named ADMINISTRATORS; otherwise MORG161 is shown and the handler exits.
                    If objTBLGROUP.GROUP_NAME <> "ADMINISTRATORS" And strUserID.ToUpper = "ADMIN" Then

                        MessageBox1.Show("MORG161: " & clsCommon.fcnGetMessage("MORG161"), MessageBoxType.warning)
                        Exit Sub
                    End If
                    ' The ID is removed from the deselected list first and then added to the
                    ' selected list only if absent, so each ID sits in at most one list, once. The
                    ' deselected list must exist here, because Remove is called without a null
                    ' check.
                    CType(Session("arlDeselectedUser"), ArrayList).Remove(strUserID)

                    If Session("arlSelectedUser") Is Nothing Then
                        Dim arlSelectedUser As New ArrayList
                        arlSelectedUser.Add(strUserID)
                        Session("arlSelectedUser") = arlSelectedUser
                    Else
                        If Not CType(Session("arlSelectedUser"), ArrayList).Contains(strUserID) Then
                            CType(Session("arlSelectedUser"), ArrayList).Add(strUserID)
                        End If
                    End If
                End If
            Next
        End If

        ' If the selected count did not grow, nothing new was moved and MORG139 is shown instead
        ' of rebinding. Example: 3 IDs before, no box checked, 3 after, so the warning appears.
        If intSelectedNum = CType(Session("arlSelectedUser"), ArrayList).Count Then
            MessageBox1.Show("MORG139: " & clsCommon.fcnGetMessage("MORG139"), MessageBoxType.warning)
            Exit Sub
        End If

        subLoadSelectedUser_Temp(0)
        subLoadDeselectedUser_Temp(0)

    End Sub

    ''' <summary>
    ''' Same query and binding as subLoadGridUser: dgvUser shows the TBLUSER rows for the selected
    ''' IDs at the given page, and the list must already be in session.
    ''' </summary>
    Private Sub subLoadSelectedUser_Temp(ByVal i_PageIndex As Integer)
        Try

            Dim objDAL As New clsDAL
            Dim ds As New DataSet
            Dim strQuery As String = ""
            Dim strUserList As String = ""
            Dim i As Integer

            If CType(Session("arlSelectedUser"), ArrayList).Count > 0 Then
                For i = 0 To CType(Session("arlSelectedUser"), ArrayList).Count - 1 Step 1
                    strUserList = strUserList & "'" & CType(Session("arlSelectedUser"), ArrayList)(i).ToString.Replace("'", "''") & "',"
                Next
                strUserList = strUserList.Substring(0, strUserList.LastIndexOf(","))
            End If
            If strUserList.Trim.Length > 0 Then
                strUserList = "(" & strUserList & ")"
            Else
                strUserList = "('')"
            End If
            strQuery = "SELECT     USER_ID, USER_NAME, DESCRIPTION, CHANGE_PASSWORD_AT_NEXT_LOGIN, " & _
                        " PERIOD_TIME_CHANGE, LAST_TIME_CHANGE, IS_LOCKED, " & _
                        "  MULTI_APP  FROM   TBLUSER  WHERE  USER_ID IN " & strUserList & " "
            ds = objDAL.fcnExecQuery(strQuery)

            Me.dgvUser.DataSource = ds.Tables(0)
            Me.dgvUser.PageIndex = i_PageIndex
            Me.dgvUser.DataBind()
        Catch ex As Exception
            clsCommon.fcnWriteLogFile("TaoNhomNguoiSuDung.GroupDetail.subLoadSelectedUser_Temp", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of subLoadSelectedUser_Temp for the deselected list, bound to dgvDeselectedUser; that
    ''' session list must already exist.
    ''' </summary>
    Private Sub subLoadDeselectedUser_Temp(ByVal i_PageIndex As Integer)
        Try
            Dim objDAL As New clsDAL
            Dim ds As New DataSet
            Dim strQuery As String = ""
            Dim strUserList As String = ""
            Dim i As Integer

            If CType(Session("arlDeselectedUser"), ArrayList).Count > 0 Then
                For i = 0 To CType(Session("arlDeselectedUser"), ArrayList).Count - 1 Step 1
                    strUserList = strUserList & "'" & CType(Session("arlDeselectedUser"), ArrayList)(i).ToString.Replace("'", "''") & "',"
                Next
                strUserList = strUserList.Substring(0, strUserList.LastIndexOf(","))
            End If
            If strUserList.Trim.Length > 0 Then
                strUserList = "(" & strUserList & ")"
            Else
                strUserList = "('')"
            End If
            strQuery = "SELECT  USER_ID, USER_NAME, DESCRIPTION, CHANGE_PASSWORD_AT_NEXT_LOGIN, " & _
                        " PERIOD_TIME_CHANGE, LAST_TIME_CHANGE, IS_LOCKED, " & _
                        "  MULTI_APP  FROM   TBLUSER  WHERE  USER_ID IN " & strUserList & " "
            ds = objDAL.fcnExecQuery(strQuery)

            Me.dgvDeselectedUser.DataSource = ds.Tables(0)
            Me.dgvDeselectedUser.PageIndex = i_PageIndex
            Me.dgvDeselectedUser.DataBind()
        Catch ex As Exception
            clsCommon.fcnWriteLogFile("TaoNhomNguoiSuDung.GroupDetail.subLoadDeselectedUser_Temp", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the checked rows of dgvUser, read through chkUsed1, back into the deselected list,
    ''' with the same remove-then-add rule that keeps the two lists disjoint.
    ''' </summary>
    Protected Sub btnDeselect_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Dim iNumOfRemainRole As Integer
        Dim strUserID As String = ""
        Dim objDepartment As New TBLUSER_GROUP

        iNumOfRemainRole = 0
        If Not Session("arlDeselectedUser") Is Nothing Then
            iNumOfRemainRole = CType(Session("arlDeselectedUser"), ArrayList).Count
        Else
            iNumOfRemainRole = 0
        End If

        If dgvUser.Rows.Count > 0 Then
            For Each grd As GridViewRow In dgvUser.Rows

                If CType(grd.Cells(0).FindControl("chkUsed1"), System.Web.UI.HtmlControls.HtmlInputCheckBox).Checked = True Then
                    strUserID = dgvUser.DataKeys(grd.RowIndex).Item("USER_ID").ToString

                    If hidGroupID.Value.Trim <> "" Then
                        Dim objG As TBLGROUP
                        Dim mg As New TBLGROUPModule
                        objG = mg.GetById(hidGroupID.Value.Trim)
                        If Not objG Is Nothing Then
                            ' When the group being edited is ADMINISTRATORS, the ADMIN user cannot
                            ' be taken out of it; the Gstr01 warning ends the handler.
                            If objG.GROUP_NAME = "ADMINISTRATORS" Then
                                If strUserID.ToUpper = "ADMIN" Then
                                    MessageBox1.Show("Gstr01: " & clsCommon.fcnGetMessage("Gstr01"), MessageBoxType.warning)
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If

                    CType(Session("arlSelectedUser"), ArrayList).Remove(strUserID)

                    If Session("arlDeselectedUser") Is Nothing Then
                        Dim arlDeselectedUser As New ArrayList
                        arlDeselectedUser.Add(strUserID)
                        Session("arlDeselectedUser") = arlDeselectedUser
                    Else
                        If Not CType(Session("arlDeselectedUser"), ArrayList).Contains(strUserID) Then
                            CType(Session("arlDeselectedUser"), ArrayList).Add(strUserID)
                        End If
                    End If
                End If
            Next
        End If

        ' Same no-change check as btnSelect_Click, applied to the count of the deselected list.
        If iNumOfRemainRole = CType(Session("arlDeselectedUser"), ArrayList).Count Then
            MessageBox1.Show("MORG139: " & clsCommon.fcnGetMessage("MORG139"), MessageBoxType.warning)
            Exit Sub
        End If

        subLoadSelectedUser_Temp(0)
        subLoadDeselectedUser_Temp(0)
    End Sub


    ''' <summary>
    ''' Numbers rows across pages as PageSize × PageIndex + RowIndex + 1. Example: PageSize 10,
    ''' PageIndex 2 and RowIndex 3 give 10*2+4 = 24. A row whose USER_ID text is empty gets a blank
    ''' number.
    ''' </summary>
    Protected Sub dgvUser_RowDataBound1(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs)
        Dim nRowIndex As Integer = 0
        If e.Row.RowType = DataControlRowType.DataRow Then

            nRowIndex = e.Row.RowIndex + 1
            Dim iNumeric As Long = 0
            iNumeric = Me.dgvUser.PageSize * (Me.dgvUser.PageIndex) + nRowIndex
            e.Row.Cells(1).Text = iNumeric.ToString
            If (DataBinder.Eval(e.Row.DataItem, "USER_ID").ToString = "") Then
                e.Row.Cells(1).Text = ""
            End If
        End If
    End Sub

    Protected Sub dgvDeselectedUser_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs)
        ' Rebinds the deselected grid at the requested page from the session list; the lists
        ' themselves are unchanged.
        subLoadDeselectedUser_Temp(e.NewPageIndex)
    End Sub

    Protected Sub dgvDeselectedUser_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs)
        Dim nRowIndex As Integer = 0
        If e.Row.RowType = DataControlRowType.DataRow Then

            nRowIndex = e.Row.RowIndex + 1
            Dim iNumeric As Long = 0
            ' Same cross-page numbering as dgvUser_RowDataBound1, using this grid's PageSize and
            ' PageIndex.
            iNumeric = Me.dgvDeselectedUser.PageSize * (Me.dgvDeselectedUser.PageIndex) + nRowIndex
            e.Row.Cells(1).Text = iNumeric.ToString

            If (DataBinder.Eval(e.Row.DataItem, "USER_ID").ToString = "") Then
                e.Row.Cells(1).Text = ""
            End If
        End If
    End Sub

    Protected Sub dgvUser_PageIndexChanging1(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs)
        ' Rebinds dgvUser at the requested page through subLoadSelectedUser_Temp.
        subLoadSelectedUser_Temp(e.NewPageIndex)
    End Sub

    ''' <summary>
    ''' For the ADMINISTRATORS group, the in-use radio is forced back on and the other off, so that
    ''' group cannot be marked locked from this form; other groups and new groups are left as the
    ''' user set them.
    ''' </summary>
    Protected Sub rdbDangSuDung_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If hidGroupID.Value.Trim <> "" Then
            Dim objTBLGROUP As TBLGROUP
            Dim mdlTBLGROUP As New TBLGROUPModule
            objTBLGROUP = mdlTBLGROUP.GetById(Long.Parse(hidGroupID.Value.Trim))

            If Not objTBLGROUP Is Nothing Then
                If objTBLGROUP.GROUP_NAME = "ADMINISTRATORS" Then
                    rdbKhongSuDung.Checked = False
                    rdbDangSuDung.Checked = True
                End If
            End If
        End If

    End Sub

    Protected Sub rdbKhongSuDung_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)


        ' Same check as rdbDangSuDung_CheckedChanged, so the ADMINISTRATORS group ends in use
        ' whichever radio raised the event.
        If hidGroupID.Value.Trim <> "" Then
            Dim objTBLGROUP As TBLGROUP
            Dim mdlTBLGROUP As New TBLGROUPModule
            objTBLGROUP = mdlTBLGROUP.GetById(Long.Parse(hidGroupID.Value.Trim))

            If Not objTBLGROUP Is Nothing Then
                If objTBLGROUP.GROUP_NAME = "ADMINISTRATORS" Then
                    rdbKhongSuDung.Checked = False
                    rdbDangSuDung.Checked = True
                End If
            End If
        End If
    End Sub

    'Kiem tra user dang nhap vao xem co quyen truy xuat form nay
    Private Sub GroupDetail_PreLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreLoad
        ' Runs before Page_Load on every request. fcnGetMenuAccess returns the user's menu IDs as
        ' a comma list, and wrapping both that list and the ID in commas makes the match exact.
        ' Example: 3,114,20 becomes ,3,114,20, which does not contain ,14, so the user is
        ' redirected. A missing login ID makes ToString throw, and the catch also redirects.
        Try
            Dim strUserLogonID As String = Session("gstrLoginID").ToString
            Dim nMenuID As Int32 = 14
            Dim str As String = "," + clsCommon.fcnGetMenuAccess(strUserLogonID) + ","
            If (str.Contains("," & nMenuID & ",") = False) Then
                Response.Redirect("~/Default.aspx")
            End If
        Catch ex As Exception
            Response.Redirect("~/Default.aspx")
        End Try
    End Sub
End Class
End Namespace
