' Shows one transaction message at a time from a list of message keys held in a CITADSession named
' "pstrTrxList", and lets the user step through the list, create an inquiry, resend or block the
' shown message. Page_Load opens the list and loads its first key through subLoadTrx. subLoadTrx
' clears the form with subClearForm, then fills it either from a query built by fcnCreateSQL (keys
' containing "/") or from a TBLTRANSACTIONMSG_ORG record. The key actually shown is stored in
' hidMsg_Key, and every button handler reads it from there. subPrevious, subNext and
' btnReSend_Click reload a neighbouring key, while subUpdateUI and lblTotal reflect the list's
' current size. The block action passes its report data to another page through Session before
' redirecting.
Imports CITAD.Common
Imports CITAD.Data
Imports CITAD.Core.Domain
Namespace CITAD.WEB.VB
Public Class frmNoResponseDetail
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The list of message keys to browse. Page_Load rebuilds it on every request, including
    ''' postbacks, so the click handlers, which run after Load, always see the current list.
    ''' </summary>
    Dim objCITADSession As CITADSession
    ''' <summary>
    ''' Holds which option was chosen before this page opened. Only its first item is read, once on
    ''' the first load, to decide which action buttons start enabled.
    ''' </summary>
    Dim objCITADSession1 As CITADSession

    ''' <summary>
    ''' Lookup modules shared by subLoadTrx and the click handlers. They turn the ids stored in a
    ''' message into service, bank and message records.
    ''' </summary>
    Dim mdlTBLTRANSACTIONMSG_ORG As New TBLTRANSACTIONMSG_ORGModule
    Dim mdlCI_LIST As New TBLCI_LISTModule
    Dim mdlTBLSERVICE_LIST As New TBLSERVICE_LISTModule


    ''' <summary>
    ''' Every request recreates both session wrappers. Only a first (non-postback) request loads a
    ''' message and sets the buttons, so after that the form keeps its values through postbacks
    ''' until a handler reloads it.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            objCITADSession = New CITADSession("pstrTrxList")
            objCITADSession1 = New CITADSession("rdbChecked")

            If (Not Page.IsPostBack) Then
                'set trang thai dau tien
                If objCITADSession.Count > 0 Then
                    ' Loads the first key in the list. The second wrapper's first item is then
                    ' read without a count check, so it must be present whenever the list is
                    ' non-empty.
                    subLoadTrx(objCITADSession.Item(0).ToString())
                    ' "rdbnotresend" enables block and inquiry, and "rdbreturn" enables block
                    ' only. Any other value also enables resend. Buttons not switched on here keep
                    ' whatever state the markup gives them.
                    If (objCITADSession1.Item(0).ToString() = "rdbnotresend") Then
                        btlBlock.Enabled = True
                        btnInquiry.Enabled = True
                    ElseIf (objCITADSession1.Item(0).ToString() = "rdbreturn") Then
                        btlBlock.Enabled = True

                    Else
                        btlBlock.Enabled = True
                        btnInquiry.Enabled = True
                        btnReSend.Enabled = True
                    End If
                End If
                ' The master-form value is passed through Session just once. It is copied into the
                ' hidden field and then removed, so a later load of this page does not pick it up
                ' again.
                If Session("gstrMasterForm") IsNot Nothing Then
                    hidMasterForm.Value = CType(Session("gstrMasterForm"), String)
                    Session.Remove("gstrMasterForm")
                End If
            End If
        Catch ex As Exception
            ' Errors are written to the log under this method's label and rethrown, so the page's
            ' normal error handling still sees them.
            clsCommon.fcnWriteLogFile("Lenhchuyentiendichoxyly.frmNoResponseDetail.Page_Load", ex.Message)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Resets every field that subLoadTrx can fill. Several of those fields are set only
    ''' conditionally (receiver code, both operations, fee bank, the interbank fields), so without
    ''' this reset a value from the previously shown message would remain on screen.
    ''' </summary>
    Private Sub subClearForm()
        Try
            ' Clearing the key first means that if the next load exits early (no rows found), no
            ' stale key is left for the action buttons.
            hidMsg_Key.Value = ""

            txtServ_code.Text = ""
            lblTrxTypeName.Text = ""

            txtO_CI_Code.Text = ""
            lblO_CI_Name.Text = ""

            txtR_CI_Code.Text = ""
            lblReceivingBank.Text = ""

            txtAmount.Text = ""
            txtCurrency.Text = ""
            txtRelation_No.Text = ""

            txtTrx_Date.Text = ""
            txtUser_ID.Text = ""

            txtSerial_No.Text = ""
            txtSD_Time.Text = ""

            txtSD_Name.Text = ""
            txtSD_Code.Text = ""
            txtSD_Addr.Text = ""
            txtSD_Accnt.Text = ""
            txtSD_Identify.Text = ""

            txtO_Indirect_Code.Text = ""
            lblO_Indirect_Name.Text = ""

            txtRV_Name.Text = ""
            txtRV_Code.Text = ""
            txtRV_Addr.Text = ""
            txtRV_Accnt.Text = ""
            txtRV_Identify.Text = ""

            txtTax_Code.Text = ""
            txtR_Indirect_Code.Text = ""
            lblR_Indirect_Name.Text = ""
            txtReference.Text = ""

            ' These interbank fields are filled only when the second operation code is not found
            ' in TBLOPERATION2. Clearing them here keeps fdsInterbankMarket hidden for messages
            ' that do not use them.
            dtpTRX_Date.Text = ""
            txtTrxType.Text = ""
            lblTrxType.Text = ""
            txtLaiSuat.Text = ""
            txtKyHan.Text = ""
            txtCurrency2.Text = ""
            lblCurrency.Text = ""

            txtValuablePapers.Text = ""
            lblValuablePapers.Text = ""

            lblRV_Code_Name.Text = ""

            txtContent.Text = ""

            txtEIS_OP1.Text = ""
            lblEIS_OP1Name.Text = ""
            txtEIS_OP2.Text = ""
            lblEIS_OP2Name.Text = ""

            txtFee_Flag.Text = ""
            txtFee_CI_Code.Text = ""
            lblFee_CI_Name.Text = ""
            ' The position counter is cleared too, so an early exit in subLoadTrx leaves no stale
            ' position shown.
            lblTotal.Text = ""
        Catch ex As Exception
            clsCommon.fcnWriteLogFile("Lenhchuyentiendichoxyly.frmNoResponseDetail.subClearForm", ex.Message)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Builds the SELECT for a message identified by originating bank id, serial number and
    ''' transaction date, reading the same column list from one table or from two tables joined with
    ''' UNION ALL.
    ''' </summary>
    Private Function fcnCreateSQL(ByVal vO_CI_ID As String, ByVal v_SerialNo As String, ByVal v_Trx_Date As String, ByVal v_TableName As String) As String
        Try
            Dim strSQL As String = ""

            ' Single quotes in the three values are doubled before they are placed inside quoted
            ' SQL literals, so an input such as O'B becomes O''B. The table name is inserted
            ' without this step.
            vO_CI_ID = Replace(vO_CI_ID, "'", "''")
            v_SerialNo = Replace(v_SerialNo, "'", "''")
            v_Trx_Date = Replace(v_Trx_Date, "'", "''")

            ' Any single table name is shorter than 20 characters. The two combined names checked
            ' below are 29 and 27 characters long, so they take the Else branch. A name of 20 or
            ' more characters that matches neither leaves strSQL empty, and that empty string is
            ' returned.
            If v_TableName.Length < 20 Then
                strSQL = "SELECT TRX_TYPE, O_CI_ID, R_CI_ID, AMOUNT, CURRENCY, TRX_DATE, APPR_ID, RELATION_NO, SERIAL_NO, RESPONSE_CODE, SD_NAME, SD_CODE, "
                strSQL = strSQL + " SD_ADDR, SD_ACCNT, O_INDIRECT_ID, SD_IDENTIFY, RV_NAME, RV_CODE, RV_ADDR, RV_ACCNT, R_INDIRECT_ID, RV_IDENTIFY, TAX_CODE, REFERENCE, CONTENT, OPERT1, OPERT2, FEE_FLAG, FEE_CI_ID FROM " + v_TableName
                strSQL = strSQL & " WHERE O_CI_ID='" & vO_CI_ID & "' AND SERIAL_NO='" & v_SerialNo & "' AND TRX_DATE= '" & v_Trx_Date & "'"
            Else
                Dim l_TableName1 As String
                Dim l_TableName2 As String

                ' The same filter runs against both tables and the results are joined. UNION ALL
                ' keeps duplicate rows, and the caller reads only the first row it gets back.
                If v_TableName = "TBLHHV_COMPARE+TBLHLV_COMPARE" Then
                    l_TableName1 = "TBLHHV_COMPARE"
                    l_TableName2 = "TBLHLV_COMPARE"
                    strSQL = "(SELECT TRX_TYPE, O_CI_ID, R_CI_ID, AMOUNT, CURRENCY, TRX_DATE, APPR_ID, RELATION_NO, SERIAL_NO, RESPONSE_CODE, SD_NAME, SD_CODE, "
                    strSQL = strSQL + " SD_ADDR, SD_ACCNT, O_INDIRECT_ID, SD_IDENTIFY, RV_NAME, RV_CODE, RV_ADDR, RV_ACCNT, R_INDIRECT_ID, RV_IDENTIFY, TAX_CODE, REFERENCE, CONTENT, OPERT1, OPERT2, FEE_FLAG, FEE_CI_ID FROM " + l_TableName1
                    strSQL = strSQL & " WHERE O_CI_ID='" & vO_CI_ID & "' AND SERIAL_NO='" & v_SerialNo & "' AND TRX_DATE= '" & v_Trx_Date & "') UNION ALL "

                    strSQL = strSQL & "(SELECT TRX_TYPE, O_CI_ID, R_CI_ID, AMOUNT, CURRENCY, TRX_DATE, APPR_ID, RELATION_NO, SERIAL_NO, RESPONSE_CODE, SD_NAME, SD_CODE, "
                    strSQL = strSQL + " SD_ADDR, SD_ACCNT, O_INDIRECT_ID, SD_IDENTIFY, RV_NAME, RV_CODE, RV_ADDR, RV_ACCNT, R_INDIRECT_ID, RV_IDENTIFY, TAX_CODE, REFERENCE, CONTENT, OPERT1, OPERT2, FEE_FLAG, FEE_CI_ID FROM " + l_TableName2
                    strSQL = strSQL & " WHERE O_CI_ID='" & vO_CI_ID & "' AND SERIAL_NO='" & v_SerialNo & "' AND TRX_DATE= '" & v_Trx_Date & "')"
                End If

                If v_TableName = "TBLHV_COMPARE+TBLLV_COMPARE" Then
                    l_TableName1 = "TBLHV_COMPARE"
                    l_TableName2 = "TBLLV_COMPARE"
                    strSQL = "(SELECT TRX_TYPE, O_CI_ID, R_CI_ID, AMOUNT, CURRENCY, TRX_DATE, APPR_ID, RELATION_NO, SERIAL_NO, RESPONSE_CODE, SD_NAME, SD_CODE, "
                    strSQL = strSQL + " SD_ADDR, SD_ACCNT, O_INDIRECT_ID, SD_IDENTIFY, RV_NAME, RV_CODE, RV_ADDR, RV_ACCNT, R_INDIRECT_ID, RV_IDENTIFY, TAX_CODE, REFERENCE, CONTENT, OPERT1, OPERT2, FEE_FLAG, FEE_CI_ID FROM " + l_TableName1
                    strSQL = strSQL & " WHERE O_CI_ID='" & vO_CI_ID & "' AND SERIAL_NO='" & v_SerialNo & "' AND TRX_DATE= '" & v_Trx_Date & "') UNION ALL "

                    strSQL = strSQL & "(SELECT TRX_TYPE, O_CI_ID, R_CI_ID, AMOUNT, CURRENCY, TRX_DATE, APPR_ID, RELATION_NO, SERIAL_NO, RESPONSE_CODE, SD_NAME, SD_CODE, "
                    strSQL = strSQL + " SD_ADDR, SD_ACCNT, O_INDIRECT_ID, SD_IDENTIFY, RV_NAME, RV_CODE, RV_ADDR, RV_ACCNT, R_INDIRECT_ID, RV_IDENTIFY, TAX_CODE, REFERENCE, CONTENT, OPERT1, OPERT2, FEE_FLAG, FEE_CI_ID FROM " + l_TableName2
                    strSQL = strSQL & " WHERE O_CI_ID='" & vO_CI_ID & "' AND SERIAL_NO='" & v_SerialNo & "' AND TRX_DATE= '" & v_Trx_Date & "')"


                End If
            End If
            Return strSQL
        Catch ex As Exception
            clsCommon.fcnWriteLogFile("HienThiNoiDungLenhChuyentien.frmTrx_View.fcnCreateSQL", ex.Message)
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Fills the form for one key. A key containing "/" is read as
    ''' originatingBankId/serialNo/trxDate/tableName and looked up through fcnCreateSQL. Any other
    ''' key is treated as a MSG_KEY in TBLTRANSACTIONMSG_ORG. Any exception is logged and rethrown.
    ''' </summary>
    Private Sub subLoadTrx(ByVal strMsgKey As String)
        Try
            ' The form is cleared first, so an early exit below leaves an empty form rather than
            ' the previous message.
            subClearForm()
            If (strMsgKey.Contains("/")) Then
                Dim v_Str() As String
                ' The key must split into at least four parts, otherwise indexing v_Str(3) throws.
                ' Parts beyond the fourth are ignored.
                v_Str = strMsgKey.Split("/".ToCharArray()(0))

                Dim vstr As String
                vstr = fcnCreateSQL(v_Str(0), v_Str(1), v_Str(2), v_Str(3))
                Dim l_DAL As clsDAL
                l_DAL = New clsDAL
                Dim l_OSAW_DataSet As DataSet
                l_OSAW_DataSet = l_DAL.fcnExecQuery(vstr)

                ' A key that no longer matches any row is dropped from the list and the form stays
                ' cleared. The position counter and button states are not refreshed in that case.
                If l_OSAW_DataSet.Tables(0).Rows.Count = 0 Then
                    objCITADSession.Remove(strMsgKey)
                    Exit Sub
                End If

                ' In this branch the whole composite key is stored, so navigation and the action
                ' buttons later work with the "/" form of the key.
                hidMsg_Key.Value = strMsgKey

                Dim l_tblService_List As TBLSERVICE_LIST
                l_tblService_List = mdlTBLSERVICE_LIST.GetById(l_OSAW_DataSet.Tables(0).Rows(0)("TRX_TYPE").ToString())
                txtServ_code.Text = l_tblService_List.SERV_CODE

                lblTrxTypeName.Text = fcnGetServiceNameByID(l_OSAW_DataSet.Tables(0).Rows(0)("TRX_TYPE").ToString())
                Dim l_CI_LIST As TBLCI_LIST
                ' Bank ids are read from the row as text and parsed to Long. An empty or null
                ' column makes Long.Parse throw, which ends the load through the catch block.
                l_CI_LIST = mdlCI_LIST.GetById(Long.Parse(l_OSAW_DataSet.Tables(0).Rows(0)("O_CI_ID").ToString()))
                txtO_CI_Code.Text = l_CI_LIST.CI_CODE
                lblO_CI_Name.Text = l_CI_LIST.CI_NAME

                l_CI_LIST = mdlCI_LIST.GetById(Long.Parse(l_OSAW_DataSet.Tables(0).Rows(0)("R_CI_ID").ToString()))
                txtR_CI_Code.Text = l_CI_LIST.CI_CODE
                lblReceivingBank.Text = l_CI_LIST.CI_NAME

                txtAmount.Text = l_OSAW_DataSet.Tables(0).Rows(0)("AMOUNT").ToString()
                txtCurrency.Text = l_OSAW_DataSet.Tables(0).Rows(0)("CURRENCY").ToString()
                txtRelation_No.Text = l_OSAW_DataSet.Tables(0).Rows(0)("RELATION_NO").ToString()

                ' TRX_DATE is parsed by fcnShortDateExact and shown as dd/MM/yyyy.
                txtTrx_Date.Text = clsCommon.fcnShortDateExact(l_OSAW_DataSet.Tables(0).Rows(0)("TRX_DATE").ToString()).ToString("dd/MM/yyyy")

                txtUser_ID.Text = l_OSAW_DataSet.Tables(0).Rows(0)("APPR_ID").ToString()

                txtSerial_No.Text = l_OSAW_DataSet.Tables(0).Rows(0)("SERIAL_NO").ToString()
                ' SD_TIME is not among the selected columns, so the send time stays blank for
                ' messages loaded this way.
                txtSD_Time.Text = ""
                ' The status here is only the description of RESPONSE_CODE, unlike the other
                ' branch, which combines a sending or receiving status with the response.
                txtStatus.Text = fcnGetReponseDescription(l_OSAW_DataSet.Tables(0).Rows(0)("RESPONSE_CODE").ToString())
                txtSD_Name.Text = l_OSAW_DataSet.Tables(0).Rows(0)("SD_NAME").ToString()
                txtSD_Code.Text = l_OSAW_DataSet.Tables(0).Rows(0)("SD_CODE").ToString()
                txtSD_Addr.Text = l_OSAW_DataSet.Tables(0).Rows(0)("SD_ADDR").ToString()
                txtSD_Accnt.Text = l_OSAW_DataSet.Tables(0).Rows(0)("SD_ACCNT").ToString()
                txtSD_Identify.Text = l_OSAW_DataSet.Tables(0).Rows(0)("SD_IDENTIFY").ToString()

                l_CI_LIST = mdlCI_LIST.GetById(Long.Parse(l_OSAW_DataSet.Tables(0).Rows(0)("O_INDIRECT_ID").ToString()))
                txtO_Indirect_Code.Text = l_CI_LIST.CI_CODE
                lblO_Indirect_Name.Text = l_CI_LIST.CI_NAME

                txtRV_Name.Text = l_OSAW_DataSet.Tables(0).Rows(0)("RV_NAME").ToString()
                ' Concatenating with "" makes a null and an empty value compare the same. The
                ' receiver code is looked up as a bank code. A match shows that bank's code and
                ' name, and no match shows the raw code with an empty name label.
                If (String.Concat(l_OSAW_DataSet.Tables(0).Rows(0)("RV_CODE").ToString(), "") <> "") Then
                    Dim l_mdlCI_List As New TBLCI_LISTModule
                    Dim l_lstCI_LIST = l_mdlCI_List.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE = '" + Replace(l_OSAW_DataSet.Tables(0).Rows(0)("RV_CODE").ToString(), "'", "''") + "'")
                    If l_lstCI_LIST.Count > 0 Then
                        Dim l_tblCI_List As TBLCI_LIST
                        l_tblCI_List = l_lstCI_LIST(0)
                        txtRV_Code.Text = l_tblCI_List.CI_CODE
                        lblRV_Code_Name.Text = l_tblCI_List.CI_NAME
                    Else
                        txtRV_Code.Text = l_OSAW_DataSet.Tables(0).Rows(0)("RV_CODE")
                        lblRV_Code_Name.Text = ""
                    End If
                End If

                txtRV_Addr.Text = l_OSAW_DataSet.Tables(0).Rows(0)("RV_ADDR").ToString()
                txtRV_Accnt.Text = l_OSAW_DataSet.Tables(0).Rows(0)("RV_ACCNT").ToString()
                txtRV_Identify.Text = l_OSAW_DataSet.Tables(0).Rows(0)("RV_IDENTIFY").ToString()

                txtTax_Code.Text = l_OSAW_DataSet.Tables(0).Rows(0)("TAX_CODE").ToString()

                l_CI_LIST = mdlCI_LIST.GetById(Long.Parse(l_OSAW_DataSet.Tables(0).Rows(0)("R_INDIRECT_ID").ToString()))
                txtR_Indirect_Code.Text = l_CI_LIST.CI_CODE
                lblR_Indirect_Name.Text = l_CI_LIST.CI_NAME

                txtReference.Text = l_OSAW_DataSet.Tables(0).Rows(0)("REFERENCE").ToString()

                txtContent.Text = l_OSAW_DataSet.Tables(0).Rows(0)("CONTENT").ToString()

                ' The first operation is shown only when present, with its name taken from
                ' fcnGetOperationName using group 1.
                If (String.Concat(l_OSAW_DataSet.Tables(0).Rows(0)("OPERT1").ToString(), "") <> "") Then
                    txtEIS_OP1.Text = l_OSAW_DataSet.Tables(0).Rows(0)("OPERT1").ToString()
                    lblEIS_OP1Name.Text = fcnGetOperationName(l_OSAW_DataSet.Tables(0).Rows(0)("OPERT1").ToString(), 1)
                End If
                If (String.Concat(l_OSAW_DataSet.Tables(0).Rows(0)("OPERT2").ToString(), "") <> "") Then
                    txtEIS_OP2.Text = l_OSAW_DataSet.Tables(0).Rows(0)("OPERT2").ToString()
                    Dim l_TBLOPERATION2 As TBLOPERATION2
                    ' The second operation code is first looked up in TBLOPERATION2. When it is
                    ' not found there, the code is treated as a TBLTRX_TYPE id and the reference
                    ' text is split into fixed-width interbank fields.
                    l_TBLOPERATION2 = New TBLOPERATION2Module().GetById(txtEIS_OP2.Text)
                    If l_TBLOPERATION2 Is Nothing Then
                        ' The reference is moved out of txtReference into its parts. Characters
                        ' 0-7 become the date as 2/2/4 (e.g. "ABCDEFGH" gives "AB/CD/EFGH").
                        ' Characters 8-12 go to txtLaiSuat, 13-16 to txtKyHan and 17-18 are a
                        ' currency id. A reference shorter than 19 characters makes Substring
                        ' throw.
                        Dim l_Reference As String = txtReference.Text
                        txtReference.Text = ""
                        Dim l_Reference_TRX_DATE As String = l_Reference.Substring(0, 8)
                        dtpTRX_Date.Text = l_Reference_TRX_DATE.Substring(0, 2) & "/" & l_Reference_TRX_DATE.Substring(2, 2) & "/" & l_Reference_TRX_DATE.Substring(4, 4)

                        Dim c_TRX_TYPE As New TBLTRX_TYPEModule
                        Dim trx_type As TBLTRX_TYPE
                        trx_type = c_TRX_TYPE.GetById(txtEIS_OP2.Text)
                        txtTrxType.Text = trx_type.ID
                        ' "en-US" selects the English name. Any other language selects NAME_V.
                        If Session("gstrLanguage").ToString() = "en-US" Then
                            lblTrxType.Text = trx_type.NAME_E
                        Else
                            lblTrxType.Text = trx_type.NAME_V
                        End If
                        lblEIS_OP2Name.Text = lblTrxType.Text
                        txtLaiSuat.Text = l_Reference.Substring(8, 5)
                        txtKyHan.Text = l_Reference.Substring(13, 4)

                        Dim c_CURRENCY As New TBLCURRENCYModule
                        Dim trx_CURRENCY As TBLCURRENCY
                        trx_CURRENCY = c_CURRENCY.GetById(l_Reference.Substring(17, 2))
                        txtCurrency2.Text = trx_CURRENCY.ID
                        lblCurrency.Text = trx_CURRENCY.CURRENCY

                        ' Only type "902" reads the characters from index 19 to the end of the
                        ' reference as a TBLVALUABLE_PAPERS id.
                        If trx_type.ID.Equals("902") Then
                            Dim l_TRX_VP As New TBLVALUABLE_PAPERSModule
                            Dim v_p As TBLVALUABLE_PAPERS

                            v_p = l_TRX_VP.GetById(l_Reference.Substring(19, l_Reference.Length - 19))
                            txtValuablePapers.Text = v_p.ID

                            If (Session("gstrLanguage").ToString() = "en-US") Then
                                lblValuablePapers.Text = v_p.NAME_E
                            Else
                                lblValuablePapers.Text = v_p.NAME_V
                            End If
                        End If
                    Else
                        ' When the code is a known operation, only its name is shown, and the
                        ' reference stays as stored.
                        lblEIS_OP2Name.Text = l_TBLOPERATION2.NAME
                    End If
                End If
                txtFee_Flag.Text = l_OSAW_DataSet.Tables(0).Rows(0)("FEE_FLAG").ToString()
                ' The fee bank is looked up only when FEE_CI_ID is not empty, since parsing an
                ' empty id would throw.
                If (String.Concat(l_OSAW_DataSet.Tables(0).Rows(0)("FEE_CI_ID").ToString(), "") <> "") Then
                    l_CI_LIST = mdlCI_LIST.GetById(Long.Parse(l_OSAW_DataSet.Tables(0).Rows(0)("FEE_CI_ID").ToString()))
                    txtFee_CI_Code.Text = l_CI_LIST.CI_CODE
                    lblFee_CI_Name.Text = l_CI_LIST.CI_NAME
                End If
                ' Shows the one-based position of this key and the list size. For example, a key
                ' at index 2 in a list of 5 displays "3/5".
                lblTotal.Text = objCITADSession.IndexOf(strMsgKey) + 1 & "/" & objCITADSession.Count
                subUpdateUI()
            Else
                Dim l_cboIn As TBLTRANSACTIONMSG_ORG
                Dim l_cbo As TBLCI_LIST
                Dim l_svc As TBLSERVICE_LIST
                Dim v_DateExact As Date
                Dim l_lstTBLTRANSACTIONMSG_ORGs As List(Of TBLTRANSACTIONMSG_ORG)
                ' The MSG_KEY is quote-escaped and matched exactly. Only the first match is used.
                l_lstTBLTRANSACTIONMSG_ORGs = mdlTBLTRANSACTIONMSG_ORG.GetByQueryString("FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY='" + Replace(strMsgKey, "'", "''") + "' ")

                ' As in the other branch, a key with no record is removed from the list and the
                ' form is left cleared.
                If l_lstTBLTRANSACTIONMSG_ORGs.Count = 0 Then
                    objCITADSession.Remove(strMsgKey)
                    Exit Sub
                End If
                l_cboIn = l_lstTBLTRANSACTIONMSG_ORGs(0)

                ' Here the hidden field gets the record's ID rather than the incoming key.
                ' Navigation and all three actions then work from that ID.
                hidMsg_Key.Value = l_cboIn.ID

                '// Tieu de tin dien
                l_svc = mdlTBLSERVICE_LIST.GetById(l_cboIn.TRX_TYPE)
                txtServ_code.Text = l_svc.SERV_CODE

                lblTrxTypeName.Text = fcnGetServiceNameByID(l_cboIn.TRX_TYPE)
                '// Ngan hang gui
                l_cbo = mdlCI_LIST.GetById(l_cboIn.O_CI_ID)
                txtO_CI_Code.Text = l_cbo.CI_CODE
                lblO_CI_Name.Text = l_cbo.CI_NAME
                '// Ngan Hang nhan
                l_cbo = mdlCI_LIST.GetById(l_cboIn.R_CI_ID)
                txtR_CI_Code.Text = l_cbo.CI_CODE
                lblReceivingBank.Text = l_cbo.CI_NAME

                ''////////////////////////////////////////////
                ''   Noi dung tin dien
                ''/////////////////////////////////////////////

                txtAmount.Text = fcnFomatAmount(l_cboIn.AMOUNT)
                txtCurrency.Text = l_cboIn.CURRENCY
                txtRelation_No.Text = l_cboIn.RELATION_NO

                v_DateExact = clsCommon.fcnShortDateExact(l_cboIn.TRX_DATE)
                txtTrx_Date.Text = v_DateExact.ToString("dd/MM/yyyy")

                ' When this application's own bank id equals the originating bank, the message is
                ' shown with the sending status. Otherwise it gets the receiving status followed
                ' by the response description in parentheses.
                If Application("gstrCI_ID").ToString() = l_cboIn.O_CI_ID.ToString() Then
                    txtStatus.Text = fcnGetStatus_S_Trx(l_cboIn.ID, "TBLTRANSACTIONMSG_ORG")
                Else
                    txtStatus.Text = fcnGetStatus_R_Trx(l_cboIn.ID, "TBLTRANSACTIONMSG_ORG") & " (" & fcnGetReponseDescription(l_cboIn.RESPONSE_CODE) & ")"
                End If

                ' The user shown depends on the processing step. PROCESS 1 or 2 shows ORIG_ID, 3
                ' or 4 shows CONFIRM_ID, and any other value shows APPR_ID. For example, PROCESS 3
                ' displays CONFIRM_ID.
                Select Case l_cboIn.PROCESS
                    Case 1, 2
                        txtUser_ID.Text = l_cboIn.ORIG_ID
                    Case 3, 4
                        txtUser_ID.Text = l_cboIn.CONFIRM_ID
                    Case Else
                        txtUser_ID.Text = l_cboIn.APPR_ID
                End Select


                ''/////////////////////////////////////////////
                ''   Nguoi gui
                ''/////////////////////////////////////////////
                txtSerial_No.Text = l_cboIn.SERIAL_NO

                ' The send time is shown only when present, parsed by fcnDateExact and formatted
                ' with seconds.
                If String.Concat(l_cboIn.SD_TIME, "") <> "" Then
                    v_DateExact = clsCommon.fcnDateExact(l_cboIn.SD_TIME)
                    txtSD_Time.Text = v_DateExact.ToString("dd/MM/yyyy HH:mm:ss")
                End If


                txtSD_Name.Text = l_cboIn.SD_NAME
                txtSD_Code.Text = l_cboIn.SD_CODE
                txtSD_Addr.Text = l_cboIn.SD_ADDR
                txtSD_Accnt.Text = l_cboIn.SD_ACCNT
                txtSD_Identify.Text = l_cboIn.SD_IDENTIFY

                l_cbo = mdlCI_LIST.GetById(l_cboIn.O_INDIRECT_ID)
                txtO_Indirect_Code.Text = l_cbo.CI_CODE
                lblO_Indirect_Name.Text = l_cbo.CI_NAME

                ''/////////////////////////////////////////////
                ''   Nguoi nhan
                ''/////////////////////////////////////////////

                txtRV_Name.Text = l_cboIn.RV_NAME
                ' Same receiver-code lookup as in the "/" branch: a known bank code shows its
                ' name, and an unknown code is shown as stored with an empty name.
                If (String.Concat(l_cboIn.RV_CODE, "") <> "") Then
                    Dim l_CI_List As TBLCI_LISTModule
                    l_CI_List = New TBLCI_LISTModule
                    Dim l_lstCI_LIST = l_CI_List.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE = '" + Replace(l_cboIn.RV_CODE, "'", "''") + "'")
                    If l_lstCI_LIST.Count > 0 Then
                        Dim l_tblCI_List As TBLCI_LIST
                        l_tblCI_List = l_lstCI_LIST(0)
                        txtRV_Code.Text = l_tblCI_List.CI_CODE
                        lblRV_Code_Name.Text = l_tblCI_List.CI_NAME
                    Else
                        txtRV_Code.Text = l_cboIn.RV_CODE
                        lblRV_Code_Name.Text = ""
                    End If
                End If

                txtRV_Addr.Text = l_cboIn.RV_ADDR
                txtRV_Accnt.Text = l_cboIn.RV_ACCNT
                txtRV_Identify.Text = l_cboIn.RV_IDENTIFY

                txtTax_Code.Text = l_cboIn.TAX_CODE

                l_cbo = mdlCI_LIST.GetById(l_cboIn.R_INDIRECT_ID)
                txtR_Indirect_Code.Text = l_cbo.CI_CODE
                lblR_Indirect_Name.Text = l_cbo.CI_NAME

                '// Admin code/0123/2002/NHNN
                txtReference.Text = l_cboIn.REFERENCE
                '// Content
                txtContent.Text = l_cboIn.CONTENT

                ''/////////////////////////////////////////////
                ''   Truong thong tin tu tin dien SWIFT -- EIS
                ''/////////////////////////////////////////////
                '// Operation 1 - 2 Name 
                If (String.Concat(l_cboIn.OPERT1, "") <> "") Then
                    txtEIS_OP1.Text = l_cboIn.OPERT1
                    lblEIS_OP1Name.Text = fcnGetOperationName(l_cboIn.OPERT1, 1)
                End If
                ' Same handling as the "/" branch. A code missing from TBLOPERATION2 makes the
                ' reference be split by position into the date, txtLaiSuat, txtKyHan, currency
                ' and, for type "902", a valuable-papers id.
                If (l_cboIn.OPERT2 <> "") Then
                    txtEIS_OP2.Text = l_cboIn.OPERT2
                    Dim l_TBLOPERATION2 As TBLOPERATION2
                    l_TBLOPERATION2 = New TBLOPERATION2Module().GetById(txtEIS_OP2.Text)
                    If l_TBLOPERATION2 Is Nothing Then
                        Dim l_Reference As String = txtReference.Text
                        txtReference.Text = ""
                        Dim l_Reference_TRX_DATE As String = l_Reference.Substring(0, 8)
                        dtpTRX_Date.Text = l_Reference_TRX_DATE.Substring(0, 2) & "/" & l_Reference_TRX_DATE.Substring(2, 2) & "/" & l_Reference_TRX_DATE.Substring(4, 4)

                        Dim c_TRX_TYPE As New TBLTRX_TYPEModule
                        Dim trx_type As TBLTRX_TYPE
                        trx_type = c_TRX_TYPE.GetById(txtEIS_OP2.Text)
                        txtTrxType.Text = trx_type.ID
                        If Session("gstrLanguage").ToString() = "en-US" Then
                            lblTrxType.Text = trx_type.NAME_E
                        Else
                            lblTrxType.Text = trx_type.NAME_V
                        End If
                        lblEIS_OP2Name.Text = lblTrxType.Text
                        txtLaiSuat.Text = l_Reference.Substring(8, 5)
                        txtKyHan.Text = l_Reference.Substring(13, 4)

                        Dim c_CURRENCY As New TBLCURRENCYModule
                        Dim trx_CURRENCY As TBLCURRENCY
                        trx_CURRENCY = c_CURRENCY.GetById(l_Reference.Substring(17, 2))
                        txtCurrency2.Text = trx_CURRENCY.ID
                        lblCurrency.Text = trx_CURRENCY.CURRENCY

                        If trx_type.ID.Equals("902") Then
                            Dim l_TRX_VP As New TBLVALUABLE_PAPERSModule
                            Dim v_p As TBLVALUABLE_PAPERS

                            v_p = l_TRX_VP.GetById(l_Reference.Substring(19, l_Reference.Length - 19))
                            txtValuablePapers.Text = v_p.ID

                            If (Session("gstrLanguage").ToString() = "en-US") Then
                                lblValuablePapers.Text = v_p.NAME_E
                            Else
                                lblValuablePapers.Text = v_p.NAME_V
                            End If
                        End If
                    Else
                        lblEIS_OP2Name.Text = l_TBLOPERATION2.NAME
                    End If
                End If
                txtFee_Flag.Text = l_cboIn.FEE_FLAG

                ' The fee bank is filled only when FEE_CI_ID converts to non-empty text.
                If (String.Concat(l_cboIn.FEE_CI_ID.ToString(), "") <> "") Then
                    l_cbo = mdlCI_LIST.GetById(l_cboIn.FEE_CI_ID)
                    txtFee_CI_Code.Text = l_cbo.CI_CODE
                    lblFee_CI_Name.Text = l_cbo.CI_NAME
                End If
                lblTotal.Text = objCITADSession.IndexOf(strMsgKey) + 1 & "/" & objCITADSession.Count.ToString()
                subUpdateUI()
            End If

            ' The interbank field group is shown only when the reference was split into interbank
            ' fields, which is the only path that fills txtTrxType.
            If (String.Concat(txtTrxType.Text.Trim(), "") <> "") Then
                fdsInterbankMarket.Visible = True
            Else
                fdsInterbankMarket.Visible = False
            End If
        Catch ex As Exception
            clsCommon.fcnWriteLogFile("Lenhchuyentiendichoxyly.frmNoResponseDetail.subLoadTrx", ex.Message)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Loads the key before the one shown. When there is no previous key, it falls back to the
    ''' first item in the list. With an empty list nothing is loaded.
    ''' </summary>
    Private Sub subPrevious()
        Try
            Dim s As String = objCITADSession.PreviousItem(hidMsg_Key.Value.Trim())
            If s.Length = 0 Then
                If objCITADSession.Count > 0 Then s = objCITADSession.Item(0)
            End If
            If s.Length > 0 Then
                subLoadTrx(s)
            End If
        Catch ex As Exception
            clsCommon.fcnWriteLogFile("Lenhchuyentiendichoxyly.frmNoResponseDetail.subPrevious", ex.Message)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Loads the key after the one shown and wraps to the first item when there is no next key, so
    ''' repeated clicks cycle through the list.
    ''' </summary>
    Private Sub subNext()
        Try
            Dim s As String = objCITADSession.NextItem(hidMsg_Key.Value.Trim())
            If s.Length = 0 Then
                If objCITADSession.Count > 0 Then s = objCITADSession.Item(0)
            End If
            If s.Length > 0 Then
                subLoadTrx(s)
            End If
        Catch ex As Exception
            clsCommon.fcnWriteLogFile("Lenhchuyentiendichoxyly.frmNoResponseDetail.subNext", ex.Message)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Navigation is enabled only when the list has more than one key, since with one key both
    ''' directions lead back to the same message.
    ''' </summary>
    Private Sub subUpdateUI()
        Try
            If objCITADSession.Count > 1 Then
                btnNext.Enabled = True
                btnPrevious.Enabled = True
            Else
                btnNext.Enabled = False
                btnPrevious.Enabled = False
            End If
        Catch ex As Exception
            clsCommon.fcnWriteLogFile("Lenhchuyentiendichoxyly.frmNoResponseDetail.subUpdatUI", ex.Message)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Creates an inquiry for the shown message through clsNoResponse and reloads the form. The
    ''' success text depends on the session language, while failures use the message "Trxmsg5".
    ''' </summary>
    Protected Sub btnInquiry_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim v_clsSC As New clsNoResponse
        Dim strMessage As String
        Dim v_msg_key As String = hidMsg_Key.Value.Trim()
        Dim blnCreated As Boolean = False
        Try
            If v_clsSC.fcnCreateInq(v_msg_key) Then
                blnCreated = True
                ' The same key is loaded again so the form shows the message's stored values after
                ' the inquiry is created.
                subLoadTrx(v_msg_key)
                Select Case Session("gstrLanguage")
                    Case "en-US"
                        strMessage = v_msg_key & " Create inquiry sucessfully"
                    Case "vi-VN"
                        strMessage = v_msg_key & " Tạo vấn tin thành công"
                End Select
                MessageBox1.Show(strMessage, MessageBoxType.Info)
            Else
                strMessage = fcnGetMessage("Trxmsg5") + vbCrLf
                MessageBox1.Show(strMessage, MessageBoxType.Error)
            End If

        Catch ex As Exception
            ' Failures here are logged and reported: the inquiry error message when the inquiry
            ' was not created, the general error when only the reload failed.
            clsCommon.fcnWriteLogFile("frmNoResponseDetail.btnInquiry.Click", ex.Message)
            If blnCreated Then
                MessageBox1.Show("MSG001: " & fcnGetMessage("MSG001"), MessageBoxType.Error)
            Else
                MessageBox1.Show(fcnGetMessage("Trxmsg5"), MessageBoxType.Error)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Resends the shown message. The transaction type is read from its TBLTRANSACTIONMSG_ORG
    ''' record first, so this handler expects hidMsg_Key to hold that record's id.
    ''' </summary>
    Protected Sub btnReSend_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim l_ResendSC As New clsNoResponse
            Dim v_msg_key As String = hidMsg_Key.Value.Trim()
            Dim v_strTrxType As String = mdlTBLTRANSACTIONMSG_ORG.GetById(v_msg_key).TRX_TYPE
            Dim v_IsUgentInterBank As Byte
            ' When fcnResend returns False, the value of v_IsUgentInterBank after the call decides
            ' the error shown: MSG802 when it equals 1, and MSG803 otherwise.
            If l_ResendSC.fcnResend(v_msg_key, v_strTrxType, v_IsUgentInterBank) Then

                Dim v_strNextItem As String = ""
                If objCITADSession.Count > 0 Then
                    ' The following key is found while the resent key is still in the list, and
                    ' falls back to the first item when there is none. The resent key is then
                    ' removed, so lblTotal and subUpdateUI count the shortened list.
                    v_strNextItem = objCITADSession.NextItem(v_msg_key)
                    If v_strNextItem.Length = 0 AndAlso objCITADSession.Count > 0 Then v_strNextItem = objCITADSession.Item(0)

                    'Phai remove truoc khi Load Trx
                    objCITADSession.Remove(v_msg_key)
                End If


                Me.MessageBox1.Show("MSG801: " & fcnGetMessage("MSG801"), MessageBoxType.Info)
                'Load lai end cua List
                If v_strNextItem.Length > 0 And objCITADSession.Count > 0 Then
                    ' If another key remains, it is shown. Otherwise the resent message is shown
                    ' again with resend and block disabled, so the same message cannot be acted on
                    ' again from this page.
                    subLoadTrx(v_strNextItem)
                Else
                    subLoadTrx(v_msg_key)
                    btnReSend.Enabled = False
                    btlBlock.Enabled = False
                End If
            Else
                If v_IsUgentInterBank = 1 Then
                    Me.MessageBox1.Show("MSG802: " & fcnGetMessage("MSG802"), MessageBoxType.Error)
                Else
                    Me.MessageBox1.Show("MSG803: " & fcnGetMessage("MSG803"), MessageBoxType.Error)
                End If
            End If
        Catch ex As Exception
            ' Any exception in the resend is reported as MSG804 and is not logged or rethrown.
            Me.MessageBox1.Show("MSG804: " & fcnGetMessage("MSG804").ToString(), MessageBoxType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Blocks the shown message. First it checks that the RLV_CR and RHV_CR files exist for the
    ''' date stored in the application state "gstrCI_Date", and stops with a warning naming the
    ''' first missing file.
    ''' </summary>
    Protected Sub btlBlock_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim Today As String = Application("gstrCI_Date").ToString()

            If Not fcnCheckExistsFile(Today, "RLV_CR") Then
                MessageBox1.Show("SVMSG23: " + fcnGetMessage("SVMSG23") + " FILE RLV_CR ", MessageBoxType.Warning)
                Exit Sub
            End If

            If Not fcnCheckExistsFile(Today, "RHV_CR") Then
                MessageBox1.Show("SVMSG23: " + fcnGetMessage("SVMSG23") + " FILE RHV_CR ", MessageBoxType.Warning)
                Exit Sub
            End If
            Dim v_clsNoResponse As New clsNoResponse
            Dim v_msg_key As String = hidMsg_Key.Value.Trim()
            ' When no message is shown, the first key in the list is used instead. With an empty
            ' list nothing is blocked.
            If (v_msg_key.Length = 0) AndAlso (objCITADSession.Count > 0) Then
                v_msg_key = objCITADSession.Item(0)
            End If
            Dim arrID As New ArrayList

            If v_msg_key.ToString().Trim() <> "" Then
                arrID.Add(v_msg_key)

                Dim dstBaoCao As New DataSet
                ' Both arrays have 24 slots (indexes 0 to 23). They are filled by subBlockade and
                ' handed on unchanged.
                Dim arrTenPara(23) As String     '// Tên các parameter có trong bao cao
                Dim arrGiaTriPara(23) As String  '// Giá trị của các parameter có trong bao cao

                Dim lstMessage As New ArrayList

                ' On success, subBlockade fills the dataset and parameter arrays, and these are
                ' placed in Session for the report viewer along with the report name and this
                ' page's URL as the return address.
                If v_clsNoResponse.subBlockade(arrID, True, dstBaoCao, arrTenPara, arrGiaTriPara, lstMessage, Application("gstrCI_ID").ToString()) Then
                    HttpContext.Current.Session("BACKURL") = Request.Url.AbsoluteUri()
                    '// Dat du lieu trong Session de day sang trang XemBaoCao.aspx hien thi
                    HttpContext.Current.Session("Data") = dstBaoCao
                    '// Dat ten bao cao vao Session
                    HttpContext.Current.Session("TenPara") = arrTenPara
                    '// Dat gia tri bao cao vao Session
                    HttpContext.Current.Session("GiaTriPara") = arrGiaTriPara
                    '// Dat ten bao cao
                    HttpContext.Current.Session("TenBaoCao") = "rptInGiayBao_1.rpt"
                    '// Cau lenh dan trang

                    Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx", False)
                    ' Redirect is called with False, so the response is not ended. Exit Sub stops
                    ' the rest of this handler from running after the redirect is queued.
                    Exit Sub
                Else
                    ' On failure the messages collected by subBlockade are shown together as a
                    ' warning.
                    MessageBox1.Show(lstMessage, MessageBoxType.Warning)
                End If
            End If
        Catch ex As Exception
            clsCommon.fcnWriteLogFile("frmNoresponseDetail.btlBlock.click", ex.Message)
            MessageBox1.Show(fcnGetMessage("MSGERRBLOCK").ToString(), MessageBoxType.Error)
        End Try
    End Sub

    Protected Sub btnPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        subPrevious()
    End Sub

    Protected Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        subNext()
    End Sub

    Protected Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Disposes the list before leaving for the list page. No other handler on this page
        ' disposes it.
        objCITADSession.Dispose()
        Response.Redirect("NoResponse.aspx", False)
    End Sub

    ''' <summary>
    ''' Applies the session language as both the formatting and UI culture before the page builds
    ''' its controls. An unknown culture name throws, and the exception is rethrown.
    ''' </summary>
    Protected Overrides Sub InitializeCulture()
        Try
            If Session("gstrLanguage") IsNot Nothing Then
                Dim l_LanguageID As String = CType(Session("gstrLanguage"), String)
                Dim c As New Globalization.CultureInfo(l_LanguageID)
                Threading.Thread.CurrentThread.CurrentCulture = c
                Threading.Thread.CurrentThread.CurrentUICulture = c
            End If
            MyBase.InitializeCulture()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
End Class
End Namespace
