#Region "Imports Statements"
Imports CITAD.Common
Imports CITAD.Data
Imports CITAD.Core.Domain
Imports System.Security.Cryptography
Imports System.Drawing
Imports System.Globalization
Imports System.Threading
Imports System.Web.UI
Imports System.Web.UI.WebControls
#End Region

Namespace CITAD.WEB.VB
Partial Class PCList
    Inherits System.Web.UI.Page

#Region "Declarations"
    ''' <summary>
    ''' Each value is used as an index into Menu1.Items, so the numbers must match the position of
    ''' the items in the menu, starting from 0.
    ''' </summary>
    Private Enum MENU_ITEM
        CLOSE = 0
        OPEN = 1
        DELETE = 2
        QUERY = 3
        REGISTER_PC = 4
    End Enum
#End Region

    ''' <summary>
    ''' Counts the checked rows and keeps the key of the last checked one. Only when exactly one row
    ''' is checked is its HDD_ID put in session for PCDetail.aspx. Otherwise a warning is shown: for
    ''' example, two checked rows give intCount 2, and zero rows give 0.
    ''' </summary>
    Public Sub fcnOpen()
        Try
            Dim intCount As Integer = 0
            Dim dgvRow As GridViewRow
            Dim lngHDD_ID As Int64

            intCount = 0
            For Each dgvRow In dgvComputer.Rows
                If CType(dgvRow.FindControl("chkOne"), System.Web.UI.HtmlControls.HtmlInputCheckBox).Checked = True Then
                    intCount = intCount + 1
                    ' DataKeys is indexed by the row's position on the current page, and Value is
                    ' the row's first data key.
                    lngHDD_ID = Convert.ToInt64(dgvComputer.DataKeys(dgvRow.RowIndex).Value.ToString())
                End If
            Next
            If intCount = 1 Then
                Session("HDD_ID_MayThamGiaHeThong") = lngHDD_ID
                ' This overload ends the response at once, unlike the redirects that pass False
                ' elsewhere on the page.
                Response.Redirect("PCDetail.aspx")
            Else
                MessageBox1.Show("IGB00R15" & ": " & clsCommon.fcnGetMessage("IGB00R15"), MessageBoxType.Warning)
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Each checked row is loaded by key, deleted and committed on its own. If one fails partway,
    ''' the rows before it stay deleted. When no box is checked the loop does nothing, so the menu
    ''' handler checks for a selection first.
    ''' </summary>
    Public Sub fcnDelete()
        Try
            Dim dgvRow As GridViewRow
            Dim lngHDD_ID As Int64
            Dim serialObject As TBLHDD_SERIAL
            Dim dalObject As TBLHDD_SERIALModule = New TBLHDD_SERIALModule()
            For Each dgvRow In dgvComputer.Rows
                If CType(dgvRow.FindControl("chkOne"), System.Web.UI.HtmlControls.HtmlInputCheckBox).Checked = True Then
                    lngHDD_ID = Convert.ToInt64(dgvComputer.DataKeys(dgvRow.RowIndex).Value.ToString())
                    serialObject = dalObject.GetById(lngHDD_ID)
                    dalObject.Delete(serialObject)
                    dalObject.Commit()
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Builds the list query from the search controls and fetches every matching row. It fills the
    ''' status column and binds the grid at i_PageIndex, so the GridView does the paging in memory.
    ''' It then sets the count label and menu states, and reapplies permissions last.
    ''' </summary>
    Public Sub fcnQuery(ByVal i_PageIndex As Integer)
        Try
            ' declare variables
            Dim i As Integer
            Dim oDal As clsDAL = New clsDAL()
            Dim sSQLCount As String
            Dim sSQLExec As String
            Dim sTemp As String
            Dim sSQL As String
            Dim DataSet As New DataSet()

            ' The empty tinhtrang column is a placeholder, filled per row after the query runs.
            sSQL = "select TBLHDD_SERIAL.HDD_ID,TBLHDD_SERIAL.COMPUTER_NAME,TBLHDD_SERIAL.HDD_SERIAL,TBLHDD_SERIAL.IS_LOCKED, '' as tinhtrang " _
                    + " from TBLHDD_SERIAL"
            sTemp = ""
            sSQLCount = ""
            If txtCOMPUTER_NAME.Text <> "" Then
                ' Single quotes are doubled so the typed name stays inside the SQL string literal.
                sTemp = sTemp + " AND TBLHDD_SERIAL.COMPUTER_NAME like '%" + txtCOMPUTER_NAME.Text.Trim().Replace("'", "''") + "%'"
            End If
            If rdbDangSuDung.Checked = True Then
                sTemp = sTemp + " AND TBLHDD_SERIAL.IS_LOCKED ='0'"
            End If
            If rdbKhongSuDung.Checked = True Then
                sTemp = sTemp + " AND TBLHDD_SERIAL.IS_LOCKED ='1'"
            End If
            If sTemp <> "" Then
                ' Every filter starts with " AND". Cutting the first 4 characters leaves the
                ' condition. For example, " AND TBLHDD_SERIAL.IS_LOCKED ='1'" becomes " WHERE
                ' TBLHDD_SERIAL.IS_LOCKED ='1'". With no filter, all rows are returned.
                sTemp = " WHERE " + sTemp.Substring(4, sTemp.Length - 4)
                sSQLCount = sSQL + sTemp
            Else
                sSQLCount = sSQL
            End If

            DataSet = oDal.fcnExecQuery(sSQLCount)
            For i = 0 To DataSet.Tables(0).Rows.Count - 1
                ' Only IS_LOCKED "0" gets the first label; any other value gets the second.
                ' RowDataBound compares against the first label text, so the two strings must
                ' match.
                If DataSet.Tables(0).Rows(i)("IS_LOCKED") = "0" Then
                    DataSet.Tables(0).Rows(i)("tinhtrang") = "Đang sử dụng"
                Else
                    DataSet.Tables(0).Rows(i)("tinhtrang") = "Không sử dụng"
                End If
            Next

            dgvComputer.DataSource = DataSet
            ' The page index is set before DataBind so the grid shows that page of the full
            ' result.
            dgvComputer.PageIndex = i_PageIndex

            dgvComputer.DataBind()
            ' Shows the total number of matching rows, not the rows on the current page.
            lblCount.Text = DataSet.Tables(0).Rows.Count.ToString()
            ' After binding, Rows holds only the current page's rows, so an empty result disables
            ' Open and Delete.
            If dgvComputer.Rows.Count > 0 Then
                Menu1.Items(MENU_ITEM.OPEN).Enabled = True
                Menu1.Items(MENU_ITEM.DELETE).Enabled = True
            Else
                Menu1.Items(MENU_ITEM.OPEN).Enabled = False
                Menu1.Items(MENU_ITEM.DELETE).Enabled = False
            End If

            ' Runs after the enabling above so the user's rights can switch items back off.
            subSetControls()
            ScriptManager1.SetFocus(txtCOMPUTER_NAME)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ' User defined functions
    Public Sub subSetControls()
        Try
            ' Reads the right string for the logged-in user and function 16, and tests it for
            ' substrings. The enable branches only keep an item's current state, so this method
            ' can turn Open, Delete and Query off but never on. Register is the only item it sets
            ' both ways.
            Dim strRight As String
            Dim intFunctionID As Integer
            Dim strLoginID As String = Session("gstrLoginID")
            intFunctionID = 16
            strRight = clsCommon.fcnGetActionRight(strLoginID, intFunctionID)
            If strRight.IndexOf("DELETE") > -1 Then
                If Me.Menu1.Items(MENU_ITEM.DELETE).Enabled = True Then Me.Menu1.Items(MENU_ITEM.DELETE).Enabled = True
                If Me.Menu1.Items(MENU_ITEM.QUERY).Enabled = True Then Me.Menu1.Items(MENU_ITEM.QUERY).Enabled = True
            Else
                Me.Menu1.Items(MENU_ITEM.DELETE).Enabled = False
            End If
            If strRight.IndexOf("EDIT") > -1 Then
                If Me.Menu1.Items(MENU_ITEM.OPEN).Enabled = True Then Me.Menu1.Items(MENU_ITEM.OPEN).Enabled = True
                If Me.Menu1.Items(MENU_ITEM.QUERY).Enabled = True Then Me.Menu1.Items(MENU_ITEM.QUERY).Enabled = True
            Else
                Me.Menu1.Items(MENU_ITEM.OPEN).Enabled = False
            End If
            If strRight.IndexOf("VIEW") > -1 Then
                If Me.Menu1.Items(MENU_ITEM.OPEN).Enabled = True Then Me.Menu1.Items(MENU_ITEM.OPEN).Enabled = True
            End If
            If strRight.IndexOf("QUERY") > -1 Then
                If Me.Menu1.Items(MENU_ITEM.QUERY).Enabled = True Then Me.Menu1.Items(MENU_ITEM.QUERY).Enabled = True
            End If

            If strRight.IndexOf("QUERY") < 0 And (strRight.IndexOf("EDIT") > -1 Or strRight.IndexOf("DELETE") > -1) Then
                If Me.Menu1.Items(MENU_ITEM.QUERY).Enabled = True Then
                    Me.Menu1.Items(MENU_ITEM.QUERY).Enabled = True
                End If
            End If
            ' With none of QUERY, EDIT or DELETE in the rights, the Query item is disabled.
            If strRight.IndexOf("QUERY") < 0 And (strRight.IndexOf("EDIT") < 0 And strRight.IndexOf("DELETE") < 0) Then
                Me.Menu1.Items(MENU_ITEM.QUERY).Enabled = False
            End If
            If strRight.IndexOf("NEW") > -1 Then
                Me.Menu1.Items(MENU_ITEM.REGISTER_PC).Enabled = True
            Else
                Me.Menu1.Items(MENU_ITEM.REGISTER_PC).Enabled = False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Permissions are applied on every request. Setup and the first query run only on first load,
    ''' and postbacks rely on the grid and menu state kept from earlier requests.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            MessageBox1.ScriptManager1 = ScriptManager1
            subSetControls()
            If Me.Page.IsPostBack = False Then
                ' The Delete item gets a javascript: URL that calls fcnMenuConfirmDelete2 with two
                ' messages from clsCommon.
                Me.Menu1.Items(MENU_ITEM.DELETE).NavigateUrl = "javascript:fcnMenuConfirmDelete2('" + clsCommon.fcnGetMessage("Vmsg30") + "','" + clsCommon.fcnGetMessage("MORG159") + "');"
                ' The page size comes from a common setting and must be set before the first bind.
                Me.dgvComputer.PageSize = clsCommon.fcnGetGRID_SIZE()
                fcnQuery(0)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ' Event Handler
    Protected Sub Menu1_MenuItemClick(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.MenuEventArgs) Handles Menu1.MenuItemClick
        ' Dispatches on the clicked item's Value. The strings compared below must match the menu
        ' item values exactly.
        Try
            Dim str_MenuItemvlue As String = e.Item.Value
            If str_MenuItemvlue = "mnuClose" Then
                ' Passing False lets the handler finish; none of the later tests match "mnuClose",
                ' so nothing else runs.
                Response.Redirect("~/Default.aspx", False)
            End If
            If str_MenuItemvlue = "mnuOpen" Then
                fcnOpen()
            End If
            If str_MenuItemvlue = "mnuDelete" Then
                Dim dgvRow As GridViewRow
                ' A Boolean that becomes True when at least one row is checked.
                Dim intCount As Boolean = False

                For Each dgvRow In dgvComputer.Rows
                    If CType(dgvRow.FindControl("chkOne"), System.Web.UI.HtmlControls.HtmlInputCheckBox).Checked = True Then
                        intCount = True
                    End If
                Next
                If intCount = False Then
                    MessageBox1.Show("IGB00R15" & ": " & clsCommon.fcnGetMessage("IGB00R15"), MessageBoxType.Warning)
                    Return
                End If
                fcnDelete()
                ' Reloads from page 0 so the grid no longer shows deleted rows and the page index
                ' stays in range.
                fcnQuery(0)
            End If
            If str_MenuItemvlue = "mnuIquiry" Then
                fcnQuery(0)
            End If
            If str_MenuItemvlue = "mnuRegister" Then
                Response.Redirect("RegisterPC.aspx", False)
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Re-runs the query instead of rebinding old data, so the current search box and radio values
    ''' apply to the new page.
    ''' </summary>
    Private Sub dgvComputer_PageIndexChanging(ByVal sender As Object, ByVal e As GridViewPageEventArgs) Handles dgvComputer.PageIndexChanging
        fcnQuery(e.NewPageIndex)
    End Sub

    Private Sub dgvComputer_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles dgvComputer.RowDataBound
        Try
            If e.Row.RowType <> DataControlRowType.DataRow Then
                Exit Sub
            End If

            ' Numbers rows continuously across pages. For example, PageIndex 2, PageSize 10 and
            ' RowIndex 3 give 2*10+3+1 = 24.
            Dim intCount As Integer = dgvComputer.PageIndex * dgvComputer.PageSize + e.Row.RowIndex + 1
            e.Row.Cells(1).Text = intCount.ToString
            e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);")
            e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);")
            ' Puts the row's HDD_ID on the rendered row as an attribute, for client-side script.
            e.Row.Attributes.Add("HDD_ID", DataBinder.Eval(e.Row.DataItem, "HDD_ID").ToString())
            ' Cell 4 holds the status label set in fcnQuery, which is replaced by a message from
            ' clsCommon. The column index depends on the grid's column layout.
            If e.Row.Cells(4).Text = "Đang sử dụng" Then
                e.Row.Cells(4).Text = clsCommon.fcnGetMessage("BMSG23")
            Else
                e.Row.Cells(4).Text = clsCommon.fcnGetMessage("BMSG21")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Needs HDD_ID in the grid's DataKeyNames. It stores the key under the same session key as
    ''' fcnOpen, then opens the detail page.
    ''' </summary>
    Protected Sub dgvComputer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lngHDD_ID As Integer

        lngHDD_ID = CLng(dgvComputer.SelectedDataKey("HDD_ID").ToString())
        Session("HDD_ID_MayThamGiaHeThong") = lngHDD_ID
        Response.Redirect("PCDetail.aspx", False)
    End Sub

    ''' <summary>
    ''' Runs before controls are built, so both thread cultures follow the session language for the
    ''' whole request. Any exception, such as an unknown culture name, is swallowed, and the page
    ''' keeps the thread's existing culture.
    ''' </summary>
    Protected Overrides Sub InitializeCulture()
        Try
            If Not Session("gstrLanguage") Is Nothing Then
                Dim locale As String = CType(Session("gstrLanguage").ToString(), String)
                Dim Cultureinfo As System.Globalization.CultureInfo
                Cultureinfo = New System.Globalization.CultureInfo(locale)
                System.Threading.Thread.CurrentThread.CurrentCulture = Cultureinfo
                System.Threading.Thread.CurrentThread.CurrentUICulture = Cultureinfo
            End If
            MyBase.InitializeCulture()
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
