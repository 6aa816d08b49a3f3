Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports CITAD.Common
Imports CITAD.Core
Imports CITAD.Core.Domain
Imports CITAD.Data
Imports CITAD.Web

Namespace CITAD.WEB.VB
''' <summary>
''' Lists cancellation requests (TBLCANCEL_TRX) joined to their original transaction messages for
''' the application's institution and business date, and lets the user approve the checked rows or
''' open them on DetailAppCancel.aspx. Page_Load sets up the status filter and runs the first query
''' on the first request only. Menu clicks then approve, hand off to the detail page or re-query,
''' and each approval pass ends by rebinding through subGetListTrx. When the USE_ESIGN environment
''' control is "1", fcnInitESIGN_FUNCTION caches an approval code in Session and registers client
''' signing script. fcnInitESIGN_MESSAGE then fills per-row hidden fields after each bind, and
''' subAppListCANCEL_TRX extends each posted signature before approving. Message keys reach the
''' detail page through a CITADSession keyed by C_arrID.
''' </summary>
Public Class AppCancel
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Starts False on every request because a new page instance is built each time; Page_Load sets
    ''' it from the environment control before any other member reads it.
    ''' </summary>
    Private USE_ESIGN As Boolean = False

    ''' <summary>
    ''' Positions in Menu1.Items that subGetListTrx and fcnInitESIGN_MESSAGE enable or disable, and
    ''' whose NavigateUrl fcnInitESIGN_FUNCTION redirects.
    ''' </summary>
    Private Const MENUITEM_APPROVE As Integer = 1
    Private Const MENUITEM_DETAIL As Integer = 2

    ''' <summary>
    ''' Grid column indexes handed to fcnRegisterFunctionSIGN_LIST so the registered client script
    ''' knows which columns carry the message and signature content.
    ''' </summary>
    Private Const COL_ESIGN_MESSAGE As Integer = 8
    Private Const COL_ESIGN_CONTENT As Integer = 9

    'Create Array name
    Private Const C_arrID As String = "arrID_KIEMSOATLENHHUYGIAODICH"

    ''' <summary>
    ''' Rebuilt in every Page_Load, so it is never Nothing when the menu or selection handlers run.
    ''' </summary>
    Private objBRIVANEXSession As CITADSession

    ''' <summary>
    ''' Values are TBLCANCEL_TRX.PROCESS codes, except -1 and -2, which subGetListTrx treats
    ''' specially. Index 0 ("3") is the default and the only value that enables Approve.
    ''' </summary>
    Private Sub subInitCboStatus()

        cboTrx_Status.Items.Clear()

        cboTrx_Status.Items.Add(New ListItem(clsCommon.fcnGetMessage("STMSG2"), "3"))
        cboTrx_Status.Items.Add(New ListItem(clsCommon.fcnGetMessage("STMSG4"), "5"))
        cboTrx_Status.Items.Add(New ListItem(clsCommon.fcnGetMessage("STMSG5"), "6"))
        cboTrx_Status.Items.Add(New ListItem(clsCommon.fcnGetMessage("STMSG7"), "9"))
        cboTrx_Status.Items.Add(New ListItem(clsCommon.fcnGetMessage("STMSG8"), "-1"))
        cboTrx_Status.Items.Add(New ListItem(clsCommon.fcnGetMessage("STMSG15"), "-2"))

        cboTrx_Status.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Rebuilds the whole result set on every call, including page changes, then binds only the
    ''' requested page and updates the menu state, the row count and the e-sign fields.
    ''' </summary>
    Private Sub subGetListTrx(Optional ByVal i_intPageIndex As Integer = 0)

        Dim sGridSize As String
        Dim objDAL As New clsDAL
        ' The response-code filter needs the substring function of the database in use: SUBSTR by
        ' default and SUBSTRING for MSSQL.
        Dim strSubStr As String = "SUBSTR"
        If objDAL.DataBaseType = eDataBaseType.MSSQL Then
            strSubStr = "SUBSTRING"
        End If
        Dim strListTrxType As String
        Dim strSQLQuery As String
        Dim dst As DataSet
        Dim i As Integer
        Dim strPrefix_TrxType As String
        strSQLQuery = "SELECT  TBLCANCEL_TRX.MSG_KEY AS MSG_KEY_TBLCANCEL_TRX, " & _
                " TBLCANCEL_TRX.TRX_STATUS,TBLCANCEL_TRX.MAC, " & _
                " TBLTRANSACTIONMSG_ORG.MSG_KEY AS MSG_KEY_TBLTRANSACTIONMSG_ORG, " & _
                " TBLTRANSACTIONMSG_ORG.RELATION_NO, TBLCANCEL_TRX.SERIAL_NO, " & _
                " TBLSERVICE_LIST.NAME_E, TBLSERVICE_LIST.NAME_V, TBLTRANSACTIONMSG_ORG.R_CI_ID, " & _
                " TBLCI_LIST.CI_CODE AS R_CI_CODE, TBLTRANSACTIONMSG_ORG.AMOUNT, " & _
                " '' AS STT_FAKE, '' AS TRX_TYPE_FAKE, '' AS NO_CO_FAKE, '' AS STATUS_FAKE " & _
                " FROM  TBLTRANSACTIONMSG_ORG INNER JOIN " & _
                " TBLSERVICE_LIST ON TBLTRANSACTIONMSG_ORG.TRX_TYPE = TBLSERVICE_LIST.TRX_TYPE INNER JOIN " & _
                " TBLCANCEL_TRX ON TBLTRANSACTIONMSG_ORG.SERIAL_NO = TBLCANCEL_TRX.SERIAL_NO_ORG " & _
                " AND TBLTRANSACTIONMSG_ORG.TRX_DATE = TBLCANCEL_TRX.TRX_DATE " & _
                " INNER JOIN  TBLCI_LIST ON TBLTRANSACTIONMSG_ORG.R_CI_ID = TBLCI_LIST.CI_ID INNER JOIN " & _
                " TBLSERVICE_LIST TBLSERVICE_LIST_1 ON TBLCANCEL_TRX.TRX_TYPE = TBLSERVICE_LIST_1.TRX_TYPE " & _
                " WHERE TBLTRANSACTIONMSG_ORG.TRX_DATE = '" & Application("gstrCI_Date").ToString() & "' AND " & _
                "TBLTRANSACTIONMSG_ORG.O_CI_ID = '" & Application("gstrCI_ID").ToString & "' "
        ' Turns the comma-separated service list into a quoted IN list; for example, "A,B" becomes
        ' "A','B", giving IN ('A','B').
        strListTrxType = clsCommon.fcnGetServiceAccess(Session("gstrLoginID").ToString()).Replace(",", "','")
        strSQLQuery &= " AND TBLCANCEL_TRX.TRX_TYPE IN ('" & strListTrxType & "') "
        If rdbLV.Checked Then
            strSQLQuery &= " AND TBLSERVICE_LIST.CAT_ID = '1' "
        ElseIf rdbHV.Checked Then
            strSQLQuery &= " AND TBLSERVICE_LIST.CAT_ID = '2' "
        End If
        ' -1 keeps rows whose RESPONSE_CODE has '000' in characters 2 to 4. -2 adds no status
        ' filter. Any other value is compared to PROCESS as a number.
        If CDbl(Me.cboTrx_Status.SelectedValue) = -1 Then
            strSQLQuery &= " AND " & strSubStr & "(TBLCANCEL_TRX.RESPONSE_CODE,2,3) = '000' "
        ElseIf CDbl(Me.cboTrx_Status.SelectedValue) = -2 Then
            'Do not running
        Else
            strSQLQuery &= " AND TBLCANCEL_TRX.PROCESS = " & Me.cboTrx_Status.SelectedValue
        End If
        If txtRCICode.Text.Trim <> "" Then
            strSQLQuery &= " AND TBLCI_LIST.CI_CODE LIKE '" & Me.txtRCICode.Text.Trim.Replace("'", "''") & "%'"
        End If
        If txtSerial_No.Text.Trim <> "" Then
            strSQLQuery &= " AND TBLCANCEL_TRX.SERIAL_NO LIKE '" & Me.txtSerial_No.Text.Trim.Replace("'", "''") & "%'"
        End If
        ' Always appended; an empty textbox gives LIKE '%', which matches every non-null
        ' RELATION_NO.
        strSQLQuery &= " AND TBLTRANSACTIONMSG_ORG.RELATION_NO LIKE '" & Me.txtRelation_No.Text.Trim.Replace("'", "''") & "%'"
        dst = New DataSet
        dst = KiemSoatLenhHuyGiaoDich.fGetBySQLQuery(strSQLQuery)
        ' STT_FAKE is a 1-based ordinal over the whole result, not per page. The first two
        ' characters of the original message key choose the labels: for example, a key starting
        ' "PA" gets Trxmsg47 and Trxmsg56, and one starting "HF" gets Trxmsg48 and Trxmsg57. Rows
        ' with an empty key keep blank placeholders.
        For i = 0 To dst.Tables(0).Rows.Count - 1
            dst.Tables(0).Rows(i).Item("STT_FAKE") = (i + 1)
            If Not dst.Tables(0).Rows(i).Item("MSG_KEY_TBLTRANSACTIONMSG_ORG").ToString.Length <= 0 Then
                strPrefix_TrxType = dst.Tables(0).Rows(i).Item("MSG_KEY_TBLTRANSACTIONMSG_ORG").ToString.Substring(0, 2)
                Select Case strPrefix_TrxType
                    Case "PA", "LF"
                        dst.Tables(0).Rows(i).Item("TRX_TYPE_FAKE") = clsCommon.fcnGetMessage("Trxmsg47")
                    Case "HP", "HF", "PN", "HN"
                        dst.Tables(0).Rows(i).Item("TRX_TYPE_FAKE") = clsCommon.fcnGetMessage("Trxmsg48")
                End Select
                Select Case strPrefix_TrxType
                    Case "PA", "PN", "HP"
                        dst.Tables(0).Rows(i).Item("NO_CO_FAKE") = clsCommon.fcnGetMessage("Trxmsg56")
                    Case "HF", "HN", "LF"
                        dst.Tables(0).Rows(i).Item("NO_CO_FAKE") = clsCommon.fcnGetMessage("Trxmsg57")
                End Select
                dst.Tables(0).Rows(i).Item("STATUS_FAKE") = _
                clsCommon.fcnGetStatus_S_Trx(dst.Tables(0).Rows(i).Item("MSG_KEY_TBLCANCEL_TRX").ToString, "TBLCANCEL_TRX")
            End If
        Next
        'Grid setting
        sGridSize = clsCommon.fcnGetENVControl("GRID_SIZE")
        ' An empty GRID_SIZE falls back to 10 rows per page; any other value must convert with
        ' CInt.
        If sGridSize = "" Then
            grvListTrx.PageSize = 10
        Else
            'Convert and assign to the grid
            grvListTrx.PageSize = CInt(sGridSize)
        End If
        grvListTrx.DataSource = dst.Tables(0)
        grvListTrx.PageIndex = i_intPageIndex
        grvListTrx.DataBind()
        ' Both flags look at the rows on the current page only. Approve also requires the selected
        ' status to be "3".
        Menu1.Items(MENUITEM_DETAIL).Enabled = (grvListTrx.Rows.Count > 0)
        Menu1.Items(MENUITEM_APPROVE).Enabled = ((grvListTrx.Rows.Count > 0) And (cboTrx_Status.SelectedValue = "3"))
        ' Shows the total matching rows, not just the rows on this page.
        lblCount.Text = dst.Tables(0).Rows.Count.ToString
        ScriptManager1.SetFocus(txtRelation_No)
        ' Row signing content is prepared only when approval is possible, which keeps the hidden
        ' fields consistent with the enabled menu.
        If Me.USE_ESIGN And Me.Menu1.Items(MENUITEM_APPROVE).Enabled Then
            fcnInitESIGN_MESSAGE()
        End If

    End Sub

    ''' <summary>
    ''' The three lists are parallel, so index n in each describes the same row. Each key is
    ''' approved separately; failures do not stop the loop, and their log texts are gathered and
    ''' shown in one error box.
    ''' </summary>
    Private Sub subAppListCANCEL_TRX(ByVal i_arrMSG_KEY As ArrayList, ByVal i_arrMAC As ArrayList, ByVal i_arrESIGN As ArrayList)

        Dim objApp As New clsApproveTransaction()
        Dim intIndex As Integer
        Dim arrLog As New ArrayList()
        Dim strLog As String = ""
        Dim strESIGN As String
        Dim sSign As String = ""
        Dim objUSER_CERT As TBLCERT_INFO

        ' The signer's certificate ID is fetched once and appended to every signature in this
        ' batch.
        If USE_ESIGN Then
            'Get USER_CERT_ID
            objUSER_CERT = clsCommon.fcnGetUSER_CERT(Session("gstrLoginID").ToString(), Application("gstrCI_ID").ToString())
            sSign = objUSER_CERT.ID
        End If

        For intIndex = 0 To i_arrMSG_KEY.Count - 1
            strESIGN = i_arrESIGN.Item(intIndex).ToString()
            ' The value sent is the client signature content, then the business date, the current
            ' HHmmss and the certificate ID. With e-signing off, sSign stays "" and only the date
            ' and time are added.
            strESIGN &= Application("gstrCI_Date").ToString() & Date.Now.ToString("HHmmss") & sSign
            If Not objApp.fcnApproveCANCEL_TRX(CStr(i_arrMSG_KEY.Item(intIndex)), CStr(i_arrMAC.Item(intIndex)), _
                                                Session("gstrLoginID").ToString(), strESIGN, _
                                                CLng(Application("gstrCI_ID").ToString()), strLog) Then
                arrLog.Add(strLog)
            End If
        Next
        If arrLog.Count > 0 Then
            MessageBox1.Show(arrLog, MessageBoxType.Error)
        End If

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Only the exact value "1" turns signing on; any other value leaves it off.
        If clsCommon.fcnGetENVControl("USE_ESIGN") = "1" Then
            Me.USE_ESIGN = True
        End If

        MessageBox1.ScriptManager1 = ScriptManager1

        'Create a session
        objBRIVANEXSession = New CITADSession(C_arrID)
        txtMessage.Visible = False
        ' First request only; on postbacks the dropdown and grid keep their state from view state.
        ' E-sign setup runs before the first query because fcnInitESIGN_MESSAGE reads
        ' Session("ESIGN_IS_APPROVE"), which that setup fills in.
        If Not Page.IsPostBack Then
            If Me.USE_ESIGN Then
                fcnInitESIGN_FUNCTION()
            End If
            subInitCboStatus()
            subGetListTrx()
        End If
        txtRelation_No.Focus()

    End Sub

    ''' <summary>
    ''' Adds client-side hover highlighting through row_ChangeBackColor, on data rows only so the
    ''' header and pager are left alone.
    ''' </summary>
    Private Sub grvListTrx_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grvListTrx.RowDataBound

        Try
            If e.Row.RowType = DataControlRowType.DataRow Then
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);")
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);")
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's Value; values that match no branch do nothing.
    ''' </summary>
    Protected Sub Menu1_MenuItemClick(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.MenuEventArgs) Handles Menu1.MenuItemClick

        Dim strMenu As String
        Dim intIndex As Integer
        Dim arrMSG_KEY As ArrayList
        Dim arrMAC As ArrayList
        Dim arrESIGN As ArrayList
        Dim objGridRow As GridViewRow
        strMenu = e.Item.Value.ToString()
        ' Disposes the shared key list before leaving. Redirect is called with False so the
        ' response is not aborted mid-handler.
        If strMenu = "tsbHome" Then
            objBRIVANEXSession.Dispose()
            Response.Redirect("~/Default.aspx", False)
            Exit Sub
        End If
        If strMenu = "mnuApprove" Then
            arrMSG_KEY = New ArrayList()
            arrMAC = New ArrayList()
            arrESIGN = New ArrayList()
            ' Takes only checked rows whose TRX_STATUS passes fcnIsApproval. Key, MAC and hidden
            ' signature are added together, which keeps the three lists aligned.
            For Each objGridRow In grvListTrx.Rows
                If CType(objGridRow.FindControl("chkOne"), HtmlInputCheckBox).Checked() Then
                    If clsCommon.fcnIsApproval(Me.grvListTrx.DataKeys(objGridRow.RowIndex)("TRX_STATUS").ToString()) Then
                        arrMSG_KEY.Add(Me.grvListTrx.DataKeys(objGridRow.RowIndex)("MSG_KEY_TBLCANCEL_TRX").ToString())
                        arrMAC.Add(Me.grvListTrx.DataKeys(objGridRow.RowIndex)("MAC").ToString())
                        arrESIGN.Add(CType(objGridRow.FindControl("hidESIGN_CONTENT"), HiddenField).Value)
                    End If
                End If
            Next
            If arrMSG_KEY.Count > 0 Then
                subAppListCANCEL_TRX(arrMSG_KEY, arrMAC, arrESIGN)
            End If
            ' Requeries even when nothing was approved, so the grid shows current statuses.
            subGetListTrx()

        ElseIf strMenu = "btnDetail" Then
            ' Replaces any earlier selection with the checked rows' keys, and redirects only when
            ' at least one row is checked.
            objBRIVANEXSession.Clear()
            For Each objGridRow In grvListTrx.Rows
                If CType(objGridRow.FindControl("chkOne"), HtmlInputCheckBox).Checked() Then
                    objBRIVANEXSession.Add(Me.grvListTrx.DataKeys(objGridRow.RowIndex)("MSG_KEY_TBLCANCEL_TRX").ToString())
                End If
            Next
            If objBRIVANEXSession.Count > 0 Then
                Response.Redirect("DetailAppCancel.aspx", False)
            End If

        ElseIf strMenu = "btnQuerry" Then
            subGetListTrx()
        End If

    End Sub

    ''' <summary>
    ''' Runs a fresh query for the new page instead of reusing earlier data, so counts and ordinals
    ''' reflect the database at that moment.
    ''' </summary>
    Protected Sub grvListTrx_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs)

        subGetListTrx(e.NewPageIndex)

    End Sub

    ''' <summary>
    ''' Single-row selection replaces the shared list with one key and opens the detail page. Errors
    ''' are logged, not shown to the user.
    ''' </summary>
    Protected Sub grvListTrx_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            'Clear Session Object
            objBRIVANEXSession.Clear()
            objBRIVANEXSession.Add(grvListTrx.SelectedDataKey("MSG_KEY_TBLCANCEL_TRX").ToString())
            Response.Redirect("DetailAppCancel.aspx", False)
        Catch ex As Exception
            clsCommon.fcnWriteLogFile("KiemSoatYeuCauHuyGiaoDich.AppCabcel.grvListTrx_SelectedIndexChanged", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the session's language to both culture settings before controls load. Any exception
    ''' is swallowed, so the page still renders in the default culture.
    ''' </summary>
    Protected Overrides Sub InitializeCulture()

        Try
            If Not Session("gstrLanguage") Is Nothing Then
                Dim strLanguage As String = Session("gstrLanguage").ToString()
                Dim cultureInfo As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(strLanguage)
                System.Threading.Thread.CurrentThread.CurrentCulture = cultureInfo
                System.Threading.Thread.CurrentThread.CurrentUICulture = cultureInfo
            End If
            MyBase.InitializeCulture()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Session("ESIGN_IS_APPROVE") must already be set. If it is not "1", Approve is disabled and
    ''' the hidden fields are left empty.
    ''' </summary>
    Private Sub fcnInitESIGN_MESSAGE()

        Dim objGridRow As GridViewRow

        If Session("ESIGN_IS_APPROVE").ToString <> "1" Then Menu1.Items(MENUITEM_APPROVE).Enabled = False : Exit Sub

        'Init ESIGN Message
        For Each objGridRow In grvListTrx.Rows
            If objGridRow.RowType = DataControlRowType.DataRow Then
                ' Each data row gets signing content built from its cancellation key and the
                ' institution ID, for the client signing script to use.
                CType(objGridRow.FindControl("hidESIGN_MESSAGE"), HiddenField).Value = clsCommon.fcnMakeESIGN_CONTENT(Me.grvListTrx.DataKeys(objGridRow.RowIndex)("MSG_KEY_TBLCANCEL_TRX").ToString, CLng(Application("gstrCI_ID").ToString))
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sets up client-side signing. The approval code is cached per session; codes -1 to -5 show
    ''' their own error, and only code 1 goes on to register the key object script, point Approve at
    ''' the client fcnSign function and register the per-row signing functions.
    ''' </summary>
    Private Sub fcnInitESIGN_FUNCTION()

        Dim strLoginID As String
        Dim strCI_ID As String
        Dim strCI_Date As String
        Dim intIsApprove As Integer
        Dim bolIsSignAll As Boolean
        Dim strRegFuncSIGN As String

        strLoginID = DirectCast(Session("gstrLoginID"), String)
        strCI_ID = DirectCast(Application("gstrCI_ID"), String)
        strCI_Date = DirectCast(Application("gstrCI_Date"), String)

        'Check if it has the IKEY detail information and not expired
        If Session("ESIGN_IS_APPROVE") Is Nothing Then
            intIsApprove = clsCommon.fcnIsApprove_ESIGN(strLoginID, strCI_ID)
            Session("ESIGN_IS_APPROVE") = intIsApprove
        End If

        'Display message
        Select Case (CInt(Session("ESIGN_IS_APPROVE")))

            Case -1
                MessageBox1.Show("MSG275: " & clsCommon.fcnGetMessage("MSG275"), MessageBoxType.ERROR)

            Case -2
                MessageBox1.Show("MSG276: " & clsCommon.fcnGetMessage("MSG276"), MessageBoxType.ERROR)

            Case -3
                MessageBox1.Show("MSG271: " & clsCommon.fcnGetMessage("MSG271"), MessageBoxType.ERROR)

            Case -4
                MessageBox1.Show("MSG272: " & clsCommon.fcnGetMessage("MSG272"), MessageBoxType.ERROR)

            Case -5
                MessageBox1.Show("MSG273: " & clsCommon.fcnGetMessage("MSG273"), MessageBoxType.ERROR)
        End Select

        ' Any code other than 1, including unlisted ones, stops setup here and leaves Approve
        ' posting back normally.
        If Not Session("ESIGN_IS_APPROVE").ToString = "1" Then Exit Sub

        'Enabled CREAT OBJECT IKEY SECOM
        ClientScript.RegisterStartupScript(GetType(Page), "CreatObjIKEY", clsCommon.fcnGetIKEY_OBJECT(Request))
        Menu1.Items(MENUITEM_APPROVE).NavigateUrl = "javascript:fcnSign()"

        'Get Services that user can sign
        bolIsSignAll = clsCommon.fcnGetSERV_CODE_Access(Session("gstrLoginID").ToString(), 32, "PV")

        strRegFuncSIGN = clsCommon.fcnRegisterFunctionSIGN_LIST(strLoginID, strCI_ID, strCI_Date, COL_ESIGN_MESSAGE, COL_ESIGN_CONTENT, bolIsSignAll)
        ClientScript.RegisterStartupScript(GetType(Page), "JS_function", strRegFuncSIGN)

    End Sub

End Class
End Namespace
