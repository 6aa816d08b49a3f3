' Lists users whose password expiry day (last change date plus the change period in days) falls
' before a cut-off. The cut-off is the application's business date plus a day count typed into
' txtngay, and the list can also be printed as a report. Page_Load and the menu and grid handlers
' all go through fcnQuery, which fetches rows with a coarse SQL filter, drops the rest in memory
' and binds dgvUser; RowDataBound then fills the expiry and serial-number cells. Printing repeats
' the same fetch in fcndatasetU and hands data and report parameters to a report page through
' session. subSetControls enables menu items from the login's rights and runs again after each
' bind.
Imports CITAD.Data
Imports CITAD.Common
Imports System.Data
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Globalization
Imports System.Threading

Namespace CITAD.WEB.VB
Partial Public Class PasswordExpire
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Session key under which RowDataBound stores its list of expiry date strings.
    ''' </summary>
    Public Const ARRAY_TRX_ID As String = "arrTrx_ID"
    ''' <summary>
    ''' Serial-number counter for the grid; a new page object is built per request, so it starts at
    ''' zero on each bind and numbering restarts at 1 on every grid page.
    ''' </summary>
    Dim v_index As Integer = 0

#Region "List Menu Click"
    Protected Sub mnuItem_MenuItemClick(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.MenuEventArgs) Handles mnuItem.MenuItemClick
        Try
            Dim sValue As String = e.Item.Value.ToString
            Select Case sValue
                Case "mnuClose"
                    ' Response.Redirect ends the request here, so the Exit Sub below it is not
                    ' reached in practice.
                    Response.Redirect("../../")
                    Exit Sub
                Case "mnuQuery"
                    ' An empty box makes fcnCheckData throw from Substring; the empty Catch at the
                    ' end of this handler absorbs it, so no query runs and no message appears.
                    If fcnCheckData(txtngay.Text.Trim) Then
                        fcnQuery(0)

                        ' fcnQuery already ends with this same call, so this second call leaves
                        ' the menu unchanged.
                        subSetControls()
                        Exit Sub
                    Else
                        MessageBox1.Show("VMSG39: " & clsCommon.fcnGetMessage("Vmsg39"), MessageBoxType.Warning)
                        Exit Sub
                    End If
                Case "mnuPrint"
                    ' The fetch runs here only to test for rows, and fcnPrint fetches again; with
                    ' an empty day count the set has no table, so Tables(0) throws and the empty
                    ' Catch ends the click silently.
                    Dim datat As DataSet = fcndatasetU()

                    If datat.Tables(0).Rows.Count > 0 Then
                        fcnPrint()
                    Else
                        MessageBox1.Show("IGB00R3: " & clsCommon.fcnGetMessage("IGB00R3"), MessageBoxType.Warning)
                    End If
            End Select
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Grid Data Events"
    Private Sub dgvUser_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles dgvUser.PageIndexChanging
        ' Rebinds from the database with the new page index, so whatever day count is in txtngay
        ' now is applied, not the one used for the earlier page.
        fcnQuery(e.NewPageIndex)
        subSetControls()
    End Sub
    Private Sub dgvUser_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles dgvUser.RowDataBound
        Try
            ' Indicates the type of list that is being constructed. 
            Dim iListType As IList(Of String) = New List(Of String)

            ' Add atribute for each row of Gridview
            If e.Row.RowType = DataControlRowType.DataRow Then
                ' PERIOD_TIME_CHANGE is parsed with the thread culture set in InitializeCulture;
                ' cell 5 shows last change plus period as dd/MM/yyyy, the same expiry day the
                ' fcnQuery loop tested.
                Dim lastDay As DateTime = clsCommon.fcnDateExact(DataBinder.Eval(e.Row.DataItem, "LAST_TIME_CHANGE").ToString())
                e.Row.Cells(5).Text = lastDay.AddDays(Double.Parse(DataBinder.Eval(e.Row.DataItem, "PERIOD_TIME_CHANGE").ToString())).ToString("dd/MM/yyyy")
                iListType.Add(lastDay.AddDays(Double.Parse(DataBinder.Eval(e.Row.DataItem, "PERIOD_TIME_CHANGE").ToString())).ToString())

                ' The list is created anew for each row, so after binding this session entry holds
                ' one string, the one from the last row bound.
                Session.Item(PasswordExpire.ARRAY_TRX_ID) = iListType

                ' The row carries USER_ID as an HTML attribute for client script, and the mouse
                ' handlers call row_ChangeBackColor in the page's script.
                e.Row.Attributes.Add("USER_ID", DataBinder.Eval(e.Row.DataItem, "USER_ID").ToString)

                ' Attach mouse events
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);")
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);")
                ' So thu tu

                e.Row.Cells(1).Text = v_index + 1
                v_index = v_index + 1
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region
#Region "Page Events"
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Must be set before any MessageBox1.Show in this request, since the query and menu
            ' paths can show warnings.
            MessageBox1.ScriptManager1 = ScriptManager1
            ' Runs on every request before any event handler, so the rights-based menu state is in
            ' place even when no query runs.
            subSetControls()
            If Not Page.IsPostBack Then
                ' The first visit uses day count 0, which lists users whose expiry day is before
                ' the business date itself.
                txtngay.Text = "0"
                fcnQuery(0)
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub
#End Region
#Region "HAM SU DUNG CHUNG"
#Region "Set trang thai, phan quyen cho ung dung"
    Public Sub subSetControls()
        Try
            'Lay phan quyen trong CSDL
            Dim strAction As String
            Dim strLoginID As String
            strLoginID = Session.Item("gstrLoginID")
            Dim ID_FUNCTION As Integer
            ID_FUNCTION = 22
            ' Rights come back as one string and are tested by substring search, so a string
            ' containing both VIEW and PRINT enables items 1 and 2.
            strAction = clsCommon.fcnGetActionRight(strLoginID, ID_FUNCTION)

            ' View
            If strAction.IndexOf("VIEW") > -1 Or strAction.IndexOf("QUERY") > -1 Then
                mnuItem.Items.Item(1).Enabled = True

            Else
                mnuItem.Items.Item(1).Enabled = False
            End If

            'Print
            If strAction.IndexOf("PRINT") > -1 Then
                ' PRINT also enables item 1, so a login with only the print right can still query.
                mnuItem.Items.Item(1).Enabled = True
                mnuItem.Items.Item(2).Enabled = True
            Else
                mnuItem.Items.Item(2).Enabled = False
            End If

            'Query
            If strAction.IndexOf("QUERY") > -1 Then
                mnuItem.Items.Item(1).Enabled = True
            End If
        Catch ex As System.Exception
            Throw ex
        End Try
    End Sub
#End Region
    Public Function fcnCheckData(ByVal i_sDate As String) As Boolean
        Try
            Dim bln As Boolean = False
            ' Only the first character is checked: "-5" gives False, while "0" or "12" give True.
            ' Non-numeric text also passes and later fails in CLng, and empty text throws here
            ' from Substring.
            If i_sDate.Substring(0, 1) = "-" Then
                bln = False
            Else
                bln = True
            End If
            Return bln
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    Private Sub subShowMessage(ByVal strMessage As String)
        lblMessage.Text = strMessage
        ModalPopupExtender1.Show()
    End Sub
#Region "Insert, Edit, Delete"
    ''' <summary>
    ''' The result is bound to dgvUser rather than returned; i_PageIndex picks which grid page is
    ''' shown.
    ''' </summary>
    Public Sub fcnQuery(ByVal i_PageIndex As Integer)
        Try
            Dim objPasswordExpire As New clsDAL
            Dim dstPasswordExpire As New DataSet
            If txtngay.Text <> "" Then
                Dim datesystem As DateTime = getdatesystem()
                ' CLng throws on non-numeric text, and the exception is rethrown to the caller.
                Dim n As Long = CLng(txtngay.Text)

                ' The cut-off is the business date plus the day count, written as a yyyyMMdd
                ' number. With a day count of 7, it is the date a week after the business date.
                Dim cn As Long = Convert.ToInt64(datesystem.AddDays(n).ToString("yyyyMMdd"))
                Dim obj As New clsDAL
                Dim strSql As String = ""
                If obj.DataBaseType = eDataBaseType.MSSQL Then


                    ' Keeps users whose first eight characters of LAST_TIME_CHANGE, read as a
                    ' number, plus PERIOD_TIME_CHANGE fall below the cut-off. That sum is never
                    ' above the expiry date as a number, so every expired user is kept, and also
                    ' some whose period runs past a month end; the loop below drops those. Only the
                    ' SQL2000 and Oracle9i types set a statement here.
                    strSql = "SELECT TBLUSER.USER_NAME,TBLUSER.USER_ID,TBLUSER.DESCRIPTION, TBLUSER.IS_LOCKED,TBLUSER.LAST_TIME_CHANGE,TBLUSER.PERIOD_TIME_CHANGE FROM TBLUSER WHERE cast(SUBSTRING(TBLUSER.LAST_TIME_CHANGE,1,8) as bigint) + PERIOD_TIME_CHANGE < '" & cn & "'  "
                End If
                If obj.DataBaseType = eDataBaseType.ORACLE Then

                    strSql = "SELECT TBLUSER.USER_NAME,TBLUSER.USER_ID,TBLUSER.DESCRIPTION, TBLUSER.IS_LOCKED,TBLUSER.LAST_TIME_CHANGE,TBLUSER.PERIOD_TIME_CHANGE FROM TBLUSER WHERE TO_NUMBER(SUBSTR(TBLUSER.LAST_TIME_CHANGE,1,8) ) + PERIOD_TIME_CHANGE < '" & cn & "'  "
                End If
                dstPasswordExpire = objPasswordExpire.fcnExecQuery(strSql)
                ' Select() returns an array of the rows, so deleting during the loop does not
                ' disturb the enumeration. A row stays only if its exact expiry day is strictly
                ' before business date plus n; with n = 0, a user expiring on the business date
                ' itself is dropped.
                For Each r As DataRow In dstPasswordExpire.Tables(0).Select()
                    If clsCommon.fcnDateExact(r("LAST_TIME_CHANGE").ToString()).AddDays(CDbl(r("PERIOD_TIME_CHANGE"))) >= datesystem.AddDays(n) Then r.Delete()
                Next
                ' AcceptChanges removes the deleted rows for good, so the row count below and the
                ' bound grid see only the kept users.
                dstPasswordExpire.AcceptChanges()
            Else
                ' No query runs here, so the set has no table and the Tables(0) count further down
                ' throws.
                MessageBox1.Show("MORG123: " & clsCommon.fcnGetMessage("MORG123"), MessageBoxType.Warning)
            End If

            'Bind data to the GridView control
            Dim gstrGridSize As String = clsCommon.fcnGetENVControl("GRID_SIZE")

            If gstrGridSize = "" Then
                ' An empty GRID_SIZE gives 10 rows per page and "25" gives 25; a non-numeric value
                ' throws from Integer.Parse.
                dgvUser.PageSize = 10
            Else : dgvUser.PageSize = Integer.Parse(gstrGridSize)
            End If
            'The number of rows displayed in the griad depends on GRID_SIZE in the file config


            dgvUser.DataSource = dstPasswordExpire
            ' Set before DataBind so the requested page is the one rendered.
            dgvUser.PageIndex = i_PageIndex
            dgvUser.DataBind()

            'Display record count
            lblCount.Text = dstPasswordExpire.Tables(0).Rows.Count.ToString

            ' The print item follows the row count, but the subSetControls call just after
            ' re-enables item 2 whenever the login has PRINT, even with zero rows.
            If dstPasswordExpire.Tables(0).Rows.Count < 1 Then
                mnuItem.Items.Item(2).Enabled = False
            Else
                mnuItem.Items.Item(2).Enabled = True
            End If
            subSetControls()
            ScriptManager1.SetFocus(txtngay)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Builds parallel arrays of report parameter names and values, where index i of one pairs with
    ''' index i of the other, then puts them in session with the data and redirects to the report
    ''' viewer page.
    ''' </summary>
    Public Sub fcnPrint()
        Try
            Dim objSignUp As New clsDAL


            '-----------begin lay danh sach command-----------
            Dim strPara() As String
            Dim strValue() As String
            strPara = Nothing
            strValue = Nothing

            Dim dstSignUp As New DataSet
            dstSignUp = fcndatasetU()
            ''truyen gia tri
            ReDim Preserve strPara(0)
            ReDim Preserve strValue(0)
            strPara(0) = "pTieuDe"
            strValue(0) = clsCommon.fcnGetMessage("rptTieuDeHetHanMatKhau")


            ReDim Preserve strPara(1)
            ReDim Preserve strValue(1)
            strPara(1) = "photen"
            strValue(1) = clsCommon.fcnGetMessage("rptHoTen")

            ReDim Preserve strPara(2)
            ReDim Preserve strValue(2)
            strPara(2) = "ptendangnhap"
            strValue(2) = clsCommon.fcnGetMessage("rptTenDangNhap")

            ReDim Preserve strPara(3)
            ReDim Preserve strValue(3)
            strPara(3) = "pquyensudung"
            strValue(3) = clsCommon.fcnGetMessage("rptQuyenSuDung")

            ReDim Preserve strPara(4)
            ReDim Preserve strValue(4)
            strPara(4) = "pstt"
            strValue(4) = clsCommon.fcnGetMessage("rptSTT")
            ReDim Preserve strPara(5)
            ReDim Preserve strValue(5)
            strPara(5) = "pngayhethan"
            strValue(5) = clsCommon.fcnGetMessage("rptNgayHetHan")
            ReDim Preserve strPara(6)
            ReDim Preserve strValue(6)
            strPara(6) = "ptungay"
            strValue(6) = clsCommon.fcnGetMessage("rptTuNgay")

            ReDim Preserve strPara(7)
            ReDim Preserve strValue(7)
            strPara(7) = "vtungay"
            ' vtungay is the business date; Date values stored in this string array become text in
            ' the current thread culture.
            strValue(7) = Date.ParseExact(Application.Item("gstrCI_Date"), "yyyyMMdd", New DateTimeFormatInfo())

            ReDim Preserve strPara(8)
            ReDim Preserve strValue(8)
            strPara(8) = "pdenngay"
            strValue(8) = clsCommon.fcnGetMessage("rptDenNgay")

            'Neu den ngay dang de trong thi lay ngay hien hanh
            ReDim Preserve strPara(9)
            ReDim Preserve strValue(9)
            strPara(9) = "vdenngay"
            If txtngay.Text = "" Then
                strValue(9) = getdatesystem()

            Else
                ' Short.Parse limits the day count to -32768..32767 and throws OverflowException
                ' beyond it, although CLng in the query accepted larger values.
                strValue(9) = Date.ParseExact(Application.Item("gstrCI_Date"), "yyyyMMdd", New DateTimeFormatInfo()).AddDays(Short.Parse(txtngay.Text))

            End If
            ' The keys data, TenPara, GiaTriPara, TenBaoCao and BACKURL are set for the report
            ' page reached by the redirect; BACKURL holds this page's full URL.
            Session.Item("data") = dstSignUp
            Session.Item("TenPara") = strPara
            Session.Item("GiaTriPara") = strValue
            Session.Item("TenBaoCao") = "rptThongKeHetHanMatKhau.rpt"
            Session.Item("BACKURL") = Request.Url.AbsoluteUri
            Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx")
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Same fetch and in-memory filter as fcnQuery, but without binding or messages; with an empty
    ''' day count it returns a DataSet that has no tables.
    ''' </summary>
    Function fcndatasetU() As DataSet
        Try

            Dim datesystem As DateTime = getdatesystem()

            Dim objPasswordExpire As New clsDAL
            Dim dstPasswordExpire As New DataSet
            If txtngay.Text <> "" Then
                Dim n As Long = CLng(txtngay.Text)

                Dim cn As Long = Convert.ToInt64(datesystem.AddDays(n).ToString("yyyyMMdd"))
                Dim obj As New clsDAL
                Dim strSql As String = ""
                If obj.DataBaseType = eDataBaseType.MSSQL Then


                    strSql = "SELECT TBLUSER.USER_NAME,TBLUSER.USER_ID,TBLUSER.DESCRIPTION, TBLUSER.IS_LOCKED,TBLUSER.LAST_TIME_CHANGE,TBLUSER.PERIOD_TIME_CHANGE FROM TBLUSER WHERE cast(SUBSTRING(TBLUSER.LAST_TIME_CHANGE,1,8) as bigint) + PERIOD_TIME_CHANGE < '" & cn & "'  "
                End If
                If obj.DataBaseType = eDataBaseType.ORACLE Then

                    strSql = "SELECT TBLUSER.USER_NAME,TBLUSER.USER_ID,TBLUSER.DESCRIPTION, TBLUSER.IS_LOCKED,TBLUSER.LAST_TIME_CHANGE,TBLUSER.PERIOD_TIME_CHANGE FROM TBLUSER WHERE TO_NUMBER(SUBSTR(TBLUSER.LAST_TIME_CHANGE,1,8) ) + PERIOD_TIME_CHANGE < '" & cn & "'  "
                End If
                dstPasswordExpire = objPasswordExpire.fcnExecQuery(strSql)
                For Each r As DataRow In dstPasswordExpire.Tables(0).Select()
                    If clsCommon.fcnDateExact(r("LAST_TIME_CHANGE").ToString()).AddDays(CDbl(r("PERIOD_TIME_CHANGE"))) >= datesystem.AddDays(n) Then r.Delete()
                Next
                dstPasswordExpire.AcceptChanges()

            End If
            Return dstPasswordExpire
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    Public Function getdatesystem() As DateTime
        Try
            ' A new DateTimeFormatInfo is culture-independent, so the yyyyMMdd parse does not
            ' change with the language set in InitializeCulture; a missing gstrCI_Date makes
            ' ToString throw.
            Return DateTime.ParseExact(Application.Item("gstrCI_Date").ToString, "yyyyMMdd", New DateTimeFormatInfo())
        Catch ex As Exception
            Throw ex
        End Try

    End Function
#End Region
    ''' <summary>
    ''' Runs before Load, so the culture chosen here governs Double.Parse in RowDataBound and the
    ''' date text in fcnPrint. An unknown language name throws in the CultureInfo constructor, and
    ''' the empty Catch then skips the base call as well.
    ''' </summary>
    Protected Overrides Sub InitializeCulture()
        Try
            If (Session.Item("gstrLanguage") IsNot Nothing) Then
                Dim str_Language As String = Session.Item("gstrLanguage").ToString()
                Dim ci As New CultureInfo(str_Language)
                Thread.CurrentThread.CurrentCulture = ci
                Thread.CurrentThread.CurrentUICulture = ci
            End If
            MyBase.InitializeCulture()
        Catch ex As Exception
        End Try
    End Sub

    Protected Sub dgvUser_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

#End Region
End Class
End Namespace
