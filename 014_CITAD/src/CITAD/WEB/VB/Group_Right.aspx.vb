' Lets an administrator set the rights of one user group, chosen on another page and passed in
' through a CITADSession keyed "TaoNhomNguoiSuDung". PreLoad first checks the login's menu access;
' Load then reads the group ID into hidGroupID and, on the first request, builds the menu tree
' recursively from TBLMENU_LIST. Picking a tree node stores the menu's ID and type in hidden
' fields, which carry them across postbacks, and fills dgvUse: type "1" menus list services with
' their TBLGROUP_RIGHT flags, and type "0" menus list actions with boxes ticked from
' TBLMENU_GROUP. Save reads the same hidden fields to decide which table the ticked boxes are
' written to.
Imports CITAD.Common
Imports CITAD.Data
Imports CITAD.Core
Imports CITAD.Core.Domain
Imports System.Collections.Generic
Imports CITAD.Controls
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace CITAD.WEB.VB
Partial Class Group_RIGHT
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Full Project Session
    ''' </summary>
    Private m_objCITADSession As CITADSession


    ''' <summary>
    ''' Data modules for group, menu, group-right and menu-group records, created anew with each
    ''' page instance; m_mdlGroupRight and m_mdlMenuGroup also hold the transactions that the two
    ''' update methods open and close within one request.
    ''' </summary>
    Dim m_mdlGroup As New TBLGROUPModule
    Dim m_mdlMenuList As New TBLMENU_LISTModule
    Dim m_mdlGroupRight As New TBLGROUP_RIGHTModule
    Dim m_mdlMenuGroup As New TBLMENU_GROUPModule



    '------------------------------------------------------------
    ' Purpose: to set Culture and UICulture base on login Language
    '
    ' Modification history:
    ' Date/time      By      Reason
    '------------------------------------------------------------
    Protected Overrides Sub InitializeCulture()
        ' Falls back to en-US when the session holds no language, for example before a language
        ' has been stored at login.
        Dim lang As String = "en-US"

        If Not (Session("gstrLanguage") Is Nothing) Then
            lang = CStr(Session("gstrLanguage"))
        End If

        ' For en-US the page's own Culture properties are set; any other name goes through
        ' CultureInfo, which throws for a name the runtime does not know.
        If lang = "en-US" Then
            Me.Culture = lang
            Me.UICulture = lang
        Else
            Dim ci As New Globalization.CultureInfo(lang)

            System.Threading.Thread.CurrentThread.CurrentCulture = ci
            System.Threading.Thread.CurrentThread.CurrentUICulture = ci
        End If


        ' The base call runs last, after the culture has been set on the page or the current
        ' thread.
        MyBase.InitializeCulture()
    End Sub
    '------------------------------------------------------------
    ' Purpose: to load data to data gridview
    '
    ' Modification history:
    ' Date/time      By      Reason
    '------------------------------------------------------------
    Private Sub dgvUse_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles dgvUse.RowDataBound
        Try
            Dim strGroupID As String
            ' An empty group ID means no group was found in the session, so the saved USED flags
            ' are not applied to the checkboxes.
            strGroupID = hidGroupID.Value.ToString
            If (e.Row.RowType = DataControlRowType.DataRow) Then
                'funtion add and remove class CSS when mouse over and out

                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);")
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);")
                If strGroupID.Length > 0 Then
                    ' Only the service grid (menu type "1") has a USED column; for action grids
                    ' the checkboxes are ticked afterwards by subLoadAction.
                    If hidMenuType.Value = "1" Then
                        ' Any USED value other than "0" ticks the box, so "1" and any other value
                        ' both show as granted.
                        CType(e.Row.Cells(0).FindControl("chkUsed"), HtmlInputCheckBox).Checked = CBool((DataBinder.Eval(e.Row.DataItem, "USED").ToString <> "0"))
                    End If
                End If
                ' RowIndex counts from zero within the page being shown, so the first row of each
                ' page is numbered 1.
                Dim dblRowIndex As Integer = e.Row.RowIndex + 1
                e.Row.Cells(1).Text = dblRowIndex.ToString()
            End If
        Catch ex As System.Exception
            Throw ex
        End Try
    End Sub

    Protected Sub tvwPermission_SelectedNodeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Menu nodes with children get a javascript NavigateUrl while the tree is built, so only
        ' leaf menus reach this handler.
        subTreeNodeChanged()
    End Sub

    Protected Sub Menu1_MenuItemClick(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.MenuEventArgs) Handles Menu1.MenuItemClick
        Try
            Select Case e.Item.Value.ToString
                Case "mnuClose"
                    ' The group session object is disposed before leaving, so returning to this
                    ' page without a new selection sends the user back to the list.
                    m_objCITADSession.Dispose()
                    ' Passing False lets the current request finish instead of ending the response
                    ' at once.
                    Response.Redirect("~/Modules/TaoNhomNguoiSuDung/GroupList.aspx", False)
                Case "mnuSave"
                    subSaveData()
            End Select
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub subLoadTreeView()
        Try
            Dim objListParent As List(Of TBLMENU_LIST)
            Dim nodeMain As TreeNode
            tvwPermission.Nodes.Clear()
            ' Roots are the visible client-side menus with PARENT_ID 0, in SQ order; each one is
            ' filled in depth-first by subDeQuy before it is added.
            objListParent = m_mdlMenuList.GetByQueryString("FROM TBLMENU_LIST WHERE PARENT_ID=0 AND VISIBLE='1' AND RUN_AT='C' order by SQ ASC")

            For Each objMenu As TBLMENU_LIST In objListParent
                ' Captions use the Vietnamese name only when the session language is vi-VN; every
                ' other language gets the English name.
                If (Session("gstrLanguage") = "vi-VN") Then
                    Dim strTextNodeVie = objMenu.MENU_NAME_V.ToString()
                    nodeMain = New TreeNode(strTextNodeVie, objMenu.ID.ToString)
                Else
                    Dim strTextNodeEng = objMenu.MENU_NAME_E.ToString()
                    nodeMain = New TreeNode(strTextNodeEng, objMenu.ID.ToString)
                End If
                subDeQuy(nodeMain)
                If (nodeMain.ChildNodes.Count > 0) Then
                    ' Giving a parent node a NavigateUrl makes it a link rather than a selectable
                    ' node, so clicking it raises no SelectedNodeChanged postback.
                    nodeMain.NavigateUrl = "javascript:void(0);"
                End If
                tvwPermission.Nodes.Add(nodeMain)
            Next
        Catch ex As Exception
            Call clsCommon.fcnWriteLogFile("PhanQuyenChoNhomNguoiSuDung.subLoadTreeView", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the children of the given node one database query per node and recurses into each
    ''' child, so a tree of depth n runs nested queries n levels deep; the recursion stops at menus
    ''' whose ID is no visible row's PARENT_ID.
    ''' </summary>
    Private Sub subDeQuy(ByVal i_objTreeNode As TreeNode)
        Try
            Dim nodeSubMain As TreeNode
            Dim objListParent As List(Of TBLMENU_LIST)
            ' The node's Value holds the menu ID, which is set when the node is created, so it can
            ' be used directly as the PARENT_ID filter.
            objListParent = m_mdlMenuList.GetByQueryString("FROM TBLMENU_LIST WHERE  VISIBLE='1' and RUN_AT='C' and PARENT_ID=" + i_objTreeNode.Value.ToString() + " order by SQ ASC")
            For Each objMenu As TBLMENU_LIST In objListParent
                If (Session("gstrLanguage") = "vi-VN") Then
                    Dim strTextNodeVie = objMenu.MENU_NAME_V.ToString()
                    nodeSubMain = New TreeNode(strTextNodeVie, objMenu.ID.ToString)
                Else
                    Dim strTextNodeEng = objMenu.MENU_NAME_E.ToString()
                    nodeSubMain = New TreeNode(strTextNodeEng, objMenu.ID.ToString)
                End If
                subDeQuy(nodeSubMain)
                If (nodeSubMain.ChildNodes.Count > 0) Then
                    nodeSubMain.NavigateUrl = "javascript:void(0);"
                End If
                i_objTreeNode.ChildNodes.Add(nodeSubMain)
            Next
        Catch ex As Exception
            Call clsCommon.fcnWriteLogFile("PhanQuyenChoNhomNguoiSuDung.subDeQuy", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Private Sub subTreeNodeChanged()
        Try
            Dim intMenuID As Long
            Dim strGroupID As String
            strGroupID = hidGroupID.Value.ToString
            ' The selected node's value is the menu ID, which is kept in hidMenuID so that a later
            ' Save knows which menu it applies to.
            intMenuID = CLng(tvwPermission.SelectedNode.Value)
            Dim oMenu As New TBLMENU_LIST
            hidMenuID.Value = intMenuID.ToString()
            oMenu = m_mdlMenuList.GetById(intMenuID)
            ' The label is set only for vi-VN or en-US; for any other language it keeps its
            ' earlier text.
            If (Session("gstrLanguage").ToString() = "vi-VN") Then
                lblRight.Text = oMenu.MENU_NAME_V
            End If
            If (Session("gstrLanguage").ToString() = "en-US") Then
                lblRight.Text = oMenu.MENU_NAME_E
            End If
            ' hidMenuType also drives RowDataBound and subSaveData, so it must be set before
            ' either grid is bound.
            hidMenuType.Value = CStr(oMenu.MENU_TYPE)
            If CStr(oMenu.MENU_TYPE) = "1" Then
                ' Service menus show the group's rows from TBLGROUP_RIGHT; the grid starts at page
                ' 0.
                Call subLoadGrid(intMenuID, CInt(strGroupID), 0)

            ElseIf CStr(oMenu.MENU_TYPE) = "0" Then
                ' The action list must be bound first, because subLoadAction ticks checkboxes on
                ' rows that already exist in dgvUse.
                Call subLoadGridFunc(intMenuID, 0)
                Call subLoadAction(intMenuID, strGroupID)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The stored right is a pipe-separated list of action IDs; each non-empty piece is matched
    ''' against every row's ACTION_ID key. For example, "A|C|" ticks the rows keyed A and C, and the
    ''' empty piece after the last pipe is skipped.
    ''' </summary>
    Private Sub subLoadAction(ByVal i_intMenuID As Long, ByVal i_intGroupID As Long)
        Try
            Dim blnResult As Boolean
            blnResult = False
            ' Looks up the menu-group pair first so that GetById is called only when a record
            ' exists; with no record, every box stays unticked.
            Dim objListParent As List(Of TBLMENU_GROUP) = m_mdlMenuGroup.GetByQueryString("FROM TBLMENU_GROUP WHERE MENU_ID = " + i_intMenuID.ToString() + " AND GROUP_ID = " + i_intGroupID.ToString())
            If objListParent.Count > 0 Then
                blnResult = True
            End If
            If blnResult Then
                Dim ID As New TBLMENU_GROUP.DomainObjectID(i_intMenuID, i_intGroupID)
                Dim objMenuGroupRight As New TBLMENU_GROUP
                objMenuGroupRight = m_mdlMenuGroup.GetById(ID)
                If objMenuGroupRight.ACTION_RIGHT IsNot Nothing Then
                    Dim strRight As String
                    strRight = objMenuGroupRight.ACTION_RIGHT
                    Dim strRightAry() As String = strRight.Split("|")
                    For i = 0 To strRightAry.Length - 1
                        If strRightAry(i).ToString <> "" Then
                            Dim row As Global.System.Web.UI.WebControls.GridViewRow
                            For Each row In dgvUse.Rows
                                Dim strAction_id As String
                                strAction_id = dgvUse.DataKeys(row.RowIndex).Item("ACTION_ID").ToString()
                                If strRightAry(i).ToString = strAction_id.ToString Then
                                    CType(row.FindControl("chkUsed"), HtmlInputCheckBox).Checked = True
                                End If
                            Next
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            Call clsCommon.fcnWriteLogFile("PhanQuyenChoNhomNguoiSuDung.fcnLoadAction", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Private Sub subLoadGridFunc(ByVal v_intMenuID As Long, ByVal i_PageIndex As Integer)
        Try
            ' Column 2 is hidden for action menus and shown again by subLoadGrid for service
            ' menus.
            dgvUse.Columns(2).Visible = False
            Dim objDAL As New clsDAL
            Dim datSet As New DataSet
            Dim strSQL As String = ""
            Dim strAction As String = ""
            Dim strArAction As String
            strArAction = ""

            ' The menu's own ACTION_RIGHT lists which actions it offers; a missing menu or a null
            ' value leaves the list empty.
            Dim objListMenu As List(Of TBLMENU_LIST) = m_mdlMenuList.GetByQueryString("FROM TBLMENU_LIST WHERE MENU_ID = " + v_intMenuID.ToString())
            If objListMenu.Count > 0 Then
                If objListMenu(0).ACTION_RIGHT Is Nothing Then
                    strArAction = ""
                Else
                    strArAction = objListMenu(0).ACTION_RIGHT
                End If
            End If
            ' Quotes are doubled first, then each pipe becomes a quote-comma-quote, so "A|B" gives
            ' WHERE ACTION_ID IN ('A','B') and an empty list gives IN (''), which matches only an
            ' empty ID.
            strAction = " WHERE ACTION_ID IN (" & "'" + strArAction.Replace("'", "''").Replace("|", "','") & "'" & ")"
            If (Session("gstrLanguage") = "vi-VN") Then
                ' RIGHT_ID is returned as an empty column, which lets action rows share the grid
                ' layout used for service rows.
                strSQL = "SELECT NAME_V AS NAME, ACTION_ID, " & "''" & " AS RIGHT_ID FROM TBLACTION"
            Else
                strSQL = "SELECT NAME_E AS NAME, ACTION_ID, " & "''" & " AS RIGHT_ID FROM TBLACTION"
            End If
            datSet = objDAL.fcnExecQuery(strSQL & strAction)
            If datSet.Tables.Count > 0 Then
                dgvUse.DataSource = datSet.Tables(0)
                dgvUse.PageIndex = i_PageIndex
                dgvUse.DataBind()
                ' Focus moves to the header only when the bind produced a header row.
                If dgvUse.HeaderRow IsNot Nothing Then ScriptManager1.SetFocus(dgvUse.HeaderRow.Cells(0))
            End If
        Catch ex As Exception
            Call clsCommon.fcnWriteLogFile("PhanQuyenChoNhomNguoiSuDung.subLoadGridFunc", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Private Sub subLoadGrid(ByVal i_intMenuID As Integer, ByVal i_intGroupID As Integer, ByVal i_PageIndex As Integer)
        Try
            Dim datSet As DataSet
            Dim objDAL As New clsDAL
            Dim strSQL As String
            strSQL = ""
            If (Session("gstrLanguage") = "vi-VN") Then
                ' Inner joins keep only services that have both a TBLGROUP_RIGHT row for this
                ' group and a TBLSERVICE_LIST entry, so services with no group-right row do not
                ' appear.
                strSQL = "SELECT TBLMENU_SERVICE.MENU_ID, TBLMENU_SERVICE.TRX_TYPE, TBLGROUP_RIGHT.RIGHT_ID," & _
                              " TBLSERVICE_LIST.NAME_V as name,'' AS ACTION_ID, TBLGROUP_RIGHT.GROUP_ID, " & _
                              " TBLGROUP_RIGHT.USED,TBLSERVICE_LIST.SERV_CODE FROM TBLMENU_SERVICE INNER JOIN TBLGROUP_RIGHT ON TBLMENU_SERVICE.RIGHT_ID = TBLGROUP_RIGHT.RIGHT_ID INNER JOIN " & _
                              " TBLSERVICE_LIST ON TBLMENU_SERVICE.TRX_TYPE = TBLSERVICE_LIST.TRX_TYPE WHERE (TBLMENU_SERVICE.MENU_ID = " & i_intMenuID.ToString & ") AND (TBLGROUP_RIGHT.GROUP_ID =" & i_intGroupID.ToString & ")"
            Else
                strSQL = "SELECT TBLMENU_SERVICE.MENU_ID, TBLMENU_SERVICE.TRX_TYPE, TBLGROUP_RIGHT.RIGHT_ID," & _
                               " TBLSERVICE_LIST.NAME_E as name,'' AS ACTION_ID, TBLGROUP_RIGHT.GROUP_ID, " & _
                               " TBLGROUP_RIGHT.USED,TBLSERVICE_LIST.SERV_CODE FROM TBLMENU_SERVICE INNER JOIN TBLGROUP_RIGHT ON TBLMENU_SERVICE.RIGHT_ID = TBLGROUP_RIGHT.RIGHT_ID INNER JOIN " & _
                               " TBLSERVICE_LIST ON TBLMENU_SERVICE.TRX_TYPE = TBLSERVICE_LIST.TRX_TYPE WHERE (TBLMENU_SERVICE.MENU_ID = " & i_intMenuID.ToString & ") AND (TBLGROUP_RIGHT.GROUP_ID =" & i_intGroupID.ToString & ")"
            End If
            datSet = objDAL.fcnExecQuery(strSQL)
            ' Unlike subLoadGridFunc, this does not check the table count before using Tables(0).
            dgvUse.Columns(2).Visible = True
            dgvUse.DataSource = datSet.Tables(0)
            dgvUse.PageIndex = i_PageIndex
            dgvUse.DataBind()
        Catch ex As Exception
            Call clsCommon.fcnWriteLogFile("PhanQuyenChoNhomNguoiSuDung.subLoadGrid", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Private Sub subSaveData()
        Try
            Dim strGroupID As String
            strGroupID = hidGroupID.Value.ToString()
            ' The menu type chosen in the tree decides the target: "1" writes TBLGROUP_RIGHT flags
            ' and "0" writes the action list in TBLMENU_GROUP.
            If hidMenuType.Value = "1" Then
                Dim mdlGroup As TBLGROUPModule
                Dim oGroup As TBLGROUP
                mdlGroup = New TBLGROUPModule
                oGroup = mdlGroup.GetById(Long.Parse(strGroupID))
                ' Service rights of the group named ADMINISTRATORS cannot be changed from here;
                ' the save stops with message MORG154.
                If Not oGroup Is Nothing AndAlso oGroup.GROUP_NAME = "ADMINISTRATORS" Then
                    MessageBox1.Show("MORG154: " + clsCommon.fcnGetMessage("MORG154"), Global.CITAD.Common.MessageBoxType.Error)
                    Exit Sub
                End If
                subUpdateGroupRight(CLng(strGroupID))
                MessageBox1.Show("Hmsg6: " + clsCommon.fcnGetMessage("Hmsg6"), Global.CITAD.Common.MessageBoxType.Info)
            ElseIf hidMenuType.Value = "0" Then
                'Kiểm tra tài khoản ADMINISTRATORS không được bỏ quyền giao dịch
                Dim oGroup As New TBLGROUP
                Dim mdlGroup As New TBLGROUPModule
                ' For ADMINISTRATORS, saving actions is refused only when the selected menu ID is
                ' one of these listed IDs; the check compares hidMenuID as trimmed text.
                Dim arrAdminTrans() As String = New String() {"13", "14", "16", "74", "80", "20", "21", "22", "23", "24", "2"}
                oGroup = mdlGroup.GetById(CLng(strGroupID))
                If oGroup.GROUP_NAME = "ADMINISTRATORS" And Array.IndexOf(arrAdminTrans, hidMenuID.Value.Trim) > -1 Then
                    MessageBox1.Show("MORG163: " + clsCommon.fcnGetMessage("MORG163"), Global.CITAD.Common.MessageBoxType.Error)
                    Exit Sub
                End If

                subUpdateMenuGroup(CLng(hidMenuID.Value), CLng(strGroupID))
                MessageBox1.Show("Hmsg7: " + clsCommon.fcnGetMessage("Hmsg7"), Global.CITAD.Common.MessageBoxType.Info)
            End If
        Catch ex As Exception
            Call clsCommon.fcnWriteLogFile("PhanQuyenChoNhomNguoiSuDung.subSaveData", ex.Message)
            ' Errors from the update methods are already logged and rethrown there; here they are
            ' logged again and shown as MSG001 instead of going up the stack.
            MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), Global.CITAD.Common.MessageBoxType.Error)
        End Try
    End Sub

    Private Sub subUpdateGroupRight(ByVal i_intGroupID As Long)
        Try
            Dim row As Global.System.Web.UI.WebControls.GridViewRow
            Dim objGroupRight As New TBLGROUP_RIGHT
            Dim intRightID As Integer
            Dim colGroupRight As List(Of TBLGROUP_RIGHT)
            ' All rows are written in one transaction, so one failed row leaves none of the
            ' changes. Errors are logged here and rethrown, so the caller shows no success.
            m_mdlGroupRight.BeginTransaction()
            For Each row In dgvUse.Rows
                ' RIGHT_ID comes from the grid's data keys, so it reflects the rows bound when the
                ' menu was selected, not a fresh query.
                intRightID = CInt(dgvUse.DataKeys(row.RowIndex).Item("RIGHT_ID").ToString())
                colGroupRight = m_mdlGroupRight.GetByQueryString("FROM TBLGROUP_RIGHT WHERE RIGHT_ID =" + intRightID.ToString() + " AND GROUP_ID =" + i_intGroupID.ToString())
                If colGroupRight.Count > 0 Then
                    Dim ID As New TBLGROUP_RIGHT.DomainObjectID(intRightID, i_intGroupID)
                    objGroupRight = m_mdlGroupRight.GetById(ID)
                    ' An existing row takes its USED flag from the checkbox, "1" when ticked and
                    ' "0" when not.
                    If CType(row.FindControl("chkUsed"), HtmlInputCheckBox).Checked Then
                        objGroupRight.USED = "1"
                    Else
                        objGroupRight.USED = "0"

                    End If
                    m_mdlGroupRight.SaveOrUpdate(objGroupRight)
                Else
                    Dim ID As New TBLGROUP_RIGHT.DomainObjectID(intRightID, i_intGroupID)
                    Dim objGroupRightIns As New TBLGROUP_RIGHT(ID)
                    ' A right with no stored row is inserted as granted, whatever its checkbox
                    ' shows.
                    objGroupRightIns.USED = "1"
                    m_mdlGroupRight.Save(objGroupRightIns)
                End If
            Next
            m_mdlGroupRight.Commit()
        Catch ex As Exception
            If m_mdlGroupRight.HaveTransaction() Then
                ' The rollback runs only when a transaction is open, so a failure before
                ' BeginTransaction does not call Rollback.
                m_mdlGroupRight.Rollback()
            End If

            Call clsCommon.fcnWriteLogFile("PhanQuyenChoNhomNguoiSuDung.subUpdateGroupRight", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Private Sub subUpdateMenuGroup(ByVal i_intMenuID As Long, ByVal i_intGroupID As Long)
        Try
            Dim row As Global.System.Web.UI.WebControls.GridViewRow
            Dim arrRight() As String
            arrRight = Nothing
            Dim strRight As String
            strRight = ""
            ' Collects the ACTION_ID key of each ticked row, in grid order.
            For Each row In dgvUse.Rows
                If CType(row.FindControl("chkUsed"), HtmlInputCheckBox).Checked Then
                    If arrRight Is Nothing Then
                        ReDim arrRight(0)
                    Else
                        ' ReDim Preserve with the old length as the new upper bound adds one slot:
                        ' after the first tick the length is 1, the second tick grows it to 2 and
                        ' writes index 1.
                        ReDim Preserve arrRight(arrRight.Length)
                    End If
                    arrRight(arrRight.Length - 1) = CStr(dgvUse.DataKeys(row.RowIndex).Item("ACTION_ID").ToString())
                End If
            Next
            Dim strTam As String
            If Not arrRight Is Nothing Then
                For i = 0 To arrRight.Length - 1
                    ' Each ID is followed by a pipe, so ticked A and B give "A|B|", and that
                    ' string with its trailing pipe is what gets stored.
                    strRight = strRight & arrRight(i) & "|"
                Next
                strTam = strRight.Substring(0, strRight.Length - 1)
            Else
                strRight = ""
            End If

            Dim objMenuGroup As TBLMENU_GROUP
            Dim blnResult As Boolean
            blnResult = False
            ' The existence check runs before the transaction opens, and it decides whether to
            ' update the record or insert a new one.
            Dim objListParent As List(Of TBLMENU_GROUP) = m_mdlMenuGroup.GetByQueryString("FROM TBLMENU_GROUP WHERE MENU_ID = " + i_intMenuID.ToString() + " AND GROUP_ID=" + i_intGroupID.ToString())

            m_mdlMenuGroup.BeginTransaction()
            If objListParent.Count > 0 Then
                Dim ID As New TBLMENU_GROUP.DomainObjectID(i_intMenuID, i_intGroupID)
                objMenuGroup = m_mdlMenuGroup.GetById(ID)
                objMenuGroup.ACTION_RIGHT = strRight
                ' An update with no ticked actions stores an empty string and sets USED to "0";
                ' any ticked action sets it to "1".
                If strRight.Length > 0 Then
                    objMenuGroup.USED = "1"
                Else
                    objMenuGroup.USED = "0"
                End If
                m_mdlMenuGroup.SaveOrUpdate(objMenuGroup)
            Else
                Dim ID As New TBLMENU_GROUP.DomainObjectID(i_intMenuID, i_intGroupID)
                Dim objMenuGroupIns As New TBLMENU_GROUP(ID)
                ' A newly inserted record is always marked USED "1".
                objMenuGroupIns.USED = "1"
                objMenuGroupIns.ACTION_RIGHT = strRight
                m_mdlMenuGroup.Save(objMenuGroupIns)
            End If
            m_mdlMenuGroup.Commit()
        Catch ex As Exception

            ' Rollback is called here with no check that a transaction is open, unlike in
            ' subUpdateGroupRight.
            m_mdlMenuGroup.Rollback()
            Call clsCommon.fcnWriteLogFile("PhanQuyenChoNhomNguoiSuDung.subUpdateMenuGroup", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            ' The session object is read on every request, including postbacks, so hidGroupID is
            ' refreshed each time from item 0.
            m_objCITADSession = New CITADSession("TaoNhomNguoiSuDung")
            Me.MessageBox1.ScriptManager1 = Me.ScriptManager1

            Dim strGroupID As String = ""

            If m_objCITADSession.Count > 0 Then
                strGroupID = m_objCITADSession.Item(0)
                hidGroupID.Value = strGroupID
            Else
                hidGroupID.Value = ""
                ' Because the redirect does not end the response, the code below still runs;
                ' strGroupID stays empty, so the tree and the group name are not loaded.
                Response.Redirect("~/Modules/TaoNhomNguoiSuDung/GroupList.aspx", False)
            End If

            If Not Page.IsPostBack Then
                If strGroupID.Length > 0 Then
                    ' The tree is built only on the first request; on postbacks the TreeView
                    ' restores itself from view state.
                    subLoadTreeView()

                    Dim objGroup As New TBLGROUP

                    ' The group name is shown read-only context for the rights being edited;
                    ' Convert.ToInt64 throws if the session item is not numeric.
                    objGroup = m_mdlGroup.GetById(Convert.ToInt64(strGroupID))
                    txtGroupName.Text = objGroup.GROUP_NAME
                End If
            End If


        Catch ex As Exception
            Call clsCommon.fcnWriteLogFile("CITAD.Modules.PhanQuyenChoNhomNguoiSuDung.Group_Right.FormLoad", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Private Sub Page_PreLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreLoad
        Try
            Dim strUsername As String
            Dim intMenuID As Integer
            Dim strArr As String
            ' A missing login ID makes ToString throw, which the Catch turns into the same
            ' redirect as a denied user.
            strUsername = Session("gstrLoginID").ToString()
            intMenuID = CitadMenuID.QuanLyNhomNguoiSuDung
            ' Commas are added around the list so that only whole IDs match: with access
            ' "3,12,40", the check looks for ",12," in ",3,12,40," and an ID of 2 does not match
            ' "12".
            strArr = "," & clsCommon.fcnGetMenuAccess(strUsername) & ","
            If Not strArr.Contains("," & intMenuID & ",") Then
                Response.Redirect("~/Default.aspx")
            End If
        Catch ex As Exception
            ' Any failure in the access check is treated as no access and sends the user to the
            ' default page.
            Response.Redirect("~/Default.aspx")
        End Try
    End Sub

End Class
End Namespace
