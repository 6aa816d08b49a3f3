' Shows one cancellation record at a time from a list of record keys kept in a CitadSession,
' together with the original payment message it refers to, and lets the user approve, return or
' reject it or print it. Page_Load rebuilds the key list on every request and, on first load,
' shows the first key. subShowRecord clears the form, re-reads the cancel row, checks service
' access and its MAC, picks a CitadDBAction, fills the fields and then lets subUpdateUI set the
' buttons. Hidden fields carry the keys, MAC and dates across postbacks. Each button handler acts
' only on a key still in the list, and the action methods re-check MAC and status against a
' freshly read row inside a transaction before writing, then redisplay.
Imports CITAD.Common
Imports CITAD.Data
Imports CITAD.Core
Imports CITAD.Core.Domain
Imports CITAD.Web
Imports System.Globalization
Imports System.Threading

Namespace CITAD.WEB.VB
Partial Public Class DetailAppCancel
    Inherits System.Web.UI.Page

#Region " Code to support the Shared Test Client User Interface "

    ''' <summary>
    ''' Screen mode chosen by subShowRecord and applied by subUpdateUI. fcnReturn and fcnReject also
    ''' use it as a local pass/fail flag. INPUT is the only mode that also blanks the form.
    ''' </summary>
    Private Enum CitadDBAction
        APPROVE = 0
        RETURN_NOT_APPROVE = 1
        REJECT = 2
        READ = 3
        INPUT = 4
    End Enum

    ''' <summary>
    ''' This is an instance field, so it starts False on every request and is set True in Page_Load
    ''' only when the environment control USE_ESIGN is "1". It decides whether approval needs
    ''' signature content and whether Session("ESIGN_IS_APPROVE") can downgrade APPROVE mode.
    ''' </summary>
    Private USE_ESIGN As Boolean = False
    ''' <summary>
    ''' Name handed to the CitadSession constructor in Page_Load. The resulting object supplies the
    ''' list of record keys that this page counts, indexes, removes from and steps through.
    ''' </summary>
    Private Const C_arrID As String = "arrID_KIEMSOATLENHHUYGIAODICH"
#End Region

    ''' <summary>
    ''' Created in Page_Load before any handler runs. Every method that reads Count, Item or IndexOf
    ''' depends on that, including subUpdateUI in INPUT mode.
    ''' </summary>
    Private objCITADSession As CitadSession

#Region "Internal Function"
    ''' <summary>
    ''' Hands the approval to clsApproveTransaction.fcnApproveCANCEL_TRX. It passes the MAC saved in
    ''' hidMAC when the record was last shown, the login ID, a composed sign string and the CI ID,
    ''' and shows strMsg when the call returns False. Whatever the outcome, the record is shown
    ''' again so that the buttons and hidden MAC follow the stored state.
    ''' </summary>
    Private Sub fcnApprove(ByVal i_strMSG_KEY As Object)
        Try
            If hidTrx_Date.Value <> Application("gstrCI_Date").ToString() Then
                Me.MessageBox1.Show("Ngày giao dịch lệnh hủy không trùng với ngày giao dịch hiện tại.")
            End If

            Dim objAppTransactions As New clsApproveTransaction
            Dim strMsg As String = ""
            Dim strSERVER_SIGN As String = hidESIGN_CONTENT.Value
            Dim struserSign As String = ""

            ' With e-sign on, hidESIGN_CONTENT is filled on the client by the signing script
            ' registered in fcnInitESIGN_FUNCTION. When it is empty, the method stops before any
            ' database call. Otherwise the ID of the user's certificate is appended to the sign
            ' string.
            If USE_ESIGN Then
                If strSERVER_SIGN.Length = 0 Then
                    Me.MessageBox1.Show("MSG262: " & clsCommon.fcnGetMessage("MSG262"), Global.CITAD.Common.MessageBoxType.Warning)
                    Exit Sub
                Else
                    struserSign = clsCommon.fcnGetUSER_CERT(Session("gstrLoginID").ToString(), Application("gstrCI_ID").ToString()).ID
                End If
            End If
            ' The sign string is the signature content, then the CI date, then the current time as
            ' HHmmss, then the certificate ID. For example, with e-sign off at 14:05:09 it is just
            ' the CI date followed by 140509.
            strSERVER_SIGN &= Application("gstrCI_Date").ToString() & Date.Now.ToString("HHmmss") & struserSign

            'Duyet giao dich
            If Not objAppTransactions.fcnApproveCANCEL_TRX(i_strMSG_KEY, Me.hidMAC.Value, Session("gstrLoginID").ToString(), strSERVER_SIGN, Application("gstrCI_ID").ToString(), strMsg) Then
                Me.MessageBox1.Show(strMsg)
            Else
                Me.MessageBox1.Show("BMSG01: " & clsCommon.fcnGetMessage("bMsg01"), Global.CITAD.Common.MessageBoxType.Info)
            End If

            ' This rereads the record so the hidden MAC and the button mode match what the
            ' approval wrote.
            Call subShowRecord(i_strMSG_KEY)

            Exit Sub
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns an approvable cancel record inside one TBLCANCEL_TRXModule transaction. The same
    ''' MAC-plus-fcnIsApproval test that gives APPROVE mode on screen is run again on the row read
    ''' here, so a page showing an outdated state cannot act on it. Every early exit rolls the
    ''' transaction back.
    ''' </summary>
    Private Sub fcnReturn(ByVal i_strMSG_KEY As Object)
        Dim objfcnRetn As New TBLCANCEL_TRXModule()
        Try

            objfcnRetn.BeginTransaction()
            Dim objTRX As TBLCANCEL_TRX = New TBLCANCEL_TRX()
            objTRX = objfcnRetn.GetById(i_strMSG_KEY, True)
            ' When the record no longer exists, the form is blanked to INPUT and nothing is
            ' written. The key stays in the session list.
            If objTRX Is Nothing Then
                MessageBox1.Show("TRXMSG4: " & clsCommon.fcnGetMessage("Trxmsg4"), Global.CITAD.Common.MessageBoxType.Error)
                Call subUpdateUI(CitadDBAction.INPUT)
                objfcnRetn.Rollback()
                Exit Sub
            End If

            Dim objDBAction As CitadDBAction = CitadDBAction.READ
            If clsCommon.fcnCheckMAC(objTRX.ID, objTRX.TRX_STATUS, objTRX.PROCESS, objTRX.MAC, Application("gstrCI_ID").ToString()) AndAlso clsCommon.fcnIsApproval(objTRX.TRX_STATUS) Then
                objDBAction = CitadDBAction.APPROVE
            End If

            If objDBAction <> CitadDBAction.APPROVE Then
                Me.MessageBox1.Show("TRXMSG4: " & clsCommon.fcnGetMessage("Trxmsg4"), Global.CITAD.Common.MessageBoxType.Error)
                Call subShowRecord(objTRX.ID)
                objfcnRetn.Rollback()
                Exit Sub
            End If

            ' Keeps characters 0 to 3, writes "1" at index 4 and keeps the ten characters from
            ' index 5. For example, "ABCD0EFGHIJKLMN" becomes "ABCD1EFGHIJKLMN". Any characters
            ' after index 14 are dropped. A status shorter than 15 characters makes Substring
            ' throw, which lands in the Catch and rolls back.
            objTRX.TRX_STATUS = objTRX.TRX_STATUS.Substring(0, 4) & "1" & objTRX.TRX_STATUS.Substring(5, 10)
            objTRX.PROCESS = 6
            objTRX.APPR_ID = Session("gstrLoginID").ToString()
            ' The approval time is the CI date joined with the current HHmmss, the same shape used
            ' in fcnApprove's sign string.
            objTRX.APPR_TIME = Application("gstrCI_Date") & Date.Now.ToString("HHmmss")
            objTRX.MSG_REASON = clsCommon.fcnFomatContent(Me.hidWaitReason.Value.Trim())
            objfcnRetn.Update(objTRX)
            ' The first flush writes the new status, process and approver before the MAC message
            ' is built from the record ID and CI ID. The MAC is then computed over that message,
            ' status and process and saved by a second update and flush. fcnCheckMAC later
            ' receives the same status and process, so changing either after the MAC is made would
            ' stop the record from passing that check.
            objfcnRetn.Flush()

            Dim strMessage As String = clsCommon.fcnMakeMessage(objTRX.ID, Application("gstrCI_ID").ToString())
            objTRX.MAC = clsCommon.fcnCreateMAC(strMessage, objTRX.TRX_STATUS, objTRX.PROCESS)
            objfcnRetn.Update(objTRX)
            objfcnRetn.Flush()

            'Ghi nhat ky
            clsCommon.fcnAudit(objTRX.ID, Long.Parse(Application("gstrCI_ID").ToString()), Session("gstrLoginID").ToString(), "6", objTRX.TRX_DATE, objTRX.TRX_STATUS, objTRX.MAC, strMessage, objTRX.MSG_REASON, "F", objTRX.PROCESS, objTRX.SERIAL_NO, objTRX.TRX_DATE, objTRX.TRX_TYPE)

            ' Commit comes only after the audit entry. If the audit call throws, the Catch rolls
            ' back the status and MAC updates as well.
            objfcnRetn.Commit()

            ' Shown again after the commit. The new status decides which buttons subShowRecord now
            ' offers.
            subShowRecord(objTRX.ID)
        Catch ex As Exception
            ' Any failure undoes the whole transaction and is rethrown. The button handler then
            ' reports it as MSG001.
            objfcnRetn.Rollback()
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors fcnReturn: it makes the same status change, sets PROCESS to 6 and rebuilds the MAC.
    ''' The differences are the entry test, which is MAC plus fcnIsReject(2, status), the audit code
    ''' "7", and the removal of the matching message-queue entry before the commit.
    ''' </summary>
    Private Sub fcnReject(ByVal i_strMSG_KEY As Object)
        Dim objfcnRetn As New TBLCANCEL_TRXModule()
        Try

            objfcnRetn.BeginTransaction()
            Dim objTRX As TBLCANCEL_TRX = New TBLCANCEL_TRX()
            objTRX = objfcnRetn.GetById(i_strMSG_KEY, True)
            If objTRX Is Nothing Then
                MessageBox1.Show("TRXMSG4: " & clsCommon.fcnGetMessage("Trxmsg4"), Global.CITAD.Common.MessageBoxType.Error)
                Call subUpdateUI(CitadDBAction.INPUT)
                objfcnRetn.Rollback()
                Exit Sub
            End If

            Dim objDBAction As CitadDBAction = CitadDBAction.READ
            If clsCommon.fcnCheckMAC(objTRX.ID, objTRX.TRX_STATUS, objTRX.PROCESS, objTRX.MAC, Application("gstrCI_ID").ToString()) AndAlso clsCommon.fcnIsReject(2, objTRX.TRX_STATUS) Then
                objDBAction = CitadDBAction.REJECT
            End If

            If objDBAction <> CitadDBAction.REJECT Then
                Me.MessageBox1.Show("TRXMSG4: " & clsCommon.fcnGetMessage("Trxmsg4"), Global.CITAD.Common.MessageBoxType.Error)
                Call subShowRecord(objTRX.ID)
                objfcnRetn.Rollback()
                Exit Sub
            End If

            ' This is the same status rewrite as in fcnReturn: index 4 becomes "1", and a status
            ' shorter than 15 characters throws and rolls back.
            objTRX.TRX_STATUS = objTRX.TRX_STATUS.Substring(0, 4) & "1" & objTRX.TRX_STATUS.Substring(5, 10)
            objTRX.PROCESS = 6
            objTRX.APPR_ID = Session("gstrLoginID").ToString()
            objTRX.APPR_TIME = Application("gstrCI_Date") & Date.Now.ToString("HHmmss")
            objTRX.MSG_REASON = clsCommon.fcnFomatContent(Me.hidWaitReason.Value.Trim())
            objfcnRetn.Update(objTRX)
            objfcnRetn.Flush()

            Dim strMessage As String = clsCommon.fcnMakeMessage(objTRX.ID, Application("gstrCI_ID").ToString())
            objTRX.MAC = clsCommon.fcnCreateMAC(strMessage, objTRX.TRX_STATUS, objTRX.PROCESS)
            objfcnRetn.Update(objTRX)
            objfcnRetn.Flush()

            'Xoa khoi hang doi
            Dim objTBLMESSAGE_QUEUE As TBLMESSAGE_QUEUE = New TBLMESSAGE_QUEUE
            Dim objTBLMESSAGE_QUEUEModule As TBLMESSAGE_QUEUEModule = New TBLMESSAGE_QUEUEModule

            ' The queue entry is found by a composite ID built from the cancel record ID and its
            ' TRX_TYPE.
            Dim id As New TBLMESSAGE_QUEUE.DomainObjectID(objTRX.ID, objTRX.TRX_TYPE)
            objTBLMESSAGE_QUEUE = objTBLMESSAGE_QUEUEModule.GetById(id)

            ' The delete and its flush run before the audit and commit. An exception from any
            ' later step therefore reaches the Catch, which rolls back the cancel-record
            ' transaction.
            objTBLMESSAGE_QUEUEModule.Delete(objTBLMESSAGE_QUEUE)
            objTBLMESSAGE_QUEUEModule.Flush()

            'Ghi nhat ky
            clsCommon.fcnAudit(objTRX.ID, Long.Parse(Application("gstrCI_ID").ToString()), Session("gstrLoginID").ToString(), "7", objTRX.TRX_DATE, objTRX.TRX_STATUS, objTRX.MAC, strMessage, objTRX.MSG_REASON, "F", objTRX.PROCESS, objTRX.SERIAL_NO, objTRX.TRX_DATE, objTRX.TRX_TYPE)

            ' Status change, new MAC, queue removal and audit are all done before this single
            ' commit.
            objfcnRetn.Commit()

            subShowRecord(objTRX.ID)
        Catch ex As Exception
            objfcnRetn.Rollback()
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Sets the buttons for a mode. APPROVE enables approve and return. RETURN_NOT_APPROVE shows
    ''' approve disabled and return enabled. REJECT enables only reject and hides return. READ and
    ''' INPUT enable nothing and hide reject. INPUT also empties every field, including the hidden
    ''' keys, so the action handlers do nothing until a record is shown again.
    ''' </summary>
    Private Sub subUpdateUI(ByVal i_action As CitadDBAction)
        Select Case i_action
            Case CitadDBAction.APPROVE
                btnApprove.Enabled = True
                btnApprove.Visible = True
                btnReturn.Enabled = True
                btnReturn.Visible = True
                btnReject.Enabled = False
                btnReject.Visible = False
            Case CitadDBAction.RETURN_NOT_APPROVE
                btnApprove.Enabled = False
                btnApprove.Visible = True
                btnReturn.Enabled = True
                btnReturn.Visible = True
                btnReject.Enabled = False
                btnReject.Visible = False
            Case CitadDBAction.REJECT
                btnApprove.Enabled = False
                btnApprove.Visible = True
                btnReturn.Enabled = False
                btnReturn.Visible = False
                btnReject.Enabled = True
                btnReject.Visible = True
            Case CitadDBAction.READ
                btnApprove.Enabled = False
                btnApprove.Visible = True
                btnReturn.Enabled = False
                btnReturn.Visible = True
                btnReject.Enabled = False
                btnReject.Visible = False
            Case CitadDBAction.INPUT
                btnApprove.Enabled = False
                btnApprove.Visible = True
                btnReturn.Enabled = False
                btnReturn.Visible = True
                btnReject.Enabled = False
                btnReject.Visible = False

                ' The counter shows zero for the position but keeps the real list size, for
                ' example "0/4".
                lblTongSo.Text = "0" & "/" & CStr(objCITADSession.Count)
                txtServ_Code.Text = ""
                lblServ_Name.Text = ""
                txtOCI_Code.Text = ""
                lblOCI_Name.Text = ""
                txtRCI_Code.Text = ""
                lblRCI_Name.Text = ""
                txtAmount.Text = ""
                txtCurrency.Text = ""
                txtDisplaySDTime.Text = ""
                txtRelation_No.Text = ""
                txtDate.Text = ""
                txtUser_ID.Text = ""
                txtSerial_No.Text = ""
                txtStatus.Text = ""
                txtCancel_Reasion.Text = ""
                txtSD_Name.Text = ""
                txtSD_Code.Text = ""
                txtSD_ADDR.Text = ""
                txtSD_ACCNT.Text = ""
                txtO_Indirect_Code.Text = ""
                lblO_Indirect_Name.Text = ""
                txtSD_Indentify.Text = ""
                txtTax_Code.Text = ""
                txtRV_Name.Text = ""
                txtRV_Code.Text = ""
                lblRV_Code_Name.Text = ""
                txtRV_ADDR.Text = ""
                txtRV_ACCNT.Text = ""
                txtR_Indirect_Code.Text = ""
                lblR_Indirect_Name.Text = ""
                txtRV_Indentify.Text = ""
                txtReference.Text = ""

                dtpTRX_Date.Text = ""
                txtTrxType.Text = ""
                lblTrxType.Text = ""
                txtLaiSuat.Text = ""
                txtKyHan.Text = ""
                txtCurrency2.Text = ""
                lblCurrency.Text = ""
                txtValuablePapers.Text = ""
                lblValuablePapers.Text = ""
                txtContent.Text = ""
                txtOPRT1.Text = ""
                lblDisplay_OP1.Text = ""
                txtOPRT2.Text = ""
                lblDisplay_OP2.Text = ""
                txtFee_Flag.Text = ""
                txtFeeCICode.Text = ""
                lblFeeCIName.Text = ""
                hidTrx_Type.Value = ""
                hidO_CI_ID.Value = ""
                hidTrx_Date.Value = ""
                hidR_CI_ID.Value = ""
                hidSD_Time.Value = ""
                hidTrx_Status.Value = ""
                hidO_Indirect_ID.Value = ""
                hidR_Indirect_ID.Value = ""
                hidFeeCI_ID.Value = ""
                ' Clearing this key makes btnApprove_Click, btnReturn_Click and btnReject_Click
                ' skip their action, because each requires it to be non-empty.
                hidMsg_Key_TBLCANCEL_TRX.Value = ""
                hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value = ""
                hidTAD_ID.Value = ""
                hidMAC.Value = ""
                hidMsg_Type.Value = ""
                hidInput_Type.Value = ""
                hidE_Sign.Value = ""
                hidProcess.Value = ""
                hidAPPR_ID.Value = ""
        End Select
        ' Applies in every mode. With one key in the list, both navigation buttons are disabled;
        ' with two or more, both are enabled.
        btnPrevios.Enabled = (objCITADSession.Count > 1)
        btnNext.Enabled = (objCITADSession.Count > 1)
    End Sub

    ''' <summary>
    ''' Builds the print dataset for one original-message key. It joins the cancel record on serial
    ''' number and transaction date, and adds service, CI, fee CI, indirect CI and operation names.
    ''' The inner joins on the service list and the receiving and originating CI mean a message
    ''' without those matches yields no row, while the left joins only leave the fee, indirect and
    ''' operation columns null. Nothing is returned when no row matches.
    ''' </summary>
    Private Function GetDataset(ByVal i_strMSG_KEY As String) As DataSet
        Dim SQLString As String = ""

        SQLString = SQLString & " SELECT C.MSG_KEY, C.CREATE_TIME, TBLSERVICE_LIST.SERV_CODE, TBLSERVICE_LIST.NAME_E, "
        SQLString = SQLString & " C.TRX_TYPE, C.TRX_DATE, C.TRX_STATUS, C.MSG_TYPE, TBLSERVICE_LIST.NAME_V, O.O_CI_ID, "
        SQLString = SQLString & " O.R_CI_ID, O.AMOUNT, O.O_INDIRECT_ID, O.R_INDIRECT_ID, O.CURRENCY, O.SD_TIME, "
        SQLString = SQLString & " O.RELATION_NO, C.APPR_ID, C.ORIG_ID, C.SERIAL_NO, C.CANCEL_REASON,  "

        SQLString = SQLString & " O.SD_NAME, O.SD_CODE, O.SD_ADDR, O.SD_ACCNT, "

        SQLString = SQLString & " TBLCI_LIST.CI_CODE AS CI_CODE_R, TBLCI_LIST.CI_NAME AS CI_NAME_R, "
        SQLString = SQLString & " TBLCI_LIST_1.CI_CODE AS CI_CODE_O, TBLCI_LIST_1.CI_NAME AS CI_NAME_O, "
        SQLString = SQLString & " TBLCI_LIST_3.CI_CODE AS O_INDIRECT_CODE_O, TBLCI_LIST_3.CI_NAME AS O_INDIRECT_NAME_O, "
        SQLString = SQLString & " TBLCI_LIST_4.CI_CODE AS R_INDIRECT_CODE_O, TBLCI_LIST_4.CI_NAME AS R_INDIRECT_NAME_O, "

        SQLString = SQLString & " O.SD_IDENTIFY, O.TAX_CODE, O.REFERENCE, O.RV_CODE, O.RV_NAME, O.RV_ADDR, "
        SQLString = SQLString & " O.RV_ACCNT, O.RV_IDENTIFY, O.CONTENT, O.FEE_FLAG, "

        SQLString = SQLString & " O.OPERT1, TBLOPERATION1.NAME AS NAME_OPERT1, O.OPERT2, TBLOPERATION2.NAME AS NAME_OPERT2, "
        SQLString = SQLString & " O.TAD_ID, O.MAC, O.FEE_CI_ID, O.INPUT_TYPE, O.E_SIGN, C.PROCESS, "
        SQLString = SQLString & " TBLCI_LIST_2.CI_CODE AS FEE_CI_CODE, TBLCI_LIST_2.CI_NAME AS FEE_CI_NAME, "
        ' An empty column is selected here so that the loop below has a place to write the status
        ' text into each row.
        SQLString = SQLString & " '' AS STATUS_S_TRX "

        SQLString = SQLString & " FROM  TBLTRANSACTIONMSG_ORG O "
        SQLString = SQLString & " INNER JOIN TBLSERVICE_LIST ON O.TRX_TYPE = TBLSERVICE_LIST.TRX_TYPE "
        ' The cancel record is matched by the original serial number and the same transaction
        ' date, not by key.
        SQLString = SQLString & " INNER JOIN TBLCANCEL_TRX C ON O.SERIAL_NO = C.SERIAL_NO_ORG "
        SQLString = SQLString & "   AND O.TRX_DATE = C.TRX_DATE "
        SQLString = SQLString & " INNER JOIN TBLCI_LIST ON O.R_CI_ID = TBLCI_LIST.CI_ID "
        SQLString = SQLString & " INNER JOIN TBLSERVICE_LIST TBLSERVICE_LIST_1 ON C.TRX_TYPE = TBLSERVICE_LIST_1.TRX_TYPE "
        SQLString = SQLString & " INNER JOIN TBLCI_LIST TBLCI_LIST_1 ON O.O_CI_ID = TBLCI_LIST_1.CI_ID "
        SQLString = SQLString & " LEFT JOIN TBLCI_LIST TBLCI_LIST_2 ON O.FEE_CI_ID = TBLCI_LIST_2.CI_ID "
        SQLString = SQLString & " LEFT OUTER JOIN TBLCI_LIST TBLCI_LIST_3 ON O.O_INDIRECT_ID = TBLCI_LIST_3.CI_ID "
        SQLString = SQLString & " LEFT OUTER JOIN TBLCI_LIST TBLCI_LIST_4 ON O.R_INDIRECT_ID = TBLCI_LIST_4.CI_ID "
        SQLString = SQLString & " LEFT OUTER JOIN TBLOPERATION1 ON O.OPERT1 = TBLOPERATION1.OPERT1 "
        SQLString = SQLString & " LEFT OUTER JOIN TBLOPERATION2 ON O.OPERT2 = TBLOPERATION2.OPERT2 "

        ' Single quotes in the key are doubled inside the literal, so O'K becomes 'O''K'.
        SQLString = SQLString & " WHERE O.MSG_KEY = '" & Replace(i_strMSG_KEY, "'", "''") & "'"

        Dim objDAL As New clsDAL()
        Dim objDataSet As DataSet = objDAL.fcnExecQuery(SQLString)
        ' An empty result returns Nothing, which subPrint reports as VMSG38.
        If objDataSet.Tables(0).Rows.Count = 0 Then Return Nothing

        ' MSG_KEY in each row is the cancel record's key (C.MSG_KEY), so the status text describes
        ' the cancellation, not the original message.
        For Each row As DataRow In objDataSet.Tables(0).Rows
            row("STATUS_S_TRX") = clsCommon.fcnGetStatus_S_Trx(row("MSG_KEY").ToString(), "TBLCANCEL_TRX")
        Next
        Return objDataSet
    End Function

    ''' <summary>
    ''' Blanks the form to INPUT first, so every early exit below leaves an empty form with no
    ''' action enabled. Only a record that passes all lookups reaches the final subUpdateUI with its
    ''' real mode. The key is used as given and is not checked against the session list.
    ''' </summary>
    Private Sub subShowRecord(ByVal i_strMSG_KEY As String)
        Call subUpdateUI(CitadDBAction.INPUT)

        ' Lay thong tin 
        Dim objCancelFunction As New TBLCANCEL_TRXModule
        Dim arrTBLCANCEL_TRX As List(Of TBLCANCEL_TRX) = _
            objCancelFunction.GetByQueryString("FROM TBLCANCEL_TRX WHERE MSG_KEY='" & Replace(i_strMSG_KEY, "'", "''") & "'")
        ' A key with no cancel row is dropped from the session list, so counters and next/previous
        ' stop offering it.
        If arrTBLCANCEL_TRX.Count = 0 Then
            objCITADSession.Remove(i_strMSG_KEY)
            Exit Sub
        End If

        Dim objTBLCANCEL_TRX As TBLCANCEL_TRX = arrTBLCANCEL_TRX(0)
        'Check dich vu duoc khai bao cho nhan vien hien tai
        Dim serviceAccess As String = clsCommon.fcnGetServiceAccess(Session("gstrLoginID").ToString())
        ' The access test is a plain substring search for TRX_TYPE in the string returned for the
        ' user. A type that is not found stops the display with MORG100.
        If Not serviceAccess.Contains(objTBLCANCEL_TRX.TRX_TYPE) Then
            MessageBox1.Show("MORG100: " & clsCommon.fcnGetMessage("MORG100"), Global.CITAD.Common.MessageBoxType.Error)
            Exit Sub
        End If

        btnPrint.Enabled = True

        'MAC:
        If Not clsCommon.fcnCheckMAC(i_strMSG_KEY, objTBLCANCEL_TRX.TRX_STATUS.ToString(), objTBLCANCEL_TRX.PROCESS, objTBLCANCEL_TRX.MAC, Application("gstrCI_ID").ToString()) Then
            ' A MAC failure blocks printing but the fields are still shown. The identical check
            ' below keeps the mode at READ.
            MessageBox1.Show("TRXMSG4: " & clsCommon.fcnGetMessage("Trxmsg4"), Global.CITAD.Common.MessageBoxType.Error)
            btnPrint.Enabled = False
        End If

        ' Mode rules: a valid MAC with approval status gives APPROVE, or RETURN_NOT_APPROVE when
        ' e-sign is on and Session("ESIGN_IS_APPROVE") is not "1". A valid MAC with reject status,
        ' where the stored approver is the current user, gives REJECT. Everything else stays READ.
        Dim objDBAction As CitadDBAction = CitadDBAction.READ
        If clsCommon.fcnCheckMAC(objTBLCANCEL_TRX.ID, objTBLCANCEL_TRX.TRX_STATUS, objTBLCANCEL_TRX.PROCESS, objTBLCANCEL_TRX.MAC, Application("gstrCI_ID").ToString()) Then
            If clsCommon.fcnIsApproval(objTBLCANCEL_TRX.TRX_STATUS) Then
                If Me.USE_ESIGN Then
                    ' The session value is cached by fcnInitESIGN_FUNCTION on first load. For an
                    ' approver, hidESIGN_MESSAGE receives the content the client script signs into
                    ' hidESIGN_CONTENT.
                    If Session("ESIGN_IS_APPROVE").ToString() = "1" Then
                        hidESIGN_MESSAGE.Value = clsCommon.fcnMakeESIGN_CONTENT(objTBLCANCEL_TRX.ID, Application("gstrCI_ID").ToString())
                        objDBAction = CitadDBAction.APPROVE
                    Else
                        objDBAction = CitadDBAction.RETURN_NOT_APPROVE
                    End If
                Else
                    objDBAction = CitadDBAction.APPROVE
                End If
            ElseIf clsCommon.fcnIsReject(2, objTBLCANCEL_TRX.TRX_STATUS) And objTBLCANCEL_TRX.APPR_ID = Session("gstrLoginID").ToString() Then
                ' Both sides of the And are evaluated, and the record is rejectable only by the
                ' user whose ID is stored as its approver.
                objDBAction = CitadDBAction.REJECT
            End If
        End If


        Dim objTBLTRANSACTIONMSG_ORGModule As New TBLTRANSACTIONMSG_ORGModule

        ' The original message must be from the current CI date, originated by this CI and carry
        ' the cancel record's SERIAL_NO_ORG.
        Dim strWHERE As String = " FROM TBLTRANSACTIONMSG_ORG "
        strWHERE &= " WHERE TRX_DATE = '" & Application("gstrCI_Date").ToString() & "' "
        strWHERE &= "   AND O_CI_ID = " & Application("gstrCI_ID").ToString()
        strWHERE &= "   AND SERIAL_NO = '" & objTBLCANCEL_TRX.SERIAL_NO_ORG & "' "

        Dim arrTBLTRANSACTIONMSG_ORG As List(Of TBLTRANSACTIONMSG_ORG) = objTBLTRANSACTIONMSG_ORGModule.GetByQueryString(strWHERE)
        ' Leaving here skips the final subUpdateUI call, so even a record that qualified for
        ' APPROVE or REJECT stays in the cleared INPUT mode.
        If arrTBLTRANSACTIONMSG_ORG.Count = 0 Then
            Exit Sub
        End If

        Dim objServiceListModule As New TBLSERVICE_LISTModule
        Dim obj As TBLTRANSACTIONMSG_ORG = arrTBLTRANSACTIONMSG_ORG(0)

        Dim objService As TBLSERVICE_LIST = objServiceListModule.GetById(obj.TRX_TYPE)
        '//Language
        Dim sLanguage As String = Session("gstrLanguage").ToString()
        ' For any language other than these two, lblServ_Name stays empty and the code box shows
        ' the service code followed by a space.
        Select Case sLanguage
            Case "en-US" : Me.lblServ_Name.Text = objService.NAME_E
            Case "vi-VN" : Me.lblServ_Name.Text = objService.NAME_V
        End Select

        ' The service code box shows the code together with the localised name.
        Me.txtServ_Code.Text = objService.SERV_CODE & " " & Me.lblServ_Name.Text
        Dim objCiListModule As New TBLCI_LISTModule()
        Dim objCiList As TBLCI_LIST
        ' Lay ten chi nhanh

        Try
            ' Each CI lookup sits in its own empty Try. When an ID does not resolve, those fields
            ' simply stay blank from the earlier clearing and the rest of the record is still
            ' shown.
            objCiList = objCiListModule.GetById(obj.O_CI_ID)
            txtOCI_Code.Text = objCiList.CI_CODE
            lblOCI_Name.Text = objCiList.CI_NAME
        Catch
        End Try
        Try
            objCiList = objCiListModule.GetById(obj.R_CI_ID)
            txtRCI_Code.Text = objCiList.CI_CODE
            lblRCI_Name.Text = objCiList.CI_NAME
        Catch

        End Try

        txtAmount.Text = clsCommon.fcnFomatAmount(obj.AMOUNT)
        txtCurrency.Text = obj.CURRENCY
        ' String.Concat with "" turns Nothing into "", so a missing SD_TIME is skipped instead of
        ' parsed.
        If String.Concat(obj.SD_TIME, "") <> "" Then
            txtDisplaySDTime.Text = clsCommon.fcnDateExact(obj.SD_TIME).ToString("dd/MM/yyyy HH:mm:ss")
        End If
        txtRelation_No.Text = obj.RELATION_NO
        ' Starts as the transaction date as dd/MM/yyyy and is replaced by the full CREATE_TIME
        ' when one exists.
        txtDate.Text = clsCommon.fcnShortDateExact(obj.TRX_DATE).ToString("dd/MM/yyyy")
        If String.Concat(obj.CREATE_TIME, "") <> "" Then
            txtDate.Text = clsCommon.fcnDateExact(obj.CREATE_TIME).ToString("dd/MM/yyyy HH:mm:ss")
        End If

        ' The user shown depends on the original message's PROCESS: 2 shows ORIG_ID, 3 or 4 shows
        ' CONFIRM_ID, and any other value shows APPR_ID.
        Select Case obj.PROCESS.ToString()
            Case "2"
                txtUser_ID.Text = obj.ORIG_ID
            Case "3", "4"
                txtUser_ID.Text = obj.CONFIRM_ID
            Case Else
                txtUser_ID.Text = obj.APPR_ID
        End Select

        txtSerial_No.Text = obj.SERIAL_NO
        ' The status text comes from the cancel record, matching what GetDataset puts in
        ' STATUS_S_TRX.
        txtStatus.Text = clsCommon.fcnGetStatus_S_Trx(objTBLCANCEL_TRX.ID, "TBLCANCEL_TRX")

        txtCancel_Reasion.Text = objTBLCANCEL_TRX.CANCEL_REASON
        txtSD_Name.Text = obj.SD_NAME
        txtSD_Code.Text = obj.SD_CODE
        txtSD_ADDR.Text = obj.SD_ADDR
        txtSD_ACCNT.Text = obj.SD_ACCNT
        Try
            objCiList = objCiListModule.GetById(obj.O_INDIRECT_ID)
            txtO_Indirect_Code.Text = objCiList.CI_CODE
            lblO_Indirect_Name.Text = objCiList.CI_NAME
        Catch

        End Try

        txtSD_Indentify.Text = obj.SD_IDENTIFY
        txtTax_Code.Text = obj.TAX_CODE
        txtRV_Name.Text = obj.RV_NAME
        ' A receiver code found in the CI list is shown with its CI name. An unknown code is shown
        ' raw with an empty name, and an empty code leaves both blank.
        If obj.RV_CODE <> "" Then
            Dim ci_List As List(Of TBLCI_LIST) = objCiListModule.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE = '" & Replace(obj.RV_CODE, "'", "''") & "'")
            If ci_List.Count > 0 Then
                Dim ciList As TBLCI_LIST = ci_List(0)
                txtRV_Code.Text = ciList.CI_CODE
                lblRV_Code_Name.Text = ciList.CI_NAME
            Else
                txtRV_Code.Text = obj.RV_CODE
                lblRV_Code_Name.Text = ""
            End If
        End If

        txtRV_ADDR.Text = obj.RV_ADDR
        txtRV_ACCNT.Text = obj.RV_ACCNT
        Try
            objCiList = objCiListModule.GetById(obj.R_INDIRECT_ID)
            txtR_Indirect_Code.Text = objCiList.CI_CODE
            lblR_Indirect_Name.Text = objCiList.CI_NAME
        Catch

        End Try

        txtRV_Indentify.Text = obj.RV_IDENTIFY
        txtReference.Text = obj.REFERENCE
        txtContent.Text = obj.CONTENT
        txtOPRT1.Text = obj.OPERT1
        lblDisplay_OP1.Text = clsCommon.fcnGetOperationName(obj.OPERT1, 1)

        ' An OPERT2 missing from TBLOPERATION2 is read as a transaction type ID, and REFERENCE is
        ' split by fixed positions: 0–7 date, 8–12 txtLaiSuat, 13–16 txtKyHan, 17–18 currency ID,
        ' and 19 onward the valuable-paper ID. A reference shorter than 19 characters makes
        ' Substring throw, which reaches the calling handler.
        If obj.OPERT2 <> "" Then
            Dim objTRX_TYPE As TBLTRX_TYPE
            txtOPRT2.Text = obj.OPERT2

            Dim objOPERATION2 As TBLOPERATION2 = New TBLOPERATION2Module().GetById(txtOPRT2.Text)
            ' In this branch, txtReference is emptied because its content is shown in the
            ' split-out fields instead.
            If objOPERATION2 Is Nothing Then
                'MiddleWare va Intereffect
                Dim strReference As String = txtReference.Text
                txtReference.Text = ""
                Dim strTrx_Date As String = strReference.Substring(0, 8)
                ' The first eight characters are shown with slashes after the second and fourth,
                ' so "AABBCCCC" becomes "AA/BB/CCCC".
                dtpTRX_Date.Text = strTrx_Date.Substring(0, 2) & "/" & strTrx_Date.Substring(2, 2) & "/" & strTrx_Date.Substring(4, 4)
                Dim objTRX_TYPEModule As New TBLTRX_TYPEModule
                objTRX_TYPE = objTRX_TYPEModule.GetById(txtOPRT2.Text)

                txtTrxType.Text = objTRX_TYPE.ID
                Select Case Session("gstrLanguage").ToString()
                    Case "en-US" : lblTrxType.Text = objTRX_TYPE.NAME_E
                    Case Else : lblTrxType.Text = objTRX_TYPE.NAME_V
                End Select

                lblDisplay_OP2.Text = lblTrxType.Text

                ' The currency is looked up by the two characters at 17–18, and its ID and name
                ' fill the second currency box.
                txtLaiSuat.Text = strReference.Substring(8, 5)
                txtKyHan.Text = strReference.Substring(13, 4)
                Dim objCurrencyModule As New TBLCURRENCYModule
                Dim objCurrency As TBLCURRENCY
                objCurrency = objCurrencyModule.GetById(strReference.Substring(17, 2))
                txtCurrency2.Text = objCurrency.ID
                lblCurrency.Text = objCurrency.CURRENCY

                'Hien thi can cu
                If objTRX_TYPE.ID.Equals("902") Then
                    ' Only for type ID "902", the rest of the reference from index 19 to its end
                    ' is the valuable-paper ID.
                    Dim objVALUABLE_PAPERSModule As New TBLVALUABLE_PAPERSModule
                    Dim objTBLVALUABLE_PAPERS As TBLVALUABLE_PAPERS

                    objTBLVALUABLE_PAPERS = objVALUABLE_PAPERSModule.GetById(strReference.Substring(19, (strReference.Length - 19)))
                    txtValuablePapers.Text = objTBLVALUABLE_PAPERS.ID
                    Select Case Session("gstrLanguage").ToString()
                        Case "en-US" : lblValuablePapers.Text = objTBLVALUABLE_PAPERS.NAME_E
                        Case Else : lblValuablePapers.Text = objTBLVALUABLE_PAPERS.NAME_V
                    End Select
                End If
            Else
                ' A known OPERT2 just shows its operation name and leaves the interbank fields
                ' empty.
                lblDisplay_OP2.Text = objOPERATION2.NAME
            End If
        End If

        txtFee_Flag.Text = obj.FEE_FLAG

        ' Like the other CI lookups, a fee CI that does not resolve leaves the fee fields blank.
        Try
            objCiList = objCiListModule.GetById(obj.FEE_CI_ID)
            txtFeeCICode.Text = objCiList.CI_CODE
            lblFeeCIName.Text = objCiList.CI_NAME
        Catch

        End Try

        ' These hidden values outlive the postback. hidMsg_Key_TBLCANCEL_TRX is what the action
        ' handlers act on, hidMAC and hidTrx_Date are read by fcnApprove, and
        ' hidMsg_Key_TBLTRANSACTIONMSG_ORG keys the print dataset.
        hidTrx_Type.Value = obj.TRX_TYPE
        hidO_CI_ID.Value = obj.O_CI_ID
        hidTrx_Date.Value = obj.TRX_DATE
        hidR_CI_ID.Value = obj.R_CI_ID
        hidSD_Time.Value = obj.SD_TIME
        hidTrx_Status.Value = obj.TRX_STATUS
        hidO_Indirect_ID.Value = obj.O_INDIRECT_ID
        hidR_Indirect_ID.Value = obj.R_INDIRECT_ID
        hidFeeCI_ID.Value = obj.FEE_CI_ID
        hidMsg_Key_TBLCANCEL_TRX.Value = objTBLCANCEL_TRX.ID
        hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value = obj.ID

        hidTAD_ID.Value = obj.TAD_ID
        hidMAC.Value = objTBLCANCEL_TRX.MAC
        hidMsg_Type.Value = obj.MSG_TYPE
        hidInput_Type.Value = obj.INPUT_TYPE
        hidE_Sign.Value = obj.E_SIGN
        hidProcess.Value = obj.PROCESS
        hidAPPR_ID.Value = obj.APPR_ID

        'Hien thi so trang
        lblTongSo.Text = CStr(objCITADSession.IndexOf(objTBLCANCEL_TRX.ID) + 1) & "/" & CStr(objCITADSession.Count)

        ' The counter above is IndexOf plus one over Count, so the third of five keys shows "3/5"
        ' and a key missing from the list shows "0/5". The mode is never INPUT here, so this call
        ' only sets buttons and does not clear the fields just filled.
        Call subUpdateUI(objDBAction)

        ' The interbank section appears only when the reference-parsing branch filled the
        ' transaction type.
        If String.Concat(Me.txtTrxType.Text.Trim(), "") <> "" Then
            Me.fdsInterbankMarket.Visible = True
        Else
            Me.fdsInterbankMarket.Visible = False
        End If

    End Sub

    Private Sub subShowRecordByRELATION_NO(ByVal i_strRELATION_NO As Object)

    End Sub

    ''' <summary>
    ''' Lets the action handlers ignore a posted key that is no longer in the session list, for
    ''' example one that subShowRecord removed.
    ''' </summary>
    Private Function fcnIsInList(ByVal i_strMSG_KEY As String) As Boolean
        Return objCITADSession.IndexOf(i_strMSG_KEY) >= 0
    End Function

    ''' <summary>
    ''' Fills two parallel arrays of report parameter names and values. Each is grown one slot at a
    ''' time with ReDim Preserve, so index i in both always describes the same parameter. The labels
    ''' come from fcnGetMessage, and the data rows come from GetDataset.
    ''' </summary>
    Private Sub subPrint()
        'TTLNH-05
        Dim arrTenPara As String() = Nothing
        Dim arrGiaTriPara As String() = Nothing

        ' The report form code is fixed at the end as "TTLNH-05". Amount, creation time and amount
        ' in words are added only after the dataset is known to hold a row.
        ReDim Preserve arrTenPara(0)
        ReDim Preserve arrGiaTriPara(0)
        arrTenPara(0) = "prThanhToanDienTuLienNganHang"
        arrGiaTriPara(0) = clsCommon.fcnGetMessage("rptThanhToanDienTuLienNganHang").ToUpper()

        ReDim Preserve arrTenPara(1)
        ReDim Preserve arrGiaTriPara(1)
        arrTenPara(1) = "prLenhHuy_LenhThanhToan"
        arrGiaTriPara(1) = UCase(clsCommon.fcnGetMessage("rptLenhHuyLenhThanhToan"))

        ReDim Preserve arrTenPara(2)
        ReDim Preserve arrGiaTriPara(2)
        arrTenPara(2) = "prSHGiaoDich"
        arrGiaTriPara(2) = clsCommon.fcnGetMessage("rptSoHieuGiaoDich")

        ReDim Preserve arrTenPara(3)
        ReDim Preserve arrGiaTriPara(3)
        arrTenPara(3) = "prNgayLap"
        arrGiaTriPara(3) = clsCommon.fcnGetMessage("rptThoiDiemTrungTamXL")

        ReDim Preserve arrTenPara(4)
        ReDim Preserve arrGiaTriPara(4)
        arrTenPara(4) = "prGioLap"
        arrGiaTriPara(4) = clsCommon.fcnGetMessage("rptNgayGioLap")

        ReDim Preserve arrTenPara(5)
        ReDim Preserve arrGiaTriPara(5)
        arrTenPara(5) = "prNganHangGui"
        arrGiaTriPara(5) = clsCommon.fcnGetMessage("rptNganHangGui")

        ReDim Preserve arrTenPara(6)
        ReDim Preserve arrGiaTriPara(6)
        arrTenPara(6) = "prNganHangNhan"
        arrGiaTriPara(6) = clsCommon.fcnGetMessage("rptNganHangNhan")

        ReDim Preserve arrTenPara(7)
        ReDim Preserve arrGiaTriPara(7)
        arrTenPara(7) = "prNguoiPhatLenh"
        arrGiaTriPara(7) = clsCommon.fcnGetMessage("rptNguoiPhatLenh")

        ReDim Preserve arrTenPara(8)
        ReDim Preserve arrGiaTriPara(8)
        arrTenPara(8) = "prDiaChi"
        arrGiaTriPara(8) = clsCommon.fcnGetMessage("rptDiaChi")

        ReDim Preserve arrTenPara(9)
        ReDim Preserve arrGiaTriPara(9)
        arrTenPara(9) = "prTaiKhoan"
        arrGiaTriPara(9) = clsCommon.fcnGetMessage("rptTaiKhoan")

        ReDim Preserve arrTenPara(10)
        ReDim Preserve arrGiaTriPara(10)
        arrTenPara(10) = "prTaiNganHang"
        arrGiaTriPara(10) = clsCommon.fcnGetMessage("rptTaiNganHang")

        ReDim Preserve arrTenPara(11)
        ReDim Preserve arrGiaTriPara(11)
        arrTenPara(11) = "prNguoiNhanLenh"
        arrGiaTriPara(11) = clsCommon.fcnGetMessage("rptNguoiNhanLenh")

        ReDim Preserve arrTenPara(12)
        ReDim Preserve arrGiaTriPara(12)
        arrTenPara(12) = "prNoiDung"
        arrGiaTriPara(12) = clsCommon.fcnGetMessage("rptNoiDung")

        ReDim Preserve arrTenPara(13)
        ReDim Preserve arrGiaTriPara(13)
        arrTenPara(13) = "prSoTienBangSo"
        arrGiaTriPara(13) = clsCommon.fcnGetMessage("rptSoTienBangSo")

        ReDim Preserve arrTenPara(14)
        ReDim Preserve arrGiaTriPara(14)
        arrTenPara(14) = "prSoTienBangChu"
        arrGiaTriPara(14) = clsCommon.fcnGetMessage("rptSoTienBangChu")

        ReDim Preserve arrTenPara(15)
        ReDim Preserve arrGiaTriPara(15)
        arrTenPara(15) = "prLyDoHuy"
        arrGiaTriPara(15) = clsCommon.fcnGetMessage("rptLyDoHuy") & ":"

        ReDim Preserve arrTenPara(16)
        ReDim Preserve arrGiaTriPara(16)
        arrTenPara(16) = "prKQHuy"
        arrGiaTriPara(16) = clsCommon.fcnGetMessage("rptKetQuaHuy") & ":"

        ReDim Preserve arrTenPara(17)
        ReDim Preserve arrGiaTriPara(17)
        arrTenPara(17) = "prKeToan"
        arrGiaTriPara(17) = clsCommon.fcnGetMessage("rptKeToan").ToUpper()

        ReDim Preserve arrTenPara(18)
        ReDim Preserve arrGiaTriPara(18)
        arrTenPara(18) = "prKiemSoat"
        arrGiaTriPara(18) = clsCommon.fcnGetMessage("rptKiemSoat").ToUpper()

        ReDim Preserve arrTenPara(19)
        ReDim Preserve arrGiaTriPara(19)
        arrTenPara(19) = "prChuTaiKhoan"
        arrGiaTriPara(19) = clsCommon.fcnGetMessage("rptChuTaiKhoan").ToUpper()

        ' This uses the original-message key, not the cancel key. After the form is blanked that
        ' key is empty, no row matches and VMSG38 is shown.
        Dim objDataSet As DataSet = GetDataset(Me.hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value.ToString())
        If objDataSet Is Nothing Then
            Me.MessageBox1.Show("VMSG38: " & clsCommon.fcnGetMessage("Vmsg38"), Global.CITAD.Common.MessageBoxType.Error)
            Exit Sub
        End If

        ' GetDataset already returns Nothing for zero rows, so these two checks only apply to a
        ' dataset produced some other way.
        If objDataSet.Tables.Count = 0 Then
            Me.MessageBox1.Show("IGB00R31: " & clsCommon.fcnGetMessage("IGB00R31"), Global.CITAD.Common.MessageBoxType.Error)
            Exit Sub
        End If

        If objDataSet.Tables(0).Rows.Count = 0 Then
            Me.MessageBox1.Show("IGB00R31: " & clsCommon.fcnGetMessage("IGB00R31"), Global.CITAD.Common.MessageBoxType.Error)
            Exit Sub
        End If

        ReDim Preserve arrTenPara(20)
        ReDim Preserve arrGiaTriPara(20)
        arrTenPara(20) = "dataSoTienBangChu"
        ' The amount is spelled out only when it is numeric. vi-VN uses the default wording with "
        ' đồng", while every other language passes "ENGLISH" and appends " VNĐ".
        If IsNumeric(objDataSet.Tables(0).Rows(0).Item("AMOUNT").ToString()) Then
            If Session("gstrlanguage") = "vi-VN" Then
                arrGiaTriPara(20) = clsCommon.fcnFormatMoneyChar(NumberToChar.NumberToChar.fcnToChar(Decimal.Parse(objDataSet.Tables(0).Rows(0).Item("AMOUNT").ToString()))) + " đồng"
            Else
                arrGiaTriPara(20) = clsCommon.fcnFormatMoneyChar(NumberToChar.NumberToChar.fcnToChar(Decimal.Parse(objDataSet.Tables(0).Rows(0).Item("AMOUNT").ToString()), "ENGLISH")) + " VNĐ"
            End If
        Else
            arrGiaTriPara(20) = ""
        End If

        ReDim Preserve arrTenPara(21)
        ReDim Preserve arrGiaTriPara(21)
        arrTenPara(21) = "prCREATE_TIME"
        arrGiaTriPara(21) = clsCommon.fcnDateExact(objDataSet.Tables(0).Rows(0).Item("CREATE_TIME").ToString).ToString("dd/MM/yyyy HH:mm:ss")

        ReDim Preserve arrTenPara(22)
        ReDim Preserve arrGiaTriPara(22)
        arrTenPara(22) = "prAmount"
        arrGiaTriPara(22) = clsCommon.fcnFomatAmount(objDataSet.Tables(0).Rows(0).Item("AMOUNT").ToString())

        ReDim Preserve arrTenPara(23)
        ReDim Preserve arrGiaTriPara(23)
        arrTenPara(23) = "prMau05"
        arrGiaTriPara(23) = "TTLNH-05"

        ' The report page at XemBaoCao.aspx gets all its input through these Session entries,
        ' including the URL of this page.
        Session("BACKURL") = Request.Url.AbsoluteUri
        Session("Data") = objDataSet
        Session("TenPara") = arrTenPara
        Session("GiaTriPara") = arrGiaTriPara
        Session("TenBaoCao") = "rptLenhHuy_LenhThanhToan.rpt"

        ' Passing False means the response is not ended by the redirect, so no
        ' ThreadAbortException reaches btnPrint_Click's Catch.
        Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx", False)
    End Sub

    ''' <summary>
    ''' Moves to the key after the one held in hidMsg_Key_TBLCANCEL_TRX. When NextItem gives an
    ''' empty string while the list still holds keys, the first key is shown instead.
    ''' </summary>
    Private Sub subNext()
        Dim strGUID_NEXT As String

        strGUID_NEXT = objCITADSession.NextItem(Me.hidMsg_Key_TBLCANCEL_TRX.Value.Trim())
        If strGUID_NEXT.Length = 0 And objCITADSession.Count > 0 Then strGUID_NEXT = objCITADSession.Item(0)

        If strGUID_NEXT.Length > 0 Then
            Call subShowRecord(strGUID_NEXT)
        End If
    End Sub

    Private Sub subPrev()
        Dim strGUID_Pre As String

        strGUID_Pre = objCITADSession.PreviousItem(Me.hidMsg_Key_TBLCANCEL_TRX.Value.Trim())
        ' Like subNext, an empty result falls back to the first key in the list, not the last.
        If strGUID_Pre.Length = 0 And objCITADSession.Count > 0 Then strGUID_Pre = objCITADSession.Item(0)

        If strGUID_Pre.Length > 0 Then
            Call subShowRecord(strGUID_Pre)
        End If
    End Sub

#End Region ' End of Internal Function

#Region "Sub Control Event"
    ''' <summary>
    ''' The message box is wired to the ScriptManager and the key list is rebuilt on every request,
    ''' before any handler runs. E-sign initialisation and the first display happen only on the
    ''' first load. Postbacks rely on the hidden fields and the button handlers.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.MessageBox1.ScriptManager1 = ScriptManager1
        objCITADSession = New CitadSession(C_arrID)

        If clsCommon.fcnGetENVControl("USE_ESIGN") = "1" Then
            Me.USE_ESIGN = True
        End If

        If Not Page.IsPostBack() Then
            Try
                If Me.USE_ESIGN Then
                    Call fcnInitESIGN_FUNCTION()
                End If
                If objCITADSession.Count > 0 Then
                    Call subShowRecord(objCITADSession.Item(0))
                Else
                    Call subUpdateUI(CitadDBAction.INPUT)
                End If
            Catch ex As Exception
                ' Any failure during the first display, including the e-sign setup, is reported
                ' only as MSG001.
                Me.MessageBox1.Show("MSG001: " & clsCommon.fcnGetMessage("MSG001"), Global.CITAD.Common.MessageBoxType.Error)
            End Try
        End If
    End Sub

    Protected Sub btnApprove_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' The trimmed hidden key must be non-empty and still in the session list before the
            ' approval runs. Failures thrown by the action become MSG001.
            If Not Me.hidMsg_Key_TBLCANCEL_TRX.Value.ToString.Trim = "" AndAlso fcnIsInList(Me.hidMsg_Key_TBLCANCEL_TRX.Value.ToString.Trim()) Then
                Call fcnApprove(Me.hidMsg_Key_TBLCANCEL_TRX.Value.ToString.Trim())
            End If
        Catch ex As Exception
            Me.MessageBox1.Show("MSG001: " & clsCommon.fcnGetMessage("MSG001"), Global.CITAD.Common.MessageBoxType.Error)
        End Try
    End Sub

    Protected Sub btnReject_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' The same key guard as approval. fcnReject then checks the MAC and reject status
            ' again against the stored row.
            If Not Me.hidMsg_Key_TBLCANCEL_TRX.Value.ToString.Trim = "" AndAlso fcnIsInList(Me.hidMsg_Key_TBLCANCEL_TRX.Value.ToString.Trim()) Then
                Call fcnReject(Me.hidMsg_Key_TBLCANCEL_TRX.Value.ToString.Trim())
            End If
        Catch ex As Exception
            Me.MessageBox1.Show("MSG001: " & clsCommon.fcnGetMessage("MSG001"), Global.CITAD.Common.MessageBoxType.Error)
        End Try
    End Sub

    Protected Sub btnReturn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' The same key guard as approval. fcnReturn then checks the MAC and approval status
            ' again against the stored row.
            If Not Me.hidMsg_Key_TBLCANCEL_TRX.Value.ToString.Trim = "" AndAlso fcnIsInList(Me.hidMsg_Key_TBLCANCEL_TRX.Value.ToString.Trim()) Then
                Call fcnReturn(Me.hidMsg_Key_TBLCANCEL_TRX.Value.ToString.Trim())
            End If
        Catch ex As Exception
            Me.MessageBox1.Show("MSG001: " & clsCommon.fcnGetMessage("MSG001"), Global.CITAD.Common.MessageBoxType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Print failures, for example a date that does not parse in the dataset, surface as MSG001.
    ''' </summary>
    Protected Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Call subPrint()
        Catch ex As Exception
            Me.MessageBox1.Show("MSG001: " & clsCommon.fcnGetMessage("MSG001"), Global.CITAD.Common.MessageBoxType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Errors while showing the next record, such as a reference too short to split, surface as
    ''' MSG001.
    ''' </summary>
    Protected Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Call subNext()
        Catch ex As Exception
            Me.MessageBox1.Show("MSG001: " & clsCommon.fcnGetMessage("MSG001"), Global.CITAD.Common.MessageBoxType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The same error handling as moving to the next record.
    ''' </summary>
    Protected Sub btnPrevios_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Call subPrev()
        Catch ex As Exception
            Me.MessageBox1.Show("MSG001: " & clsCommon.fcnGetMessage("MSG001"), Global.CITAD.Common.MessageBoxType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The key list is disposed before leaving for AppCancel.aspx. False keeps the response from
    ''' being ended by the redirect.
    ''' </summary>
    Protected Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        objCITADSession.Dispose()
        Response.Redirect("AppCancel.aspx", False)
    End Sub

    Protected Sub txtRelation_No_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Call subShowRecordByRELATION_NO(txtRelation_No.Text)
    End Sub

    ''' <summary>
    ''' Sets both culture and UI culture from Session("gstrLanguage") before the page is processed.
    ''' Every exception is swallowed, so an invalid culture name leaves the thread culture unchanged
    ''' and also skips the base InitializeCulture call.
    ''' </summary>
    Protected Overrides Sub InitializeCulture()
        Try
            If Not Session("gstrLanguage") Is Nothing Then
                Dim language As String = Session("gstrLanguage").ToString()
                Dim culture As New System.Globalization.CultureInfo(language)
                Thread.CurrentThread.CurrentCulture = culture
                Thread.CurrentThread.CurrentUICulture = culture
            End If
            MyBase.InitializeCulture()
        Catch ex As Exception

        End Try

    End Sub

    'Khoi tao su dung esign
    Private Sub fcnInitESIGN_FUNCTION()
        ' Checks whether the user may sign approvals and prepares client-side signing; it runs
        ' only on first load when USE_ESIGN is on. The result is cached in Session, and each code
        ' from -1 to -5 shows its own message. Only the value 1 keeps the approve button usable,
        ' with its click routed through fcnSign.
        Dim strUserId As String, strCIID As String, strCurrentDate As String
        'Kiem tra nguoi dung co quyen duyet hay ko
        strUserId = Session("gstrLoginID").ToString()
        strCIID = Application("gstrCI_ID").ToString()
        strCurrentDate = Application("gstrCI_Date").ToString()

        ' The check runs once per session; later loads reuse the cached result. subShowRecord
        ' compares the same value as the text "1".
        If Session("ESIGN_IS_APPROVE") = Nothing Then
            Session("ESIGN_IS_APPROVE") = clsCommon.fcnIsApprove_ESIGN(strUserId, strCIID)
        End If

        Select Case Session("ESIGN_IS_APPROVE")
            Case -1
                Me.MessageBox1.Show("MSG275: " & clsCommon.fcnGetMessage("MSG275"), Global.CITAD.Common.MessageBoxType.Error)
            Case -2
                Me.MessageBox1.Show("MSG276: " & clsCommon.fcnGetMessage("MSG276"), Global.CITAD.Common.MessageBoxType.Error)
            Case -3
                Me.MessageBox1.Show("MSG271: " & clsCommon.fcnGetMessage("MSG271"), Global.CITAD.Common.MessageBoxType.Error)
            Case -4
                Me.MessageBox1.Show("MSG272: " & clsCommon.fcnGetMessage("MSG272"), Global.CITAD.Common.MessageBoxType.Error)
            Case -5
                Me.MessageBox1.Show("MSG273: " & clsCommon.fcnGetMessage("MSG273"), Global.CITAD.Common.MessageBoxType.Error)
        End Select

        ' Any result other than 1 makes the approve button's client click return false, and no
        ' signing scripts are registered.
        If Session("ESIGN_IS_APPROVE") <> 1 Then
            Me.btnApprove.Attributes.Add("onclick", "return false")
            Exit Sub
        End If

        'Thuc hien dang ky ham
        ClientScript.RegisterStartupScript(GetType(Page), "CreatObjIKEY", clsCommon.fcnGetIKEY_OBJECT(Me.Request))
        ' The approve postback now goes through the client function fcnSign first, which is what
        ' fills hidESIGN_CONTENT before fcnApprove reads it.
        Me.btnApprove.Attributes.Add("onclick", "return fcnSign();")

        ' The service-code access flag for this login is passed into the generated signing
        ' function.
        Dim isCancelAuthorize As Boolean = clsCommon.fcnGetSERV_CODE_Access(Session("gstrLoginID").ToString(), 32, "PV")
        ' The generated script is told the client IDs of hidESIGN_MESSAGE and hidESIGN_CONTENT.
        ' This links the content written by subShowRecord to the signature read by fcnApprove.
        Dim strCommand As String = clsCommon.fcnRegisterFunctionSIGN(strUserId, strCIID, strCurrentDate, Me.hidESIGN_MESSAGE.ClientID, Me.hidESIGN_CONTENT.ClientID, isCancelAuthorize)

        ClientScript.RegisterStartupScript(GetType(Page), "JS_function", strCommand)
    End Sub

#End Region
End Class
End Namespace
