Imports System.Collections.Generic
Imports CITAD.Common
Imports CITAD.Common.clsCommon
Imports CITAD.Core.Domain
Imports CITAD.Data
Imports CITAD.Web.clsApproveTransaction

Namespace CITAD.WEB.VB
Partial Public Class PAD_Approve
    Inherits System.Web.UI.Page

#Region "Members"
    ''' <summary>
    ''' Page objects are rebuilt on each request, so this flag starts False every time. Page_Load
    ''' sets it to True when the "USE_ESIGN" environment control is "1", before any button handler
    ''' or subShowRecord reads it.
    ''' </summary>
    Private USE_ESIGN As Boolean = False
    '============================================================================================================================================================
    Private objDAL As New clsDAL
    ''' <summary>
    ''' Used to load original messages by HQL fragment, both for display and when finding a reply's
    ''' original. In subReturn its Update is issued between the BeginTransaction and Commit calls
    ''' made on mdlTBLPRE_AUTH_DEBITX.
    ''' </summary>
    Private mdlTBLTRANSACTIONMSG_ORG As New TBLTRANSACTIONMSG_ORGModule
    ''' <summary>
    ''' Holds the reply records. Its BeginTransaction, Commit and Rollback calls bracket all the
    ''' writes in subReturn.
    ''' </summary>
    Private mdlTBLPRE_AUTH_DEBITX As New TBLPRE_AUTH_DEBITXModule
    '============================================================================================================================================================
    Private mdlTBLSERVICE_LIST As New TBLSERVICE_LISTModule
    '============================================================================================================================================================
    Private mdlTBLCI_LIST As New TBLCI_LISTModule
    '============================================================================================================================================================
    Private mdlTBLOPERATION1 As New TBLOPERATION1Module
    Private mdlTBLOPERATION2 As New TBLOPERATION2Module
    '============================================================================================================================================================
    Private objCITADSession As CITADSession
    ''' <summary>
    ''' Key handed to the CITADSession constructor. The resulting object supplies the ordered list
    ''' of original message keys that this page browses: Item(0) is the first record, IndexOf and
    ''' Count build the "n/total" label, and PreviousItem and NextItem drive navigation.
    ''' </summary>
    Private Const C_arrID As String = "arrID_DuyetTraLoiLenhChuyenNoDenKhongXacNhan"
    ''' <summary>
    ''' subUpdateUI turns each value into button states. INPUT clears the form and disables both
    ''' buttons, READ disables both, MODIFY enables both, and RETURN_NOT_APPROVE enables only
    ''' Reject.
    ''' </summary>
    Private Enum CitadDBAction
        INPUT                    ' Lap lenh moi
        MODIFY                   ' Sua lenh tra loi da nhap
        RETURN_NOT_APPROVE       ' Sau khi hoan tra - khong duyet
        READ                     ' Thao tac Tim kiem/Xem lai
    End Enum
#End Region

