' Lists TBLTRANSACTIONMSG_ORG rows whose receiver is the CI in Application("gstrCI_ID") for the
' date in gstrCI_Date, each joined to any matching TBLPRE_AUTH_DEBITX record, and lets the user
' open checked rows in a detail page or approve them in bulk. Page_Load fills the status list and
' runs subQuery, which builds the SQL from the filters and the user's permitted transaction types,
' adds display text to each row, binds the grid and lets subUpdateUI enable menu items. Menu
' clicks either store chosen MSG_KEY values in objCITADSession and redirect, or gather AUTH_KEY,
' MAC and signed content from checked rows for subAppListPRE_AUTH_DEBITX and then re-query. When
' USE_ESIGN is on, signing permission is cached in Session("ESIGN_IS_APPROVE") and client signing
' script is registered.
Imports CITAD.Controls
Imports CITAD.Data
Imports CITAD.Common
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls





Namespace CITAD.WEB.VB
Partial Class Trx_PAD_A
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Indexes into Menu1.Items, so they must follow the order of the items in the menu.
    ''' </summary>
    Const MENUITEM_APPROVE = 1
    Const MENUITEM_DETAIL = 2
    ''' <summary>
    ''' Handed unchanged to fcnRegisterFunctionSIGN_LIST together with the user, CI id and date.
    ''' </summary>
    Const COL_ESIGN_MESSAGE = 8
    Const COL_ESIGN_CONTENT = 9

    ''' <summary>
    ''' Reset to False on every request and set again in Page_Load from the USE_ESIGN environment
    ''' control.
    ''' </summary>
    Dim USE_ESIGN As Boolean = False

    Dim objDAL As New clsDAL
    Private mdlTBLTRANSACTIONMSG_ORG As New TBLTRANSACTIONMSG_ORGModule
    Private mdlTBLPRE_AUTH_DEBITX As New TBLPRE_AUTH_DEBITXModule

    ''' <summary>
    ''' Rebuilt on each request under the C_arrID name; it holds the keys stored before redirecting
    ''' to C_DETAIL_FORM.
    ''' </summary>
    Private objCITADSession As CITADSession

    'Dung cho store session
    Private Const C_arrID As String = "arrID_DuyetTraLoiLenhChuyenNoDenKhongXacNhan"
    Private Const C_DETAIL_FORM As String = "PAD_Approve.aspx"

    ''' <summary>
    ''' The item values are what subQuery switches on: 8 and 7 filter O.PROCESS directly, 10, 11, 12
    ''' and 9 filter X.PROCESS, and -1 adds no status clause. The default "10" is also the only
    ''' value that enables the approve item.
    ''' </summary>
    Private Sub fcnLoadCboTrxStatus()
        cboTrxStatus.Items.Clear()
        cboTrxStatus.Items.Add(New ListItem(clsCommon.fcnGetMessage("STMSG11"), "8"))
        cboTrxStatus.Items.Add(New ListItem(clsCommon.fcnGetMessage("STMSG12"), "7"))

        cboTrxStatus.Items.Add(New ListItem(clsCommon.fcnGetMessage("STMSG2"), "10"))
        cboTrxStatus.Items.Add(New ListItem(clsCommon.fcnGetMessage("STMSG4"), "11"))
        cboTrxStatus.Items.Add(New ListItem(clsCommon.fcnGetMessage("STMSG5"), "12"))
        cboTrxStatus.Items.Add(New ListItem(clsCommon.fcnGetMessage("STMSG14"), "9"))
        cboTrxStatus.Items.Add(New ListItem(clsCommon.fcnGetMessage("STMSG15"), "-1"))
        cboTrxStatus.SelectedValue = "10"
    End Sub

    Private Sub fcnInitClientEvent()

        ' Each keydown in the bank box calls the client function with the box's rendered id, so
        ' the script can find the box after ASP.NET renames it.
        txtBankB.Attributes.Add("onkeydown", "javascript:fcnShowCIList('" + txtBankB.ClientID + "');")

    End Sub

    ''' <summary>
    ''' Re-runs the full query on every call, paging included, so the grid pages over a freshly read
    ''' table each time.
    ''' </summary>
    Private Sub subQuery(ByVal i_intPageIndex As Integer)


        Try
            ' This local instance shadows the page-level objDAL field.
            Dim objDAL As New clsDAL

            ' Oracle and SQL Server name the substring function differently; the name chosen here
            ' is used in the transaction-type filter below.
            Dim strSUBSTR As String = IIf(objDAL.DataBaseType = eDataBaseType.Oracle, "SUBSTR", "SUBSTRING")

            Dim strLOAI_GIAO_DICH As String
            Dim objSERV_CODE As Object
            Dim strTRX_TYPE As String
            Dim i As Integer

            Dim strQuery As String = ""

            strQuery &= " SELECT O.MSG_KEY, O.RELATION_NO, O.SERIAL_NO, O.AMOUNT, O.PROCESS, "
            strQuery &= "     tblserv.NAME_E, tblserv.NAME_V, tblci.CI_CODE AS R_CI_CODE, X.MAC, "
            strQuery &= "     X.MSG_KEY AS AUTH_KEY,'' AS  TRX_TYPE_FAKE, '' AS MSG_TYPE_FAKE, '' AS ORDER_FAKE, '' NO_CO_FAKE "
            strQuery &= " FROM TBLTRANSACTIONMSG_ORG O "
            strQuery &= "     INNER JOIN TBLSERVICE_LIST tblserv ON O.TRX_TYPE = tblserv.TRX_TYPE "
            strQuery &= "     INNER JOIN TBLCI_LIST tblci ON O.O_CI_ID = tblci.CI_ID "
            ' A LEFT JOIN keeps rows with no pre-auth record, but the status cases that test
            ' X.PROCESS drop those rows because their X columns are null.
            strQuery &= "     LEFT JOIN TBLPRE_AUTH_DEBITX X ON O.TRX_DATE = X.TRX_DATE_ORG "
            strQuery &= "         AND O.SERIAL_NO = X.SERIAL_NO_ORG "
            strQuery &= "         AND O.O_CI_ID = X.O_CI_ID_ORG "
            strQuery &= " WHERE "
            ' Date and receiver id come from Application state, so every user of the application
            ' sees the same CI and business date.
            strQuery &= "   O.TRX_DATE = '" & Application.Item("gstrCI_Date").ToString & "' "
            strQuery &= "   AND O.R_CI_ID = " & Application.Item("gstrCI_ID").ToString & " "
            strQuery &= "   AND O.AUTHORIZED IN ('1','2','3') "


            Select Case cboTrxStatus.SelectedValue
                Case "8", "7"
                    strQuery &= " AND O.PROCESS = " & cboTrxStatus.SelectedValue & " "
                Case "10" 'Chap nhan
                    strQuery &= " AND X.PROCESS = 3 "
                Case "11" 'Tu choi
                    strQuery &= " AND X.PROCESS = 5 "
                Case "12"
                    strQuery &= " AND X.PROCESS = 6 "
                ' Any other value, such as -1, adds no status condition at all.
                Case "9"
                    'Cho xac nhan
                    strQuery &= " AND X.PROCESS = 9 "
            End Select

            'Kiem tra ma giao dich noi bo


            If txtSerial_No.Text.Trim <> "" Then
                ' Doubling single quotes keeps the input inside the string literal, so O'B becomes
                ' 'O''B'.
                strQuery &= " AND O.SERIAL_NO = '" & txtSerial_No.Text.Trim.Replace("'", "''") & "' "
            End If

            'Kiem tra ma CI Owner neu co
            If txtBankB.Text.Trim <> "" Then
                strQuery &= " AND tblci.CI_CODE = '" & txtBankB.Text.Trim.Replace("'", "''") & "' "
            End If

            'Lay cac loai giao dich ma User nay duoc phep truy cap
            objSERV_CODE = clsCommon.fcnGetSERV_CODE_Access(Session.Item("gstrLoginID").ToString, CitadMenuID.DuyetTraLoiLenhChuyenNoDen)
            ' The permitted types arrive comma separated.
            strTRX_TYPE = clsCommon.fcnGetAccessTRX_TYPE(objSERV_CODE, Session.Item("gstrLoginID").ToString)
            ' Turning each comma into ',' lets the quotes added below wrap every code: PA,HP
            ' becomes PA','HP and then IN ('PA','HP').
            strTRX_TYPE = strTRX_TYPE.Replace(",", "','")


            'Kiem tra SERIAL_NO co tuong ung voi cac TRX_TYPE ma User co quyen truy cap hay khong
            'SERIAL_NO phai bat dau bang ma giao dich 2 ky tu
            strQuery &= " AND (" & strSUBSTR & "(O.MSG_KEY ,1,2) IN ('" & strTRX_TYPE & "'))"

            Dim dst As New DataSet
            dst = objDAL.fcnExecQuery(strQuery)



            i = 1

            ' The empty *_FAKE columns selected by the query are filled here before binding.
            For Each dtRow As DataRow In dst.Tables(0).Rows
                'Them cot Relation_No Fake (Ten loai giao dich)
                strLOAI_GIAO_DICH = dtRow("MSG_KEY").ToString.Substring(0, 2)

                'Convert So so amount
                If IsNumeric(dtRow("AMOUNT").ToString) Then dtRow("AMOUNT") = clsCommon.fcnFomatAmount(dtRow("AMOUNT"))

                ' The first two characters of MSG_KEY pick the type text: PA gets Trxmsg47, HP and
                ' PN get Trxmsg48, and anything else stays empty.
                Select Case strLOAI_GIAO_DICH
                    Case "PA"
                        'LENH CHUYEN TIEN/TRA NO+NOI DUNG
                        dtRow("TRX_TYPE_FAKE") = clsCommon.fcnGetMessage("Trxmsg47")
                    Case "HP", "PN"
                        'LAY NO ROI TRA NO
                        dtRow("TRX_TYPE_FAKE") = clsCommon.fcnGetMessage("Trxmsg48")
                    Case Else
                        dtRow("TRX_TYPE_FAKE") = ""
                End Select

                'LAY NGUOI GUI DIEN
                Select Case strLOAI_GIAO_DICH
                    Case "PA", "HP", "PN"
                        dtRow("NO_CO_FAKE") = clsCommon.fcnGetMessage("Trxmsg56")
                    Case Else
                        dtRow("NO_CO_FAKE") = clsCommon.fcnGetMessage("Trxmsg57")
                End Select

                ' When a pre-auth record was joined, the status shown is taken from that record;
                ' otherwise it comes from the original message.
                If dtRow("AUTH_KEY").ToString <> "" Then
                    dtRow("MSG_TYPE_FAKE") = clsCommon.fcnGetStatus_S_Trx(dtRow("AUTH_KEY").ToString, "TBLPRE_AUTH_DEBITX")
                Else
                    dtRow("MSG_TYPE_FAKE") = clsCommon.fcnGetStatus_S_Trx(dtRow("MSG_KEY").ToString, "TBLTRANSACTIONMSG_ORG")
                End If

                'Ghi them 1 cot STT, de mo form chi tiet
                dtRow("ORDER_FAKE") = i
                ' ORDER_FAKE numbers rows 1, 2, 3 in query order across all pages, not per page.
                i = i + 1

            Next

            'Truyen datset vao gridview
            grvTrxList.DataSource = dst.Tables(0)
            ' The page index must be set before DataBind, or the grid would render the old page.
            grvTrxList.PageIndex = i_intPageIndex
            grvTrxList.DataBind()

            lblCount.Visible = True
            lblTongSo.Visible = True
            lblCount.Text = dst.Tables(0).Rows.Count.ToString()
            ' With no rows the count and its caption are hidden rather than showing zero.
            If "0".Equals(lblCount.Text) Then
                lblCount.Visible = False
                lblTongSo.Visible = False
            End If
            ' Runs only after a successful bind, because the menu state depends on the grid's new
            ' row count.
            subUpdateUI()

        Catch ex As Exception
            ' Any failure in building, running or binding the query only shows the generic MSG001
            ' message, and the grid keeps its previous contents.
            MessageBox1.Show("MSG001: " & clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error)
        End Try

    End Sub


    ''' <summary>
    ''' Update UI: buttons, menu...
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subUpdateUI()
        Try
            ' Approve needs at least one row and status 10. The non-short-circuit And still
            ' evaluates both sides.
            Menu1.Items(MENUITEM_APPROVE).Enabled = (grvTrxList.Rows.Count > 0 And cboTrxStatus.SelectedValue = "10")

            Menu1.Items(MENUITEM_DETAIL).Enabled = (grvTrxList.Rows.Count > 0)
            ' The signing messages are prepared only when approving is possible, and
            ' fcnInitESIGN_MESSAGE may disable approve again.
            If USE_ESIGN And Menu1.Items(MENUITEM_APPROVE).Enabled Then fcnInitESIGN_MESSAGE()
        Catch ex As Exception
            ' Passes the error to the caller's handler, which in subQuery shows MSG001.
            Throw ex
        End Try
    End Sub

    '    Cac Function moi truong VBM'

    Private Sub subAppListPRE_AUTH_DEBITX(ByVal i_arrMSG_KEY As ArrayList, ByVal i_arrMAC As ArrayList, ByVal i_arrESIGN As ArrayList)
        ' The three lists are parallel: entry i of each belongs to the same checked row, so they
        ' must be the same length.
        Try
            Dim intIndex As Integer
            Dim strTRN_MSG As String
            Dim obj As New Global.CITAD.Web.clsApproveTransaction 'xml
            Dim arrError As New ArrayList
            Dim strRet As String = ""
            Dim strUSER_CERT_ID As String = ""

            ' Without e-sign the certificate id stays empty, so the message built below is just
            ' content, date and time.
            If USE_ESIGN Then strUSER_CERT_ID = clsCommon.fcnGetUSER_CERT(Session("gstrLoginID").ToString, Application.Item("gstrCI_ID").ToString).ID
            For intIndex = 0 To i_arrMSG_KEY.Count - 1


                'ESIGN
                strTRN_MSG = i_arrESIGN(intIndex).ToString
                'ket thuc

                'Phien/ User/ VBMCode/ TRN_MSG
                strTRN_MSG = strTRN_MSG & Application.Item("gstrCI_Date").ToString & DateTime.Now.ToString("HHmmss") & strUSER_CERT_ID
                'ket thuc
                If obj.fcnApprovePRE_AUTH_DEBITX(i_arrMSG_KEY.Item(intIndex), i_arrMAC.Item(intIndex), Session("gstrLoginID").ToString, strTRN_MSG, strRet) = False Then
                    ' A failed approval records its returned text and the loop goes on with the
                    ' next key, so one bad row does not stop the rest.
                    arrError.Add(strRet)
                End If

            Next

            ' All failures are shown together in one message box after the loop.
            If arrError.Count > 0 Then MessageBox1.Show(arrError)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    '    Ket thuc cac ham cua VBM'
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            ' Read on every request because page fields do not survive between requests.
            If clsCommon.fcnGetENVControl("USE_ESIGN") = "1" Then USE_ESIGN = True
            objCITADSession = New CITADSession(C_arrID)
            If Not Page.IsPostBack Then


                ' The order matters: fcnInitESIGN_FUNCTION fills the session flag that subQuery
                ' reaches through subUpdateUI, and the status list must exist before subQuery
                ' reads its selection.
                grvTrxList.PageSize = clsCommon.fcnGetGRID_SIZE()

                If USE_ESIGN Then fcnInitESIGN_FUNCTION()
                fcnInitClientEvent()
                fcnLoadCboTrxStatus()
                subQuery(0)
            End If
        Catch ex As Exception
            MessageBox1.Show("MSG001: " & clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error)
        End Try

    End Sub

    Protected Sub Menu1_MenuItemClick(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.MenuEventArgs) Handles Menu1.MenuItemClick
        Try

            Dim strSelection As String

            strSelection = e.Item.Value.ToString
            Select Case strSelection
                Case "mnuClose"
                    ' The stored keys are released before leaving, so the next page does not see
                    ' them.
                    objCITADSession.Dispose()

                    ' Passing False lets the page finish running instead of aborting the thread.
                    Response.Redirect("~/Default.aspx", False)
                Case "mnuOpen"




                    'UPDATE CItadSession'

                    objCITADSession.Clear()


                    'Lay du lieu den form chi tiet

                    For Each row As GridViewRow In grvTrxList.Rows
                        If CType(row.FindControl("chkOne"), HtmlInputCheckBox).Checked Then
                            ' DataKeys hold the values from the last bind, so the keys match the
                            ' rows the user saw.
                            objCITADSession.Add(grvTrxList.DataKeys(row.RowIndex)("MSG_KEY").ToString)

                        End If
                    Next


                    'kiem tra xem da chon dong nao trong gridview tep hay chua

                    If objCITADSession.Count > 0 Then
                        Response.Redirect(C_DETAIL_FORM, False)
                    Else
                        ' With nothing checked the user is warned and stays on the page.
                        MessageBox1.Show("MORG114: " & clsCommon.fcnGetMessage("MORG114"), Global.CITAD.Common.MessageBoxType.Warning)
                    End If


                Case "mnuApprove"
                    'Duyet danh sach giao dich
                    'Lay danh sach Key

                    Dim arrMSG_KEY As New ArrayList
                    Dim arrMAC As New ArrayList
                    Dim arrESIGN As New ArrayList


                    For Each row As GridViewRow In grvTrxList.Rows
                        If CType(row.FindControl("chkOne"), HtmlInputCheckBox).Checked Then
                            ' Approval works on the pre-auth record, so the AUTH_KEY is sent
                            ' rather than MSG_KEY.
                            arrMSG_KEY.Add(grvTrxList.DataKeys(row.RowIndex)("AUTH_KEY").ToString)
                            arrMAC.Add(grvTrxList.DataKeys(row.RowIndex)("MAC").ToString)
                            ' This hidden field holds the content produced on the client for that
                            ' row, and it becomes the start of the message sent for approval.
                            arrESIGN.Add(CType(row.FindControl("hidESIGN_CONTENT"), HiddenField).Value)
                        End If
                    Next

                    'Gui xac nhan giao dich

                    If arrMSG_KEY.Count > 0 Then
                        subAppListPRE_AUTH_DEBITX(arrMSG_KEY, arrMAC, arrESIGN)
                    End If

                    ' Re-queries even when nothing was checked or some approvals failed, so the
                    ' grid shows the new statuses from page 0.
                    subQuery(0)
                Case "mnuQuery"
                    subQuery(0)
            End Select
        Catch ex As Exception
            MessageBox1.Show("MSG001: " & clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error)
        End Try
    End Sub


    Private Sub grvTrxList_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles grvTrxList.RowDataBound
        Try
            'Xu ly su kien khi Mouse Move qua
            If e.Row.RowType = DataControlRowType.DataRow Then
                ' Client-side highlighting only; the server state is not touched.
                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);")
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);")
            End If
        Catch ex As Exception
            MessageBox1.Show("MSG001: " & clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error)
        End Try
    End Sub


    Protected Sub cboTrxStatus_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' subQuery then runs subUpdateUI, which sets this item again from the row count, so
            ' this value stays only if the query fails.
            Menu1.Items(MENUITEM_DETAIL).Enabled = (cboTrxStatus.SelectedValue = "10")
            subQuery(0)
        Catch ex As Exception
            MessageBox1.Show("MSG001: " & clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error)
        End Try
    End Sub

    '    Cac xu ly tren gridview'


    Protected Sub grvTrxList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            objCITADSession.Clear()
            ' A single-row selection replaces whatever keys the session held before.
            objCITADSession.Add(grvTrxList.SelectedDataKey("MSG_KEY").ToString)
            Response.Redirect(C_DETAIL_FORM, False)
        Catch ex As Exception
            clsCommon.fcnWriteLogFile("DuyetTraLoiLenhChuyenNoDenKhongXacNhan.frmTrx_PAD_A.grvTrxList_SelectedIndexChanged", ex.Message)
            MessageBox1.Show("MSG001: " & clsCommon.fcnGetMessage("MSG001"), MessageBoxType.Error)
        End Try
    End Sub


    Protected Sub grvTrxList_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs)
        Try
            ' Errors here are only written to the log file; the user sees no message.
            subQuery(e.NewPageIndex)
        Catch ex As Exception
            clsCommon.fcnWriteLogFile("DuyettraloilenhchuyennodenKhongXacNhan\Trx_Pad", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Sets the culture before controls load, so text from resources and number formats follow the
    ''' session language.
    ''' </summary>
    Protected Overrides Sub InitializeCulture()
        Try
            Dim languageFromSession As String
            If Session.Item("gstrLanguage") IsNot Nothing Then
                languageFromSession = Session.Item("gstrLanguage").ToString
                ' An unknown culture name throws, and the empty handler then leaves the default
                ' culture in place.
                Dim ci As New System.Globalization.CultureInfo(languageFromSession)
                System.Threading.Thread.CurrentThread.CurrentCulture = ci
                System.Threading.Thread.CurrentThread.CurrentUICulture = ci
            End If
            MyBase.InitializeCulture()
        Catch ex As Exception

        End Try
    End Sub
#Region "ESIGN"
    Private Sub fcnInitESIGN_MESSAGE()
        ' Session holds the integer code, and only a code of 1 allows signing.
        If Session("ESIGN_IS_APPROVE").ToString <> "1" Then
            'ko co quyen ky
            Menu1.Items(MENUITEM_APPROVE).Enabled = False
            Exit Sub
        End If

        Dim row As GridViewRow
        For Each row In grvTrxList.Rows
            If row.RowType = DataControlRowType.DataRow Then
                ' Each data row gets the content to be signed, built from its AUTH_KEY.
                CType(row.FindControl("hidESIGN_MESSAGE"), HiddenField).Value = clsCommon.fcnMakeESIGN_CONTENT(grvTrxList.DataKeys(row.RowIndex)("AUTH_KEY").ToString)
            End If
        Next
    End Sub

    Private Sub fcnInitESIGN_FUNCTION()
        Dim result As Boolean
        Dim strUserID As String = DirectCast(Session.Item("gstrLoginID"), String)
        Dim strCI_ID As String = DirectCast(Application.Item("gstrCI_ID"), String)
        Dim strCI_DATE As String = DirectCast(Application.Item("gstrCI_Date"), String)

        ' The permission check runs once per session, and every later page load reuses the cached
        ' code.
        If Session("ESIGN_IS_APPROVE") Is Nothing Then
            Dim intResult As Integer = clsCommon.fcnIsApprove_ESIGN(strUserID, strCI_ID)

            Session("ESIGN_IS_APPROVE") = intResult
        End If

        ' Codes -1 to -5 each show their own warning. Other codes other than 1 give no message but
        ' still block signing below.
        Select Case CInt(Session("ESIGN_IS_APPROVE"))
            Case -1
                MessageBox1.Show("MSG275: " & clsCommon.fcnGetMessage("MSG275"), MessageBoxType.Warning)
            Case -2
                MessageBox1.Show("MSG276: " & clsCommon.fcnGetMessage("MSG276"), MessageBoxType.Warning)
            Case -3
                MessageBox1.Show("MSG271: " & clsCommon.fcnGetMessage("MSG271"), MessageBoxType.Warning)
            Case -4
                MessageBox1.Show("MSG272: " & clsCommon.fcnGetMessage("MSG272"), MessageBoxType.Warning)
            Case -5
                MessageBox1.Show("MSG273: " & clsCommon.fcnGetMessage("MSG273"), MessageBoxType.Warning)
        End Select

        If Session("ESIGN_IS_APPROVE").ToString <> "1" Then
            'ko co quyen ky
            Exit Sub
        End If
        'Tao obj
        ClientScript.RegisterStartupScript(GetType(Page), "CreatObjIKEY", clsCommon.fcnGetIKEY_OBJECT(Request))
        'Dang ky su kien onclick cua nut KY
        Menu1.Items(MENUITEM_APPROVE).NavigateUrl = "javascript:fcnSign()"

        'Dang ky function ky
        result = clsCommon.fcnGetSERV_CODE_Access(Session.Item("gstrLoginID").ToString, 45, "PV")
        ' The access result is passed as the last argument of the generated sign-list script.
        Dim JS_function As String = clsCommon.fcnRegisterFunctionSIGN_LIST(strUserID, strCI_ID, strCI_DATE, COL_ESIGN_MESSAGE, COL_ESIGN_CONTENT, result)
        ClientScript.RegisterStartupScript(GetType(Page), "JS_function", JS_function)
    End Sub
#End Region
End Class
End Namespace
