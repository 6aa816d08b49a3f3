' Lists cancellation records for the current CI date and originating CI. Each cancel row is joined
' to its original transaction, service and receiving CI, and filtered by the user's service access
' and the page's search controls. subGetListTrx builds the SQL, runs it through clsDAL, fills
' placeholder columns row by row and binds the result to the grid; page load, paging, the
' serial-number box and the query menu item all call it. Choosing a row, or checking rows and
' using the detail item, stores pairs of original and cancel message keys in
' Session("TaoLenhHuyGiaoDich_MsgKey") before redirecting to DetailCancel.aspx.
Imports System
Imports System.Collections
Imports System.Diagnostics
Imports System.Globalization
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CITAD.Common
Imports CITAD.Common.clsCommon
Imports CITAD.Data

Namespace CITAD.WEB.VB
Partial Class Cancel 
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shared by both query methods; its DataBaseType decides whether SUBSTRING or SUBSTR is sent.
    ''' </summary>
    Dim objDAL As New clsDAL()
    Dim objCITADSession As CITADSession
    ''' <summary>
    ''' Used only by grid row selection; the detail and new menu items redirect with their own
    ''' literal page name.
    ''' </summary>
    Dim _strDetailForm = "DetailCancel.aspx"

    ''' <summary>
    ''' Rebuilds and re-runs the whole query on every call, so the grid always reflects the current
    ''' filters. The page index is applied after the new data source is set.
    ''' </summary>
    Public Function subGetListTrx(Optional ByVal i_intPageIndex As Int32 = 0) As Boolean


        Try
            Dim strServiceAccess As String
            Dim strCommand As String = ""
            Dim DS As DataSet
            Dim i As Integer

            ' The four empty '_FAKE' columns are placeholders that the loop below fills with
            ' display text. TBLSERVICE_LIST is joined a second time on the cancel row's type, so
            ' cancel rows whose type is not in the service list are dropped by the inner join. The
            ' date and originating CI come from Application state.
            strCommand = " SELECT " _
            + " TBLCANCEL_TRX.MSG_KEY AS MSG_KEY_TBLCANCEL_TRX, " _
            + " TBLTRANSACTIONMSG_ORG.MSG_KEY AS MSG_KEY_TBLTRANSACTIONMSG_ORG, " _
            + " TBLTRANSACTIONMSG_ORG.RELATION_NO, TBLCANCEL_TRX.SERIAL_NO, " _
            + " TBLSERVICE_LIST.NAME_E, TBLSERVICE_LIST.NAME_V, TBLTRANSACTIONMSG_ORG.R_CI_ID, " _
            + " TBLCI_LIST.CI_CODE AS R_CI_CODE," _
            + " TBLTRANSACTIONMSG_ORG.AMOUNT, " _
            + " '' AS STT_FAKE, '' AS TRX_TYPE_FAKE, '' AS NO_CO_FAKE, '' AS STATUS_FAKE " _
            + " FROM " _
            + " TBLTRANSACTIONMSG_ORG " _
            + " INNER JOIN TBLSERVICE_LIST ON TBLTRANSACTIONMSG_ORG.TRX_TYPE = TBLSERVICE_LIST.TRX_TYPE " _
            + " INNER JOIN TBLCANCEL_TRX ON TBLTRANSACTIONMSG_ORG.SERIAL_NO = TBLCANCEL_TRX.SERIAL_NO_ORG " _
            + "     AND TBLTRANSACTIONMSG_ORG.TRX_DATE = TBLCANCEL_TRX.TRX_DATE " _
            + " INNER JOIN TBLCI_LIST ON TBLTRANSACTIONMSG_ORG.R_CI_ID = TBLCI_LIST.CI_ID " _
            + " INNER JOIN TBLSERVICE_LIST TBLSERVICE_LIST_1 ON TBLCANCEL_TRX.TRX_TYPE = TBLSERVICE_LIST_1.TRX_TYPE " _
            + " WHERE " _
            + "     TBLTRANSACTIONMSG_ORG.TRX_DATE = '" + Application("gstrCI_Date").ToString + "' " _
            + "     AND TBLTRANSACTIONMSG_ORG.O_CI_ID = '" & Application("gstrCI_ID").ToString() & "' "
            ' The access list arrives comma separated. Replacing each comma with "','" turns A,B
            ' into A','B, which the next line wraps as IN ('A','B').
            strServiceAccess = clsCommon.fcnGetServiceAccess(Session("gstrLoginID").ToString).Replace(",", "','")
            strCommand = strCommand + " AND TBLCANCEL_TRX.TRX_TYPE IN ('" & strServiceAccess & "') "
            ' When neither radio button is checked, no category filter is added.
            If rdbLV.Checked Then
                strCommand += " AND TBLSERVICE_LIST.CAT_ID = '1' "
            ElseIf rdbHV.Checked Then
                strCommand += " AND TBLSERVICE_LIST.CAT_ID = '2' "
            End If
            ' -1 matches characters 2 to 4 of the cancel response code against '000', and -2 adds
            ' no filter. Any other value, meaning the 3, 5, 6 or 9 loaded in Page_Load, is
            ' compared with PROCESS after being converted to an integer.
            If cboTrx_Status.SelectedValue = -1 Then
                strCommand += " AND SUBSTRING(TBLCANCEL_TRX.RESPONSE_CODE,2,3) = '000' "
            ElseIf cboTrx_Status.SelectedValue = -2 Then
            Else
                strCommand += " AND TBLCANCEL_TRX.PROCESS = " & Convert.ToInt32(cboTrx_Status.SelectedValue, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
            End If
            ' Each text box adds a prefix LIKE match, with single quotes doubled inside the value.
            If txtRCICode.Text.Trim <> "" Then
                strCommand += " AND TBLCI_LIST.CI_CODE LIKE '" & txtRCICode.Text.Trim.Replace("'", "''") & "%'"
            End If
            If txtSerial_No.Text.Trim <> "" Then
                strCommand += " AND TBLCANCEL_TRX.SERIAL_NO LIKE '" & txtSerial_No.Text.Trim.Replace("'", "''") & "%'"
            End If
            If txtRelation_No.Text.Trim <> "" Then
                strCommand += " AND TBLTRANSACTIONMSG_ORG.RELATION_NO LIKE '" & txtRelation_No.Text.Trim.Replace("'", "''") & "%'"
            End If
            DS = New DataSet
            ' The query is written with SUBSTRING and renamed for Oracle; fcnIsCCondition does the
            ' reverse.
            If objDAL.DataBaseType = eDataBaseType.ORACLE Then
                strCommand = strCommand.Replace("SUBSTRING", "SUBSTR")
            End If
            DS = objDAL.fcnExecQuery(strCommand)
            ' STT_FAKE numbers every row from 1 across the whole result, not per page. With a page
            ' size of 10, the first row on page 2 shows 11.
            For i = 0 To DS.Tables(0).Rows.Count - 1
                DS.Tables(0).Rows(i)("AMOUNT") = clsCommon.fcnFomatAmount(DS.Tables(0).Rows(i)("AMOUNT").ToString())
                DS.Tables(0).Rows(i)("STT_FAKE") = i + 1
                'TRX_TYPE
                If DS.Tables(0).Rows(i)("MSG_KEY_TBLTRANSACTIONMSG_ORG").ToString().Length > 0 Then
                    Dim key As String
                    Dim trxType As String
                    ' Both selects use the key's first two characters. For example, "HP" gets
                    ' Trxmsg48 and Trxmsg56. A prefix outside the listed ones leaves that column
                    ' blank, and a key shorter than two characters makes Substring throw.
                    key = DS.Tables(0).Rows(i)("MSG_KEY_TBLTRANSACTIONMSG_ORG").ToString().Substring(0, 2)
                    trxType = key
                    Select Case trxType
                        Case "PA", "LF"
                            DS.Tables(0).Rows(i)("TRX_TYPE_FAKE") = clsCommon.fcnGetMessage("Trxmsg47")
                        Case "HP", "HF", "PN", "HN"
                            DS.Tables(0).Rows(i)("TRX_TYPE_FAKE") = clsCommon.fcnGetMessage("Trxmsg48")
                    End Select
                    'NO_CO
                    Select Case key
                        Case "PA", "PN", "HP"
                            DS.Tables(0).Rows(i)("NO_CO_FAKE") = clsCommon.fcnGetMessage("Trxmsg56")
                        Case "HF", "HN", "LF"
                            DS.Tables(0).Rows(i)("NO_CO_FAKE") = clsCommon.fcnGetMessage("Trxmsg57")
                    End Select
                    ' lay trang thai giao dich record cau dien
                    DS.Tables(0).Rows(i)("STATUS_FAKE") = clsCommon.fcnGetStatus_S_Trx(DS.Tables(0).Rows(i)("MSG_KEY_TBLCANCEL_TRX").ToString(), "TBLCANCEL_TRX")
                End If
            Next
            ' The grid is given the full table and pages it in memory.
            grvListTrx.DataSource = DS.Tables(0)
            grvListTrx.PageIndex = i_intPageIndex
            grvListTrx.DataBind()
            ' Rows.Count counts only the rows on the current page, while lblCount shows the total
            ' number of rows returned.
            Menu1.Items(2).Enabled = grvListTrx.Rows.Count > 0
            lblCount.Text = DS.Tables(0).Rows.Count.ToString()
            ScriptManager1.SetFocus(txtRelation_No)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Runs two checks on the original transaction found by message key. Character 8 of TRX_STATUS
    ''' must be '1', and characters 2 to 4 of RESPONSE_CODE must be outside the listed set. The
    ''' first check that finds no row shows its warning and returns False. The queries are written
    ''' with SUBSTR and renamed for MSSQL.
    ''' </summary>
    Private Function fcnIsCCondition(ByVal StrMsg_Key As String) As Boolean
        Try
            Dim strCommand As String
            Dim DS As DataSet
            strCommand = "Select TRX_STATUS FROM TBLTRANSACTIONMSG_ORG " _
                + " WHERE (SUBSTR(TRX_STATUS, 8, 1) = '1') AND MSG_KEY = '" & StrMsg_Key.Replace("'", "''") & "'"
            If objDAL.DataBaseType = eDataBaseType.MSSQL Then
                strCommand = strCommand.Replace("SUBSTR", "SUBSTRING")
            End If
            DS = objDAL.fcnExecQuery(strCommand)
            If DS.Tables(0).Rows.Count = 0 Then
                MessageBox1.Show("TrxMsg66" + fcnGetMessage("TrxMsg66"), MessageBoxType.Warning)
                Return False
            End If

            strCommand = "Select RESPONSE_CODE FROM TBLTRANSACTIONMSG_ORG " _
                + " WHERE (SUBSTR(RESPONSE_CODE, 2, 3) NOT IN ('000', '001', '340', '201', '203', '204', '205', '206', '207', '220', '222', '223', '230', '304', '402')) AND MSG_KEY = '" & StrMsg_Key.Replace("'", "''") & "'"
            If objDAL.DataBaseType = eDataBaseType.MSSQL Then
                strCommand = strCommand.Replace("SUBSTR", "SUBSTRING")
            End If
            DS = objDAL.fcnExecQuery(strCommand)
            If DS.Tables(0).Rows.Count = 0 Then
                MessageBox1.Show("TrxMsg65" + fcnGetMessage("TrxMsg65"), MessageBoxType.Warning)
                Return False
            End If


            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Reset on every request, postbacks included, so a status set by another page does not
        ' carry over.
        Session("iStatus") = "0"
        ' The message box needs the page's script manager before any Show call below.
        MessageBox1.ScriptManager1 = Me.ScriptManager1
        If Not Page.IsPostBack Then
            grvListTrx.PageSize = clsCommon.fcnGetGRID_SIZE()

            cboTrx_Status.Items.Clear()
            ' Values 3, 5, 6 and 9 are compared with PROCESS, while -1 and -2 are handled
            ' specially in subGetListTrx. Selecting index 0 makes the first load filter on PROCESS
            ' = 3.
            cboTrx_Status.Items.Add(New ListItem(clsCommon.fcnGetMessage("STMSG2"), 3))
            cboTrx_Status.Items.Add(New ListItem(clsCommon.fcnGetMessage("STMSG4"), 5))
            cboTrx_Status.Items.Add(New ListItem(clsCommon.fcnGetMessage("STMSG5"), 6))
            cboTrx_Status.Items.Add(New ListItem(clsCommon.fcnGetMessage("STMSG7"), 9))
            cboTrx_Status.Items.Add(New ListItem(clsCommon.fcnGetMessage("STMSG8"), -1))
            cboTrx_Status.Items.Add(New ListItem(clsCommon.fcnGetMessage("STMSG15"), -2))
            cboTrx_Status.SelectedIndex = 0

            Dim strLanguage As String = Session("gstrLanguage").ToString()
            ' Any other language leaves the grid's default empty text.
            Select Case strLanguage
                Case "en-US"
                    grvListTrx.EmptyDataText = "No record is exist."
                Case "vi-VN"
                    grvListTrx.EmptyDataText = "Không có bản ghi nào."
            End Select

            subGetListTrx()
        End If
    End Sub

    Protected Sub grvListTrx_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grvListTrx.PageIndexChanging
        Try
            ' The query runs again because the DataSet is not kept between requests.
            subGetListTrx(e.NewPageIndex)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Protected Sub grvListTrx_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grvListTrx.RowDataBound
        Try
            If e.Row.RowType = DataControlRowType.DataRow Then
                ' Hover highlighting relies on a client-side row_ChangeBackColor function on the
                ' page.
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);")
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);")
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub


    Protected Sub grvListTrx_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grvListTrx.SelectedIndexChanged
        Try
            Dim gstrMSG_KEY_List As ArrayList

            gstrMSG_KEY_List = New ArrayList()
            ' Builds a one-element list of a two-string array, original key first and cancel key
            ' second, in the same shape the detail menu item builds.
            gstrMSG_KEY_List.Add(New String() {grvListTrx.SelectedDataKey("MSG_KEY_TBLTRANSACTIONMSG_ORG").ToString(), grvListTrx.SelectedDataKey("MSG_KEY_TBLCANCEL_TRX").ToString()})
            Session("TaoLenhHuyGiaoDich_MsgKey") = gstrMSG_KEY_List
            ' Passing False lets the response finish instead of aborting the thread, so the catch
            ' below is not entered by the redirect itself.
            Response.Redirect(_strDetailForm, False)

        Catch ex As Exception
            clsCommon.fcnWriteLogFile("LenhChuyenTienDiChoXuLy.NoResponse.dgvList_SelectedIndexChanged", ex.Message)
            MessageBox1.Show("MSG001: " + fcnGetMessage("MSG001"), MessageBoxType.Warning)
        End Try

    End Sub


    Protected Sub txtSerial_No_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSerial_No.TextChanged
        ' Searching from this box always returns to page 0.
        subGetListTrx()
    End Sub

    Protected Sub Menu1_MenuItemClick(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.MenuEventArgs) Handles Menu1.MenuItemClick
        Dim ID As String = e.Item.Value.ToString()
        Select Case ID
            Case "tsbHome"
                Response.Redirect("~/Default.aspx")
            Case "btnQuerry" ' Truy van
                subGetListTrx()
            Case "btnDetail"
                Dim gstrMSG_KEY_List As New ArrayList()
                Dim GridViewRow As GridViewRow
                ' Only the rows on the current page are visited, so boxes checked on other pages
                ' are not collected.
                For Each GridViewRow In grvListTrx.Rows
                    If CType(GridViewRow.FindControl("chkOne"), System.Web.UI.HtmlControls.HtmlInputCheckBox).Checked = True Then
                        gstrMSG_KEY_List.Add(New String() {grvListTrx.DataKeys(GridViewRow.RowIndex).Item("MSG_KEY_TBLTRANSACTIONMSG_ORG").ToString(), grvListTrx.DataKeys(GridViewRow.RowIndex).Item("MSG_KEY_TBLCANCEL_TRX").ToString()})
                    End If
                Next
                If gstrMSG_KEY_List.Count > 0 Then
                    Session("TaoLenhHuyGiaoDich_MsgKey") = gstrMSG_KEY_List
                    ' This redirect ends the response immediately, unlike the one in row
                    ' selection.
                    Response.Redirect("DetailCancel.aspx")
                Else
                    MessageBox1.Show("Dbmsg21" + fcnGetMessage("Dbmsg21"), MessageBoxType.Warning)
                End If

            Case "tsbNew" ' Add moi
                ' A new cancel starts with no keys and iStatus "2"; Page_Load sets iStatus back to
                ' "0" when this page next loads.
                Session("TaoLenhHuyGiaoDich_MsgKey") = Nothing
                Session("iStatus") = "2"
                Response.Redirect("DetailCancel.aspx")

        End Select
    End Sub

    ''' <summary>
    ''' Applies the session language to the thread before controls load. Any exception is swallowed;
    ''' for example, an invalid culture name leaves the thread culture unchanged and also skips
    ''' MyBase.InitializeCulture.
    ''' </summary>
    Protected Overrides Sub InitializeCulture()
        Try
            If Not Session("gstrLanguage") Is Nothing Then
                Dim ci As CultureInfo
                Dim strLanguage As String = Session("gstrLanguage").ToString()
                ci = New CultureInfo(strLanguage)
                System.Threading.Thread.CurrentThread.CurrentCulture = ci
                System.Threading.Thread.CurrentThread.CurrentUICulture = ci
            End If
            MyBase.InitializeCulture()
        Catch ex As Exception
            ' Do nothing
        End Try
    End Sub

End Class
End Namespace