#Region "Methods"
    '============================ CHUC NANG GUI TRA LOI LENH CHUYEN NO DEN KHI CHUA CO THONG TIN XAC NHAN ====================================
    Private Sub subApprove(ByVal i_strMSG_KEY As String, ByVal i_strMSG_KEY_ORG As String)
        ' Approval is delegated to clsApproveTransaction. The MAC passed in is the one
        ' subShowRecord stored in hidMAC for the displayed reply, so the call works on the record
        ' the user was shown. Afterwards the original is reloaded so the buttons match the new
        ' status.
        Try
            Dim objApprove As New clsApproveTransaction
            Dim strErrorMsg As String = ""
            ' Filled in the browser by the signing script that fcnInitESIGN_FUNCTION registers.
            ' With e-sign on, this is the signed form of hidESIGN_MESSAGE.
            Dim strEsignContent As String = hidESIGN_CONTENT.Value
            Dim USER_CERT As String = ""
            If USE_ESIGN = True Then
                ' With e-sign on, empty content means the user did not sign. The method stops with
                ' MSG262 before anything is sent for approval.
                If strEsignContent.Length = 0 Then
                    MessageBox1.Show("MSG262: " & fcnGetMessage("MSG262"), MessageBoxType.Info)
                    Exit Sub
                Else
                    ' The certificate ID is looked up only when e-sign is on. Otherwise USER_CERT
                    ' stays empty and adds nothing to the content built below.
                    USER_CERT = fcnGetUSER_CERT(Session("gstrLoginID").ToString(), Application("gstrCI_ID").ToString()).ID
                End If
            End If
            ' Appends the CI business date, the current time as HHmmss, and the certificate ID.
            ' For example, at 14:05:09 with certificate ID "C7", the result is the signed content,
            ' then the CI date text, then "140509C7".
            strEsignContent = strEsignContent & Application("gstrCI_Date").ToString() & Date.Now.ToString("HHmmss") & USER_CERT
            ' On failure the text returned in strErrorMsg is shown as is, and the record is not
            ' reloaded, so the form keeps the state it had before the click.
            If objApprove.fcnApprovePRE_AUTH_DEBITX(i_strMSG_KEY, hidMAC.Value, Session("gstrLoginID").ToString(), strEsignContent, strErrorMsg) = False Then
                MessageBox1.Show(strErrorMsg)
                Exit Sub
            Else
                ' Reloads by the original message key, not the reply key, because subShowRecord
                ' starts from TBLTRANSACTIONMSG_ORG and finds the reply from it.
                subShowRecord(i_strMSG_KEY_ORG)
            End If
        Catch ex As Exception
            ' Rethrown to btnApprove_Click, which turns any exception into the generic MSG001 box.
            Throw ex
        End Try
    End Sub
    '================================================================ XU LY  TRA LOI  ==============================================================
    Private Sub subReturn(ByVal i_strMsgKey As String)
        Try
            ' The transaction opens before any check. Each early exit below therefore calls
            ' Rollback itself, and the Catch rolls back on any exception.
            mdlTBLPRE_AUTH_DEBITX.BeginTransaction()
            Dim objTBLPRE_AUTH_DEBITX As New TBLPRE_AUTH_DEBITX
            Dim objTBLTRANSACTIONMSG_ORG As New TBLTRANSACTIONMSG_ORG
            Dim lstrAuthDebitxOrg As New List(Of TBLTRANSACTIONMSG_ORG)
            '-------------------------------------------------------------------------------------------------------------------
            objTBLPRE_AUTH_DEBITX = mdlTBLPRE_AUTH_DEBITX.GetById(i_strMsgKey)
            ' The reply may be gone since the page was rendered. The form is cleared with INPUT,
            ' which also empties the hidden keys, so both buttons stay inert until another record
            ' is loaded.
            If objTBLPRE_AUTH_DEBITX Is Nothing Then
                MessageBox1.Show("TRXMSG4: " & fcnGetMessage("Trxmsg4"), MessageBoxType.Question)
                subUpdateUI(CitadDBAction.INPUT)
                mdlTBLPRE_AUTH_DEBITX.Rollback()
                Exit Sub
            End If
            '-------------------------------------------------------------------------------------------------------------------
            If clsCommon.fcnIsApproval(objTBLPRE_AUTH_DEBITX.TRX_STATUS) = False Then
                ' The status is checked again on the server with the same fcnIsApproval test that
                ' subShowRecord used to enable the buttons. This is because the status can change
                ' between rendering and the click.
                MessageBox1.Show("MORG127: " + clsCommon.fcnGetMessage("MORG127"), MessageBoxType.Question)
                mdlTBLPRE_AUTH_DEBITX.Rollback()
                Exit Sub
            End If
            '-------------------------------------------------------------------------------------------------------------------
            objTBLPRE_AUTH_DEBITX.TRX_STATUS = objTBLPRE_AUTH_DEBITX.TRX_STATUS.Substring(0, 4) & "1000" & "0000" & objTBLPRE_AUTH_DEBITX.TRX_STATUS.Substring(12, 3)
            ' The reason typed by the user arrives through a hidden field. It is passed through
            ' fcnFomatContent, the same formatter subShowRecord applies to the message content.
            objTBLPRE_AUTH_DEBITX.MSG_REASON = clsCommon.fcnFomatContent(hidReason.Value)
            objTBLPRE_AUTH_DEBITX.APPR_ID = Session("gstrLoginID").ToString()
            ' APPR_TIME joins the CI business date from Application state with the wall-clock
            ' HHmmss, the same date-plus-time form used for the e-sign content in subApprove.
            objTBLPRE_AUTH_DEBITX.APPR_TIME = Application("gstrCI_Date").ToString() & Date.Now.ToString("HHmmss")
            objTBLPRE_AUTH_DEBITX.PROCESS = 6                  ' Chua duyet
            mdlTBLPRE_AUTH_DEBITX.Update(objTBLPRE_AUTH_DEBITX)
            ' The status, reason and process are flushed before the MAC step. That step builds its
            ' message from the record ID alone, not from this in-memory object.
            mdlTBLPRE_AUTH_DEBITX.Flush()
            '-------------------------------------------------------------------------------------------------------------------
            Dim strMassage As String = clsCommon.fcnMakeMessage(objTBLPRE_AUTH_DEBITX.ID)
            ' The MAC covers the message text, the status and the process. All three have just
            ' changed, so it is recomputed and then written by a second Update and Flush.
            objTBLPRE_AUTH_DEBITX.MAC = clsCommon.fcnCreateMAC(strMassage, objTBLPRE_AUTH_DEBITX.TRX_STATUS, CInt(objTBLPRE_AUTH_DEBITX.PROCESS))
            mdlTBLPRE_AUTH_DEBITX.Update(objTBLPRE_AUTH_DEBITX)
            mdlTBLPRE_AUTH_DEBITX.Flush()
            '-------------------------------------------------------------------------------------------------------------------
            NHibernateSessionManager.Instance.GetSession().Delete("FROM TBLMESSAGE_QUEUE WHERE MSG_KEY = '" & Replace(objTBLPRE_AUTH_DEBITX.ID, "'", "''") & "' ")
            ' The audit entry records the new status, the new MAC and the exact message text the
            ' MAC was computed from. It is written after the queue entry for this key is deleted.
            clsCommon.fcnAudit(objTBLPRE_AUTH_DEBITX.ID, objTBLPRE_AUTH_DEBITX.O_CI_ID_ORG, Session("gstrLoginID").ToString(), 6, _
            Application("gstrCI_Date").ToString(), objTBLPRE_AUTH_DEBITX.TRX_STATUS, objTBLPRE_AUTH_DEBITX.MAC, strMassage, objTBLPRE_AUTH_DEBITX.REJECT_REASON, "F", _
            objTBLPRE_AUTH_DEBITX.PROCESS, objTBLPRE_AUTH_DEBITX.SERIAL_NO, objTBLPRE_AUTH_DEBITX.TRX_DATE_ORG, objTBLPRE_AUTH_DEBITX.TRX_TYPE)
            '-------------------------------------------------------------------------------------------------------------------
            Dim strSQL As String = ""
            ' The reply stores its original's identity in SERIAL_NO_ORG, TRX_DATE_ORG and
            ' O_CI_ID_ORG. This query reverses the lookup that subShowRecord makes. O_CI_ID is
            ' concatenated unquoted as a number, while the string values have any single quote
            ' doubled to stay inside the HQL literal.
            strSQL = strSQL & " FROM TBLTRANSACTIONMSG_ORG "
            strSQL = strSQL & " WHERE SERIAL_NO = '" & Replace(objTBLPRE_AUTH_DEBITX.SERIAL_NO_ORG, "'", "''") & "' "
            strSQL = strSQL & "     AND TRX_DATE = '" & Replace(objTBLPRE_AUTH_DEBITX.TRX_DATE_ORG, "'", "''") & "' "
            strSQL = strSQL & "     AND O_CI_ID = " & objTBLPRE_AUTH_DEBITX.O_CI_ID_ORG.ToString()
            lstrAuthDebitxOrg = mdlTBLTRANSACTIONMSG_ORG.GetByQueryString(strSQL)
            If lstrAuthDebitxOrg.Count = 0 Then
                Exit Sub
            End If
            '---------------------------------------------------------------------------------------------------------------
            objTBLTRANSACTIONMSG_ORG = lstrAuthDebitxOrg.Item(0)
            ' The original's PROCESS changes, so its MAC is rebuilt over its own message, status
            ' and new process value. This overload of fcnMakeMessage takes the object itself
            ' rather than an ID.
            objTBLTRANSACTIONMSG_ORG.PROCESS = 12
            objTBLTRANSACTIONMSG_ORG.MAC = clsCommon.fcnCreateMAC(clsCommon.fcnMakeMessage(objTBLTRANSACTIONMSG_ORG), objTBLTRANSACTIONMSG_ORG.TRX_STATUS, CInt(objTBLTRANSACTIONMSG_ORG.PROCESS))
            mdlTBLTRANSACTIONMSG_ORG.Update(objTBLTRANSACTIONMSG_ORG) 'Update trang thai thong bao goc sang tra loi
            '---------------------------------------------------------------------------------------------------------------
            mdlTBLPRE_AUTH_DEBITX.Commit()
            ' Redisplays by the original's key, so the form now shows the updated reply and the
            ' button state that fits its new status.
            subShowRecord(objTBLTRANSACTIONMSG_ORG.ID)
        Catch ex As Exception
            ' Any exception after BeginTransaction undoes the uncommitted writes of this
            ' transaction before being rethrown to btnReject_Click.
            mdlTBLPRE_AUTH_DEBITX.Rollback()
            Throw ex
        End Try
    End Sub
    '----------------------------------------------------------------------------------------------------------------------------------------------------
    '                                                           HIEN THI TRA LOI DEN TAI KHONG XAC NHAN NO
    '----------------------------------------------------------------------------------------------------------------------------------------------------
    Private Sub subShowRecord(ByVal i_strMsgKey As String)
        Try
            ' The form is reset first, with every field cleared, hidden keys emptied and both
            ' buttons disabled. Any exit below therefore leaves nothing actionable, and fields
            ' skipped by conditions, such as the fee bank or operation codes, show empty instead
            ' of keeping the previous record's values.
            subUpdateUI(CitadDBAction.INPUT)
            Dim lstrAuthDebitxOrg As New List(Of TBLTRANSACTIONMSG_ORG)
            Dim objAuth_DebitX As New TBLPRE_AUTH_DEBITX
            Dim objTBLTRANSACTIONMSG_ORG As New TBLTRANSACTIONMSG_ORG
            Dim lobjTBLCI_LIST As New TBLCI_LIST
            Dim lobjTBLSERVICE_LIST As New TBLSERVICE_LIST
            '-----------------------------------------------------------------------------------------------------------------------------------------------
            Dim strSQL As String = ""
            ' Looks up the original by MSG_KEY and uses the first match. If nothing matches, the
            ' form stays cleared.
            strSQL = strSQL & " FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY = '" & Replace(i_strMsgKey, "'", "''") & "' "
            lstrAuthDebitxOrg = mdlTBLTRANSACTIONMSG_ORG.GetByQueryString(strSQL)
            If lstrAuthDebitxOrg.Count = 0 Then
                Exit Sub
            End If
            '===============================================================================================================================================
            objTBLTRANSACTIONMSG_ORG = lstrAuthDebitxOrg.Item(0)
            ' TRX_TYPE is the service-list key. Only "en-US" and "vi-VN" fill the name label; any
            ' other session language leaves it empty.
            lobjTBLSERVICE_LIST = mdlTBLSERVICE_LIST.GetById(objTBLTRANSACTIONMSG_ORG.TRX_TYPE)
            txtTrx_Type.Text = lobjTBLSERVICE_LIST.SERV_CODE                ' Ma nghiep vu
            Select Case Session("gstrLanguage").ToString()
                Case "en-US"
                    lblTrx_TypeName.Text = lobjTBLSERVICE_LIST.NAME_E
                Case "vi-VN"
                    lblTrx_TypeName.Text = lobjTBLSERVICE_LIST.NAME_V
            End Select
            '-----------------------SO TIEN---------------------------------------------------------------
            txtAmount.Text = clsCommon.fcnFomatAmount(objTBLTRANSACTIONMSG_ORG.AMOUNT)       '  So tien
            txtCurrency.Text = objTBLTRANSACTIONMSG_ORG.CURRENCY                            ' Tien te
            '-----------------------------------------------------------------------------------------------------
            If objTBLTRANSACTIONMSG_ORG.SD_TIME & "" <> "" Then
                txtDisplaySDTime.Text = clsCommon.fcnDateExact(objTBLTRANSACTIONMSG_ORG.SD_TIME & "").ToString("dd/MM/yyyy HH:mm:ss") '  Ngay gio gui
            End If
            If objTBLTRANSACTIONMSG_ORG.CREATE_TIME & "" <> "" Then
                txtDate.Text = clsCommon.fcnDateExact(objTBLTRANSACTIONMSG_ORG.CREATE_TIME).ToString("dd/MM/yyyy HH:mm:ss")   ' Ngay gio chu phat sinh
            End If
            txtSerial_No.Text = objTBLTRANSACTIONMSG_ORG.SERIAL_NO                  '   So tham chieu
            '----------------------------------------------------thong tin ngan hang gui------------------------------------------------------
            txtSD_Name.Text = objTBLTRANSACTIONMSG_ORG.SD_NAME                      ' Ngan hang tra tien
            txtSD_Code.Text = objTBLTRANSACTIONMSG_ORG.SD_CODE
            txtSD_ADDR.Text = objTBLTRANSACTIONMSG_ORG.SD_ADDR
            txtSD_ACCNT.Text = objTBLTRANSACTIONMSG_ORG.SD_ACCNT
            lobjTBLCI_LIST = mdlTBLCI_LIST.GetById(objTBLTRANSACTIONMSG_ORG.O_INDIRECT_ID)
            txtO_Indirect_Code.Text = lobjTBLCI_LIST.CI_CODE             '  Ma ngan hang gian tiep gui
            lblO_Indirect_Name.Text = lobjTBLCI_LIST.CI_NAME                 '  Ten ngan hang gian tiep gui
            txtSD_Indentify.Text = objTBLTRANSACTIONMSG_ORG.SD_IDENTIFY               '  So pelroro danh
            txtTax_Code.Text = objTBLTRANSACTIONMSG_ORG.TAX_CODE                         '  Ma so thue
            '----------------------------------------------------------- thong tin ngan hang nhan ------------------------------------
            txtRV_Name.Text = objTBLTRANSACTIONMSG_ORG.RV_NAME                       '  Ten ngan hang nhan tra lai
            txtRV_Code.Text = objTBLTRANSACTIONMSG_ORG.RV_CODE
            txtRV_ADDR.Text = objTBLTRANSACTIONMSG_ORG.RV_ADDR                       '  Dia chi
            txtRV_ACCNT.Text = objTBLTRANSACTIONMSG_ORG.RV_ACCNT                   ' Tai khoan kiem soat tien gui
            lobjTBLCI_LIST = mdlTBLCI_LIST.GetById(objTBLTRANSACTIONMSG_ORG.R_INDIRECT_ID)
            txtR_Indirect_Code.Text = lobjTBLCI_LIST.CI_CODE           ' Ma ngan hang gian tiep nhan
            lblR_Indirect_Name.Text = lobjTBLCI_LIST.CI_NAME           '( Ten ngan hang GT nhan)
            txtRV_Indentify.Text = objTBLTRANSACTIONMSG_ORG.RV_IDENTIFY  '  So pelroro danh
            txtReference.Text = objTBLTRANSACTIONMSG_ORG.REFERENCE          ' So tham chieu
            txtContent.Text = clsCommon.fcnFomatContent(objTBLTRANSACTIONMSG_ORG.CONTENT)              '   Noi dung
            '-------------------------------Thong tin thu phi --------------------------------------
            If objTBLTRANSACTIONMSG_ORG.OPERT1 & "" <> "" Then
                txtOPRT1.Text = objTBLTRANSACTIONMSG_ORG.OPERT1     '  Phuong thuc thu phi
                lblDisplay_OP1.Text = clsCommon.fcnGetOperationName(objTBLTRANSACTIONMSG_ORG.OPERT1, 1)
            End If
            If objTBLTRANSACTIONMSG_ORG.OPERT2 & "" <> "" Then
                txtOPRT2.Text = objTBLTRANSACTIONMSG_ORG.OPERT2
                lblDisplay_OP2.Text = clsCommon.fcnGetOperationName(objTBLTRANSACTIONMSG_ORG.OPERT2, 2)
            End If
            '----------------------------------------
            txtFee_Flag.Text = objTBLTRANSACTIONMSG_ORG.FEE_FLAG        '  Engoai bang phi
            ' A fee bank is looked up only when FEE_CI_ID is neither empty nor "0". Both values
            ' leave the fee bank fields blank.
            If objTBLTRANSACTIONMSG_ORG.FEE_CI_ID.ToString & "" <> "" And _
                objTBLTRANSACTIONMSG_ORG.FEE_CI_ID.ToString & "" <> "0" Then
                lobjTBLCI_LIST = mdlTBLCI_LIST.GetById(objTBLTRANSACTIONMSG_ORG.FEE_CI_ID)
                txtFeeCICode.Text = lobjTBLCI_LIST.CI_CODE              ' Ma ngan hang bo phi
                lblFeeCIName.Text = lobjTBLCI_LIST.CI_NAME              ' Ten ngan hang bo phi
            End If
            '------------------------------------------------------------------------------------------------------------------------------------
            hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value = objTBLTRANSACTIONMSG_ORG.ID
            '------------------------------------------------------------------------------------------------------------------------------------
            lblTongSo.Text = (objCITADSession.IndexOf(objTBLTRANSACTIONMSG_ORG.ID) + 1).ToString() + "/" + objCITADSession.Count.ToString()
            ' Finds the reply for this original by the original's serial number, transaction date
            ' and sending CI. The position label above is 1-based; for example, IndexOf 2 in a
            ' list of 5 shows "3/5".
            strSQL = ""
            strSQL = strSQL & " FROM TBLPRE_AUTH_DEBITX "
            strSQL = strSQL & " WHERE SERIAL_NO_ORG = '" & Replace(objTBLTRANSACTIONMSG_ORG.SERIAL_NO, "'", "''") & "' "
            strSQL = strSQL & "     AND TRX_DATE_ORG = '" & Replace(objTBLTRANSACTIONMSG_ORG.TRX_DATE, "'", "''") & "' "
            strSQL = strSQL & "     AND O_CI_ID_ORG = " & objTBLTRANSACTIONMSG_ORG.O_CI_ID.ToString()
            Dim lstrPRE_AUTH_DEBITX As List(Of TBLPRE_AUTH_DEBITX) = mdlTBLPRE_AUTH_DEBITX.GetByQueryString(strSQL)
            ' No reply exists yet. The branch data come from the original: PROCESS "7" shows
            ' APPR_IN_ID and any other value shows APPR_ID. The buttons are then left disabled
            ' through READ.
            If lstrPRE_AUTH_DEBITX.Count = 0 Then
                Select Case objTBLTRANSACTIONMSG_ORG.PROCESS.ToString()
                    Case "7"  'THONG BAO GOC CHO DUYET
                        txtUser_ID.Text = objTBLTRANSACTIONMSG_ORG.APPR_IN_ID
                    Case Else
                        txtUser_ID.Text = objTBLTRANSACTIONMSG_ORG.APPR_ID
                End Select
                '---------------------------------------------------------------------------------------------------------------------------------
                txtStatus.Text = clsCommon.fcnGetStatus_S_Trx(objTBLTRANSACTIONMSG_ORG.ID, "TBLTRANSACTIONMSG_ORG")         '  Yeu cau xac nhan
                lobjTBLCI_LIST = mdlTBLCI_LIST.GetById(objTBLTRANSACTIONMSG_ORG.O_CI_ID)
                txtO_CI_Code.Text = lobjTBLCI_LIST.CI_CODE            ' Ma chi nhanh gui
                lblO_CI_Name.Text = lobjTBLCI_LIST.CI_NAME            '(Ten Chi nhanh gui)
                lobjTBLCI_LIST = mdlTBLCI_LIST.GetById(objTBLTRANSACTIONMSG_ORG.R_CI_ID)
                txtR_CI_Code.Text = lobjTBLCI_LIST.CI_CODE            ' Ma chi nhanh nhan
                lblR_CI_Name.Text = lobjTBLCI_LIST.CI_NAME            '(Ten Chi nhanh nhan)
                subUpdateUI(CitadDBAction.READ)               ' show ket qua nhung chua thao tac tra loi lan nao
                Exit Sub
            End If
            ' When several replies match, only the first is used here. fcnGetPRE_AUTH_DEBITX_Key
            ' makes the same choice, so both sides agree on the key.
            objAuth_DebitX = lstrPRE_AUTH_DEBITX.Item(0)
            '---------------------------------------------------------------------------------------------------------------------------
            ' Kiem tra thong diep Duyet tra loi hay tu choi tra loi 
            '-------------------------------------------------------------------------------------------------------------------------
            lobjTBLCI_LIST = mdlTBLCI_LIST.GetById(objAuth_DebitX.O_CI_ID)
            txtO_CI_Code.Text = lobjTBLCI_LIST.CI_CODE          ' Ma chi nhanh gui
            lblO_CI_Name.Text = lobjTBLCI_LIST.CI_NAME          '(Ten Chi nhanh gui)
            lobjTBLCI_LIST = mdlTBLCI_LIST.GetById(objAuth_DebitX.R_CI_ID)
            txtR_CI_Code.Text = lobjTBLCI_LIST.CI_CODE          ' Ma chi nhanh nhan
            lblR_CI_Name.Text = lobjTBLCI_LIST.CI_NAME          '(Ten Chi nhanh nhan)
            ' The first two characters of the reply key set the radios: "LA" or "HA" mean accept,
            ' and "LU" or "HU" mean reject. For any other prefix, rdbReject stays unchecked from
            ' the INPUT reset and rdbAccept keeps its prior state.
            Select Case objAuth_DebitX.ID.Substring(0, 2)
                Case "LA", "HA"
                    rdbAccept.Checked = True
                    rdbReject.Checked = Not (rdbAccept.Checked)
                Case "LU", "HU"
                    rdbReject.Checked = True
                    rdbAccept.Checked = Not (rdbReject.Checked)
            End Select
            ' PROCESS above 3 shows the approver and lower values show the originator. For
            ' example, a reply that subReturn set to PROCESS 6 shows APPR_ID.
            If objAuth_DebitX.PROCESS > 3 Then
                txtUser_ID.Text = objAuth_DebitX.APPR_ID
            Else
                txtUser_ID.Text = objAuth_DebitX.ORIG_ID
            End If
            txtStatus.Text = clsCommon.fcnGetStatus_S_Trx(objAuth_DebitX.ID, "TBLPRE_AUTH_DEBITX")
            txtReject_Reasion.Text = objAuth_DebitX.REJECT_REASON
            ' These two hidden fields are what the buttons act on. btnApprove_Click and
            ' btnReject_Click compare the key with a server-side lookup, and subApprove sends the
            ' MAC with the approval.
            hidMsg_Key_TBLPRE_AUTH_DEBITX.Value = objAuth_DebitX.ID
            hidMAC.Value = objAuth_DebitX.MAC
            '------------------------------------------------------------------------------------------------------------
            'Kiem tra, cap nhat trang thai cho avtion
            '------------------------------------------------------------------------------------------------------------
            If clsCommon.fcnIsApproval(objAuth_DebitX.TRX_STATUS) = True Then    '*2 XXX2 XXX2 
                If USE_ESIGN = True Then
                    ' Relies on fcnInitESIGN_FUNCTION having stored this session value during the
                    ' first load of the page.
                    If Session("ESIGN_IS_APPROVE").ToString() = "1" Then
                        hidESIGN_MESSAGE.Value = clsCommon.fcnMakeESIGN_CONTENT(objAuth_DebitX.ID)
                        subUpdateUI(CitadDBAction.MODIFY)
                    Else
                        subUpdateUI(CitadDBAction.RETURN_NOT_APPROVE)    ' Khong cho xac nhan
                    End If
                Else
                    subUpdateUI(CitadDBAction.MODIFY)   'Cho phep sua vi van no chua cho xac nhan
                End If
            Else
                ' A reply that no longer passes fcnIsApproval is shown read-only.
                subUpdateUI(CitadDBAction.READ)  ' show ket qua  da thao tac tra loi  
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Maps each CitadDBAction value to button states. INPUT also blanks every displayed field and
    ''' hidden field, so it serves as the reset step at the start of subShowRecord.
    ''' </summary>
    Private Sub subUpdateUI(ByVal i_Action As CitadDBAction)
        Select Case i_Action
            Case CitadDBAction.INPUT
                btnApprove.Enabled = False
                btnReject.Enabled = False
                rdbReject.Checked = False

                txtTrx_Type.Text = ""
                lblTrx_TypeName.Text = ""
                txtO_CI_Code.Text = ""               '  Ma chi nhanh gui
                lblO_CI_Name.Text = ""
                txtR_CI_Code.Text = ""                '  Ma chi nhanh nhan
                lblR_CI_Name.Text = ""
                txtAmount.Text = ""
                txtCurrency.Text = ""
                txtDisplaySDTime.Text = ""
                txtDate.Text = ""
                txtUser_ID.Text = ""
                txtSerial_No.Text = "" '  So tham chieu
                txtStatus.Text = ""
                txtReject_Reasion.Text = ""
                txtSD_Name.Text = ""              ' Ngan hang tra tien
                txtSD_Code.Text = ""
                txtSD_ADDR.Text = ""
                txtSD_ACCNT.Text = ""
                txtO_Indirect_Code.Text = ""              '    Ma ngan hang gian tiep gui
                lblO_Indirect_Name.Text = ""                  '    Ten ngan hang gian tiep gui
                txtSD_Indentify.Text = ""
                txtTax_Code.Text = ""                   '  Ma so thue
                txtRV_Name.Text = ""                  '  Ten ngan hang nhan tra lai
                txtRV_Code.Text = ""
                txtRV_ADDR.Text = ""                  '  Dia chi
                txtRV_ACCNT.Text = ""                  ' Tai khoan kiem soat tien gui
                txtR_Indirect_Code.Text = ""          '' Ma ngan hang gian tiep nhan
                lblR_Indirect_Name.Text = ""           '' Ten ngan hang GT nhan
                txtRV_Indentify.Text = ""            '  So pelroro danh
                txtReference.Text = ""               ' So tham chieu
                txtContent.Text = ""              '   Noi dung

                'thong tin thu phi
                txtOPRT1.Text = ""
                lblDisplay_OP1.Text = ""
                txtOPRT2.Text = ""   '  Phuong thuc thu phi
                lblDisplay_OP2.Text = ""
                txtFee_Flag.Text = ""        '  Engoai bang phi
                txtFeeCICode.Text = ""        '  Ma ngan hang bo phi
                lblFeeCIName.Text = ""      '   Ten ngan hang bo phi
                hidTrx_Type.Value = ""         '  Ma nghiep vu
                hidO_CI_ID.Value = ""                '  Chi nhanh gui
                hidTrx_Date.Value = ""        '  Ngay gio chu phat sinh
                hidR_CI_ID.Value = ""  '    Ma chi nhanh nhan
                hidSD_Time.Value = ""        '  Ngay gio gui
                hidTrx_Status.Value = ""    '  Yeu cau xac nhan
                hidO_Indirect_ID.Value = ""
                hidR_Indirect_ID.Value = ""
                hidFeeCI_ID.Value = ""      '   Ma chi nhanh bo phi
                ' Emptying these keys makes btnApprove_Click and btnReject_Click do nothing, since
                ' both require a non-empty reply key, until subShowRecord loads a reply again.
                hidMsg_Key_TBLPRE_AUTH_DEBITX.Value = ""
                hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value = ""
                hidTAD_ID.Value = ""
                hidMAC.Value = ""
                hidMsg_Type.Value = ""
                hidInput_Type.Value = ""
                hidE_Sign.Value = ""  '  Esign
                hidProcess.Value = ""
            Case CitadDBAction.READ
                btnApprove.Enabled = False
                btnReject.Enabled = False
            Case CitadDBAction.MODIFY
                btnApprove.Enabled = True
                btnReject.Enabled = True
            Case CitadDBAction.RETURN_NOT_APPROVE
                btnApprove.Enabled = False ' khong cho xac nhan duyet tra loi
                btnReject.Enabled = True
        End Select
    End Sub
    ''' <summary>
    ''' Derives the reply key on the server from the posted original key. It returns "" when the key
    ''' is empty, is not in the browse list, has no original row, or has no reply. Callers act only
    ''' when the result equals the reply key held in the hidden field.
    ''' </summary>
    Private Function fcnGetPRE_AUTH_DEBITX_Key(ByVal i_strMsgKeyOrg As String) As String
        ' IndexOf below zero means the posted key is not one of the records this session lists.
        ' Such a key is treated as having no reply.
        If i_strMsgKeyOrg.Length = 0 OrElse objCITADSession.IndexOf(i_strMsgKeyOrg) < 0 Then
            Return ""
        End If
        Dim strSQL As String = " FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY = '" & Replace(i_strMsgKeyOrg, "'", "''") & "' "
        Dim lstrOrg As List(Of TBLTRANSACTIONMSG_ORG) = mdlTBLTRANSACTIONMSG_ORG.GetByQueryString(strSQL)
        If lstrOrg.Count = 0 Then
            Return ""
        End If
        Dim objOrg As TBLTRANSACTIONMSG_ORG = lstrOrg.Item(0)
        strSQL = ""
        strSQL = strSQL & " FROM TBLPRE_AUTH_DEBITX "
        strSQL = strSQL & " WHERE SERIAL_NO_ORG = '" & Replace(objOrg.SERIAL_NO, "'", "''") & "' "
        strSQL = strSQL & "     AND TRX_DATE_ORG = '" & Replace(objOrg.TRX_DATE, "'", "''") & "' "
        strSQL = strSQL & "     AND O_CI_ID_ORG = " & objOrg.O_CI_ID.ToString()
        Dim lstrDebitx As List(Of TBLPRE_AUTH_DEBITX) = mdlTBLPRE_AUTH_DEBITX.GetByQueryString(strSQL)
        If lstrDebitx.Count = 0 Then
            Return ""
        End If
        Return lstrDebitx.Item(0).ID
    End Function
    Private Sub subPrevious()
        Try
            Dim strMsgKey As String = objCITADSession.PreviousItem(hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value)
            ' When PreviousItem gives an empty key and the list has entries, the first entry is
            ' shown instead. An empty list leaves the form unchanged.
            If strMsgKey.Length = 0 And objCITADSession.Count > 0 Then
                strMsgKey = objCITADSession.Item(0)
            End If
            If strMsgKey.Length > 0 Then
                subShowRecord(strMsgKey)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Sub subNext()
        Try
            Dim strMsgKey As String = objCITADSession.NextItem(hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value)
            ' Works like subPrevious: an empty result from NextItem falls back to the list's first
            ' entry.
            If strMsgKey.Length = 0 And objCITADSession.Count > 0 Then
                strMsgKey = objCITADSession.Item(0)
            End If
            If strMsgKey.Length > 0 Then
                subShowRecord(strMsgKey)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region "Event"
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The browse list is rebuilt from C_arrID on every request, including postbacks, before
        ' any handler uses it.
        objCITADSession = New CITADSession(C_arrID)
        'Kiem tra Cau hinh su dung ESign
        If clsCommon.fcnGetENVControl("USE_ESIGN") = "1" Then
            USE_ESIGN = True
        End If
        '-------------------------------------------------------------------------------------------------------------------------------------------------------
        ' neu la thao tac cap nhat thi moi kiem tra nhap 
        '--------------------------------------------------------------------------------------------------------------------------------------------------------
        If Not Page.IsPostBack Then
            ' Runs only on first load: prepares e-sign, then shows the first listed record. Later
            ' postbacks rely on the hidden fields that subShowRecord filled.
            Try
                Dim key As String
                If USE_ESIGN = True Then
                    fcnInitESIGN_FUNCTION()
                End If
                ' An empty browse list shows DBMSG21 and nothing is displayed, so both buttons
                ' keep the state set in the page markup.
                If objCITADSession.Count = 0 Then
                    MessageBox1.Show("DBMSG21: " & fcnGetMessage("Dbmsg21"), MessageBoxType.Question)
                    Exit Sub
                End If
                key = objCITADSession.Item(0)
                subShowRecord(key)
            Catch ex As Exception
                ' Any failure during first load, including from subShowRecord, is reduced to the
                ' generic MSG001 box.
                MessageBox1.Show("MSG001: " & fcnGetMessage("MSG001"), MessageBoxType.Error)
            End Try
        End If
    End Sub
    Protected Sub btnApprove_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Both keys must be present. The server-derived reply key must also match the one
            ' displayed before subApprove runs, so a stale or altered hidden value leads to no
            ' action.
            If hidMsg_Key_TBLPRE_AUTH_DEBITX.Value.Length > 0 Then
                Dim strMsgKey As String = fcnGetPRE_AUTH_DEBITX_Key(hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value)
                If strMsgKey.Length > 0 AndAlso strMsgKey = hidMsg_Key_TBLPRE_AUTH_DEBITX.Value Then
                    subApprove(strMsgKey, hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value)
                End If
            End If
        Catch ex As Exception
            MessageBox1.Show("MSG001: " & fcnGetMessage("MSG001"), MessageBoxType.Error)
        End Try
    End Sub
    Protected Sub btnReject_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If hidMsg_Key_TBLPRE_AUTH_DEBITX.Value.Length > 0 Then
                Dim strMsgKey As String = fcnGetPRE_AUTH_DEBITX_Key(hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value)
                ' The same key match as Approve guards the call to subReturn. A mismatch or an
                ' empty key does nothing and shows no message.
                If strMsgKey.Length > 0 AndAlso strMsgKey = hidMsg_Key_TBLPRE_AUTH_DEBITX.Value Then
                    subReturn(strMsgKey)
                End If
            End If
        Catch ex As Exception
            MessageBox1.Show("MSG001: " & fcnGetMessage("MSG001"), MessageBoxType.Error)
        End Try
    End Sub
    Protected Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            subNext()
        Catch ex As Exception
            MessageBox1.Show("MSG001: " & fcnGetMessage("MSG001"), MessageBoxType.Error)
        End Try
    End Sub
    Protected Sub btnPrevios_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            subPrevious()
        Catch ex As Exception
            MessageBox1.Show("MSG001: " & fcnGetMessage("MSG001"), MessageBoxType.Error)
        End Try
    End Sub
    '---------------------------------------------------------------------------------------------------------------------------------
    Protected Sub BtnClose1_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The browse list is disposed before leaving. Redirect with False does not end the
        ' response by throwing, so the method completes normally.
        objCITADSession.Dispose()
        Response.Redirect("Trx_PAD_A.aspx", False)
    End Sub
    '----------------------------------------------------------------
    Protected Overrides Sub InitializeCulture()
        ' The thread culture and UI culture are set from the session language before the base
        ' class runs. Any exception, such as an unknown culture name, is swallowed, and the
        ' default culture stays in place.
        Try
            Dim language As String
            Dim culture As System.Globalization.CultureInfo
            If Not (Session("gstrLanguage") Is Nothing) Then
                language = Session("gstrLanguage").ToString()
                culture = New System.Globalization.CultureInfo(language)
                System.Threading.Thread.CurrentThread.CurrentCulture = culture
                System.Threading.Thread.CurrentThread.CurrentUICulture = culture
            End If
            MyBase.InitializeCulture()
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "ESIGN FUNCTION"
    ''' <summary>
    ''' Sets up e-sign for this user and CI. The check result is cached in the session, its error
    ''' codes are mapped to messages, and then the Approve button is either blocked on the client or
    ''' wired to the signing script.
    ''' </summary>
    Private Sub fcnInitESIGN_FUNCTION()
        Dim USER_ID As String = Session("gstrLoginID").ToString()
        Dim CI_ID As String = Application("gstrCI_ID").ToString()
        Dim CI_DATE As String = Application("gstrCI_Date").ToString()
        '------------------------------------------------------------------------
        If Session("ESIGN_IS_APPROVE") = Nothing Then
            Session("ESIGN_IS_APPROVE") = clsCommon.fcnIsApprove_ESIGN(USER_ID, CI_ID)
        End If
        ' Codes -1 to -5 each show their own error. The value 1 and any other code show nothing
        ' here.
        Select Case Session("ESIGN_IS_APPROVE")
            Case -1
                MessageBox1.Show("MSG275: " & fcnGetMessage("MSG275"), MessageBoxType.Error)       ' Huy
            Case -2
                MessageBox1.Show("MSG276: " & fcnGetMessage("MSG276"), MessageBoxType.Error)     '     USER_OWNER khong khop
            Case -3
                MessageBox1.Show("MSG271: " & fcnGetMessage("MSG271"), MessageBoxType.Error)      '    het han
            Case -4
                MessageBox1.Show("MSG272: " & fcnGetMessage("MSG272"), MessageBoxType.Error)       '   Cho duyet
            Case -5
                MessageBox1.Show("MSG273: " & fcnGetMessage("MSG273"), MessageBoxType.Error)       '   tu choi
        End Select

        '-----------------------------------------------------------------------------------
        If Session("ESIGN_IS_APPROVE") <> 1 Then
            btnApprove.Attributes.Add("onclick", "return false")
        Else
            ClientScript.RegisterStartupScript(GetType(System.Web.UI.Page), "CreatObjIKEY", clsCommon.fcnGetIKEY_OBJECT(Request))
            btnApprove.Attributes.Add("onclick", "return fcnSign();")
            Dim CHECK_TBLSERVICE As Boolean = clsCommon.fcnGetSERV_CODE_Access(Session("gstrLoginID").ToString(), 45, "PV")
            ' The sign function receives the client IDs of hidESIGN_MESSAGE and hidESIGN_CONTENT.
            ' These are the fields subShowRecord fills with content to sign and subApprove reads
            ' back, along with the service access flag computed above.
            Dim strJS_function As String = clsCommon.fcnRegisterFunctionSIGN(USER_ID, CI_ID, CI_DATE, hidESIGN_MESSAGE.ClientID, hidESIGN_CONTENT.ClientID, CHECK_TBLSERVICE)
            ClientScript.RegisterStartupScript(GetType(System.Web.UI.Page), "JS_function", strJS_function)
        End If
    End Sub
#End Region
End Class
End Namespace
