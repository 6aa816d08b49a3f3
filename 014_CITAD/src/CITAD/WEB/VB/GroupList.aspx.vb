Imports CITAD.Common
Imports CITAD.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Collections.Generic
Namespace CITAD.WEB.VB
Partial Class GroupList
    Inherits System.Web.UI.Page

    'Tạo và gán các giá trị cho Menu nhập liệu
    Private v_index As Integer = 0
    ''' <summary>
    ''' Members are read as positions in Menu1.Items, counting from 0. Only DELETE (position 3) is
    ''' used that way in this class, by subDeleteNew. Its position must match the hard-coded
    ''' Items(3) that subSetButtons enables or disables; changing the order of the members changes
    ''' which menu item subDeleteNew tests.
    ''' </summary>
    Private Enum MENU_ITEM
        CLOSE
        ADD
        EDIT
        DELETE
        PERMISSION
        QUERY
    End Enum
    ''' <summary>
    ''' Page_Load creates this anew on every request under the name "TaoNhomNguoiSuDung". The menu
    ''' handlers use it as a list of selected GROUP_ID strings. Each of them clears it before adding
    ''' IDs, and the IDs are stored just before the redirects to the group detail or group right
    ''' pages.
    ''' </summary>
    Private m_objCITADSession As CITADSession

    ''' <summary>
    ''' Picks the action from the clicked item's Value string, so each Case text must match the
    ''' Value set on the menu item exactly, including "mnuIquiry". Add, Edit and Permission do their
    ''' own selection checks. Delete only checks here that at least one row is ticked; subDeleteNew
    ''' then reads the selection again itself.
    ''' </summary>
    Protected Sub Menu1_MenuItemClick(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.MenuEventArgs) Handles Menu1.MenuItemClick
        Dim v_intNoRecordSelected As Integer
        Dim dr As GridViewRow
        Try
            Dim gstrItemValue As String = e.Item.Value.ToString
            Select Case gstrItemValue
                Case "mnuClose"
                    ' The session object is disposed before leaving the page. The redirect goes
                    ' two folder levels up from this page.
                    m_objCITADSession.Dispose()
                    Response.Redirect("../../")
                Case "mnuAdd"
                    Call subAdd()
                Case "mnuEdit"
                    Call subEdit()
                Case "mnuDelete"
                    v_intNoRecordSelected = 0
                    ' Every grid row is expected to hold an HtmlInputCheckBox with ID chkOne. Only
                    ' the rows of the current page are visited, so ticks on other pages are not
                    ' counted.
                    For Each dr In dgvGroup.Rows
                        If CType(dr.FindControl("chkOne"), HtmlInputCheckBox).Checked Then
                            v_intNoRecordSelected = v_intNoRecordSelected + 1
                        End If
                    Next
                    If v_intNoRecordSelected > 0 Then
                        Call subDeleteNew()
                    Else
                        MessageBox1.Show(String.Concat("IGB00R24: ", clsCommon.fcnGetMessage("IGB00R24")), MessageBoxType.Warning)
                    End If

                Case "mnuPermission"
                    Call subPermission()
                Case "mnuIquiry"
                    Call subIquiry()
                    ' The menu item rights are applied again after the grid is rebound.
                    Call subSetButtons()
            End Select
        Catch ex As Exception
            Throw ex
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Gán giá trị lên hiển thị cho mỗi row của gridview
    ''' </summary>
    Protected Sub dgvGroup_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs)
        ' Only data rows are changed. Header, footer and pager rows pass through untouched.
        Try
            If e.Row.RowType = DataControlRowType.DataRow Then
                ' IS_LOCKED is compared as text. "0" shows the BMSG23 message and every other
                ' value shows BMSG21, including a null, whose ToString is "".
                If DataBinder.Eval(e.Row.DataItem, "IS_LOCKED").ToString = "0" Then
                    e.Row.Cells(3).Text = clsCommon.fcnGetMessage("BMSG23")
                Else
                    e.Row.Cells(3).Text = clsCommon.fcnGetMessage("BMSG21")
                End If

                ' RowIndex counts from 0 within the page being shown, so numbering starts again on
                ' each page. With a page size of 10, the first row of page 2 shows 1, not 11.
                Dim v_intCount As Integer = e.Row.RowIndex + 1
                e.Row.Cells(1).Text = v_intCount.ToString
                ' The GROUP_ID attribute and the mouse handlers are written into the row's HTML
                ' for client script. row_ChangeBackColor must exist in the page's JavaScript.
                e.Row.Attributes.Add("GROUP_ID", DataBinder.Eval(e.Row.DataItem, "GROUP_ID").ToString)
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);")
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Phân trang dữ liệu của gridview
    ''' </summary>
    Protected Sub dgvGroup_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs)
        ' The grid keeps no data between postbacks, so the query is run again with the current
        ' filters and bound at the requested page. The rights are then reapplied to the menu.
        Call subLoadGridGroup(e.NewPageIndex)
        Call subSetButtons()
    End Sub

    Protected Sub btnOKDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Runs the same delete path as the menu. subDeleteNew itself exits unless the Delete menu
        ' item is enabled.
        Call subDeleteNew()
    End Sub

    ''' <summary>
    ''' The language comes from Session("gstrLanguage") and defaults to en-US. For en-US the page's
    ''' Culture properties are set. Any other name is turned into a CultureInfo and set on the
    ''' current thread, and an unknown culture name throws there.
    ''' </summary>
    Protected Overrides Sub InitializeCulture()
        Dim strLanguage As String = "en-US"

        If Not Session("gstrLanguage") Is Nothing Then
            strLanguage = Session("gstrLanguage")
        End If

        If (strLanguage = "en-US") Then
            Culture = strLanguage
            UICulture = strLanguage
        Else
            Dim ci As New System.Globalization.CultureInfo(strLanguage)
            System.Threading.Thread.CurrentThread.CurrentCulture = ci
            System.Threading.Thread.CurrentThread.CurrentUICulture = ci
        End If
        MyBase.InitializeCulture()
    End Sub

    Protected Sub btnOKDelete_Click1(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A second handler for the same delete path as btnOKDelete_Click.
        Call subDeleteNew()
    End Sub

    Protected Sub dgvGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' If the session has no gstrLoginID, ToString fails here.
        Dim v_strLoginID As String = Session("gstrLoginID").ToString
        Dim v_strMenuID As Integer = CInt(clsCommon.MENU_ACTION.GroupManagement)
        Dim v_strActionRight As String = clsCommon.fcnGetActionRight(v_strLoginID, v_strMenuID)
        ' The rights string is searched as plain text for "EDIT". Without that right, selecting a
        ' row does nothing and shows no message.
        If v_strActionRight.IndexOf("EDIT") > -1 Then
            m_objCITADSession.Clear()
            m_objCITADSession.Add(dgvGroup.SelectedDataKey("GROUP_ID").ToString)
            ' Passing False to Redirect lets the rest of the page lifecycle run instead of ending
            ' the response at once.
            Response.Redirect("~/Modules/TaoNhomNguoiSuDung/GroupDetail.aspx", False)
        End If
    End Sub

    Private Sub subShowMessage(ByVal strMessage As String)
        ' Shows the text in the modal popup driven by ModalPopupExtender1 instead of MessageBox1.
        lblMessage.Text = strMessage
        ModalPopupExtender1.Show()
    End Sub

    ''' <summary>
    ''' The ID of every ticked row is stored, even when more than one is ticked. Only exactly one
    ''' tick leads on to the detail page. Two or more show IGB00R26 and none shows IGB00R24, and in
    ''' those cases the stored IDs stay in the session object.
    ''' </summary>
    Private Sub subEdit()
        Dim dr As GridViewRow
        Dim v_intNoRecordSelected As Integer
        Try
            m_objCITADSession.Clear()
            v_intNoRecordSelected = 0
            For Each dr In dgvGroup.Rows
                If CType(dr.FindControl("chkOne"), HtmlInputCheckBox).Checked Then
                    v_intNoRecordSelected = v_intNoRecordSelected + 1
                    m_objCITADSession.Add(dgvGroup.DataKeys(dr.RowIndex)("GROUP_ID").ToString)
                End If
            Next
            If v_intNoRecordSelected = 1 Then
                Response.Redirect("~/Modules/TaoNhomNguoiSuDung/GroupDetail.aspx", False)
            ElseIf v_intNoRecordSelected > 1 Then

                MessageBox1.Show(String.Concat("IGB00R26: ", clsCommon.fcnGetMessage("IGB00R26")), MessageBoxType.Warning)

            ElseIf v_intNoRecordSelected = 0 Then

                MessageBox1.Show(String.Concat("IGB00R24: ", clsCommon.fcnGetMessage("IGB00R24")), MessageBoxType.Warning)
            End If

        Catch ex As Exception
            ' Any error is logged and then rethrown as a new Exception that carries only the
            ' original message.
            Call clsCommon.fcnWriteLogFile("TaoNhomNguoiSuDung.GroupDetail.subEdit", ex.Message)

            Throw New Exception(ex.Message)
        End Try
    End Sub


    Private Sub subAdd()

        Try
            ' The list is emptied so that no ID from an earlier selection goes along to the detail
            ' page. The relative URL resolves against this page's own folder.
            m_objCITADSession.Clear()
            Response.Redirect("GroupDetail.aspx", False)
        Catch ex As Exception
            Call clsCommon.fcnWriteLogFile("TaoNhomNguoiSuDung.GroupList.subAdd", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same one, many or none selection rule as subEdit but goes to the group right
    ''' page. This Redirect has no False argument, so the response ends at that point.
    ''' </summary>
    Private Sub subPermission()
        m_objCITADSession.Clear()
        Dim v_intNoRecordSelected As Integer = 0
        Dim v_dgvRow As GridViewRow
        For Each v_dgvRow In dgvGroup.Rows
            If CType(v_dgvRow.FindControl("chkOne"), HtmlInputCheckBox).Checked Then
                v_intNoRecordSelected = v_intNoRecordSelected + 1
                m_objCITADSession.Add(dgvGroup.DataKeys(v_dgvRow.RowIndex)("GROUP_ID").ToString)
            End If
        Next
        If v_intNoRecordSelected = 1 Then
            Response.Redirect("~/Modules/PhanQuyenChoNhomNguoiSuDung/Group_RIGHT.aspx")
        ElseIf v_intNoRecordSelected > 1 Then

            MessageBox1.Show(String.Concat("IGB00R26: ", clsCommon.fcnGetMessage("IGB00R26")), MessageBoxType.Warning)

        ElseIf v_intNoRecordSelected = 0 Then

            MessageBox1.Show(String.Concat("IGB00R24: ", clsCommon.fcnGetMessage("IGB00R24")), MessageBoxType.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Builds the group query from the search controls, runs it and binds the grid at the given
    ''' page index. A non-empty name filter and a lock filter are joined with AND. If only one of
    ''' them is set, it becomes the whole WHERE clause.
    ''' </summary>
    Private Sub subLoadGridGroup(ByVal i_intPageIndex As Integer)
        Try
            Dim v_strPageSizeGrid As String

            Dim v_dalDAL As New clsDAL
            Dim v_datGroup As New DataSet
            Dim v_strSql As String = "SELECT TBLGROUP.GROUP_ID, TBLGROUP.GROUP_NAME,TBLGROUP.IS_LOCKED, '' AS TINHTRANG " & _
            " FROM TBLGROUP "

            Dim v_strSqlWhere1 As String = ""
            Dim v_strSqlWhere2 As String = ""
            ' The test uses the untrimmed text, so a box holding only spaces still adds LIKE '%%'.
            ' That matches every non-null name.
            If txtGroupName.Text <> "" Then
                ' The text is trimmed and single quotes are doubled inside the literal. For
                ' example, the name O'Ha with rdbKhongSuDung gives "... FROM TBLGROUP  WHERE
                ' TBLGROUP.GROUP_NAME LIKE '%O''Ha%' AND TBLGROUP.IS_LOCKED='1'".
                v_strSqlWhere1 = "TBLGROUP.GROUP_NAME LIKE '%" & txtGroupName.Text.Trim.Replace("'", "''") & "%'"
            End If
            ' The three radio checks run in order, so if more than one reads as checked the last
            ' one wins. rdbTatCa clears the lock filter.
            If rdbDangSuDung.Checked Then
                v_strSqlWhere2 = "TBLGROUP.IS_LOCKED='0'"
            End If
            If rdbKhongSuDung.Checked Then
                v_strSqlWhere2 = "TBLGROUP.IS_LOCKED='1'"
            End If
            If rdbTatCa.Checked Then
                v_strSqlWhere2 = ""
            End If
            If v_strSqlWhere1.Length > 0 Then
                v_strSql = v_strSql & " WHERE " & v_strSqlWhere1
                If v_strSqlWhere2.Length > 0 Then
                    v_strSql = v_strSql & " AND " & v_strSqlWhere2
                End If
            Else
                If v_strSqlWhere2.Length > 0 Then
                    v_strSql = v_strSql & " WHERE " & v_strSqlWhere2
                End If
            End If

            v_datGroup = v_dalDAL.fcnExecQuery(v_strSql)

            ' The page size comes from the GRID_SIZE setting. An empty value gives 10. A
            ' non-numeric value makes Integer.Parse throw, and the Catch below logs and rethrows
            ' that.
            v_strPageSizeGrid = clsCommon.fcnGetENVControl("GRID_SIZE")
            If v_strPageSizeGrid = "" Then dgvGroup.PageSize = 10 Else dgvGroup.PageSize = Integer.Parse(v_strPageSizeGrid)

            dgvGroup.DataSource = v_datGroup.Tables(0)
            ' The page index is set before DataBind so that binding produces the requested page.
            dgvGroup.PageIndex = i_intPageIndex
            dgvGroup.DataBind()
            ' The count shows all rows the query returned, not only the rows on the current page.
            lblCount.Text = v_datGroup.Tables(0).Rows.Count.ToString
            ScriptManager1.SetFocus(txtGroupName)


        Catch ex As Exception
            clsCommon.fcnWriteLogFile("TaoNhomNguoiSuDung.GroupList.subLoadGridGroup", ex.Message)

            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same query as subLoadGridGroup but does not set PageIndex. The grid therefore keeps
    ''' its current page number after a search or after a delete refresh.
    ''' </summary>
    Private Sub subIquiry()
        Try
            Dim v_strPageSizeGrid As String

            Dim v_dalDAL As New clsDAL
            Dim v_datGroup As New DataSet
            Dim v_strSql As String = "SELECT TBLGROUP.GROUP_ID, TBLGROUP.GROUP_NAME,TBLGROUP.IS_LOCKED, '' AS TINHTRANG " & _
            " FROM TBLGROUP "

            Dim v_strSqlWhere1 As String = ""
            Dim v_strSqlWhere2 As String = ""
            If txtGroupName.Text <> "" Then
                v_strSqlWhere1 = "TBLGROUP.GROUP_NAME LIKE '%" & txtGroupName.Text.Trim.Replace("'", "''") & "%'"
            End If
            If rdbDangSuDung.Checked Then
                v_strSqlWhere2 = "TBLGROUP.IS_LOCKED='0'"
            End If
            If rdbKhongSuDung.Checked Then
                v_strSqlWhere2 = "TBLGROUP.IS_LOCKED='1'"
            End If
            If rdbTatCa.Checked Then
                v_strSqlWhere2 = ""
            End If
            If v_strSqlWhere1.Length > 0 Then
                v_strSql = v_strSql & " WHERE " & v_strSqlWhere1
                If v_strSqlWhere2.Length > 0 Then
                    v_strSql = v_strSql & " AND " & v_strSqlWhere2
                End If
            Else
                If v_strSqlWhere2.Length > 0 Then
                    v_strSql = v_strSql & " WHERE " & v_strSqlWhere2
                End If
            End If

            v_datGroup = v_dalDAL.fcnExecQuery(v_strSql)

            v_strPageSizeGrid = clsCommon.fcnGetENVControl("GRID_SIZE")
            If v_strPageSizeGrid = "" Then dgvGroup.PageSize = 10 Else dgvGroup.PageSize = Integer.Parse(v_strPageSizeGrid)

            dgvGroup.DataSource = v_datGroup.Tables(0)
            dgvGroup.DataBind()
            lblCount.Text = v_datGroup.Tables(0).Rows.Count.ToString
            ScriptManager1.SetFocus(txtGroupName)

        Catch ex As Exception
            clsCommon.fcnWriteLogFile("TaoNhomNguoiSuDung.GroupList.subIquiry", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every ticked group except ID 1, in the order the rows were ticked. The first group
    ''' that has a member with a TBLLOGIN row shows UserGroupIsUsing and returns. Groups processed
    ''' before that one have already been deleted and committed.
    ''' </summary>
    Private Sub subDelete()
        Dim v_objTBLGROUPModule As New TBLGROUPModule
        Dim v_objTBLLOGINModule As New TBLLOGINModule
        Dim v_intNoRecordSelected As Integer
        Dim v_dgvRow As System.Web.UI.WebControls.GridViewRow
        Dim v_intcount As Integer
        Dim v_lngGROUPID As Long
        Dim v_strQuery As String
        Dim v_lstTBLLOGIN_USERGROUP As Generic.List(Of Global.CITAD.Core.Domain.TBLLOGIN)
        Dim v_lstTBLMENU_GROUP As Generic.List(Of Global.CITAD.Core.Domain.TBLMENU_GROUP)
        Dim v_lstTBLUSER As Generic.List(Of Global.CITAD.Core.Domain.TBLUSER)
        Dim v_lstTBLUSER_GROUP As Generic.List(Of Global.CITAD.Core.Domain.TBLUSER_GROUP)
        Dim v_blnCanDelete As Boolean
        Try
            m_objCITADSession.Clear()
            v_intNoRecordSelected = 0
            For Each v_dgvRow In dgvGroup.Rows
                If CType(v_dgvRow.FindControl("chkOne"), HtmlInputCheckBox).Checked Then
                    v_intNoRecordSelected = v_intNoRecordSelected + 1
                    m_objCITADSession.Add(dgvGroup.DataKeys(v_dgvRow.RowIndex)("GROUP_ID").ToString)
                End If
            Next
            For v_intcount = 0 To m_objCITADSession.Count - 1
                ' The stored ID text is converted with CInt and then widened to Long.
                v_lngGROUPID = CInt(m_objCITADSession.Item(v_intcount))
                'Kiem tra xem nhom nguoi dung cua user nay co dang duoc su dung khong
                Dim v_objTBLGROUP As Global.CITAD.Core.Domain.TBLGROUP
                Dim v_objTBLUSER As TBLUSERModule

                If v_lngGROUPID <> 1 Then
                    v_objTBLGROUP = v_objTBLGROUPModule.GetById(v_lngGROUPID)
                    v_objTBLUSER = New TBLUSERModule
                    Dim v_objTBLUSER_GROUP As New TBLUSER_GROUPModule
                    v_lstTBLUSER = v_objTBLUSER.GetAll
                    ' Only memberships with USED = 1 count when deciding whether the group is in
                    ' use.
                    v_strQuery = "FROM TBLUSER_GROUP WHERE USED = 1 AND GROUP_ID = " & v_lngGROUPID.ToString
                    v_lstTBLUSER_GROUP = v_objTBLUSER_GROUP.GetByQueryString(v_strQuery)
                    v_blnCanDelete = True
                    For Each v_objUserGroup As Global.CITAD.Core.Domain.TBLUSER_GROUP In v_lstTBLUSER_GROUP
                        'Xác định User_ID của user đang thuộc về nhóm này
                        Dim v_strUSERID As String = v_objUserGroup.USER_ID.ToString
                        'Kiem tra xem User_ID nay co dang su dung khong
                        v_strQuery = " FROM TBLLOGIN WHERE USERID = '" & v_strUSERID.Replace("'", "''") & "'"
                        v_lstTBLLOGIN_USERGROUP = v_objTBLLOGINModule.GetByQueryString(v_strQuery)
                        ' Any TBLLOGIN row for a member marks the group as in use. The loop keeps
                        ' running but the result stays False.
                        If v_lstTBLLOGIN_USERGROUP.Count > 0 Then
                            v_blnCanDelete = False
                        End If
                    Next
                    If v_blnCanDelete = False Then

                        MessageBox1.Show(String.Concat("UserGroupIsUsing: ", clsCommon.fcnGetMessage("UserGroupIsUsing")), MessageBoxType.Warning)

                        Return
                    End If
                    ' Removal happens under one transaction per group, in this order: user-group
                    ' links, group rights, menu-group rows, then the group itself.
                    v_objTBLGROUPModule.BeginTransaction()
                    Dim v_strUSER_ID As String = ""

                    Dim v_index As Integer = 0
                    Dim v_objTBLUSER_GROUP1 As Global.CITAD.Core.Domain.TBLUSER_GROUP.DomainObjectID
                    Dim v_objTBLUSER_GROUP2 As Global.CITAD.Core.Domain.TBLUSER_GROUP
                    If v_lstTBLUSER.Count > 0 Then
                        ' A link is looked up by the composite key (user ID, group ID) for every
                        ' user in TBLUSER. With 50 users, 50 lookups are made for one group.
                        For v_index = 0 To v_lstTBLUSER.Count - 1
                            v_strUSER_ID = v_lstTBLUSER(v_index).ID.ToString
                            v_objTBLUSER_GROUP1 = New Global.CITAD.Core.Domain.TBLUSER_GROUP.DomainObjectID(v_strUSER_ID, v_lngGROUPID)
                            v_objTBLUSER_GROUP2 = v_objTBLUSER_GROUP.GetById(v_objTBLUSER_GROUP1)
                            v_objTBLUSER_GROUP.Delete(v_objTBLUSER_GROUP2)
                        Next
                    End If

                    Dim v_objTBLGROUP_RIGHTModule As New TBLGROUP_RIGHTModule
                    Dim v_lstTBLGROUP_RIGHT As Generic.List(Of Global.CITAD.Core.Domain.TBLGROUP_RIGHT)
                    v_lstTBLGROUP_RIGHT = v_objTBLGROUP_RIGHTModule.GetByQueryString("FROM TBLGROUP_RIGHT WHERE GROUP_ID=  " & v_lngGROUPID.ToString)

                    If v_lstTBLGROUP_RIGHT.Count > 0 Then
                        Dim v_intcount1 As Integer

                        For v_intcount1 = 0 To v_lstTBLGROUP_RIGHT.Count - 1
                            Dim v_objTBLGROUP_RIGHT As Global.CITAD.Core.Domain.TBLGROUP_RIGHT = v_lstTBLGROUP_RIGHT.Item(v_intcount1)
                            v_objTBLGROUP_RIGHTModule.Delete(v_objTBLGROUP_RIGHT)

                        Next
                    End If

                    Dim v_objTBLMENU_GROUPModule As New TBLMENU_GROUPModule

                    v_lstTBLMENU_GROUP = v_objTBLMENU_GROUPModule.GetByQueryString("FROM TBLMENU_GROUP WHERE GROUP_ID=  " & v_lngGROUPID.ToString)

                    If v_lstTBLMENU_GROUP.Count > 0 Then
                        Dim v_intcount1 As Integer
                        For v_intcount1 = 0 To v_lstTBLMENU_GROUP.Count - 1
                            Dim v_objTBLMENU_GROUP As Global.CITAD.Core.Domain.TBLMENU_GROUP = v_lstTBLMENU_GROUP.Item(v_intcount1)
                            v_objTBLMENU_GROUPModule.Delete(v_objTBLMENU_GROUP)

                        Next
                    End If
                    v_objTBLGROUPModule.Delete(v_objTBLGROUP)
                    v_objTBLGROUPModule.Commit()
                End If
            Next
            ' After the loop, a transaction that is still open is committed. In the Catch, an open
            ' transaction is rolled back before the error is logged and rethrown.
            If v_objTBLGROUPModule.HaveTransaction Then
                v_objTBLGROUPModule.Commit()
            End If
            subIquiry()
        Catch ex As Exception
            If v_objTBLGROUPModule.HaveTransaction Then
                v_objTBLGROUPModule.Rollback()
            End If
            Call clsCommon.fcnWriteLogFile("TaoNhomNguoiSuDung.GroupList.subDelete", ex.Message)

            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes one group and its dependent rows without checking whether it is in use, so callers
    ''' must do that check first. The order is user-group links, group rights, menu-group rows, then
    ''' the group. Each step runs inside a transaction started on the group module and committed at
    ''' the end.
    ''' </summary>
    Private Sub subDeleteGroupByID(ByVal v_intGroupID As Long)
        Dim v_objTBLGROUPModule As New TBLGROUPModule
        Dim v_objTBLLOGINModule As New TBLLOGINModule
        Dim v_intcount As Integer
        Dim v_lstTBLGROUP_RIGHT As Generic.List(Of Global.CITAD.Core.Domain.TBLGROUP_RIGHT)
        Dim v_lstTBLMENU_GROUP As Generic.List(Of Global.CITAD.Core.Domain.TBLMENU_GROUP)
        Dim v_lstTBLUSER As Generic.List(Of Global.CITAD.Core.Domain.TBLUSER)
        Dim v_objTBLGROUP As Global.CITAD.Core.Domain.TBLGROUP
        Dim v_objTBLUSER As TBLUSERModule
        Try
            v_intcount = 0
            v_objTBLGROUP = v_objTBLGROUPModule.GetById(v_intGroupID)
            v_objTBLUSER = New TBLUSERModule
            Dim v_objTBLUSER_GROUP As New TBLUSER_GROUPModule
            v_lstTBLUSER = v_objTBLUSER.GetAll
            v_objTBLGROUPModule.BeginTransaction()
            Dim v_strUSER_ID As String = ""

            Dim v_index As Integer = 0
            Dim v_objTBLUSER_GROUP1 As Global.CITAD.Core.Domain.TBLUSER_GROUP.DomainObjectID
            Dim v_objTBLUSER_GROUP2 As Global.CITAD.Core.Domain.TBLUSER_GROUP
            If v_lstTBLUSER.Count > 0 Then
                For v_index = 0 To v_lstTBLUSER.Count - 1
                    v_strUSER_ID = v_lstTBLUSER(v_index).ID.ToString
                    v_objTBLUSER_GROUP1 = New Global.CITAD.Core.Domain.TBLUSER_GROUP.DomainObjectID(v_strUSER_ID, v_intGroupID)
                    v_objTBLUSER_GROUP2 = v_objTBLUSER_GROUP.GetById(v_objTBLUSER_GROUP1)
                    ' GetById is tried for every user. Only the links it actually finds are
                    ' deleted, so users outside the group are skipped.
                    If (Not v_objTBLUSER_GROUP2 Is Nothing) Then v_objTBLUSER_GROUP.Delete(v_objTBLUSER_GROUP2)
                Next
            End If

            Dim v_objTBLGROUP_RIGHTModule As New TBLGROUP_RIGHTModule

            v_lstTBLGROUP_RIGHT = v_objTBLGROUP_RIGHTModule.GetByQueryString("FROM TBLGROUP_RIGHT WHERE GROUP_ID=  " & v_intGroupID.ToString)

            If v_lstTBLGROUP_RIGHT.Count > 0 Then
                Dim v_intcount1 As Integer

                For v_intcount1 = 0 To v_lstTBLGROUP_RIGHT.Count - 1
                    Dim v_objTBLGROUP_RIGHT As Global.CITAD.Core.Domain.TBLGROUP_RIGHT = v_lstTBLGROUP_RIGHT.Item(v_intcount1)
                    v_objTBLGROUP_RIGHTModule.Delete(v_objTBLGROUP_RIGHT)

                Next
            End If

            Dim v_objTBLMENU_GROUPModule As New TBLMENU_GROUPModule


            v_lstTBLMENU_GROUP = v_objTBLMENU_GROUPModule.GetByQueryString("FROM TBLMENU_GROUP WHERE GROUP_ID=  " & v_intGroupID.ToString)

            If v_lstTBLMENU_GROUP.Count > 0 Then
                Dim v_intcount1 As Integer
                For v_intcount1 = 0 To v_lstTBLMENU_GROUP.Count - 1
                    Dim v_objTBLMENU_GROUP As Global.CITAD.Core.Domain.TBLMENU_GROUP = v_lstTBLMENU_GROUP.Item(v_intcount1)
                    v_objTBLMENU_GROUPModule.Delete(v_objTBLMENU_GROUP)

                Next
            End If
            v_objTBLGROUPModule.Delete(v_objTBLGROUP)
            v_objTBLGROUPModule.Commit()
            If v_objTBLGROUPModule.HaveTransaction Then
                v_objTBLGROUPModule.Commit()
            End If
        Catch ex As Exception
            ' On failure, an open transaction is rolled back and the error is logged and rethrown
            ' with its message only.
            If v_objTBLGROUPModule.HaveTransaction Then
                v_objTBLGROUPModule.Rollback()
            End If
            Call clsCommon.fcnWriteLogFile("TaoNhomNguoiSuDung.GroupList.subDeleteGroupByID", ex.Message)

            Throw New Exception(ex.Message)
        End Try
    End Sub

    'Cai tien xu ly lay thanh tung user da dung nhom, tranh truong hop, neu 1 nhom ma dang dung thi tat ca nhom du
    'duoc thao tac se k the xoa duoc. Doi lay tung nhom xoa rieng ra
    Private Sub subDeleteNew()
        ' Deletes the ticked groups one at a time. A group in use is reported by name, while the
        ' other ticked groups are still deleted. For example, ticking A, with no logged-in
        ' members, and B, with one, deletes A and lists B. Each deletion is its own transaction in
        ' subDeleteGroupByID.
        Dim v_objTBLLOGINModule As New TBLLOGINModule
        Dim v_dgvRow As System.Web.UI.WebControls.GridViewRow
        Dim v_intcount As Integer
        Dim v_lngGROUPID As Long
        Dim v_strQuery As String
        Dim v_lstTBLLOGIN_USERGROUP As Generic.List(Of Global.CITAD.Core.Domain.TBLLOGIN)
        Dim v_blnCanDelete As Boolean
        Dim v_objTBLGROUP As Global.CITAD.Core.Domain.TBLGROUP
        Dim v_objTBLGROUP1 As Global.CITAD.Core.Domain.TBLGROUP
        Dim v_objTBLGROUPModule As TBLGROUPModule
        Dim v_objTBLGROUPModule1 As TBLGROUPModule
        Dim v_strGroupName As String
        Dim v_arrGroupNameError As System.Collections.ArrayList
        Dim v_lstTBLUSER_GROUP As Generic.List(Of Global.CITAD.Core.Domain.TBLUSER_GROUP)
        Dim v_objTBLUSER_GROUPModule As TBLUSER_GROUPModule

        ' subSetButtons has already run in Page_Load, which comes before postback events. Disabled
        ' Delete rights therefore stop the delete here, even when it is reached through
        ' btnOKDelete.
        If Not Menu1.Items(CInt(MENU_ITEM.DELETE)).Enabled Then Exit Sub
        Try
            m_objCITADSession.Clear()
            v_arrGroupNameError = New System.Collections.ArrayList()
            v_objTBLGROUPModule = New TBLGROUPModule
            For Each v_dgvRow In dgvGroup.Rows
                If CType(v_dgvRow.FindControl("chkOne"), HtmlInputCheckBox).Checked Then
                    ' The IDs are collected in grid row order from the current page only.
                    m_objCITADSession.Add(dgvGroup.DataKeys(v_dgvRow.RowIndex)("GROUP_ID").ToString)
                End If
            Next
            For v_intcount = 0 To m_objCITADSession.Count - 1
                v_lngGROUPID = CInt(m_objCITADSession.Item(v_intcount))
                v_objTBLGROUPModule1 = New TBLGROUPModule

                v_objTBLGROUP = v_objTBLGROUPModule1.GetById(v_lngGROUPID)
                v_strGroupName = ""
                ' If the group is not found, its name stays "" and the checks continue with that
                ' empty name.
                If (Not v_objTBLGROUP Is Nothing) Then
                    v_strGroupName = v_objTBLGROUP.GROUP_NAME
                End If
                ' The name comparison is exact and case-sensitive. An ADMINISTRATORS group shows
                ' IGB00R25 and is skipped, while the loop goes on to the next ID.
                If v_strGroupName = "ADMINISTRATORS" Then
                    MessageBox1.Show(String.Concat("IGB00R25: ", clsCommon.fcnGetMessage("IGB00R25")), MessageBoxType.Warning)
                    Continue For
                End If
                v_objTBLUSER_GROUPModule = New TBLUSER_GROUPModule
                v_strQuery = "FROM TBLUSER_GROUP WHERE USED = 1 AND GROUP_ID = " & v_lngGROUPID.ToString
                v_lstTBLUSER_GROUP = v_objTBLUSER_GROUPModule.GetByQueryString(v_strQuery)
                v_blnCanDelete = True
                ' A group with no USED = 1 memberships is deleted straight away, without any login
                ' lookup.
                If v_lstTBLUSER_GROUP.Count > 0 Then
                    For Each v_objUserGroup As Global.CITAD.Core.Domain.TBLUSER_GROUP In v_lstTBLUSER_GROUP
                        'Xác định User_ID của user đang thuộc về nhóm này
                        Dim v_strUSERID As String = v_objUserGroup.USER_ID.ToString
                        'Kiem tra xem User_ID nay co dang su dung khong
                        v_strQuery = " FROM TBLLOGIN WHERE USERID = '" & v_strUSERID.Replace("'", "''") & "'"
                        v_lstTBLLOGIN_USERGROUP = v_objTBLLOGINModule.GetByQueryString(v_strQuery)
                        If v_lstTBLLOGIN_USERGROUP.Count > 0 Then
                            v_objTBLGROUP1 = v_objTBLGROUPModule.GetById(v_lngGROUPID)
                            ' The name is added once for each member that has a TBLLOGIN row. A
                            ' group with two such members therefore appears twice in the list.
                            v_arrGroupNameError.Add(v_objTBLGROUP1.GROUP_NAME.ToString)
                            v_blnCanDelete = False
                        End If
                    Next
                    If v_blnCanDelete Then
                        subDeleteGroupByID(v_lngGROUPID)
                    End If
                Else
                    subDeleteGroupByID(v_lngGROUPID)
                End If
            Next
            If v_arrGroupNameError.Count > 0 Then

                ' All the in-use group names are shown together in one message after the loop,
                ' instead of stopping at the first one.
                MessageBox1.Show(String.Concat("UserGroupIsUsing: ", clsCommon.fcnGetMessage("UserGroupIsUsing")), v_arrGroupNameError)
            End If
            ' Refreshes the grid with the current filters and page number so that deleted groups
            ' disappear.
            subIquiry()
        Catch ex As Exception
            Call clsCommon.fcnWriteLogFile("TaoNhomNguoiSuDung.GroupList.subDeleteNew", ex.Message)

            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the current login's rights for the group management menu and sets each menu item's
    ''' Enabled flag from text searches for "DELETE", "EDIT" and "NEW". The items at index 0 and 4
    ''' are never changed here.
    ''' </summary>
    Private Sub subSetButtons()
        Dim v_strLoginID As String = Session("gstrLoginID").ToString
        Dim v_intMenuID As Integer = CInt(clsCommon.MENU_ACTION.GroupManagement)
        Dim v_strActionRight As String = clsCommon.fcnGetActionRight(v_strLoginID, v_intMenuID)
        'Delete
        If (v_strActionRight.IndexOf("DELETE") > -1) Then
            Menu1.Items(3).Enabled = True
        Else
            Menu1.Items(3).Enabled = False
        End If

        'Edit
        If (v_strActionRight.IndexOf("EDIT") > -1) Then
            Menu1.Items(2).Enabled = True
        Else
            Menu1.Items(2).Enabled = False
        End If

        'Add
        If (v_strActionRight.IndexOf("NEW") > -1) Then
            Menu1.Items(1).Enabled = True
        Else
            Menu1.Items(1).Enabled = False
        End If

        '-Phân quyền
        If (v_strActionRight.IndexOf("DELETE") > -1 Or v_strActionRight.IndexOf("EDIT") > -1) Then
            Menu1.Items(5).Enabled = True
        End If
        If (v_strActionRight.IndexOf("NEW") > -1 And v_strActionRight.IndexOf("DELETE") < 0 And v_strActionRight.IndexOf("EDIT") < 0) Then
            Menu1.Items(5).Enabled = False
        End If
        If (v_strActionRight.IndexOf("NEW") > -1 And (v_strActionRight.IndexOf("DELETE") > -1 Or v_strActionRight.IndexOf("EDIT") > -1)) Then
            Menu1.Items(5).Enabled = True
        End If

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' This call sits outside the Try and runs on every request, before any postback event
        ' handler reads the menu's Enabled flags.
        subSetButtons()
        Try
            ' Must be created before the menu, grid and button handlers run, because they all use
            ' it, and those handlers fire after Load.
            m_objCITADSession = New CITADSession("TaoNhomNguoiSuDung")

            If Not Page.IsPostBack Then
                ' On first load, the Delete item gets a JavaScript URL in place of a postback. The
                ' two message texts are placed inside single-quoted JavaScript string literals.
                CType(Menu1.Items(3), System.Web.UI.WebControls.MenuItem).NavigateUrl = "javascript:fcnMenuConfirmDelete2('" & clsCommon.fcnGetMessage("Vmsg30") & "','" & clsCommon.fcnGetMessage("MORG158") & "');"
                ' First load shows all groups on page 0, and then the rights are applied once
                ' more.
                rdbTatCa.Checked = True
                subLoadGridGroup(0)
                subSetButtons()
            End If
        Catch ex As Exception
            Throw ex
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Runs before Load. The menu access list is wrapped in commas and searched for ",id," so that
    ''' one ID cannot match part of another. For example, ",3,12," contains ",12," but not ",1,".
    ''' Any exception, such as a missing login in the session, also redirects to Default.aspx.
    ''' </summary>
    Private Sub GroupList_PreLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreLoad
        Try
            Dim v_strLoginID As String = Session("gstrLoginID").ToString
            Dim v_strMenuID As Integer = CInt(clsCommon.MENU_ACTION.GroupManagement)
            Dim m_strMenuAccess = ("," & clsCommon.fcnGetMenuAccess(v_strLoginID) & ",")
            If (Not m_strMenuAccess.Contains("," & v_strMenuID & ",")) Then
                Response.Redirect("~/Default.aspx")
            End If
        Catch ex As Exception
            Response.Redirect("~/Default.aspx")
        End Try
    End Sub
End Class
End Namespace
