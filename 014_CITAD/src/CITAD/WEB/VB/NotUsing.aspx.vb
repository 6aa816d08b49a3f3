' Lists users who have a TBLUSER record but no TBLUSER_LOG action inside a chosen date range,
' shows them in a paged grid, and can pass the same list to a report viewer. Page_Load applies
' menu rights on every request and fills the To date on the first request. The Query menu
' validates the dd/MM/yyyy range with fcnCheckDate and then binds the grid through fcnLoadUser.
' The Print menu validates the range, checks that the list is not empty, and then calls fcnPrint,
' which stores the data and report parameters in Session and redirects. fcnLoadUser and
' fcnLoadUserlog repeat the same query and filtering, so any change to the filter must be made in
' both.
Imports System.Web.UI.WebControls
Imports NumberToChar
Imports CITAD.Common.clsCommon
Imports CITAD.Data


Namespace CITAD.WEB.VB
Public Class NotUsing
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Running row number used by RowDataBound. The page object is created fresh for each request,
    ''' so the count starts at zero every time the grid is bound.
    ''' </summary>
    Dim v_index As Integer = 0
    Dim DateFrom, DateTo As DateTime

    ''' <summary>
    ''' Menu rights are applied on every request. The default To date is set only on the first load,
    ''' so a date the user types survives postbacks.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        MessageBox1.ScriptManager1 = ScriptManager1

        subSetControls()
        If Not Page.IsPostBack Then
            ' The application date is parsed and written back as dd/MM/yyyy, which is the layout
            ' every date routine here slices by character position.
            txtDateTo.Text = fcnShortDateExact(Application("gstrCI_Date").ToString).ToString("dd/MM/yyyy")
        End If
    End Sub


    ''' <summary>
    ''' Rebinds from the database for the new page. subSetControls has already run in Page_Load and
    ''' is not called again, so the Print item keeps the state fcnLoadUser gives it from the row
    ''' count.
    ''' </summary>
    Private Sub dgvUser_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles dgvUser.PageIndexChanging
        fcnLoadUser(e.NewPageIndex)
    End Sub
    Private Sub dgvUser_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles dgvUser.RowDataBound
        Try

            Dim GridID As String = dgvUser.ClientID

            ' Header and footer rows are skipped, so they neither get a number nor advance the
            ' counter.
            If e.Row.RowType = DataControlRowType.DataRow Then

                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);")
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);")

                ' Only the rows of the current page are bound, so every page numbers its rows from
                ' 1.
                e.Row.Cells(0).Text = v_index + 1

                v_index += 1
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Protected Sub Menu1_MenuItemClick(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.MenuEventArgs) Handles Menu1.MenuItemClick
        Try
            Dim _Action As String = e.Item.Value.ToString()
            Select Case _Action
                Case "mnuClose"
                    Me.Response.Redirect("~/Default.aspx", False)
                Case "mnuQuery"
                    If fcnCheckDate(txtDateFrom.Text, txtDateTo.Text) = True Then
                        fcnLoadUser(0)
                        ' This call must come after fcnLoadUser. fcnLoadUser enables Print
                        ' whenever rows are found, and running this afterwards switches Print back
                        ' off for users without the PRINT right.
                        subSetControls()
                    End If
                Case "mnuPrint"
                    ' With AndAlso, fcnLoadUserlog runs only when the date check passes. fcnPrint
                    ' then builds the dataset again.
                    If (fcnCheckDate(txtDateFrom.Text, txtDateTo.Text) = True AndAlso fcnCheckDataSet(fcnLoadUserlog()) = True) Then
                        fcnPrint()
                        subSetControls()
                    End If
            End Select
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when both dates are empty or when only one is filled. Inputs are expected as
    ''' dd/MM/yyyy. If a date fails to parse, the Vmsg20 message is shown. Other exceptions, such as
    ''' text shorter than 10 characters breaking Substring, are only logged, and the function
    ''' returns False by default.
    ''' </summary>
    Private Function fcnCheckDate(ByVal v_strDateFrom As String, ByVal v_strDateTo As String) As Boolean
        Try
            Dim DateTimeFrom As DateTime
            Dim DateTimeTo As DateTime
            Dim v_blnAccept As Boolean = False

            If v_strDateFrom.Trim() = "" And v_strDateTo.Trim() = "" Then
                Return True
            End If

            If v_strDateTo.Trim() <> "" Then
                ' Characters 6–9 (year), 3–4 (month) and 0–1 (day) are joined, turning dd/MM/yyyy
                ' into yyyyMMdd.
                v_strDateTo = v_strDateTo.Substring(6, 4) & v_strDateTo.Substring(3, 2) & v_strDateTo.Substring(0, 2)
            End If


            If v_strDateFrom.Trim() <> "" Then
                v_strDateFrom = v_strDateFrom.Substring(6, 4) & v_strDateFrom.Substring(3, 2) & v_strDateFrom.Substring(0, 2)
            End If

            Try
                'Kiểm tra giá trị ngày
                If v_strDateFrom.Trim() <> "" Then
                    ' The parsed values serve only as a validity test. An exception here means the
                    ' date is invalid.
                    DateTimeFrom = fcnShortDateExact(v_strDateFrom)
                End If

                If v_strDateTo.Trim() <> "" Then
                    DateTimeTo = fcnShortDateExact(v_strDateTo)
                End If

            Catch ex As Exception
                fcnWriteLogFile("NotUsing.fcnCheckDate", ex.Message)
                MessageBox1.Show("Vmsg20: " & fcnGetMessage("Vmsg20"), Global.CITAD.Common.MessageBoxType.Info)
                Return False
            End Try
            ' Kiem tra dieu kien
            If (v_strDateFrom.Trim() = "" And v_strDateTo.Trim() <> "") Then
                Return True
            End If
            If (v_strDateFrom.Trim() <> "" And v_strDateTo.Trim() = "") Then
                Return True
            End If
            ' As yyyyMMdd numbers, a later date is always larger because the year fills the
            ' leading digits, so a numeric compare catches a From date after the To date.
            If (Convert.ToInt64(v_strDateFrom) > Convert.ToInt64(v_strDateTo)) Then
                MessageBox1.Show("BCIMSG06: " & fcnGetMessage("BCIMSG06"), Global.CITAD.Common.MessageBoxType.Info)
                Return False
            End If

            Return True
        Catch ex As Exception
            fcnWriteLogFile("NotUsing.fcnCheckDate", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Expects HH, mm and ss at positions 0–1, 3–4 and 6–7. An empty string is accepted.
    ''' Non-numeric parts throw from Convert.ToInt64, and nothing here catches that.
    ''' </summary>
    Private Function fcnValidTime(ByVal v_sTime As String) As Boolean
        Dim v_blnFlag As Boolean = False

        If v_sTime <> "" Then
            Dim v_lngHour As Int64 = Convert.ToInt64(v_sTime.Substring(0, 2))
            Dim v_lngMinute As Int64 = Convert.ToInt64(v_sTime.Substring(3, 2))
            Dim v_lngSecond As Int64 = Convert.ToInt64(v_sTime.Substring(6, 2))

            If (v_lngHour < 24 And v_lngMinute < 60 And v_lngSecond < 60) Then
                v_blnFlag = True
            Else
                v_blnFlag = False
                'Cấu hình hiển thị thông báo
                MessageBox1.Show("VMSG20: " & fcnGetMessage("Vmsg20"), Global.CITAD.Common.MessageBoxType.Info)

            End If
        Else
            v_blnFlag = True
        End If
        Return v_blnFlag
    End Function

    Public Sub subSetControls()
        Try

            ' Xu ly phan quyen trên toolbar
            Dim v_strActionList As String = Session("gstrLoginID")
            ' Rights are looked up by the session login ID and this form number. The returned code
            ' string is searched by substring for VIEW, QUERY and PRINT.
            Dim v_iForm As Integer = 23
            Dim v_sActionCode As String = fcnGetActionRight(v_strActionList, v_iForm)
            If (v_sActionCode.IndexOf("VIEW") > -1 Or v_sActionCode.IndexOf("QUERY") > -1) Then
                Menu1.Items(1).Enabled = True
            Else
                Menu1.Items(1).Enabled = False
            End If

            ' PRINT also enables menu item 1, so a user with only the PRINT right can still query.
            If (v_sActionCode.IndexOf("PRINT") > -1) Then
                Menu1.Items(1).Enabled = True
                Menu1.Items(2).Enabled = True
            Else
                Menu1.Items(2).Enabled = False
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the whole list on every call, then binds it at the given page index. Any exception
    ''' is caught and ignored, so the grid keeps its previous state.
    ''' </summary>
    Sub fcnLoadUser(ByVal i_PageIndex As Integer)
        Try
            Dim vDAL As New clsDAL
            Dim v_sqlSELECT, strPageSize As String
            Dim ds, dsUserLog, dsTemp As New DataSet
            Dim dt As New DataTable
            Dim FromDate As String
            Dim ToDate As String
            FromDate = ""
            ToDate = ""
            dt.Columns.Add("USER_ID")
            dt.Columns.Add("USER_NAME")
            dt.Columns.Add("DESCRIPTION")
            dsTemp.Tables.Clear()

            dsTemp.Tables.Add(dt)

            ' From gets the suffix 000000 and To gets 235959, so both whole days are included. An
            ' empty From falls back to a fixed early timestamp.
            If (txtDateFrom.Text.Trim() = "") Then
                FromDate = "20000101000000"
            Else
                FromDate = fcngetdate(txtDateFrom.Text) & "000000"
            End If

            If (txtDateTo.Text.Trim() = "") Then
                ' An empty To uses the application date followed by the current time as HHmmss.
                ToDate = Application("gstrCI_Date").ToString & Format(Now, "HHmmss")
            Else
                ToDate = fcngetdate(txtDateTo.Text) & "235959"
            End If
            v_sqlSELECT = "SELECT USER_ID, USER_NAME, DESCRIPTION FROM TBLUSER "
            ' ACTION_TIME is compared as text. Fourteen-digit yyyyMMddHHmmss strings of equal
            ' length sort in time order. Apostrophes are doubled so the values stay inside the SQL
            ' string literals.
            Dim log As String = "SELECT distinct(USER_ID) FROM TBLUSER_LOG  WHERE ACTION_TIME >= '" & FromDate.Replace("'", "''") & "'  AND ACTION_TIME <= '" & ToDate.Replace("'", "''") & "' "


            ds = vDAL.fcnExecQuery(v_sqlSELECT)
            dsUserLog = vDAL.fcnExecQuery(log)

            ' Users are collected only when at least one log row falls in the range. If nobody
            ' logged anything, the list stays empty.
            If (dsUserLog.Tables(0).Rows.Count > 0) Then
                For Each dr1 As DataRow In ds.Tables(0).Rows
                    Dim drTemp As DataRow = dsTemp.Tables(0).NewRow()
                    Dim y As Integer = 0
                    ' A matching USER_ID exits the loop early, so that user is skipped. A user is
                    ' added only on reaching the last log row with no match. For example, with 3
                    ' log rows and no match, y goes 0, 1, 2, and at the third row y equals Count −
                    ' 1, so the user is added.
                    For Each dr3 As DataRow In dsUserLog.Tables(0).Rows
                        If dr1("USER_ID").ToString() = dr3("USER_ID").ToString() Then
                            Exit For
                        End If
                        If y = (dsUserLog.Tables(0).Rows.Count - 1) Then

                            drTemp("USER_ID") = dr1("USER_ID").ToString()
                            drTemp("USER_NAME") = dr1("USER_NAME").ToString()
                            drTemp("DESCRIPTION") = dr1("DESCRIPTION").ToString()
                            dsTemp.Tables(0).Rows.Add(drTemp)
                        Else
                            y = y + 1
                        End If
                    Next
                Next
            End If
            ' GRID_SIZE sets the page size, with 10 as the default. A non-numeric value makes
            ' Parse throw, and the empty Catch below then leaves the grid unbound.
            strPageSize = fcnGetENVControl("GRID_SIZE")
            If strPageSize = "" Then
                dgvUser.PageSize = 10
            Else
                dgvUser.PageSize = Integer.Parse(strPageSize)
            End If

            dgvUser.DataSource = dsTemp.Tables(0)
            dgvUser.PageIndex = i_PageIndex
            dgvUser.DataBind()

            ' Print is enabled here purely by whether the list has rows. Menu1_MenuItemClick
            ' reapplies rights afterwards.
            If (dsTemp.Tables(0).Rows.Count > 0) Then
                Menu1.Items(2).Enabled = True

            Else : Menu1.Items(2).Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same filtering as fcnLoadUser, but it returns the DataSet instead of binding it. On any
    ''' exception it logs the error and returns Nothing.
    ''' </summary>
    Function fcnLoadUserlog() As DataSet
        Try
            Dim vDAL As New clsDAL
            Dim v_sqlSELECT As String
            Dim ds, dsUserLog, dsTemp As New DataSet
            Dim dt As New DataTable
            Dim FromDate As String
            Dim ToDate As String
            FromDate = ""
            ToDate = ""

            dt.Columns.Add("USER_ID")
            dt.Columns.Add("USER_NAME")
            dt.Columns.Add("DESCRIPTION")
            dsTemp.Tables.Clear()
            dsTemp.Tables.Add(dt)

            If (txtDateFrom.Text.Trim() = "") Then
                FromDate = "20000101000000"
            Else
                FromDate = fcngetdate(txtDateFrom.Text) & "000000"
            End If

            If (txtDateTo.Text.Trim() = "") Then
                ToDate = Application("gstrCI_Date").ToString & Format(Now, "HHmmss")
            Else
                ToDate = fcngetdate(txtDateTo.Text) & "235959"
            End If

            v_sqlSELECT = "SELECT USER_ID, USER_NAME, DESCRIPTION FROM TBLUSER "
            Dim log As String = "SELECT distinct(USER_ID) FROM TBLUSER_LOG  WHERE ACTION_TIME >= '" & FromDate.Replace("'", "''") & "'  AND ACTION_TIME <= '" & ToDate.Replace("'", "''") & "' "


            ds = vDAL.fcnExecQuery(v_sqlSELECT)
            dsUserLog = vDAL.fcnExecQuery(log)

            If (dsUserLog.Tables(0).Rows.Count > 0) Then
                For Each dr1 As DataRow In ds.Tables(0).Rows
                    Dim drTemp As DataRow = dsTemp.Tables(0).NewRow()
                    Dim y As Integer = 0
                    For Each dr3 As DataRow In dsUserLog.Tables(0).Rows
                        If dr1("USER_ID").ToString() = dr3("USER_ID").ToString() Then
                            Exit For
                        End If
                        If y = (dsUserLog.Tables(0).Rows.Count - 1) Then

                            drTemp("USER_ID") = dr1("USER_ID").ToString()
                            drTemp("USER_NAME") = dr1("USER_NAME").ToString()
                            drTemp("DESCRIPTION") = dr1("DESCRIPTION").ToString()
                            dsTemp.Tables(0).Rows.Add(drTemp)
                        Else
                            y = y + 1
                        End If
                    Next
                Next
            End If
            Return dsTemp
        Catch ex As Exception
            fcnWriteLogFile("NotUsing.fcnLoadUserlog", ex.Message)
            Return Nothing
        End Try
    End Function
    Sub fcnPrint()
        Try
            ' Arrays of 10 elements (indexes 0–9). Each parameter name and its value share an
            ' index, so the report page can pair them.
            Dim v_arrPara(9) As String
            Dim v_arrValue(9) As String
            Dim vDAL As New clsDAL
            Dim dtsBaoCao As DataSet
            dtsBaoCao = fcnLoadUserlog()
            v_arrPara(0) = "pTieuDe"
            If fcnGetMessage("rptNotUsing") Is Nothing Then
                v_arrValue(0) = ""
            Else
                v_arrValue(0) = fcnGetMessage("rptNotUsing")
            End If

            v_arrPara(1) = "photen"
            v_arrValue(1) = fcnGetMessage("rptHoVaTen")

            v_arrPara(2) = "ptendangnhap"
            v_arrValue(2) = fcnGetMessage("rptTenDangNhap")

            v_arrPara(3) = "pquyensudung"
            v_arrValue(3) = "Quyền sử dụng"

            v_arrPara(4) = "ptungay"
            v_arrValue(4) = fcnGetMessage("rptTuNgay")

            v_arrPara(5) = "vtungay"
            v_arrValue(5) = txtDateFrom.Text

            v_arrPara(6) = "pdenngay"
            v_arrValue(6) = fcnGetMessage("rptDenNgay")

            v_arrPara(7) = "vdenngay"
            v_arrValue(7) = txtDateTo.Text

            v_arrPara(8) = "pSTT"
            v_arrValue(8) = fcnGetMessage("rptSTT")

            v_arrPara(9) = "pngayhethan"
            v_arrValue(9) = fcnGetMessage("rptNgayHetHan")

            ' These Session keys hand the data, parameters and report file to the viewer page.
            ' BACKURL records this page so the viewer can return to it.
            Session("BACKURL") = Request.Url.AbsoluteUri
            Session("data") = dtsBaoCao
            Session("TenPara") = v_arrPara
            Session("GiaTriPara") = v_arrValue
            Session("TenBaoCao") = "rptThongKeKhongSuDungChuongTrinh.rpt"

            ' Passing False lets the request finish normally instead of ending it with a thread
            ' abort.
            Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx", False)

        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Checks only the first table. When it is empty, shows the IGB00R29 message and returns False.
    ''' </summary>
    Public Function fcnCheckDataSet(ByVal v_ds As DataSet) As Boolean
        Try
            Dim v_blnResult As Boolean = False
            If (v_ds.Tables(0).Rows.Count < 1) Then
                MessageBox1.Show("IGB00R29: " & fcnGetMessage("IGB00R29"), Global.CITAD.Common.MessageBoxType.Info)
                v_blnResult = False
            Else
                v_blnResult = True
            End If
            Return v_blnResult
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Does no validation. Text shorter than 10 characters makes Substring throw, and the exception
    ''' is rethrown to the caller.
    ''' </summary>
    Public Function fcngetdate(ByVal txtdate As String) As String
        Try
            Dim day As String = txtdate.Substring(0, 2)
            Dim month As String = txtdate.Substring(3, 2)
            Dim year As String = txtdate.Substring(6, 4)
            Return year & month & day

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Each string is wrapped in an li element and inserted into the label exactly as given, then
    ''' the modal popup is shown.
    ''' </summary>
    Private Sub subShowMessage(ByVal listStr As List(Of String))
        Dim strMessage As String = "<ul>"

        For Each s As String In listStr
            strMessage &= "<li>" & s & "</li>"
        Next

        strMessage &= "</ul>"
        lblMessage.Text = strMessage
        ModalPopupExtender1.Show()
    End Sub

    Private Sub subShowMessage(ByVal strMessage As String)
        lblMessage.Text = strMessage
        ModalPopupExtender1.Show()
    End Sub

    ''' <summary>
    ''' Runs before control values are processed, so dates and numbers follow the session language.
    ''' An unknown culture name makes CultureInfo throw, and the empty Catch swallows it. The
    ''' default culture then stays, and the base call is skipped.
    ''' </summary>
    Protected Overrides Sub InitializeCulture()
        Try
            If (Not Session("gstrLanguage") Is Nothing) Then
                Dim Lang As String = Session("gstrLanguage").ToString()
                Dim culture As New System.Globalization.CultureInfo(Lang)
                System.Threading.Thread.CurrentThread.CurrentCulture = culture
                System.Threading.Thread.CurrentThread.CurrentUICulture = culture
            End If
            MyBase.InitializeCulture()
        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace
