' Lists users from TBLUSER in the dgvUser grid, filtered by a user ID fragment and one of three
' lock-status radios, and handles add, edit, delete and query from Menu1. PreLoad sends the
' visitor to Default.aspx unless their menu access includes form 13. Load then enables menu items
' from the action rights for that form and, on first load, binds every user to page 0. Edit and
' delete read the chkOne checkboxes of the current grid page and put the checked USER_ID keys into
' the CITADSession created on each Load. They then either redirect to UserDetail.aspx or delete
' the users and their group links before rebinding.
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports CITAD.Common
Imports CITAD.Data
Imports CITAD.Core
Imports CITAD.Core.Domain
Namespace CITAD.WEB.VB
Partial Class UserList
    Inherits System.Web.UI.Page

    Dim v_index As Integer = 0
    ''' <summary>
    ''' Created anew in Page_Load on every request with the key TaoNguoiSuDung, and carries the
    ''' checked USER_ID values to UserDetail.aspx. It exists before any menu or grid handler runs
    ''' because Load precedes control events.
    ''' </summary>
    Dim m_objBRIVANEXSession As CITADSession

#Region " Enum "

    ''' <summary>
    ''' Values match the positions in Menu1.Items, so CInt(MENU_ITEM.EDIT) is 2 and DELETE is 3, the
    ''' same indices subSetButtons sets by literal number.
    ''' </summary>
    Private Enum MENU_ITEM
        CLOSE
        ADD
        EDIT
        DELETE
        QUERY
    End Enum
#End Region

#Region "Web Form Designer Generated Code"

    ''' <summary>
    ''' Takes the culture name from Session gstrLanguage, falling back to en-US when it is absent.
    ''' For en-US it sets the page's Culture and UICulture; any other name becomes a CultureInfo set
    ''' on the current thread, and a name CultureInfo does not recognise throws here before the page
    ''' loads.
    ''' </summary>
    Protected Overrides Sub InitializeCulture()
        Dim mstrLanguage As String
        mstrLanguage = "en-US"
        If (Not Session("gstrLanguage") Is Nothing) Then
            mstrLanguage = Session("gstrLanguage")
        End If
        If mstrLanguage = "en-US" Then
            Me.Culture = mstrLanguage
            Me.UICulture = mstrLanguage
        Else
            Dim ci As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(mstrLanguage)
            System.Threading.Thread.CurrentThread.CurrentCulture = ci
            System.Threading.Thread.CurrentThread.CurrentUICulture = ci
        End If
        MyBase.InitializeCulture()
    End Sub

#End Region

#Region "Menu Item Click"
    ''' <summary>
    ''' Dispatches on the menu item's Value string. Edit and delete recheck the item's Enabled flag,
    ''' which subSetButtons has already set during this request's Load, so a disabled item does
    ''' nothing even if its click reaches the server. Redirects pass False so the response is not
    ''' ended and the rest of the page lifecycle still runs.
    ''' </summary>
    Protected Sub Menu1_MenuItemClick(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.MenuEventArgs) Handles Menu1.MenuItemClick
        Dim v_NoOfCheck As Integer
        Dim v_GridViewRow As GridViewRow
        Dim v_FMenuId As String

        Try
            v_FMenuId = e.Item.Value.ToString
            Select Case v_FMenuId
                Case "mnuClose"
                    ' Close disposes the page's CITADSession before going two folders up; Add
                    ' clears it first so UserDetail.aspx receives no selected ID.
                    m_objBRIVANEXSession.Dispose()
                    Response.Redirect("../../", False)
                Case "mnuAdd"
                    m_objBRIVANEXSession.Clear()
                    Response.Redirect("UserDetail.aspx", False)
                Case "mnuEdit"
                    If Not Menu1.Items(CInt(MENU_ITEM.EDIT)).Enabled Then Exit Select
                    subEditUser()
                Case "mnuDelete"
                    If Not Menu1.Items(CInt(MENU_ITEM.DELETE)).Enabled Then Exit Select
                    ' Counts checked rows only on the grid page currently displayed;
                    ' subDeleteUsers repeats the count and collects the IDs itself.
                    v_NoOfCheck = 0
                    For Each v_GridViewRow In dgvUser.Rows
                        With CType(v_GridViewRow.FindControl("chkOne"), HtmlInputCheckBox)
                            If .Checked Then v_NoOfCheck += 1
                        End With
                    Next

                    If v_NoOfCheck > 0 Then
                        subDeleteUsers()
                    Else
                        MessageBox1.Show("IGB00R21: " & clsCommon.fcnGetMessage("IGB00R21"), MessageBoxType.Info)
                    End If
                ' The query item rebuilds the grid from the current ID text and radios, then
                ' reapplies the menu rights.
                Case "mnuIquiry"
                    subIquiry()
                    subSetButtons()
            End Select
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region "Check IS_LOCKED"
    ''' <summary>
    ''' Rebinds the grid with unlocked users (IS_LOCKED '0'), narrowed by a substring match on
    ''' USER_ID when the text box is not empty. Quotes are doubled after trimming, so a fragment o'b
    ''' becomes LIKE '%o''b%'. The grid's page index and PageSize are left as they were, and
    ''' lblCount is not updated.
    ''' </summary>
    Protected Sub rdbDangSuDung_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbDangSuDung.CheckedChanged
        Dim dtUsers As System.Data.DataSet
        Dim clsDAL As New clsDAL
        Dim i As Integer
        Try
            If txtUserID.Text <> "" Then
                dtUsers = clsDAL.fcnExecQuery("select TBLUSER.USER_NAME,TBLUSER.USER_ID,TBLUSER.IS_LOCKED,TBLUSER.LAST_TIME_CHANGE,TBLUSER.PERIOD_TIME_CHANGE, '' as tinhtrang " _
                                                             & " from TBLUSER where TBLUSER.IS_LOCKED='0' and TBLUSER.USER_ID like '%" & txtUserID.Text.Trim().Replace("'", "''") & "%'")
            Else
                dtUsers = clsDAL.fcnExecQuery("select TBLUSER.USER_NAME,TBLUSER.USER_ID,TBLUSER.IS_LOCKED,TBLUSER.LAST_TIME_CHANGE,TBLUSER.PERIOD_TIME_CHANGE, '' as tinhtrang " _
                                                             & " from TBLUSER where TBLUSER.IS_LOCKED='0'")
            End If

            For i = 0 To dtUsers.Tables(0).Rows.Count - 1
                ' The query already limits rows to '0', so every row receives the status text.
                If dtUsers.Tables(0).Rows(i)("IS_LOCKED") = "0" Then
                    dtUsers.Tables(0).Rows(i)("tinhtrang") = "Đang sử dụng"
                End If
            Next

            dgvUser.DataSource = dtUsers
            dgvUser.DataBind()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Same as rdbDangSuDung_CheckedChanged but for IS_LOCKED '1', filling the status column for
    ''' locked users.
    ''' </summary>
    Protected Sub rdbKhongSuDung_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbKhongSuDung.CheckedChanged
        Dim dtUsers As System.Data.DataSet
        Dim clsDAL As New clsDAL
        Dim i As Integer
        Try
            If txtUserID.Text <> "" Then
                dtUsers = clsDAL.fcnExecQuery("select TBLUSER.USER_NAME,TBLUSER.USER_ID,TBLUSER.IS_LOCKED,TBLUSER.LAST_TIME_CHANGE,TBLUSER.PERIOD_TIME_CHANGE, '' as tinhtrang " _
                                                             & " from TBLUSER where TBLUSER.IS_LOCKED='1' and TBLUSER.USER_ID like '%" & txtUserID.Text.Trim().Replace("'", "''") & "%'")
            Else
                dtUsers = clsDAL.fcnExecQuery("select TBLUSER.USER_NAME,TBLUSER.USER_ID,TBLUSER.IS_LOCKED,TBLUSER.LAST_TIME_CHANGE,TBLUSER.PERIOD_TIME_CHANGE, '' as tinhtrang " _
                                                             & " from TBLUSER where TBLUSER.IS_LOCKED='1'")
            End If
            For i = 0 To dtUsers.Tables(0).Rows.Count - 1
                If dtUsers.Tables(0).Rows(i)("IS_LOCKED") = "1" Then
                    dtUsers.Tables(0).Rows(i)("tinhtrang") = "Không sử dụng"
                End If
            Next
            dgvUser.DataSource = dtUsers
            dgvUser.DataBind()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' With ID text, lists every matching user and labels each row by IS_LOCKED: '0' gets one text
    ''' and any other value the other. With no text it defers to fncLoadGridUser(0), which also
    ''' returns to the first page, applies GRID_SIZE and updates lblCount.
    ''' </summary>
    Protected Sub rdbTatCa_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbTatCa.CheckedChanged
        Dim clsDAL As New clsDAL
        Dim dtUsers As New DataSet
        Dim i As Integer
        Try
            If txtUserID.Text <> "" Then
                dtUsers = clsDAL.fcnExecQuery("select TBLUSER.USER_NAME,TBLUSER.USER_ID,TBLUSER.IS_LOCKED,TBLUSER.LAST_TIME_CHANGE,TBLUSER.PERIOD_TIME_CHANGE, '' as tinhtrang " _
                                                             & " from TBLUSER where TBLUSER.USER_ID like '%" & txtUserID.Text.Trim().Replace("'", "''") & "%'")
                For i = 0 To dtUsers.Tables(0).Rows.Count - 1
                    If dtUsers.Tables(0).Rows(i)("IS_LOCKED") = "0" Then
                        dtUsers.Tables(0).Rows(i)("tinhtrang") = "Đang sử dụng"
                    Else
                        dtUsers.Tables(0).Rows(i)("tinhtrang") = "Không sử dụng"
                    End If
                Next
                dgvUser.DataSource = dtUsers
                dgvUser.DataBind()
            Else
                fncLoadGridUser(0)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region "Grid View"
    '-------------------------------------------------------------------------------------------------------------------------------
    'Created date:	20/02/2008

    'Purpose: Change page event
    '-------------------------------------------------------------------------------------------------------------------------------
    Protected Sub dgvUser_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs)
        ' Without ID text and with all statuses this rebinds from fncLoadGridUser, as
        ' rdbTatCa_CheckedChanged does. Otherwise it rebinds from subIquiry, so the ID text and
        ' status radios still filter the new page.
        If txtUserID.Text = "" And rdbTatCa.Checked Then
            fncLoadGridUser(e.NewPageIndex)
        Else
            dgvUser.PageIndex = e.NewPageIndex
            subIquiry()
        End If
        subSetButtons()
    End Sub

    '-------------------------------------------------------------------------------------------------------------------------------
    'Created date:	20/02/2008

    'Purpose: Format date - add period & change the color of row when mouse click on the grid
    '-------------------------------------------------------------------------------------------------------------------------------
    Protected Sub dgvUser_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs)
        Dim v_lastDateTimeChange As DateTime
        Dim RowNumber As Integer
        Try
            If e.Row.RowType = DataControlRowType.DataRow Then
                ' LAST_TIME_CHANGE is parsed with clsCommon.fcnDateExact and PERIOD_TIME_CHANGE is
                ' added as days, so column 5 shows when the period runs out; a change on the 1st
                ' with a period of 30 shows the 31st of a 31-day month. A PERIOD_TIME_CHANGE that
                ' Double.Parse cannot read throws and stops the bind.
                v_lastDateTimeChange = clsCommon.fcnDateExact(DataBinder.Eval(e.Row.DataItem, "LAST_TIME_CHANGE").ToString)
                e.Row.Cells(5).Text = v_lastDateTimeChange.AddDays(Double.Parse(DataBinder.Eval(e.Row.DataItem, "PERIOD_TIME_CHANGE"))).ToString("dd/MM/yyyy")
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);")
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);")
                ' RowIndex counts within the current page, so numbering in column 1 restarts on
                ' every page: with PageSize 10, the first row of page 2 also shows 1.
                RowNumber = (e.Row.RowIndex) + 1
                e.Row.Cells(1).Text = RowNumber.ToString
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Protected Sub btnOKDelete_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

#End Region

#Region "Load Grid Method"
    '-------------------------------------------------------------------------------------------------------------------------------
    'Created date:	20/02/2008

    'Purpose: Fill data to GridView
    '-------------------------------------------------------------------------------------------------------------------------------
    Private Sub fncLoadGridUser(ByVal i_PageIndex As Integer)
        Dim GRID_SIZE As String
        Dim dtUsers As System.Data.DataSet
        Dim clsDAL As New clsDAL
        Dim i As Integer
        Dim mstrSql As String
        Try
            dtUsers = New DataSet

            ' Binds every TBLUSER row with no filter, ignoring the ID text and radios. The status
            ' text comes from message key BMSG23 for IS_LOCKED '0' and BMSG21 otherwise.
            dtUsers = clsDAL.fcnExecQuery("SELECT TBLUSER.USER_NAME,TBLUSER.USER_ID,TBLUSER.IS_LOCKED,TBLUSER.LAST_TIME_CHANGE,TBLUSER.PERIOD_TIME_CHANGE, '' AS TINHTRANG " _
                                                       & " FROM TBLUSER ")
            mstrSql = ""
            For i = 0 To dtUsers.Tables(0).Rows.Count - 1
                If dtUsers.Tables(0).Rows(i)("IS_LOCKED") = "0" Then
                    dtUsers.Tables(0).Rows(i)("TINHTRANG") = clsCommon.fcnGetMessage("BMSG23")
                Else
                    dtUsers.Tables(0).Rows(i)("TINHTRANG") = clsCommon.fcnGetMessage("BMSG21")
                End If
            Next

            dgvUser.DataSource = Nothing
            ' An empty GRID_SIZE falls back to 10 rows per page, while a non-numeric one makes
            ' Integer.Parse throw into the catch, which logs and rethrows only the message.
            GRID_SIZE = clsCommon.fcnGetENVControl("GRID_SIZE")
            If GRID_SIZE = "" Then
                dgvUser.PageSize = 10
            Else
                dgvUser.PageSize = Integer.Parse(GRID_SIZE)
            End If

            dgvUser.DataSource = dtUsers.Tables(0)
            ' PageIndex is set before DataBind so the requested page is the one rendered; callers
            ' pass 0 after reloads and the new index when paging.
            dgvUser.PageIndex = i_PageIndex
            dgvUser.DataBind()

            ' Shows the total number of rows returned, not the rows on the visible page.
            lblCount.Text = dtUsers.Tables(0).Rows.Count.ToString
            ScriptManager1.SetFocus(txtUserID)
        Catch ex As Exception
            clsCommon.fcnWriteLogFile("TaoNguoiSuDung.UserList.fncLoadGridUser", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds one query from both filters together, unlike the radio handlers, which each apply a
    ''' single status. No try block wraps it, so a query or GRID_SIZE parse failure goes to the
    ''' caller without being logged.
    ''' </summary>
    Private Sub subIquiry()
        Dim clsDAL As New clsDAL
        Dim dtUsers As New DataSet
        Dim i As Integer

        Dim GRID_SIZE As String
        Dim mstrSqlMain As String = "SELECT TBLUSER.USER_NAME,TBLUSER.USER_ID,TBLUSER.IS_LOCKED,TBLUSER.LAST_TIME_CHANGE,TBLUSER.PERIOD_TIME_CHANGE, '' AS TINHTRANG " _
                                                   & " FROM TBLUSER "

        Dim mstrStr As String = ""
        Dim mstrSql As String = ""
        If txtUserID.Text <> "" Then
            mstrStr = "TBLUSER.USER_ID LIKE '%" & txtUserID.Text.Trim().Replace("'", "''") & "%'"
        End If

        ' The radios are tested in order and each match overwrites mstrSql, so when rdbTatCa is
        ' checked the status filter is dropped whatever the others say.
        If rdbDangSuDung.Checked = True Then
            mstrSql = "TBLUSER.IS_LOCKED='0'"
        End If
        If rdbKhongSuDung.Checked = True Then
            mstrSql = "TBLUSER.IS_LOCKED='1'"
        End If
        If rdbTatCa.Checked = True Then
            mstrSql = ""
        End If

        ' With text ab and rdbKhongSuDung checked, the tail becomes WHERE TBLUSER.USER_ID LIKE
        ' '%ab%' AND TBLUSER.IS_LOCKED='1'. With neither filter, no WHERE is added and all users
        ' return.
        If (mstrStr.Length > 0) Then
            mstrSqlMain &= " WHERE " & mstrStr
            If (mstrSql.Length > 0) Then
                mstrSqlMain &= " AND " & mstrSql
            End If
        ElseIf (mstrSql.Length > 0) Then
            mstrSqlMain &= " WHERE " & mstrSql
        End If

        dtUsers = clsDAL.fcnExecQuery(mstrSqlMain)
        '----------------------------------------------------------------------------------------------------------------------------
        'Read phrase use to display.
        '---------------------------------------------------------------------------------------------------------------------------
        Dim mintPosition As Integer = 0
        For mintPosition = 0 To dtUsers.Tables(0).Rows.Count - 1
            ' Status texts are literal here, while fncLoadGridUser reads them from message keys.
            If dtUsers.Tables(0).Rows(mintPosition)("IS_LOCKED") = "0" Then
                dtUsers.Tables(0).Rows(mintPosition)("TINHTRANG") = "Đang sử dụng"
            Else
                dtUsers.Tables(0).Rows(mintPosition)("TINHTRANG") = "Không sử dụng"
            End If
        Next

        dgvUser.DataSource = dtUsers.Tables(0)
        GRID_SIZE = clsCommon.fcnGetENVControl("GRID_SIZE")
        If GRID_SIZE = "" Then
            dgvUser.PageSize = 10
        Else
            dgvUser.PageSize = Integer.Parse(GRID_SIZE)
        End If

        ' The page index is not set here: dgvUser_PageIndexChanging assigns it before calling, and
        ' the menu query keeps whatever page was showing.
        dgvUser.DataBind()
        lblCount.Text = dtUsers.Tables(0).Rows.Count.ToString
        ScriptManager1.SetFocus(txtUserID)
    End Sub
#End Region

#Region "Edit User"
    ''' <summary>
    ''' Exactly one checked row is required. Zero, or more than one, shows IGB00R22 instead of
    ''' opening the detail page. The checked IDs are stored in m_objBRIVANEXSession before the
    ''' redirect.
    ''' </summary>
    Private Sub subEditUser()
        Dim v_NoOfCheck As Integer
        Dim v_GridViewRow As GridViewRow
        ' Clearing first means only this request's checked IDs are stored; when the count is not 1
        ' they stay in the session but no redirect happens.
        m_objBRIVANEXSession.Clear()
        v_NoOfCheck = 0

        For Each v_GridViewRow In dgvUser.Rows
            With CType(v_GridViewRow.FindControl("chkOne"), HtmlInputCheckBox)
                If .Checked Then
                    v_NoOfCheck += 1
                    m_objBRIVANEXSession.Add(dgvUser.DataKeys(v_GridViewRow.RowIndex).Item("USER_ID").ToString())
                End If
            End With
        Next
        If v_NoOfCheck = 1 Then
            Response.Redirect("~/Modules/TaoNguoiSuDung/UserDetail.aspx", False)
        Else
            MessageBox1.Show("IGB00R22: " & clsCommon.fcnGetMessage("IGB00R22"), MessageBoxType.Info)
        End If
    End Sub
#End Region

#Region "Delete User"
    ''' <summary>
    ''' Removes each TBLUSER_GROUP link for the user by walking all groups, querying the link for
    ''' each group ID, and deleting it by the composite (user ID, group ID) key when found. With no
    ''' groups, only the commit runs. Errors are logged under this method's name and rethrown as a
    ''' new Exception carrying only the message.
    ''' </summary>
    Private Sub fncDeleteUserGroup(ByVal i_strUserID As String)
        Dim i_Group As IList(Of TBLGROUP)
        Dim objGroup As New TBLGROUPModule
        Dim objUserGroup As New TBLUSER_GROUPModule
        Dim collUserGroup As List(Of TBLUSER_GROUP)
        Dim mstrGroupID As Integer
        Dim mobjID As TBLUSER_GROUP.DomainObjectID
        Dim mobjUserGroup As TBLUSER_GROUP
        Dim i As Integer

        Try
            i_Group = objGroup.GetAll()
            i = 0
            If i_Group.Count > 0 Then
                For i = 0 To i_Group.Count - 1
                    mstrGroupID = CType(i_Group.Item(i).ID, Integer)
                    ' The user ID has its quotes doubled while the group ID is numeric, so user
                    ' o'b is matched as USER_ID = 'o''b'.
                    collUserGroup = objUserGroup.GetByQueryString("FROM TBLUSER_GROUP WHERE USER_ID = '" & i_strUserID.Replace("'", "''") & "' AND GROUP_ID =" & mstrGroupID.ToString)
                    If collUserGroup.Count > 0 Then
                        mobjID = New TBLUSER_GROUP.DomainObjectID(i_strUserID, mstrGroupID)
                        mobjUserGroup = New TBLUSER_GROUP
                        mobjUserGroup = objUserGroup.GetById(mobjID)
                        objUserGroup.Delete(mobjUserGroup)
                    End If
                Next
            End If
            objGroup.Commit()

        Catch ex As Exception
            clsCommon.fcnWriteLogFile("TaoNguoiSuDung.UserList.fncDeleteUserGroup", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the checked users on the current grid page but skips three kinds. The logged-in user
    ''' and the ID admin each raise their own message. Users that still have TBLLOGIN rows are
    ''' gathered into arrID and reported together with IGB00R23. Each other user is deleted and
    ''' committed first, and fncDeleteUserGroup then removes the group links under its own commit.
    ''' Afterwards the grid reloads unfiltered at page 0.
    ''' </summary>
    Private Sub subDeleteUsers()
        Dim i_TBLUSERModule As New TBLUSERModule
        Dim v_NoOfCheck As Integer
        Dim v_GridViewRow As GridViewRow
        Dim i As Integer
        Dim v_strUserID As String
        Dim v_strLoginID As String
        Dim v_collTBLLogin As List(Of TBLLOGIN)
        Dim v_objTBLLOGIN As TBLLOGINModule
        Dim v_objTBLUser As TBLUSER
        Dim arrID As New ArrayList()

        Try
            m_objBRIVANEXSession.Clear()
            v_NoOfCheck = 0
            For Each v_GridViewRow In dgvUser.Rows
                With CType(v_GridViewRow.FindControl("chkOne"), HtmlInputCheckBox)
                    If .Checked Then
                        v_NoOfCheck += 1
                        m_objBRIVANEXSession.Add(dgvUser.DataKeys(v_GridViewRow.RowIndex).Item("USER_ID").ToString())
                    End If
                End With
            Next
            ' Both tests guard the same condition, since each checked row adds one ID; zero shows
            ' IGB00R21 and nothing is deleted.
            If v_NoOfCheck = 0 Or m_objBRIVANEXSession.Count = 0 Then
                MessageBox1.Show("IGB00R21: " & clsCommon.fcnGetMessage("IGB00R21"), MessageBoxType.Info)
            Else
                For i = 0 To m_objBRIVANEXSession.Count - 1
                    v_strUserID = m_objBRIVANEXSession.Item(i)
                    v_strLoginID = Session("gstrLoginID").ToString()
                    ' Both comparisons trim and are case-sensitive; an ID equal to the gstrLoginID
                    ' session value, or exactly admin, is skipped.
                    If v_strUserID.Trim() = v_strLoginID.Trim() Then
                        MessageBox1.Show("ULMSG3: " & clsCommon.fcnGetMessage("ULMSG3"), MessageBoxType.Info)
                    ElseIf v_strUserID.Trim() = "admin" Then
                        MessageBox1.Show("ULMSG4: " & clsCommon.fcnGetMessage("ULMSG4"), MessageBoxType.Info)
                    Else
                        v_objTBLLOGIN = New TBLLOGINModule()
                        v_collTBLLogin = v_objTBLLOGIN.GetByQueryString("FROM TBLLOGIN WHERE USERID = '" & v_strUserID.Replace("'", "''") & "'")
                        If v_collTBLLogin.Count > 0 Then
                            arrID.Add(v_strUserID)
                        Else
                            v_objTBLUser = New TBLUSER()
                            v_objTBLUser = i_TBLUSERModule.GetById(v_strUserID)
                            i_TBLUSERModule.Delete(v_objTBLUser)
                            i_TBLUSERModule.Commit()

                            fncDeleteUserGroup(v_strUserID)
                        End If
                    End If
                Next
                If arrID.Count > 0 Then
                    MessageBox1.Show("IGB00R23: " & clsCommon.fcnGetMessage("IGB00R23"), arrID)
                End If
                fncLoadGridUser(0)
            End If
        Catch ex As Exception
            ' On failure an open transaction on the user module is rolled back, but deletes
            ' already committed for earlier IDs in the loop stay committed.
            If i_TBLUSERModule.HaveTransaction Then i_TBLUSERModule.Rollback()
            clsCommon.fcnWriteLogFile("TaoNguoiSuDung.UserList.subDeleteUsers", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
#End Region

#Region "Set Button"
    ''' <summary>
    ''' Enables Menu1 items from the action-right string for the login and form ID 13, using
    ''' substring tests: DELETE sets item 3, EDIT item 2 and NEW item 1. The query item 4 is enabled
    ''' when DELETE or EDIT appears and disabled when only NEW does. When the rights contain none of
    ''' the three, item 4 keeps its earlier state. IndexOf matches anywhere in the string.
    ''' </summary>
    Private Sub subSetButtons()
        Dim str_Login As String
        Dim int_FormID As Integer
        Dim str_AccessRight As String
        str_Login = Session("gstrLoginID").ToString()
        int_FormID = 13

        str_AccessRight = clsCommon.fcnGetActionRight(str_Login, int_FormID)

        If str_AccessRight.IndexOf("DELETE") > -1 Then
            Menu1.Items(3).Enabled = True
        Else
            Menu1.Items(3).Enabled = False
        End If

        If str_AccessRight.IndexOf("EDIT") > -1 Then
            Menu1.Items(2).Enabled = True
        Else
            Menu1.Items(2).Enabled = False
        End If

        If str_AccessRight.IndexOf("NEW") > -1 Then
            Menu1.Items(1).Enabled = True
        Else
            Menu1.Items(1).Enabled = False
        End If

        If (str_AccessRight.IndexOf("DELETE") > -1 Or str_AccessRight.IndexOf("EDIT") > -1) Then
            Menu1.Items(4).Enabled = True
        End If

        If (str_AccessRight.IndexOf("NEW") > -1 And str_AccessRight.IndexOf("DELETE") < 0 And str_AccessRight.IndexOf("EDIT") < 0) Then
            Menu1.Items(4).Enabled = False
        End If
        If (str_AccessRight.IndexOf("NEW") > -1 And (str_AccessRight.IndexOf("DELETE") > -1 Or str_AccessRight.IndexOf("EDIT") > -1)) Then
            Menu1.Items(4).Enabled = True
        End If
    End Sub
#End Region

    ''' <summary>
    ''' subSetButtons runs on every request before the session object is created, so rights are in
    ''' place for the menu handlers that follow. On first load it runs again after the grid is
    ''' bound. The delete item's client confirm script, the default rdbTatCa selection and the
    ''' initial unfiltered bind are set only when the page is not a postback.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        MessageBox1.ScriptManager1 = ScriptManager1
        subSetButtons()
        Try
            m_objBRIVANEXSession = New CITADSession("TaoNguoiSuDung")
            If Not Page.IsPostBack Then
                Menu1.Items(3).NavigateUrl = "javascript:fcnMenuConfirmDelete2('" & clsCommon.fcnGetMessage("Vmsg30") & "', '" & clsCommon.fcnGetMessage("MORG157") & "');"
                rdbTatCa.Checked = True
                fncLoadGridUser(0)
                subSetButtons()
            End If
        Catch ex As Exception
            clsCommon.fcnWriteLogFile("TaoNguoiSuDung.Page_Load", ex.Message)
            Throw New Exception(ex.Message)
        End Try


    End Sub

    '-------------------------------------------------------------------------------------------------------------------------------
    'Created date:	6-May-2007

    'Purpose:		Call to detail form
    '-------------------------------------------------------------------------------------------------------------------------------
    Protected Sub dgvUser_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Opens the detail page for the selected row only when the action rights include EDIT;
        ' without that right, the selection changes and nothing else happens. The ID comes from
        ' SelectedDataKey, so USER_ID must be among the grid's data keys, as the checkbox handlers
        ' also require.
        Dim str_Login As String
        Dim int_FormID As Integer
        Dim str_AccessRight As String
        str_Login = Session("gstrLoginID").ToString()
        int_FormID = 13

        str_AccessRight = clsCommon.fcnGetActionRight(str_Login, int_FormID)

        If str_AccessRight.IndexOf("EDIT") > -1 Then
            m_objBRIVANEXSession.Clear()
            m_objBRIVANEXSession.Add(dgvUser.SelectedDataKey.Item("USER_ID").ToString())
            Response.Redirect("~/Modules/TaoNguoiSuDung/UserDetail.aspx", False)
        End If

    End Sub

    ''' <summary>
    ''' Runs before Load and redirects to Default.aspx unless form 13 is in the comma-separated menu
    ''' access list. Commas added at both ends make only whole entries match: 1,13,20 becomes
    ''' ,1,13,20, and contains ,13, while a list holding only 113 would not. Any exception, such as
    ''' a missing gstrLoginID session value, also redirects.
    ''' </summary>
    Private Sub UserList_PreLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreLoad
        Try
            Dim str_Login As String = Session("gstrLoginID").ToString()
            Dim int_FormID As Integer = 13
            Dim str_MenuAccess As String = "," & clsCommon.fcnGetMenuAccess(str_Login) & ","
            If Not (str_MenuAccess.Contains("," & int_FormID & ",")) Then

                Response.Redirect("~/Default.aspx")
            End If
        Catch ex As Exception
            Response.Redirect("~/Default.aspx")
        End Try

    End Sub
End Class
End Namespace
