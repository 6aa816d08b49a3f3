Imports CITAD.Common
Imports CITAD.Data
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace CITAD.WEB.VB
Partial Class NoResponse
    Inherits System.Web.UI.Page

    ' Read by frmNoResponseDetail: the MSG_KEYs to show, and which list they come from.
    Private Const C_TRX_LIST As String = "pstrTrxList"
    Private Const C_CHECKED As String = "rdbChecked"
    Private Const C_DETAIL_FORM As String = "frmNoResponseDetail.aspx"
    ''' <summary>
    ''' Position of the detail item in Menu1.Items. It must match that menu's order, because
    ''' subQuery enables it by this index.
    ''' </summary>
    Private Const MENUITEM_DETAIL As Integer = 2
    ''' <summary>
    ''' These session holders are rebuilt in each Page_Load, so every handler below can use them.
    ''' They are Nothing before Page_Load runs.
    ''' </summary>
    Private objTrxList As CITADSession
    Private objChecked As CITADSession

    ''' <summary>
    ''' Danh sach lenh chuyen tien di chua co tra loi (clsNoResponse.fcnCreateSql):
    ''' 0 = duoc gui lai, 1 = khong duoc gui lai, 2 = bi tra lai.
    ''' </summary>
    Private Function fcnGetType() As Byte
        ' Order decides ties: rdbNotResend is checked before rdbReturn, and if neither is checked
        ' the value is 0. fcnGetChecked follows the same order.
        If rdbNotResend.Checked Then Return 1
        If rdbReturn.Checked Then Return 2
        Return 0
    End Function

    Private Function fcnGetChecked() As String
        If rdbNotResend.Checked Then Return "rdbnotresend"
        If rdbReturn.Checked Then Return "rdbreturn"
        Return "rdbresend"
    End Function

    Private Sub subQuery(Optional ByVal i_intPageIndex As Integer = 0)
        Dim objDAL As New clsDAL
        Dim dst As DataSet
        Dim strPrefix As String
        Dim i As Integer

        ' The query depends on the selected radio button. The rows are changed in place before
        ' binding, so the columns written below must exist in its result, or DataRow.Item throws.
        dst = objDAL.fcnExecQuery(New clsNoResponse().fcnCreateSql(fcnGetType()))
        For i = 0 To dst.Tables(0).Rows.Count - 1
            With dst.Tables(0).Rows(i)
                ' Numbering runs over the whole result, not per page. The first row gets 1 even
                ' when a later page is shown.
                .Item("STT_FAKE") = i + 1
                .Item("AMOUNT") = clsCommon.fcnFomatAmount(.Item("AMOUNT").ToString())
                ' The first two characters pick both labels. For example, "HP" gets Trxmsg48 and
                ' Trxmsg56, and "LF" gets Trxmsg47 and Trxmsg57. Other prefixes leave both columns
                ' as returned. A MSG_KEY shorter than two characters makes Substring throw.
                strPrefix = .Item("MSG_KEY").ToString().Substring(0, 2)
                Select Case strPrefix
                    Case "PA", "LF"
                        .Item("TYPETRANS_FAKE") = clsCommon.fcnGetMessage("Trxmsg47")
                    Case "HP", "HF", "PN", "HN"
                        .Item("TYPETRANS_FAKE") = clsCommon.fcnGetMessage("Trxmsg48")
                End Select
                Select Case strPrefix
                    Case "PA", "PN", "HP"
                        .Item("DEBATE_FAKE") = clsCommon.fcnGetMessage("Trxmsg56")
                    Case "HF", "HN", "LF"
                        .Item("DEBATE_FAKE") = clsCommon.fcnGetMessage("Trxmsg57")
                End Select
                .Item("STATUS_FAKE") = clsCommon.fcnGetStatus_S_Trx(.Item("MSG_KEY").ToString(), "TBLTRANSACTIONMSG_ORG")
            End With
        Next
        grvListTrx.DataSource = dst.Tables(0)
        ' The page index is set before DataBind so the bound view shows the requested page.
        grvListTrx.PageIndex = i_intPageIndex
        grvListTrx.DataBind()
        ' lblCount shows the total row count. grvListTrx.Rows below counts only the rows on the
        ' current page.
        lblCount.Text = dst.Tables(0).Rows.Count.ToString()
        Menu1.Items(MENUITEM_DETAIL).Enabled = (grvListTrx.Rows.Count > 0)
    End Sub

    Private Sub subOpenDetail(ByVal i_arrMSG_KEY As ArrayList)
        ' Clearing first keeps keys from an earlier selection out of the list that the detail form
        ' receives.
        objTrxList.Clear()
        For Each strMSG_KEY As String In i_arrMSG_KEY
            objTrxList.Add(strMSG_KEY)
        Next
        objChecked.Clear()
        objChecked.Add(fcnGetChecked())
        ' Passing False lets the rest of the request finish instead of ending the response at this
        ' call.
        Response.Redirect(C_DETAIL_FORM, False)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MessageBox1.ScriptManager1 = ScriptManager1
        objTrxList = New CITADSession(C_TRX_LIST)
        objChecked = New CITADSession(C_CHECKED)
        ' On postbacks the grid is not queried here. It keeps its bound rows until a handler calls
        ' subQuery again.
        If Not Page.IsPostBack Then
            grvListTrx.PageSize = clsCommon.fcnGetGRID_SIZE()
            subQuery()
        End If
    End Sub

    Protected Sub Menu1_MenuItemClick(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.MenuEventArgs) Handles Menu1.MenuItemClick
        Select Case e.Item.Value
            Case "mnuClose"
                objTrxList.Dispose()
                objChecked.Dispose()
                Response.Redirect("~/Default.aspx", False)
            Case "mnuQuery"
                subQuery()
            Case "mnuDetail"
                Dim arrMSG_KEY As New ArrayList
                For Each row As GridViewRow In grvListTrx.Rows
                    If CType(row.FindControl("chkOne"), HtmlInputCheckBox).Checked Then
                        ' DataKeys is indexed by the row's position on the current page, so only
                        ' checked rows on the page now shown are collected.
                        arrMSG_KEY.Add(grvListTrx.DataKeys(row.RowIndex)("MSG_KEY").ToString())
                    End If
                Next
                If arrMSG_KEY.Count > 0 Then
                    subOpenDetail(arrMSG_KEY)
                Else
                    MessageBox1.Show("MORG114: " & clsCommon.fcnGetMessage("MORG114"), MessageBoxType.Warning)
                End If
        End Select
    End Sub

    Protected Sub grvListTrx_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grvListTrx.SelectedIndexChanged
        ' A row's select command opens the detail form for that one key, whatever checkboxes are
        ' set.
        subOpenDetail(New ArrayList(New String() {grvListTrx.SelectedDataKey("MSG_KEY").ToString()}))
    End Sub

    Protected Sub grvListTrx_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grvListTrx.PageIndexChanging
        ' Each page change runs the query again rather than paging the rows already bound.
        subQuery(e.NewPageIndex)
    End Sub

    Protected Sub rdbType_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbResend.CheckedChanged, rdbNotResend.CheckedChanged, rdbReturn.CheckedChanged
        subQuery()
    End Sub

    Protected Overrides Sub InitializeCulture()
        Try
            If Not Session("gstrLanguage") Is Nothing Then
                ' If the stored culture name is not valid, the constructor throws. The empty Catch
                ' then skips MyBase.InitializeCulture and leaves the thread cultures unchanged.
                Dim ci As New System.Globalization.CultureInfo(Session("gstrLanguage").ToString())
                System.Threading.Thread.CurrentThread.CurrentCulture = ci
                System.Threading.Thread.CurrentThread.CurrentUICulture = ci
            End If
            MyBase.InitializeCulture()
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
