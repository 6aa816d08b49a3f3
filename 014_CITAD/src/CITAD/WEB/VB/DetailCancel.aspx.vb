Imports CITAD.Data
Imports CITAD.Common
Imports CITAD.Core.Domain
Imports System.Data
Imports System.Globalization

Namespace CITAD.WEB.VB
Partial Class DetailCancel
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' subShowRecord tests a stored RESPONSE_CODE against this comma-joined text with
    ''' String.Contains. This is a substring test on the whole string, not a match against each
    ''' entry, so a code counts as listed whenever its characters appear anywhere in the text. When
    ''' a cancel row can no longer be edited but its code is found here, the form stays in mode "1".
    ''' </summary>
    Private Const C_CANCEL_DELETE_RES_CODE As String = "2304,2325,2324,2315,2305,2313,2341,2309,XXXX,2320,2202,2201,2331,2327,2326,2XXX,2211,2202,2213"
#Region "Private declare variables"
    ''' <summary>
    ''' Shared data access object used by fcnIsCCondition and fcnIsCancelableOrg. ShowCancel_Trx,
    ''' subShowRecordByRELATION_NO and fcnIsCanceled each create their own local clsDAL instead.
    ''' </summary>
    Private objDAL As New clsDAL
    ''' <summary>
    ''' Only subShowRecord reads through this field. fcnSave_Trx, fcnUpdate_Trx and fcnDelete each
    ''' declare a local variable with the same name, so every write uses a fresh module and its own
    ''' transaction.
    ''' </summary>
    Private mdlTBLCANCEL_TRX As New TBLCANCEL_TRXModule
    ''' <summary>
    ''' Used by fcnSave_Trx to turn the "HC"/"LC" service code into the TRX_TYPE id stored on the
    ''' new cancel row.
    ''' </summary>
    Private mdlTBLSERVICE_LIST As New TBLSERVICE_LISTModule
    ''' <summary>
    ''' Used by fcnSave_Trx to load the original row, whose SERIAL_NO and O_CI_ID are copied onto
    ''' the cancel row and into the audit entry.
    ''' </summary>
    Private mdlTBLTRANSACTIONMSG_ORG As New TBLTRANSACTIONMSG_ORGModule
    Private Enum CitadDBAction
        INPUT
        MODIFY
        DELETE
        READ
        NOTSET
    End Enum
#End Region

#Region "Private functions"

    ''' <summary>
    ''' Returns True only when two database checks both pass, and shows its own warning when either
    ''' fails. The first check needs the character at position 8 (1-based in SQL) of the original's
    ''' TRX_STATUS to be '1'. The second needs characters 2 to 4 of RESPONSE_CODE to fall outside
    ''' the listed set, and the first 8 characters of TRX_DATE to equal the working date. Any
    ''' exception, such as a query failure, returns False and shows no message.
    ''' </summary>
    Private Function fcnIsCCondition(ByVal StrMsg_Key As String) As Boolean
        Try
            Dim StrSubstr, StrNvl, StrQuery As String
            Dim ds As DataSet
            ' SQL Server and Oracle name the substring and null-replacement functions differently,
            ' so the names are chosen here and spliced into the query text.
            If objDAL.DataBaseType = eDataBaseType.ORACLE Then
                StrSubstr = "SUBSTR"
                StrNvl = "NVL"
            Else
                StrSubstr = "SUBSTRING"
                StrNvl = "ISNULL"
            End If
            ' Doubling single quotes keeps the key inside its SQL string literal. No rows means
            ' the status character checked here is not '1', which produces TRXMSG66.
            StrQuery = "Select TRX_STATUS FROM TBLTRANSACTIONMSG_ORG " & _
                       " WHERE (" + StrSubstr + "(TRX_STATUS, 8, 1) = '1') " & _
                       "AND MSG_KEY = '" & Replace(StrMsg_Key, "'", "''") & "'"
            ds = objDAL.fcnExecQuery(StrQuery)
            If ds.Tables(0).Rows.Count = 0 Then
                MessageBox1.Show("TRXMSG66: " + clsCommon.fcnGetMessage("Trxmsg66"), Global.CITAD.Common.MessageBoxType.Warning)
                Return False
            End If
            ' Example: a RESPONSE_CODE of "X000" gives "000", which is in the list, so no row
            ' comes back and TRXMSG65 appears. On SQL Server a null code becomes '' and passes NOT
            ' IN. On Oracle '' is itself NULL, so NOT IN gives unknown and the row is dropped.
            StrQuery = "Select RESPONSE_CODE FROM TBLTRANSACTIONMSG_ORG " & _
                        " WHERE (" + StrSubstr + "(" + StrNvl + "(RESPONSE_CODE,''), 2, 3) " & _
                        "NOT IN ('000', '001', '340', '201', '203', '204', '205', '206', " & _
                        "'207', '220', '222', '223', '230', '304', '402')) " & _
                        "AND MSG_KEY = '" & Replace(StrMsg_Key, "'", "''") & "'" & _
                        " AND " + StrSubstr + "(TRX_DATE,1,8) = '" & Application("gstrCI_Date").ToString & "'"
            ds = objDAL.fcnExecQuery(StrQuery)
            If ds.Tables(0).Rows.Count = 0 Then
                MessageBox1.Show("TRXMSG65: " + clsCommon.fcnGetMessage("Trxmsg65"), Global.CITAD.Common.MessageBoxType.Warning)
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Gate used before a cancel row is inserted. The original must exist with this key, belong to
    ''' the logged-in institution and carry exactly the working date. The user must have access to
    ''' its type. Then fcnIsCCondition must pass. Each failure shows its own warning and returns
    ''' False.
    ''' </summary>
    Private Function fcnIsCancelableOrg(ByVal i_strMSG_KEY_ORG As String) As Boolean
        Dim strQuery As String
        Dim dts As DataSet
        strQuery = " SELECT MSG_KEY FROM TBLTRANSACTIONMSG_ORG "
        strQuery &= " WHERE MSG_KEY = '" & Replace(i_strMSG_KEY_ORG, "'", "''") & "' "
        strQuery &= "   AND O_CI_ID = '" & Application("gstrCI_ID").ToString & "' "
        strQuery &= "   AND TRX_DATE = '" & Application("gstrCI_Date").ToString & "'"
        dts = objDAL.fcnExecQuery(strQuery)
        ' This filter compares the whole TRX_DATE with the working date, while fcnIsCCondition
        ' compares only its first 8 characters.
        If dts.Tables(0).Rows.Count = 0 Then
            MessageBox1.Show("TRXMSG72: " + clsCommon.fcnGetMessage("Trxmsg72"), Global.CITAD.Common.MessageBoxType.Warning)
            Return False
        End If
        Dim strAccessTRX_TYPE As String
        ' fcnGetAccessTRX_TYPE returns a string. Access is granted when the first two characters
        ' of the MSG_KEY (for example "HC") occur anywhere in it. A key shorter than two
        ' characters makes Substring throw, and the caller's Catch handles it.
        strAccessTRX_TYPE = clsCommon.fcnGetAccessTRX_TYPE("HC,LC", Session("gstrLoginID").ToString)
        If strAccessTRX_TYPE.Contains(dts.Tables(0).Rows(0)("MSG_KEY").ToString.Substring(0, 2)) = False Then
            MessageBox1.Show("MORG100: " + clsCommon.fcnGetMessage("MORG100"), Global.CITAD.Common.MessageBoxType.Warning)
            Return False
        End If
        Return fcnIsCCondition(dts.Tables(0).Rows(0)("MSG_KEY").ToString)
    End Function

    ''' <summary>
    ''' Insert new Tran
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fcnSave_Trx(ByVal i_strMSG_KEY As String, Optional ByVal ShowMess As Boolean = True) As Boolean

        ' Inserts a cancel row for the original key and returns True after it commits. The local
        ' module starts a transaction, and every early return rolls it back. When ShowMess is
        ' False, the empty-reason check is skipped; btnSave_Click has already run fcnValidForm. On
        ' success the new pair is added to the session list and ShowCancel_Trx reloads the form
        ' from the database.
        Dim mdlTBLCANCEL_TRX As New TBLCANCEL_TRXModule
        Dim lstTBLSERVICE_LIST As List(Of TBLSERVICE_LIST)
        Dim objTBLTRANSACTIONMSG_ORG As Object
        Dim oTBLCANCEL_TRX As TBLCANCEL_TRX
        Dim al As ArrayList
        Dim strMessage As Object
        Dim strTRX_STATUS As String

        Dim strLC_HC As String

        Try
            mdlTBLCANCEL_TRX.BeginTransaction()
            If ShowMess And txtCancel_Reasion.Text.Trim = "" Then
                MessageBox1.Show("MNUMSG14: " + clsCommon.fcnGetMessage("MNUmsg14"), Global.CITAD.Common.MessageBoxType.Warning)
                mdlTBLCANCEL_TRX.Rollback()
                Return False
            End If
            ' fcnIsCancelableOrg shows its own warning, so this branch only rolls back.
            If Not fcnIsCancelableOrg(i_strMSG_KEY) Then
                mdlTBLCANCEL_TRX.Rollback()
                Return False
            End If
            ' The result is typed as Object, so SERIAL_NO and O_CI_ID are read below through late
            ' binding. A missing row raises an exception there, which the Catch turns into a
            ' rollback and SVMSG15.
            objTBLTRANSACTIONMSG_ORG = mdlTBLTRANSACTIONMSG_ORG.GetById(i_strMSG_KEY)
            'Create  instance
            oTBLCANCEL_TRX = New TBLCANCEL_TRX
            ' The stored status is the 12-character base followed by a 3-character suffix chosen
            ' by service level. Example: a high-service key prefix gives "110000000100" & "000" =
            ' "110000000100000". fcnUpdate_Trx rebuilds the same value.
            strTRX_STATUS = "110000000100"
            If clsCommon.fcnIsHighService(i_strMSG_KEY.Substring(0, 2)) Then
                strLC_HC = "HC"
                strTRX_STATUS &= "000"
            Else
                strLC_HC = "LC"
                strTRX_STATUS &= "100"
            End If

            ' The working date is read as yyyyMMdd elsewhere on this page, so Substring(2, 2)
            ' passes the last two digits of its year to the key generator together with "HC" or
            ' "LC".
            oTBLCANCEL_TRX.ID = clsCommon.fcnCreateKey(strLC_HC, Application("gstrCI_Date").Substring(2, 2))
            ' The first matching TBLSERVICE_LIST row supplies TRX_TYPE. If none matches, indexing
            ' (0) throws, and the transaction is rolled back with SVMSG15.
            lstTBLSERVICE_LIST = mdlTBLSERVICE_LIST.GetByQueryString("from TBLSERVICE_LIST where SERV_CODE = '" & strLC_HC & "'")
            oTBLCANCEL_TRX.TRX_TYPE = lstTBLSERVICE_LIST(0).ID
            oTBLCANCEL_TRX.TRX_STATUS = strTRX_STATUS
            oTBLCANCEL_TRX.MSG_TYPE = "0200"

            oTBLCANCEL_TRX.TRX_DATE = Application("gstrCI_Date").ToString
            ' TRX_DATE (8 characters) plus the server's current HHmmss gives a 14-character
            ' CREATE_TIME.
            oTBLCANCEL_TRX.CREATE_TIME = oTBLCANCEL_TRX.TRX_DATE & Format(Now, "HHmmss")
            oTBLCANCEL_TRX.SERIAL_NO = clsCommon.fcnCreateSerialNo(Application("gstrCI_Date").ToString, Application("gstrTAD_Code").ToString)
            oTBLCANCEL_TRX.SERIAL_NO_ORG = objTBLTRANSACTIONMSG_ORG.SERIAL_NO
            oTBLCANCEL_TRX.ORIG_ID = Session("gstrLoginID").ToString
            oTBLCANCEL_TRX.PROCESS = 3
            oTBLCANCEL_TRX.CANCEL_REASON = txtCancel_Reasion.Text.Trim
            ' Order matters. The row is saved and flushed first, then the message and MAC are
            ' built from its ID, then a second Save and Flush writes the MAC. Everything runs in
            ' the one transaction, so a failure at any step rolls back both writes.
            mdlTBLCANCEL_TRX.Save(oTBLCANCEL_TRX)
            mdlTBLCANCEL_TRX.Flush()
            strMessage = clsCommon.fcnMakeMessage(oTBLCANCEL_TRX.ID, Application("gstrCI_ID").ToString)
            oTBLCANCEL_TRX.MAC = clsCommon.fcnCreateMAC(strMessage, oTBLCANCEL_TRX.TRX_STATUS, oTBLCANCEL_TRX.PROCESS)
            mdlTBLCANCEL_TRX.Save(oTBLCANCEL_TRX)
            mdlTBLCANCEL_TRX.Flush()
            ' Audit action 1 is recorded with flag "F"; fcnUpdate_Trx uses action 2 and fcnDelete
            ' uses action 5 with flag "T". This call takes the institution from the original row's
            ' O_CI_ID.
            clsCommon.fcnAudit(oTBLCANCEL_TRX.ID, objTBLTRANSACTIONMSG_ORG.O_CI_ID, oTBLCANCEL_TRX.ORIG_ID, Long.Parse("1"), oTBLCANCEL_TRX.TRX_DATE, oTBLCANCEL_TRX.TRX_STATUS, oTBLCANCEL_TRX.MAC, strMessage, "", _
                               "F", oTBLCANCEL_TRX.PROCESS, oTBLCANCEL_TRX.SERIAL_NO, oTBLCANCEL_TRX.TRX_DATE, oTBLCANCEL_TRX.TRX_TYPE)
            ' Each session entry is a two-element array {original MSG_KEY, new cancel ID}. Both
            ' branches add it the same way; the first branch only creates the list first. The pair
            ' is appended without a duplicate check, because btnSave_Click refuses to insert when
            ' fcnIsCanceled already finds a cancel row.
            Dim al2(1) As String
            al = Session("TaoLenhHuyGiaoDich_MsgKey")
            If al Is Nothing Then
                al = New ArrayList
                al2(0) = hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value.ToString
                al2(1) = oTBLCANCEL_TRX.ID
                al.Add(al2)
            Else
                al2(0) = hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value.ToString
                al2(1) = oTBLCANCEL_TRX.ID
                al.Add(al2)
            End If
            txtStatus.Text = clsCommon.fcnGetStatus_S_Trx(oTBLCANCEL_TRX.ID, "TBLCANCEL_TRX")
            Session("TaoLenhHuyGiaoDich_MsgKey") = al
            ' The commit comes before ShowCancel_Trx so that its fresh queries find the new cancel
            ' row. It then switches the form to mode "1" and fills hidMsg_Key_TBLCANCEL_TRX.
            mdlTBLCANCEL_TRX.Commit()
            ShowCancel_Trx(hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value)
            Return True
        Catch ex As Exception
            ' A failure after BeginTransaction rolls back, shows SVMSG15 and returns False instead
            ' of rethrowing, so btnSave_Click does not update the label or hidden key.
            mdlTBLCANCEL_TRX.Rollback()
            MessageBox1.Show("SVMSG15: " + clsCommon.fcnGetMessage("SVMSG15"), Global.CITAD.Common.MessageBoxType.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Edit Tran
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fcnUpdate_Trx(ByVal i_strMSG_KEY As String) As Boolean
        ' Updates the reason of an existing cancel row inside a local transaction. Four checks run
        ' in order before anything is written: the row still exists, its stored MAC verifies,
        ' fcnIsEdit accepts its status, and the logged-in user created it. Each failure shows
        ' TRXMSG4, rolls back and returns False. Other exceptions roll back and are rethrown to
        ' btnSave_Click, which shows MSG001.
        Dim mdlTBLCANCEL_TRX As New TBLCANCEL_TRXModule
        Try
            mdlTBLCANCEL_TRX.BeginTransaction()
            'Click button Save
            ' - Kiem tra tran thanh toan da bi xoa chua?
            '   + Neu tran bi xoa: Thong bao: "Giao dich khong phu hop!" (TRXMSG4)
            Dim oTBLCANCEL_TRX As New TBLCANCEL_TRX
            Dim strMessage As String
            oTBLCANCEL_TRX = mdlTBLCANCEL_TRX.GetById(i_strMSG_KEY, True)
            If oTBLCANCEL_TRX Is Nothing Then
                MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), Global.CITAD.Common.MessageBoxType.Warning)
                ' A vanished row resets the form to new-entry mode, while the other failures
                ' reload the original with ShowCancel_Trx. subNew only touches controls and
                ' session state, so calling it before Rollback does not affect the transaction.
                subNew()
                mdlTBLCANCEL_TRX.Rollback()
                Return False
            End If
            ' - Kiem tra MAC voi mat giao dich
            If Not clsCommon.fcnCheckMAC(oTBLCANCEL_TRX.ID, oTBLCANCEL_TRX.TRX_STATUS, oTBLCANCEL_TRX.PROCESS, oTBLCANCEL_TRX.MAC, Application("gstrCI_ID").ToString) Then
                MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), Global.CITAD.Common.MessageBoxType.Warning)
                ShowCancel_Trx(hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value)
                mdlTBLCANCEL_TRX.Rollback()
                Return False
            End If
            ' - Kiem tra mat giao dich co the sua duoc
            If Not clsCommon.fcnIsEdit(1, oTBLCANCEL_TRX.TRX_STATUS) Then
                MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), Global.CITAD.Common.MessageBoxType.Warning)
                ShowCancel_Trx(hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value)
                mdlTBLCANCEL_TRX.Rollback()
                Return False
            End If
            ' - Nguoi sua phai la nguoi tao
            If oTBLCANCEL_TRX.ORIG_ID <> Session("gstrLoginID").ToString Then
                MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), Global.CITAD.Common.MessageBoxType.Warning)
                ShowCancel_Trx(hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value)
                mdlTBLCANCEL_TRX.Rollback()
                Return False
            End If
            ' Status and PROCESS are reset to the values fcnSave_Trx writes, so an edited row
            ' returns to the same stage as a newly created one. Here the service level is looked
            ' up from the stored TRX_TYPE instead of the key prefix.
            oTBLCANCEL_TRX.TRX_STATUS = "110000000100"
            If clsCommon.fcnIsHighServiceByID(oTBLCANCEL_TRX.TRX_TYPE) Then
                oTBLCANCEL_TRX.TRX_STATUS &= "000"
            Else
                oTBLCANCEL_TRX.TRX_STATUS &= "100"
            End If
            oTBLCANCEL_TRX.PROCESS = 3
            oTBLCANCEL_TRX.CANCEL_REASON = txtCancel_Reasion.Text.Trim
            ' The same update, flush, re-MAC, update sequence as the insert path: the MAC is
            ' recomputed because the status and process it covers were just rewritten.
            mdlTBLCANCEL_TRX.Update(oTBLCANCEL_TRX)
            mdlTBLCANCEL_TRX.Flush()
            strMessage = clsCommon.fcnMakeMessage(oTBLCANCEL_TRX.ID, Application("gstrCI_ID").ToString)
            oTBLCANCEL_TRX.MAC = clsCommon.fcnCreateMAC(strMessage, oTBLCANCEL_TRX.TRX_STATUS, oTBLCANCEL_TRX.PROCESS)
            mdlTBLCANCEL_TRX.Update(oTBLCANCEL_TRX)
            mdlTBLCANCEL_TRX.Flush()
            ' This call takes the institution from Application("gstrCI_ID") through Long.Parse, so
            ' a non-numeric value throws and rolls back the whole update.
            clsCommon.fcnAudit(oTBLCANCEL_TRX.ID, Long.Parse(Application("gstrCI_ID").ToString), Session("gstrLoginID").ToString, CLng("2"), _
                               oTBLCANCEL_TRX.TRX_DATE, oTBLCANCEL_TRX.TRX_STATUS, oTBLCANCEL_TRX.MAC, strMessage, "", "F", _
                               oTBLCANCEL_TRX.PROCESS, oTBLCANCEL_TRX.SERIAL_NO, oTBLCANCEL_TRX.TRX_DATE, oTBLCANCEL_TRX.TRX_TYPE)
            mdlTBLCANCEL_TRX.Commit()
            'Hiển thị giao dịch
            ShowCancel_Trx(hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value)
            Return True
        Catch ex As Exception
            mdlTBLCANCEL_TRX.Rollback()
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Delete Tran
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub fcnDelete(ByVal i_strMSG_KEY As String)
        ' Deletes a cancel row after the same four checks as fcnUpdate_Trx (exists, MAC, editable
        ' status, same creator), then writes a delete audit entry and commits. After the commit it
        ' redraws the original, removes the pair from the session list and moves to the next
        ' remaining entry. Exceptions roll back and are rethrown to btnDelete_Click, which shows
        ' MSG001.
        Dim mdlTBLCANCEL_TRX As New TBLCANCEL_TRXModule
        Try
            mdlTBLCANCEL_TRX.BeginTransaction()
            ' - Kiem tra tran thanh toan da bi xoa chua?
            '   + Neu tran bi xoa: Thong bao: "Giao dich khong phu hop!" (TRXMSG4)
            Dim oTBLCANCEL_TRX As New TBLCANCEL_TRX
            Dim strMessage As String
            oTBLCANCEL_TRX = mdlTBLCANCEL_TRX.GetById(i_strMSG_KEY, True)
            If oTBLCANCEL_TRX Is Nothing Then
                MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), Global.CITAD.Common.MessageBoxType.Warning)
                subNew()
                mdlTBLCANCEL_TRX.Rollback()
                Return
            End If
            ' - Kiem tra MAC voi mat giao dich
            If Not clsCommon.fcnCheckMAC(oTBLCANCEL_TRX.ID, oTBLCANCEL_TRX.TRX_STATUS, oTBLCANCEL_TRX.PROCESS, oTBLCANCEL_TRX.MAC, Application("gstrCI_ID").ToString) Then
                MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), Global.CITAD.Common.MessageBoxType.Warning)
                ShowCancel_Trx(hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value)
                mdlTBLCANCEL_TRX.Rollback()
                Return
            End If
            ' - Kiem tra mat giao dich co the sua duoc
            If Not clsCommon.fcnIsEdit(1, oTBLCANCEL_TRX.TRX_STATUS) Then
                MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), Global.CITAD.Common.MessageBoxType.Warning)
                ShowCancel_Trx(hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value)
                mdlTBLCANCEL_TRX.Rollback()
                Return
            End If
            ' - Nguoi sua phai la nguoi tao
            If oTBLCANCEL_TRX.ORIG_ID <> Session("gstrLoginID").ToString Then
                MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), Global.CITAD.Common.MessageBoxType.Warning)
                ShowCancel_Trx(hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value)
                mdlTBLCANCEL_TRX.Rollback()
                Return
            End If
            mdlTBLCANCEL_TRX.Delete(oTBLCANCEL_TRX)
            mdlTBLCANCEL_TRX.Flush()
            ' The audit message is built after the delete and flush, from the ID and field values
            ' still held in memory.
            strMessage = clsCommon.fcnMakeMessage(oTBLCANCEL_TRX.ID, Application("gstrCI_ID").ToString)
            'Xoa giao dich
            clsCommon.fcnAudit(oTBLCANCEL_TRX.ID, Long.Parse(Application("gstrCI_ID").ToString), Session("gstrLoginID").ToString, CLng("5"), _
                               oTBLCANCEL_TRX.TRX_DATE, oTBLCANCEL_TRX.TRX_STATUS, oTBLCANCEL_TRX.MAC, strMessage, "", "T", _
                               oTBLCANCEL_TRX.PROCESS, oTBLCANCEL_TRX.SERIAL_NO, oTBLCANCEL_TRX.TRX_DATE, oTBLCANCEL_TRX.TRX_TYPE)
            mdlTBLCANCEL_TRX.Commit()
            'Hiển thị giao dịch
            ShowCancel_Trx(hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value)
            Dim al As ArrayList
            al = Session("TaoLenhHuyGiaoDich_MsgKey")
            If Not (al Is Nothing) Then
                Dim i As Integer
                ' The pair is matched on its cancel ID, ignoring case. The loop exits right after
                ' RemoveAt, so the index shift caused by the removal is never read.
                For i = 0 To al.Count - 1
                    If StrComp(CType(al(i), String())(1), oTBLCANCEL_TRX.ID, CompareMethod.Text) = 0 Then
                        al.RemoveAt(i)
                        Exit For
                    End If
                Next
                ' An emptied list is stored as Nothing, because the navigation code and
                ' subUpdateUI treat Nothing as "no entries".
                If al.Count = 0 Then
                    al = Nothing
                End If
            End If
            Session("TaoLenhHuyGiaoDich_MsgKey") = al
            'Tao new
            subNew()
            ' When entries remain, the blank cancel key makes subNext take its blank-key branch
            ' and show entry 0. Otherwise only the counter is cleared.
            If al Is Nothing Then
                lblTongSo.Text = ""
            Else
                hidMsg_Key_TBLCANCEL_TRX.Value = ""
                subNext()
            End If
        Catch ex As Exception
            mdlTBLCANCEL_TRX.Rollback()
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the trimmed cancel reason is not empty and fits within the text box's
    ''' MaxLength according to fcnCheckLength. Each failure shows its own warning. Any exception
    ''' returns False without a message.
    ''' </summary>
    Private Function fcnValidForm() As Boolean
        Try
            'Kiem tra co nhap ly do huy khong?

            If txtCancel_Reasion.Text.Trim = "" Then
                MessageBox1.Show("MNUMSG14: " + clsCommon.fcnGetMessage("MNUmsg14"), Global.CITAD.Common.MessageBoxType.Warning)
                Return False
            End If

            'Kiem tra trong do dai
            If Not clsCommon.fcnCheckLength(txtCancel_Reasion.Text.Trim, txtCancel_Reasion.MaxLength) Then
                MessageBox1.Show("OVER_LEN: " + clsCommon.fcnGetMessage("OVER_LEN"), Global.CITAD.Common.MessageBoxType.Warning)
                Return False
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Sets the form mode for the cancel row named by hidMsg_Key_TBLCANCEL_TRX. It starts at mode
    ''' "0" with Print enabled. If the key is blank, or the row was created by another user, it
    ''' returns without calling subUpdateUI, so control states stay as the caller left them.
    ''' ShowMessIfHave False suppresses the MAC warning and leaves Print enabled; btnSave_Click
    ''' passes False after its own save.
    ''' </summary>
    Private Sub subShowRecord(Optional ByVal ShowMessIfHave As Boolean = True)
        Dim strCI_ID As String
        Dim bolIsEdit As Boolean
        strCI_ID = Application("gstrCI_ID").ToString
        'Vi  tao moi chinh la truong hop dac biet cua sua
        Session("iStatus") = "0"
        btnPrint.Enabled = True
        'Kiem tra giao dich co the thao tac duoc
        If hidMsg_Key_TBLCANCEL_TRX.Value.ToString <> "" Then
            Dim mTBLCANCEL_TRX As New TBLCANCEL_TRX
            ' Reads through the page-level module. A key with no row yields Nothing, and the
            ' property reads on the next line then throw to the caller.
            mTBLCANCEL_TRX = mdlTBLCANCEL_TRX.GetById(hidMsg_Key_TBLCANCEL_TRX.Value.ToString)
            ' A MAC that does not verify forces read-only mode whatever the creator or status.
            If Not clsCommon.fcnCheckMAC(hidMsg_Key_TBLCANCEL_TRX.Value.ToString, mTBLCANCEL_TRX.TRX_STATUS, Integer.Parse(mTBLCANCEL_TRX.PROCESS.ToString), mTBLCANCEL_TRX.MAC, strCI_ID) Then
                If ShowMessIfHave Then
                    MessageBox1.Show("TRXMSG4: " + clsCommon.fcnGetMessage("Trxmsg4"), Global.CITAD.Common.MessageBoxType.Warning)
                    btnPrint.Enabled = False
                End If
                Session("iStatus") = "0"
                subUpdateUI(CitadDBAction.NOTSET)
                Return
            End If
            'Kiem tra sua, xoa neu cung nguoi tao
            If mTBLCANCEL_TRX.ORIG_ID = Session("gstrLoginID").ToString Then
                'xu ly cho bang kiem tra
                bolIsEdit = clsCommon.fcnIsEdit(1, hidTrx_Status.Value.ToString)
                If bolIsEdit And mTBLCANCEL_TRX.ORIG_ID = Session("gstrLoginID").ToString Then
                    Session("iStatus") = "1"
                    subUpdateUI(CitadDBAction.NOTSET)
                    Return
                Else
                    ' In VB a string compared with Nothing is treated as "", so both an empty and
                    ' a null RESPONSE_CODE take the Else branch and stay in mode "1". A non-empty
                    ' code stays in mode "1" only when it is found in C_CANCEL_DELETE_RES_CODE;
                    ' otherwise the form drops to read-only.
                    If mTBLCANCEL_TRX.RESPONSE_CODE <> Nothing Then
                        If C_CANCEL_DELETE_RES_CODE.Contains(mTBLCANCEL_TRX.RESPONSE_CODE) Then
                            Session("iStatus") = "1"
                            subUpdateUI(CitadDBAction.DELETE)
                            Return
                        Else
                            Session("iStatus") = "0"
                            subUpdateUI(CitadDBAction.NOTSET)
                        End If
                    Else
                        Session("iStatus") = "1"
                        subUpdateUI(CitadDBAction.DELETE)
                        Return
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Update UI
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subUpdateUI(ByVal i_action As CitadDBAction)

        ' Applies the mode in Session("iStatus") to the form. "0" locks the reason and disables
        ' Save and Delete. "1" unlocks the reason and enables New, Save and Delete. "2" blanks
        ' every display field, fills the working date and login, and disables New, Save and Delete
        ' until a lookup fills the form. Any other value, such as the "" set before navigation,
        ' changes only Print, Previous and Next. Session("iStatus") must not be Nothing, or
        ' ToString throws.
        Dim strDate As String
        Dim strYear, strMonth, strDay As String

        If Session("iStatus").ToString = "0" Then
            'Ko cho sua
            txtCancel_Reasion.ReadOnly = True
            txtCancel_Reasion.CssClass = "citad-txt citad-txtReadonly"
            'Disable tat ca nut
            For Each ctl As System.Web.UI.Control In Me.Controls
                If TypeOf ctl Is System.Web.UI.WebControls.Button Then
                    CType(ctl, System.Web.UI.WebControls.Button).Enabled = False
                End If


            Next
            ' Previous and Next enabled here are recalculated at the end of this method from the
            ' session list, so they stay enabled only when the list has entries.
            btnNew.Enabled = True
            btnPrevios.Enabled = True
            btnNext.Enabled = True
            btnSave.Enabled = False
            btnDelete.Enabled = False
        ElseIf Session("iStatus").ToString = "1" Then
            txtCancel_Reasion.ReadOnly = False
            txtCancel_Reasion.CssClass = "citad-txt"

            btnNew.Enabled = True
            btnSave.Enabled = True
            btnDelete.Enabled = True
        ElseIf Session("iStatus").ToString = "2" Then
            txtCancel_Reasion.ReadOnly = False
            txtCancel_Reasion.CssClass = "citad-txt"
            'Mac pelroro ngay tao giao dich la ngay lam viec
            txtDate.Text = Application("gstrCI_Date")

            txtUser_ID.Text = Session("gstrLoginID").ToString

            'Disable tat ca cac nut
            btnNew.Enabled = False
            btnSave.Enabled = False
            btnDelete.Enabled = False


            txtServ_Code.Text = ""
            txtServ_Code.ReadOnly = True
            lblServ_Name.Text = ""

            txtOCI_Code.Text = ""
            txtOCI_Code.ReadOnly = True
            lblOCI_Name.Text = ""

            txtRCI_Code.Text = ""
            txtRCI_Code.ReadOnly = True
            lblRCI_Name.Text = ""

            txtAmount.Text = ""
            txtAmount.ReadOnly = True

            txtCurrency.Text = ""
            txtCurrency.ReadOnly = True

            txtDisplaySDTime.Text = ""
            txtDisplaySDTime.ReadOnly = True

            txtRelation_No.Text = ""

            'Xu ly phan ngay hach toan
            strDate = Application("gstrCI_Date").ToString
            strYear = strDate.Substring(0, 4)
            strMonth = strDate.Substring(4, 2)
            strDay = strDate.Substring(6, 2)
            txtDate.Text = Format(DateSerial(CType(strYear, Integer), CType(strMonth, Integer), CType(strDay, Integer)), "dd/MM/yyyy")
            txtDate.ReadOnly = True

            txtSerial_No.Text = ""
            txtSerial_No.ReadOnly = True

            txtStatus.Text = ""
            txtStatus.ReadOnly = True

            txtCancel_Reasion.Text = ""
            txtCancel_Reasion.ReadOnly = False

            txtSD_Name.Text = ""
            txtSD_Name.ReadOnly = True

            txtSD_Code.Text = ""
            txtSD_Code.ReadOnly = True

            txtSD_ADDR.Text = ""
            txtSD_ADDR.ReadOnly = True

            txtSD_ACCNT.Text = ""
            txtSD_ACCNT.ReadOnly = True

            txtO_Indirect_Code.Text = ""
            txtO_Indirect_Code.ReadOnly = True

            lblO_Indirect_Name.Text = ""

            txtSD_Indentify.Text = ""
            txtSD_Indentify.ReadOnly = True

            txtTax_Code.Text = ""
            txtTax_Code.ReadOnly = True

            txtRV_Name.Text = ""
            txtRV_Name.ReadOnly = True

            txtRV_Code.Text = ""
            txtRV_Code.ReadOnly = True

            lblRV_Code_Name.Text = ""

            dtpTRX_Date.Text = ""
            dtpTRX_Date.ReadOnly = True

            txtTrxType.Text = ""
            txtTrxType.ReadOnly = True

            lblTrxType.Text = ""

            txtLaiSuat.Text = ""
            txtLaiSuat.ReadOnly = True

            txtKyHan.Text = ""
            txtKyHan.ReadOnly = True

            txtCurrency2.Text = ""
            txtCurrency2.ReadOnly = True

            lblCurrency.Text = ""

            txtValuablePapers.Text = ""
            txtValuablePapers.ReadOnly = True

            lblValuablePapers.Text = ""

            txtRV_ADDR.Text = ""
            txtRV_ADDR.ReadOnly = True

            txtRV_ACCNT.Text = ""
            txtRV_ACCNT.ReadOnly = True

            txtR_Indirect_Code.Text = ""
            txtR_Indirect_Code.ReadOnly = True

            lblR_Indirect_Name.Text = ""

            txtRV_Indentify.Text = ""
            txtRV_Indentify.ReadOnly = True

            txtReference.Text = ""
            txtReference.ReadOnly = True

            txtContent.Text = ""
            txtContent.ReadOnly = True

            txtOPRT1.Text = ""
            txtOPRT1.ReadOnly = True

            lblDisplay_OP1.Text = ""

            txtOPRT2.Text = ""
            txtOPRT2.ReadOnly = True


            lblDisplay_OP2.Text = ""

            txtFee_Flag.Text = ""
            txtFee_Flag.ReadOnly = True

            txtFeeCICode.Text = ""
            txtFeeCICode.ReadOnly = True
            lblFeeCIName.Text = ""

            txtRelation_No.Focus()

            ' Clearing the cancel key in new mode disables Print below. It also makes the next
            ' subNext call start from entry 0.
            hidMsg_Key_TBLCANCEL_TRX.Value = ""

        End If
        'Hiển thị link xem bản in

        btnPrint.Enabled = hidMsg_Key_TBLCANCEL_TRX.Value.Trim.Length > 0

        ' Previous and Next are turned off first, then re-enabled only when the session list has
        ' at least one pair, whatever the mode branch set earlier.
        Dim alCommon As ArrayList
        alCommon = Session("TaoLenhHuyGiaoDich_MsgKey")
        btnPrevios.Enabled = False
        btnNext.Enabled = False
        If Not alCommon Is Nothing Then
            If alCommon.Count > 0 Then

                btnPrevios.Enabled = True
                btnNext.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Moves forward through the session list, matching on the cancel key (element 1) and wrapping
    ''' from the last entry to the first. Example: with 3 pairs and the current key at index 2, i
    ''' becomes 0, entry 0 is shown and the label reads "1 / 3". A blank current key takes the
    ''' ElseIf branch on the first pass and shows entry 0. ShowCancel_Trx is given element 0, the
    ''' original key, because it loads by the original.
    ''' </summary>
    Private Sub subNext()
        Dim al As New ArrayList
        Dim i As Integer
        Dim blnIsFound As Boolean
        Dim thisData(1) As String
        'clear hidden control
        ClearLNH()
        al = Session("TaoLenhHuyGiaoDich_MsgKey")
        If al Is Nothing Then
            lblTongSo.Text = ""
            MessageBox1.Show("SVMSG19: " + clsCommon.fcnGetMessage("SVMSG19"), Global.CITAD.Common.MessageBoxType.Warning)
            Return
        End If
        blnIsFound = False

        For i = 0 To al.Count - 1
            thisData = al(i)
            If thisData(1) = hidMsg_Key_TBLCANCEL_TRX.Value.ToString Then
                If i < al.Count - 1 Then
                    i = i + 1
                Else
                    i = 0
                End If
                ShowCancel_Trx(CType(al(i), String())(0))
                subShowRecord()
                Exit For
            ElseIf hidMsg_Key_TBLCANCEL_TRX.Value.ToString = "" Then
                i = 0
                ShowCancel_Trx(CType(al(i), String())(0))
                subShowRecord()
                Exit For
            End If
        Next
        lblTongSo.Text = (i + 1) & " / " & al.Count
    End Sub

    ''' <summary>
    ''' Mirror of subNext, but it matches the original key (element 0) against
    ''' hidMsg_Key_TBLTRANSACTIONMSG_ORG and wraps backward. Example: 3 pairs with the current
    ''' original at index 0 gives i = 2 and the label "3 / 3". The blank-key fallback still tests
    ''' the cancel hidden key, so a blank cancel key shows entry 0 when the first pair does not
    ''' match.
    ''' </summary>
    Private Sub subPrev()
        Dim al As New ArrayList
        Dim i As Integer
        Dim blnIsFound As Boolean
        Dim thisData(1) As String
        'clear hidden control
        ClearLNH()
        al = Session("TaoLenhHuyGiaoDich_MsgKey")
        If al Is Nothing Then
            lblTongSo.Text = ""
            MessageBox1.Show("SVMSG19: " + clsCommon.fcnGetMessage("SVMSG19"), Global.CITAD.Common.MessageBoxType.Warning)
            Return
        End If
        blnIsFound = False

        For i = 0 To al.Count - 1
            thisData = al(i)
            If thisData(0) = hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value.ToString Then
                If i > 0 Then
                    i = i - 1
                Else
                    i = al.Count - 1
                End If
                ShowCancel_Trx(CType(al(i), String())(0))
                subShowRecord()
                Exit For
            ElseIf hidMsg_Key_TBLCANCEL_TRX.Value.ToString = "" Then
                i = 0
                ShowCancel_Trx(CType(al(i), String())(0))
                subShowRecord()
                Exit For
            End If
        Next
        lblTongSo.Text = (i + 1) & " / " & al.Count
    End Sub
    ''' <summary>
    ''' Lay du lieu tu bang chinh de in
    ''' </summary>
    ''' <param name="StrMsg_Key_Of_TBLTRANSACTIONMSG_ORG"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDataset(ByVal StrMsg_Key_Of_TBLTRANSACTIONMSG_ORG As String) As DataSet
        ' Builds the print dataset for one original key, joined to its cancel row by SERIAL_NO_ORG
        ' and TRX_DATE. The inner joins mean no row comes back, and Nothing is returned, when the
        ' cancel row, the service entry, or the receiving or originating institution is missing.
        ' The left joins leave fee, indirect and operation names null. STATUS_S_TRX is selected as
        ' an empty literal so the column exists and can be filled per row.
        Dim StrQuery As String
        StrQuery = "" _
        & "SELECT C.MSG_KEY, C.CREATE_TIME, TBLSERVICE_LIST.SERV_CODE, TBLSERVICE_LIST.NAME_E, " _
        & " C.TRX_TYPE, C.TRX_DATE, C.TRX_STATUS, C.MSG_TYPE, TBLSERVICE_LIST.NAME_V, O.O_CI_ID, " _
        & "  O.R_CI_ID, O.AMOUNT, O.O_INDIRECT_ID, O.R_INDIRECT_ID, O.CURRENCY, O.SD_TIME, " _
        & "  O.RELATION_NO, C.ORIG_ID, C.SERIAL_NO, C.CANCEL_REASON, O.SD_NAME, O.SD_CODE, " _
        & " O.SD_ADDR, O.SD_ACCNT, TBLCI_LIST.CI_CODE AS CI_CODE_R, " _
        & " TBLCI_LIST.CI_NAME AS CI_NAME_R, TBLCI_LIST_1.CI_CODE AS CI_CODE_O, " _
        & " TBLCI_LIST_1.CI_NAME AS CI_NAME_O, TBLCI_LIST_3.CI_CODE AS O_INDIRECT_CODE_O, " _
        & " TBLCI_LIST_3.CI_NAME AS O_INDIRECT_NAME_O, TBLCI_LIST_4.CI_CODE AS R_INDIRECT_CODE_O, " _
        & " TBLCI_LIST_4.CI_NAME AS R_INDIRECT_NAME_O, O.SD_IDENTIFY, O.TAX_CODE, " _
        & " O.REFERENCE, O.RV_CODE, O.RV_NAME, O.RV_ADDR, O.RV_ACCNT, O.RV_IDENTIFY, " _
        & "  O.CONTENT, O.FEE_FLAG, O.OPERT1, TBLOPERATION1.NAME AS NAME_OPERT1, " _
        & " O.OPERT2, TBLOPERATION2.NAME AS NAME_OPERT2, O.TAD_ID, O.MAC, " _
        & " O.FEE_CI_ID, O.INPUT_TYPE, O.E_SIGN, O.PROCESS, TBLCI_LIST_2.CI_CODE AS FEE_CI_CODE, " _
        & " TBLCI_LIST_2.CI_NAME AS FEE_CI_NAME, '' AS STATUS_S_TRX " _
        & " FROM TBLTRANSACTIONMSG_ORG O " _
        & " INNER JOIN TBLSERVICE_LIST ON O.TRX_TYPE = TBLSERVICE_LIST.TRX_TYPE " _
        & " INNER JOIN TBLCANCEL_TRX C ON O.SERIAL_NO = C.SERIAL_NO_ORG    " _
        & " AND O.TRX_DATE = C.TRX_DATE " _
        & " INNER JOIN TBLCI_LIST ON O.R_CI_ID = TBLCI_LIST.CI_ID " _
        & " INNER JOIN TBLSERVICE_LIST TBLSERVICE_LIST_1 ON C.TRX_TYPE = TBLSERVICE_LIST_1.TRX_TYPE " _
        & " INNER JOIN TBLCI_LIST TBLCI_LIST_1 ON O.O_CI_ID = TBLCI_LIST_1.CI_ID " _
        & " LEFT OUTER JOIN TBLCI_LIST TBLCI_LIST_2 ON O.FEE_CI_ID = TBLCI_LIST_2.CI_ID " _
        & " LEFT OUTER JOIN TBLCI_LIST TBLCI_LIST_3 ON O.O_INDIRECT_ID = TBLCI_LIST_3.CI_ID " _
        & " LEFT OUTER JOIN TBLCI_LIST TBLCI_LIST_4 ON O.R_INDIRECT_ID = TBLCI_LIST_4.CI_ID " _
        & " LEFT OUTER JOIN TBLOPERATION1 ON O.OPERT1 = TBLOPERATION1.OPERT1 " _
        & " LEFT OUTER JOIN TBLOPERATION2 ON O.OPERT2 = TBLOPERATION2.OPERT2 " _
        & " WHERE O.MSG_KEY = '" + Replace(StrMsg_Key_Of_TBLTRANSACTIONMSG_ORG, "'", "''") + "'"

        ' TaoLenhHuyGiaoDich.fGetBySQLQuery runs the query; this method reads only its first
        ' table.
        GetDataset = TaoLenhHuyGiaoDich.fGetBySQLQuery(StrQuery)
        If GetDataset.Tables(0).Rows.Count = 0 Then
            Return Nothing
        End If
        Dim dr As DataRow
        For Each dr In GetDataset.Tables(0).Rows
            ' MSG_KEY in this select is C.MSG_KEY, so the status text is looked up for the cancel
            ' row, not the original.
            dr("STATUS_S_TRX") = clsCommon.fcnGetStatus_S_Trx(dr("MSG_KEY").ToString, "TBLCANCEL_TRX")
        Next
    End Function
    ''' <summary>
    ''' Loads one original by MSG_KEY and fills the whole form from it. It checks existence
    ''' (VMSG37), user access (MORG100, then new mode), and that the original belongs to this
    ''' institution and working date (TRXMSG72). It then looks for a joined cancel row. Without one,
    ''' fcnIsCCondition must pass or the form resets through subNew, and mode "2" is set with Save
    ''' enabled. With one, the pair is added to the session list, mode "1" is set and subShowRecord
    ''' decides the final mode.
    ''' </summary>
    Private Sub ShowCancel_Trx(ByVal StrMsg_Key_Of_TBLTRANSACTIONMSG_ORG As String)
        Dim StrQuery As String
        Dim strMSG_ID_ORG As String
        Dim objDAL As New clsDAL
        Dim dts As New DataSet
        '--Kiem tra su ton tai cua giao dich
        StrQuery = " SELECT MSG_KEY FROM TBLTRANSACTIONMSG_ORG "
        StrQuery &= " WHERE MSG_KEY = '" + Replace(StrMsg_Key_Of_TBLTRANSACTIONMSG_ORG, "'", "''") + "' "
        ' The local objDAL shadows the page field of the same name for the rest of this method.
        dts = objDAL.fcnExecQuery(StrQuery)
        If dts.Tables(0).Rows.Count = 0 Then
            MessageBox1.Show("VMSG37: " + clsCommon.fcnGetMessage("Vmsg37"), Global.CITAD.Common.MessageBoxType.Warning)
            Return
        End If
        '-- Kiem tra MSG_KEY_ORG co thuoc phan quyen cua User hay khong
        Dim strAccessTRX_TYPE As String
        strAccessTRX_TYPE = clsCommon.fcnGetAccessTRX_TYPE("HC,LC", Session("gstrLoginID").ToString)
        If strAccessTRX_TYPE.Contains(dts.Tables(0).Rows(0)("MSG_KEY").ToString.Substring(0, 2)) = False Then
            MessageBox1.Show("MORG100: " + clsCommon.fcnGetMessage("MORG100"), Global.CITAD.Common.MessageBoxType.Warning)
            Session("iStatus") = "2"
            subUpdateUI(CitadDBAction.NOTSET)
            Return
        End If

        '-- Kiem tra su ton tai cua giao dich
        StrQuery = "SELECT O.MSG_KEY, TBLSERVICE_LIST.SERV_CODE, O.TRX_DATE, O.CREATE_TIME, " _
                    & " TBLSERVICE_LIST.NAME_E, TBLSERVICE_LIST.NAME_V, " _
                    & " O.SERIAL_NO, O.TRX_TYPE, O.TRX_STATUS, O.MSG_TYPE, " _
                    & " O.O_CI_ID, O.R_CI_ID, O.AMOUNT, O.O_INDIRECT_ID, O.R_INDIRECT_ID, O.CURRENCY, " _
                    & " O.SD_TIME, O.RELATION_NO, O.ORIG_ID, O.SD_NAME, O.SD_CODE, O.SD_ADDR, " _
                    & " O.SD_ACCNT, TBLCI_LIST.CI_CODE AS CI_CODE_R, TBLCI_LIST.CI_NAME AS CI_NAME_R, " _
                    & " TBLCI_LIST_1.CI_CODE AS CI_CODE_O, TBLCI_LIST_1.CI_NAME AS CI_NAME_O, TBLCI_LIST_3.CI_CODE AS O_INDIRECT_CODE_O, " _
                    & " TBLCI_LIST_3.CI_NAME AS O_INDIRECT_NAME_O, TBLCI_LIST_4.CI_CODE AS R_INDIRECT_CODE_O, " _
                    & " TBLCI_LIST_4.CI_NAME AS R_INDIRECT_NAME_O, O.SD_IDENTIFY, O.TAX_CODE, " _
                    & " O.REFERENCE, O.RV_CODE, O.RV_NAME, " _
                    & " O.RV_ADDR, O.RV_ACCNT, O.RV_IDENTIFY, " _
                    & " O.CONTENT, O.FEE_FLAG, O.OPERT1, " _
                    & " TBLOPERATION1.NAME AS NAME_OPERT1, O.OPERT2, TBLOPERATION2.NAME AS NAME_OPERT2, " _
                    & " O.TAD_ID, O.MAC, O.FEE_CI_ID, " _
                    & " O.INPUT_TYPE, O.E_SIGN, O.PROCESS, " _
                    & " TBLCI_LIST_2.CI_CODE AS FEE_CI_CODE, TBLCI_LIST_2.CI_NAME AS FEE_CI_NAME, '' AS STATUS_S_TRX" _
                    & " FROM TBLTRANSACTIONMSG_ORG O " _
                    & " INNER JOIN TBLSERVICE_LIST ON O.TRX_TYPE = TBLSERVICE_LIST.TRX_TYPE " _
                    & " INNER JOIN TBLCI_LIST ON O.R_CI_ID = TBLCI_LIST.CI_ID " _
                    & " INNER JOIN TBLCI_LIST TBLCI_LIST_1 ON O.O_CI_ID = TBLCI_LIST_1.CI_ID " _
                    & " LEFT OUTER JOIN TBLCI_LIST TBLCI_LIST_2 ON O.FEE_CI_ID = TBLCI_LIST_2.CI_ID " _
                    & " LEFT OUTER JOIN TBLCI_LIST TBLCI_LIST_3 ON O.O_INDIRECT_ID = TBLCI_LIST_3.CI_ID " _
                    & " LEFT OUTER JOIN TBLCI_LIST TBLCI_LIST_4 ON O.R_INDIRECT_ID = TBLCI_LIST_4.CI_ID " _
                    & " LEFT OUTER JOIN TBLOPERATION1 ON O.OPERT1 = TBLOPERATION1.OPERT1 " _
                    & " LEFT OUTER JOIN TBLOPERATION2 ON O.OPERT2 = TBLOPERATION2.OPERT2" _
                    & " WHERE O.MSG_KEY = '" + dts.Tables(0).Rows(0)("MSG_KEY").ToString & "'" _
                    & "     AND O.O_CI_ID = '" + Application("gstrCI_ID").ToString + "'" _
                    & "     AND O.TRX_DATE = '" + Application("gstrCI_Date").ToString + "'"
        ' From here on, dts holds the full original row instead of the key-only result.
        dts = objDAL.fcnExecQuery(StrQuery)
        If dts.Tables(0).Rows.Count = 0 Then
            MessageBox1.Show("TRXMSG72: " + clsCommon.fcnGetMessage("Trxmsg72"), Global.CITAD.Common.MessageBoxType.Warning)
            Return
        End If
        strMSG_ID_ORG = dts.Tables(0).Rows(0)("MSG_KEY").ToString
        '--Kiem tra xem giao dich Huy da ton tai hay chua. Neu khong ton tai thi day giao dich ra de sua
        Dim dt As DataSet
        StrQuery = ""
        StrQuery &= " SELECT  TBLCANCEL_TRX.MSG_KEY, TBLCANCEL_TRX.TRX_TYPE, TBLCANCEL_TRX.TRX_DATE, TBLCANCEL_TRX.CREATE_TIME, "
        StrQuery &= "         TBLCANCEL_TRX.TRX_STATUS, TBLCANCEL_TRX.MSG_TYPE, TBLCANCEL_TRX.ORIG_ID, TBLCANCEL_TRX.APPR_ID, "
        StrQuery &= "         TBLCANCEL_TRX.PROCESS, TBLCANCEL_TRX.SERIAL_NO, TBLCANCEL_TRX.CANCEL_REASON, '' AS STATUS_S_TRX "
        StrQuery &= " FROM TBLTRANSACTIONMSG_ORG "
        StrQuery &= "      INNER JOIN TBLCANCEL_TRX ON TBLTRANSACTIONMSG_ORG.SERIAL_NO = TBLCANCEL_TRX.SERIAL_NO_ORG "
        StrQuery &= "            AND TBLTRANSACTIONMSG_ORG.TRX_DATE = TBLCANCEL_TRX.TRX_DATE "
        StrQuery &= " WHERE TBLTRANSACTIONMSG_ORG.MSG_KEY = '" + strMSG_ID_ORG + "'"
        ' dt is the cancel row joined by serial number and date. Later branches in this method
        ' test dt's row count to choose between new-cancel and existing-cancel handling.
        dt = objDAL.fcnExecQuery(StrQuery)
        If dt.Tables(0).Rows.Count = 0 Then
            'Day len neu la giao dich can huy
            If Not fcnIsCCondition(dts.Tables(0).Rows(0)("MSG_KEY").ToString()) Then
                Call subNew()
                Exit Sub
            End If
            Dim dr As DataRow
            For Each dr In dts.Tables(0).Rows
                ' STATUS_S_TRX stays blank while no cancel row exists, so txtStatus shows nothing.
                dr("STATUS_S_TRX") = ""
            Next
        Else
            '--Luu mang danh sach cac giao dich --------------------------
            Dim al As New ArrayList()
            Dim i As Integer
            Dim thisData(1) As String
            Dim bolCHKKQ As Boolean = False

            al = Session("TaoLenhHuyGiaoDich_MsgKey")

            If al Is Nothing Then
                lblTongSo.Text = "1/1"
                al = New ArrayList
                al.Add(New String() {dts.Tables(0).Rows(0)("MSG_KEY").ToString, dt.Tables(0).Rows(0)("MSG_KEY").ToString})
                Session("TaoLenhHuyGiaoDich_MsgKey") = al
            Else
                ' Duplicates are detected by the original key (element 0), so reopening the same
                ' original does not add a second pair. subShowRecordByRELATION_NO detects them by
                ' the cancel key instead.
                For i = 0 To al.Count - 1
                    thisData = al(i)
                    If thisData(0) = dts.Tables(0).Rows(0)("MSG_KEY").ToString Then
                        bolCHKKQ = True
                        Exit For
                    End If
                Next
                If bolCHKKQ = False Then
                    al.Add(New String() {dts.Tables(0).Rows(0)("MSG_KEY").ToString, dt.Tables(0).Rows(0)("MSG_KEY").ToString})
                    Session("TaoLenhHuyGiaoDich_MsgKey") = al
                End If
                ' The label is set to count / count whether the pair was just added or was already
                ' present.
                lblTongSo.Text = (al.Count) & " / " & (al.Count)
            End If
            Dim dr As DataRow 'bo sung them
            For Each dr In dts.Tables(0).Rows
                dr("STATUS_S_TRX") = clsCommon.fcnGetStatus_S_Trx(dt.Tables(0).Rows(0)("MSG_KEY").ToString, "TBLCANCEL_TRX") 'Bo sung them
            Next
        End If

        Dim drMain As DataRow = dts.Tables(0).Rows(0)
        ' Hien thi tieu de dich vu theo ngon ngu
        Select Case Session("gstrLanguage").ToString
            Case "en-US"
                lblServ_Name.Text = drMain.Item("NAME_E").ToString
            Case "vi-VN"
                lblServ_Name.Text = drMain.Item("NAME_V").ToString
        End Select

        txtServ_Code.Text = drMain.Item("SERV_CODE").ToString + " " + lblServ_Name.Text

        txtOCI_Code.Text = drMain.Item("CI_CODE_O").ToString
        lblOCI_Name.Text = drMain.Item("CI_NAME_O").ToString

        txtRCI_Code.Text = drMain.Item("CI_CODE_R").ToString
        lblRCI_Name.Text = drMain.Item("CI_NAME_R").ToString

        txtAmount.Text = clsCommon.fcnFomatAmount(drMain.Item("AMOUNT").ToString)

        txtCurrency.Text = drMain.Item("CURRENCY").ToString

        If drMain.Item("SD_TIME").ToString <> "" Then
            txtDisplaySDTime.Text = clsCommon.fcnDateExact(drMain.Item("SD_TIME").ToString()).ToString("dd/MM/yyyy HH:mm:ss")
        Else
            txtDisplaySDTime.Text = ""
        End If

        txtRelation_No.Text = drMain.Item("RELATION_NO").ToString

        ' TRX_DATE is shown as dd/MM/yyyy, and the time from CREATE_TIME is appended only when
        ' CREATE_TIME is not empty.
        txtDate.Text = clsCommon.fcnShortDateExact(drMain.Item("TRX_DATE").ToString).ToString("dd/MM/yyyy")
        If drMain.Item("CREATE_TIME").ToString <> "" Then
            txtDate.Text &= clsCommon.fcnDateExact(drMain.Item("CREATE_TIME").ToString()).ToString(" HH:mm:ss")
        End If

        txtSerial_No.Text = drMain.Item("SERIAL_NO").ToString

        txtStatus.Text = drMain.Item("STATUS_S_TRX").ToString

        'Kiem tra Ly do huy kieu Trx da luu
        If dt.Tables(0).Rows.Count = 0 Then
            txtCancel_Reasion.Text = ""
        Else
            ' The reason box is filled from the saved cancel row when one exists, so an edit
            ' starts from the stored reason.
            txtCancel_Reasion.Text = dt.Tables(0).Rows(0).Item("CANCEL_REASON").ToString
        End If

        txtSD_Name.Text = drMain.Item("SD_NAME").ToString

        txtSD_Code.Text = drMain.Item("SD_Code").ToString

        txtSD_ADDR.Text = drMain.Item("SD_ADDR").ToString

        txtSD_ACCNT.Text = drMain.Item("SD_ACCNT").ToString

        txtO_Indirect_Code.Text = drMain.Item("O_INDIRECT_CODE_O").ToString
        lblO_Indirect_Name.Text = drMain.Item("O_INDIRECT_NAME_O").ToString

        txtSD_Indentify.Text = drMain.Item("SD_IDENTIFY").ToString

        txtTax_Code.Text = drMain.Item("TAX_CODE").ToString

        txtRV_Name.Text = drMain.Item("RV_Name").ToString

        ' A receiver code that matches a TBLCI_LIST entry shows that entry's code and name. An
        ' unmatched code is shown raw with an empty name. An empty code leaves the fields as
        ' ClearLNH or an earlier load left them.
        If (drMain.Item("RV_CODE").ToString & "") <> "" Then
            Dim mdlTBLCI_LIST As New TBLCI_LISTModule
            Dim lstTBLCI_LIST As List(Of TBLCI_LIST) = mdlTBLCI_LIST.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE = '" & Replace(drMain.Item("RV_CODE").ToString, "'", "''") & "'")
            If lstTBLCI_LIST.Count > 0 Then
                Dim oTBLCI_LIST As TBLCI_LIST
                oTBLCI_LIST = lstTBLCI_LIST(0)
                txtRV_Code.Text = oTBLCI_LIST.CI_CODE
                lblRV_Code_Name.Text = oTBLCI_LIST.CI_NAME
            Else
                txtRV_Code.Text = drMain.Item("RV_CODE").ToString
                lblRV_Code_Name.Text = ""
            End If
        End If

        txtRV_ADDR.Text = drMain.Item("RV_ADDR").ToString

        txtRV_ACCNT.Text = drMain.Item("RV_ACCNT").ToString

        txtR_Indirect_Code.Text = drMain.Item("R_INDIRECT_CODE_O").ToString
        lblR_Indirect_Name.Text = drMain.Item("R_INDIRECT_NAME_O").ToString

        txtRV_Indentify.Text = drMain.Item("RV_IDENTIFY").ToString

        txtReference.Text = drMain.Item("REFERENCE").ToString

        txtContent.Text = drMain.Item("CONTENT").ToString

        txtOPRT1.Text = drMain.Item("OPERT1").ToString

        lblDisplay_OP1.Text = drMain.Item("NAME_OPERT1").ToString

        ' When OPERT2 is not a known TBLOPERATION2 id, REFERENCE is read as a fixed-width record
        ' and moved into the interbank-market fields, and the reference box is emptied. Layout by
        ' 0-based offset: 0-7 a date split 2/2/4 with slashes, 8-12 txtLaiSuat, 13-16 txtKyHan,
        ' 17-18 a TBLCURRENCY id, and from 19 to the end a TBLVALUABLE_PAPERS id, read only when
        ' the type is "902".
        If drMain.Item("OPERT2").ToString <> "" Then
            txtOPRT2.Text = drMain.Item("OPERT2").ToString

            Dim mdlTBLOPERATION2 As New TBLOPERATION2Module
            Dim oTBLOPERATION2 As TBLOPERATION2
            'kiem tra co ton tai ma tra ve check vao KQ ko, neu kg tra ve null thi dung ma 2 vao day
            oTBLOPERATION2 = mdlTBLOPERATION2.GetById(txtOPRT2.Text)
            If oTBLOPERATION2 Is Nothing Then
                'kiem tra code = 4 ki tu cuoi
                Dim StrContent As String
                Dim strOPERFPTTYPE As String
                StrContent = txtReference.Text
                txtReference.Text = ""
                ' REFERENCE needs at least 19 characters, or 20 for type "902", or Substring
                ' throws. The TBLTRX_TYPE and TBLCURRENCY lookups must find rows, or the property
                ' reads throw. Example: a 25-character reference gives the paper id as characters
                ' 19-24.
                strOPERFPTTYPE = StrContent.Substring(0, 8)
                dtpTRX_Date.Text = strOPERFPTTYPE.Substring(0, 2) & "/" & strOPERFPTTYPE.Substring(2, 2) & "/" & strOPERFPTTYPE.Substring(4, 4)
                'Hien thi loai giao dic
                Dim mdlTBLTRX_TYPE As New TBLTRX_TYPEModule
                Dim oTBLTRX_TYPE As TBLTRX_TYPE
                oTBLTRX_TYPE = mdlTBLTRX_TYPE.GetById(txtOPRT2.Text)
                txtTrxType.Text = oTBLTRX_TYPE.ID
                If Session("gstrLanguage").ToString = "en-US" Then
                    lblTrxType.Text = oTBLTRX_TYPE.NAME_E
                Else
                    lblTrxType.Text = oTBLTRX_TYPE.NAME_V
                End If
                lblDisplay_OP2.Text = lblTrxType.Text
                'lay lai suat
                txtLaiSuat.Text = StrContent.Substring(8, 5)
                'ky han
                txtKyHan.Text = StrContent.Substring(13, 4)

                'Hien thi loai tien
                Dim mdlTBLCURRENCY As New TBLCURRENCYModule
                Dim oTBLCURRENCY As TBLCURRENCY
                oTBLCURRENCY = mdlTBLCURRENCY.GetById(StrContent.Substring(17, 2))
                txtCurrency2.Text = oTBLCURRENCY.ID
                lblCurrency.Text = oTBLCURRENCY.CURRENCY
                'Neu la GTCG
                If (oTBLTRX_TYPE.ID.Equals("902")) Then
                    Dim mdlTBLVALUABLE_PAPERS As New TBLVALUABLE_PAPERSModule
                    Dim oTBLVALUABLE_PAPERS As TBLVALUABLE_PAPERS
                    oTBLVALUABLE_PAPERS = mdlTBLVALUABLE_PAPERS.GetById(StrContent.Substring(19, StrContent.Length - 19))
                    txtValuablePapers.Text = oTBLVALUABLE_PAPERS.ID
                    If Session("gstrLanguage").ToString = "en-US" Then
                        lblValuablePapers.Text = oTBLVALUABLE_PAPERS.NAME_E
                    Else
                        lblValuablePapers.Text = oTBLVALUABLE_PAPERS.NAME_V
                    End If
                End If
            Else
                lblDisplay_OP2.Text = oTBLOPERATION2.NAME
            End If
        End If

        txtFee_Flag.Text = drMain.Item("FEE_FLAG").ToString

        txtFeeCICode.Text = drMain.Item("FEE_CI_CODE").ToString
        lblFeeCIName.Text = drMain.Item("FEE_CI_NAME").ToString

        'Gan cac hidden
        hidO_CI_ID.Value = drMain.Item("O_CI_ID").ToString
        ' hidTrx_Date is always cleared. The working date comes from Application state when it is
        ' needed.
        hidTrx_Date.Value = ""
        hidR_CI_ID.Value = drMain.Item("R_CI_ID").ToString
        hidSD_Time.Value = drMain.Item("SD_TIME").ToString

        hidO_Indirect_ID.Value = drMain.Item("O_INDIRECT_ID").ToString
        hidR_Indirect_ID.Value = drMain.Item("R_INDIRECT_ID").ToString
        hidFeeCI_ID.Value = drMain.Item("FEE_CI_ID").ToString

        ' Without a cancel row, the hidden fields carry the original's key, TRX_TYPE and
        ' TRX_STATUS, and the cancel key is blank. With one, they carry the cancel row's values.
        ' subShowRecord later reads hidTrx_Status for its edit check, and Save and Delete use the
        ' cancel key.
        If dt.Tables(0).Rows.Count = 0 Then
            hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value = drMain.Item("MSG_KEY").ToString()
            hidMsg_Key_TBLCANCEL_TRX.Value = ""
            hidTrx_Type.Value = drMain.Item("TRX_TYPE").ToString
            hidTrx_Status.Value = drMain.Item("TRX_STATUS").ToString
        Else
            ' PROCESS "3" is what this page writes on save and update, so the creator is shown
            ' then; any other PROCESS value shows APPR_ID.
            If dt.Tables(0).Rows(0).Item("PROCESS").ToString() = "3" Then
                txtUser_ID.Text = dt.Tables(0).Rows(0).Item("ORIG_ID").ToString()
            Else
                txtUser_ID.Text = dt.Tables(0).Rows(0).Item("APPR_ID").ToString()
            End If
            'Khi khach hang Huy tu ngoai vao thi khong biet nguoi nao nhap.
            hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value = dts.Tables(0).Rows(0)("MSG_KEY").ToString
            hidMsg_Key_TBLCANCEL_TRX.Value = dt.Tables(0).Rows(0)("MSG_KEY").ToString
            hidTrx_Type.Value = dt.Tables(0).Rows(0)("TRX_TYPE").ToString
            hidTrx_Status.Value = dt.Tables(0).Rows(0)("TRX_STATUS").ToString
        End If

        hidTAD_ID.Value = drMain.Item("TAD_ID").ToString
        hidMAC.Value = drMain.Item("MAC").ToString
        hidMsg_Type.Value = drMain.Item("MSG_TYPE").ToString
        hidInput_Type.Value = drMain.Item("INPUT_TYPE").ToString
        hidE_Sign.Value = drMain.Item("E_SIGN").ToString
        hidProcess.Value = drMain.Item("PROCESS").ToString
        hidORIG_ID.Value = drMain.Item("ORIG_ID").ToString
        'Khi hien du lieu thi khong cho phep nhap so tien
        If dt.Tables(0).Rows.Count = 0 Then
            Session("iStatus") = "2"
            btnSave.Enabled = True
            btnPrint.Enabled = False
            btnDelete.Enabled = False
        Else
            Session("iStatus") = "1"
            btnSave.Enabled = True
            subShowRecord()
        End If
        drMain = Nothing
        ' The interbank fieldset is shown only when the REFERENCE parsing above filled txtTrxType.
        If (txtTrxType.Text.Trim() & "") <> "" Then
            fdsInterbankMarket.Visible = True
        Else
            fdsInterbankMarket.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Collects report parameter names and their localized captions in two parallel arrays grown
    ''' one slot at a time with ReDim Preserve, so index n in one array pairs with index n in the
    ''' other. Slots 0-19 are captions. After the dataset is loaded, slots 20-23 take amount in
    ''' words, creation time, formatted amount and the fixed form code. Everything is handed to the
    ''' report viewer through Session, followed by a redirect.
    ''' </summary>
    Private Sub subPrint()
        Dim mstrFIELDs(), mstrREPLACEs() As String
        Dim objDS As DataSet
        mstrFIELDs = Nothing
        mstrREPLACEs = Nothing

        ReDim Preserve mstrFIELDs(0)
        ReDim Preserve mstrREPLACEs(0)

        mstrFIELDs(0) = "prThanhToanDienTuLienNganHang"
        mstrREPLACEs(0) = clsCommon.fcnGetMessage("rptThanhToanDienTuLienNganHang").ToUpper

        ReDim Preserve mstrFIELDs(1)
        ReDim Preserve mstrREPLACEs(1)
        mstrFIELDs(1) = "prLenhHuy_LenhThanhToan"
        mstrREPLACEs(1) = UCase(clsCommon.fcnGetMessage("rptLenhHuyLenhThanhToan"))

        ReDim Preserve mstrFIELDs(2)
        ReDim Preserve mstrREPLACEs(2)
        mstrFIELDs(2) = "prSHGiaoDich"
        mstrREPLACEs(2) = clsCommon.fcnGetMessage("rptSoHieuGiaoDich")

        ReDim Preserve mstrFIELDs(3)
        ReDim Preserve mstrREPLACEs(3)
        mstrFIELDs(3) = "prNgayLap"
        mstrREPLACEs(3) = clsCommon.fcnGetMessage("rptThoiDiemTrungTamXL")

        ReDim Preserve mstrFIELDs(4)
        ReDim Preserve mstrREPLACEs(4)
        mstrFIELDs(4) = "prGioLap"
        mstrREPLACEs(4) = clsCommon.fcnGetMessage("rptNgayGioLap")

        ReDim Preserve mstrFIELDs(5)
        ReDim Preserve mstrREPLACEs(5)
        mstrFIELDs(5) = "prNganHangGui"
        mstrREPLACEs(5) = clsCommon.fcnGetMessage("rptNganHangGui")

        ReDim Preserve mstrFIELDs(6)
        ReDim Preserve mstrREPLACEs(6)
        mstrFIELDs(6) = "prNganHangNhan"
        mstrREPLACEs(6) = clsCommon.fcnGetMessage("rptNganHangNhan")

        ReDim Preserve mstrFIELDs(7)
        ReDim Preserve mstrREPLACEs(7)
        mstrFIELDs(7) = "prNguoiPhatLenh"
        mstrREPLACEs(7) = clsCommon.fcnGetMessage("rptNguoiPhatLenh")

        ReDim Preserve mstrFIELDs(8)
        ReDim Preserve mstrREPLACEs(8)
        mstrFIELDs(8) = "prDiaChi"
        mstrREPLACEs(8) = clsCommon.fcnGetMessage("rptDiaChi")

        ReDim Preserve mstrFIELDs(9)
        ReDim Preserve mstrREPLACEs(9)
        mstrFIELDs(9) = "prTaiKhoan"
        mstrREPLACEs(9) = clsCommon.fcnGetMessage("rptTaiKhoan")

        ReDim Preserve mstrFIELDs(10)
        ReDim Preserve mstrREPLACEs(10)
        mstrFIELDs(10) = "prTaiNganHang"
        mstrREPLACEs(10) = clsCommon.fcnGetMessage("rptTaiNganHang")

        ReDim Preserve mstrFIELDs(11)
        ReDim Preserve mstrREPLACEs(11)
        mstrFIELDs(11) = "prNguoiNhanLenh"
        mstrREPLACEs(11) = clsCommon.fcnGetMessage("rptNguoiNhanLenh")

        ReDim Preserve mstrFIELDs(12)
        ReDim Preserve mstrREPLACEs(12)
        mstrFIELDs(12) = "prNoiDung"
        mstrREPLACEs(12) = clsCommon.fcnGetMessage("rptNoiDung")

        ReDim Preserve mstrFIELDs(13)
        ReDim Preserve mstrREPLACEs(13)
        mstrFIELDs(13) = "prSoTienBangSo"
        mstrREPLACEs(13) = clsCommon.fcnGetMessage("rptSoTienBangSo")

        ReDim Preserve mstrFIELDs(14)
        ReDim Preserve mstrREPLACEs(14)
        mstrFIELDs(14) = "prSoTienBangChu"
        mstrREPLACEs(14) = clsCommon.fcnGetMessage("rptSoTienBangChu")

        ReDim Preserve mstrFIELDs(15)
        ReDim Preserve mstrREPLACEs(15)
        mstrFIELDs(15) = "prLyDoHuy"
        mstrREPLACEs(15) = clsCommon.fcnGetMessage("rptLyDoHuy") & ":"

        ReDim Preserve mstrFIELDs(16)
        ReDim Preserve mstrREPLACEs(16)
        mstrFIELDs(16) = "prKQHuy"
        mstrREPLACEs(16) = clsCommon.fcnGetMessage("rptKetQuaHuy") & ":"

        ReDim Preserve mstrFIELDs(17)
        ReDim Preserve mstrREPLACEs(17)
        mstrFIELDs(17) = "prKeToan"
        mstrREPLACEs(17) = clsCommon.fcnGetMessage("rptKeToan").ToUpper

        ReDim Preserve mstrFIELDs(18)
        ReDim Preserve mstrREPLACEs(18)
        mstrFIELDs(18) = "prKiemSoat"
        mstrREPLACEs(18) = clsCommon.fcnGetMessage("rptKiemSoat").ToUpper

        ReDim Preserve mstrFIELDs(19)
        ReDim Preserve mstrREPLACEs(19)
        mstrFIELDs(19) = "prChuTaiKhoan"
        mstrREPLACEs(19) = clsCommon.fcnGetMessage("rptChuTaiKhoan").ToUpper

        ' GetDataset returns Nothing when the inner joins find no cancel row for the original,
        ' which shows VMSG38.
        objDS = GetDataset(hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value.ToString)
        If objDS Is Nothing Then
            MessageBox1.Show("VMSG38: " + clsCommon.fcnGetMessage("Vmsg38"), Global.CITAD.Common.MessageBoxType.Warning)
            Return
        Else
            If objDS.Tables.Count = 0 Then
                MessageBox1.Show("IGB00R31: " + clsCommon.fcnGetMessage("IGB00R31"), Global.CITAD.Common.MessageBoxType.Warning)
                Return
            End If
            If objDS.Tables(0).Rows.Count = 0 Then
                MessageBox1.Show("IGB00R31: " + clsCommon.fcnGetMessage("IGB00R31"), Global.CITAD.Common.MessageBoxType.Warning)
                Return
            End If
            ReDim Preserve mstrFIELDs(20)
            ReDim Preserve mstrREPLACEs(20)
            mstrFIELDs(20) = "dataSoTienBangChu"
            ' A non-numeric amount leaves the words slot empty. Session keys are case-insensitive,
            ' so "gstrlanguage" reads the same value as "gstrLanguage". Only "vi-VN" gets
            ' Vietnamese words with "đồng"; every other language gets English words with "VNĐ".
            If IsNumeric(objDS.Tables(0).Rows(0).Item("AMOUNT").ToString()) Then
                If Session("gstrlanguage") = "vi-VN" Then
                    mstrREPLACEs(20) = clsCommon.fcnFormatMoneyChar(NumberToChar.NumberToChar.fcnToChar(Decimal.Parse(objDS.Tables(0).Rows(0).Item("AMOUNT").ToString))) + " " + "đồng"

                Else
                    mstrREPLACEs(20) = clsCommon.fcnFormatMoneyChar(NumberToChar.NumberToChar.fcnToChar(Decimal.Parse(objDS.Tables(0).Rows(0).Item("AMOUNT").ToString), "ENGLISH")) + " " + "VNĐ"

                End If
            Else
                mstrREPLACEs(20) = ""
            End If

            ReDim Preserve mstrFIELDs(21)
            ReDim Preserve mstrREPLACEs(21)
            mstrFIELDs(21) = "prCREATE_TIME"
            ' CREATE_TIME here is the cancel row's (C.CREATE_TIME in GetDataset), formatted with
            ' seconds.
            mstrREPLACEs(21) = clsCommon.fcnDateExact(objDS.Tables(0).Rows(0).Item("CREATE_TIME").ToString()).ToString("dd/MM/yyyy HH:mm:ss")

            ReDim Preserve mstrFIELDs(22)
            ReDim Preserve mstrREPLACEs(22)
            mstrFIELDs(22) = "prAmount"
            mstrREPLACEs(22) = clsCommon.fcnFomatAmount(objDS.Tables(0).Rows(0).Item("AMOUNT").ToString)

            ReDim Preserve mstrFIELDs(23)
            ReDim Preserve mstrREPLACEs(23)
            mstrFIELDs(23) = "prMau05"
            mstrREPLACEs(23) = "TTLNH-05"
            ' The report page receives its data, parameter names, values and report file through
            ' these Session keys, and BACKURL tells it where to return.
            Session("BACKURL") = Request.Url.AbsoluteUri
            Session("Data") = objDS
            Session("TenPara") = mstrFIELDs
            Session("GiaTriPara") = mstrREPLACEs
            Session("TenBaoCao") = "rptLenhHuy_LenhThanhToan.rpt"

            ' Passing False stops Redirect from ending the response with a thread abort, so this
            ' method finishes normally.
            Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx", False)
        End If

    End Sub

    ''' <summary>
    ''' Relation-number version of ShowCancel_Trx, with the same checks and form filling. It finds
    ''' the original by RELATION_NO within the working date and logged-in institution; when several
    ''' originals share a relation number, only the first row returned is used. Other differences:
    ''' SD_TIME is formatted by hand, txtDate shows only the working date, and session duplicates
    ''' are detected by the cancel key.
    ''' </summary>
    Private Sub subShowRecordByRELATION_NO(ByVal i_strRELATION_NO As String)

        Dim StrDate As String
        Dim StrYear, StrMonth, StrDay, StrHour, StrMinute, StrSecond As String
        Dim strQuery As String
        Dim strMSG_ID_ORG As String

        i_strRELATION_NO = i_strRELATION_NO.Trim
        Dim objDAL As New clsDAL
        Dim dts As New DataSet
        '--Kiem tra su ton tai cua giao dich
        strQuery = " SELECT MSG_KEY FROM TBLTRANSACTIONMSG_ORG "
        ' The filter reads txtRelation_No directly. Both callers supply that box's trimmed text,
        ' so it holds the same value as the parameter.
        strQuery &= " WHERE RELATION_NO = '" & Replace(txtRelation_No.Text.Trim, "'", "''") & "' "
        strQuery &= "   AND TRX_DATE = '" & Application("gstrCI_Date").ToString & "' "
        strQuery &= "   AND O_CI_ID = " & Application("gstrCI_ID").ToString
        dts = objDAL.fcnExecQuery(strQuery)
        If dts.Tables(0).Rows.Count = 0 Then
            MessageBox1.Show("VMSG37: " + clsCommon.fcnGetMessage("Vmsg37"), Global.CITAD.Common.MessageBoxType.Warning)
            Return
        End If
        '-- Kiem tra MSG_KEY_ORG co thuoc phan quyen cua User hay khong
        Dim strAccessTRX_TYPE As String
        strAccessTRX_TYPE = clsCommon.fcnGetAccessTRX_TYPE("HC,LC", Session("gstrLoginID").ToString)
        If strAccessTRX_TYPE.Contains(dts.Tables(0).Rows(0)("MSG_KEY").ToString.Substring(0, 2)) = False Then
            MessageBox1.Show("MORG100: " + clsCommon.fcnGetMessage("MORG100"), Global.CITAD.Common.MessageBoxType.Warning)
            Session("iStatus") = "2"
            subUpdateUI(CitadDBAction.NOTSET)
            Return
        End If

        '-- Kiem tra su ton tai cua giao dich
        strQuery = "SELECT O.MSG_KEY, TBLSERVICE_LIST.SERV_CODE, " _
                    & " TBLSERVICE_LIST.NAME_E, TBLSERVICE_LIST.NAME_V, " _
                    & " O.SERIAL_NO, O.TRX_TYPE, " _
                    & " O.TRX_STATUS, O.MSG_TYPE, " _
                    & " O.O_CI_ID, O.R_CI_ID, O.AMOUNT, " _
                    & " O.O_INDIRECT_ID, O.R_INDIRECT_ID, O.CURRENCY, " _
                    & " O.SD_TIME, O.RELATION_NO, O.ORIG_ID, " _
                    & " O.SD_NAME, O.SD_CODE, O.SD_ADDR, " _
                    & " O.SD_ACCNT, TBLCI_LIST.CI_CODE AS CI_CODE_R, TBLCI_LIST.CI_NAME AS CI_NAME_R, " _
                    & " TBLCI_LIST_1.CI_CODE AS CI_CODE_O, TBLCI_LIST_1.CI_NAME AS CI_NAME_O, TBLCI_LIST_3.CI_CODE AS O_INDIRECT_CODE_O, " _
                    & " TBLCI_LIST_3.CI_NAME AS O_INDIRECT_NAME_O, TBLCI_LIST_4.CI_CODE AS R_INDIRECT_CODE_O, " _
                    & " TBLCI_LIST_4.CI_NAME AS R_INDIRECT_NAME_O, O.SD_IDENTIFY, O.TAX_CODE, " _
                    & " O.REFERENCE, O.RV_CODE, O.RV_NAME, " _
                    & " O.RV_ADDR, O.RV_ACCNT, O.RV_IDENTIFY, " _
                    & " O.CONTENT, O.FEE_FLAG, O.OPERT1, " _
                    & " TBLOPERATION1.NAME AS NAME_OPERT1, O.OPERT2, TBLOPERATION2.NAME AS NAME_OPERT2, " _
                    & " O.TAD_ID, O.MAC, O.FEE_CI_ID, " _
                    & " O.INPUT_TYPE, O.E_SIGN, O.PROCESS, " _
                    & " TBLCI_LIST_2.CI_CODE AS FEE_CI_CODE, TBLCI_LIST_2.CI_NAME AS FEE_CI_NAME, '' AS STATUS_S_TRX" _
                    & " FROM TBLTRANSACTIONMSG_ORG O " _
                    & " INNER JOIN TBLSERVICE_LIST ON O.TRX_TYPE = TBLSERVICE_LIST.TRX_TYPE " _
                    & " INNER JOIN TBLCI_LIST ON O.R_CI_ID = TBLCI_LIST.CI_ID " _
                    & " INNER JOIN TBLCI_LIST TBLCI_LIST_1 ON O.O_CI_ID = TBLCI_LIST_1.CI_ID " _
                    & " LEFT OUTER JOIN TBLCI_LIST TBLCI_LIST_2 ON O.FEE_CI_ID = TBLCI_LIST_2.CI_ID " _
                    & " LEFT OUTER JOIN TBLCI_LIST TBLCI_LIST_3 ON O.O_INDIRECT_ID = TBLCI_LIST_3.CI_ID " _
                    & " LEFT OUTER JOIN TBLCI_LIST TBLCI_LIST_4 ON O.R_INDIRECT_ID = TBLCI_LIST_4.CI_ID " _
                    & " LEFT OUTER JOIN TBLOPERATION1 ON O.OPERT1 = TBLOPERATION1.OPERT1 " _
                    & " LEFT OUTER JOIN TBLOPERATION2 ON O.OPERT2 = TBLOPERATION2.OPERT2" _
                    & " WHERE O.MSG_KEY = '" + dts.Tables(0).Rows(0)("MSG_KEY").ToString & "'" _
                    & "     AND O.O_CI_ID = '" + Application("gstrCI_ID").ToString + "'" _
                    & "     AND O.TRX_DATE = '" + Application("gstrCI_Date").ToString + "'"
        dts = objDAL.fcnExecQuery(strQuery)
        If dts.Tables(0).Rows.Count = 0 Then
            MessageBox1.Show("TRXMSG72: " + clsCommon.fcnGetMessage("Trxmsg72"), Global.CITAD.Common.MessageBoxType.Warning)
            Return
        End If
        strMSG_ID_ORG = dts.Tables(0).Rows(0)("MSG_KEY").ToString
        '--Kiem tra xem giao dich Huy da ton tai hay chua. Neu khong ton tai thi day giao dich ra de sua
        Dim dt As DataSet
        strQuery = ""
        strQuery += " SELECT  TBLCANCEL_TRX.MSG_KEY, TBLCANCEL_TRX.TRX_TYPE, TBLCANCEL_TRX.TRX_DATE, "
        strQuery += "         TBLCANCEL_TRX.TRX_STATUS, TBLCANCEL_TRX.MSG_TYPE, TBLCANCEL_TRX.ORIG_ID, TBLCANCEL_TRX.APPR_ID, "
        strQuery += "         TBLCANCEL_TRX.PROCESS, TBLCANCEL_TRX.SERIAL_NO, TBLCANCEL_TRX.CANCEL_REASON, '' AS STATUS_S_TRX "
        strQuery += " FROM TBLTRANSACTIONMSG_ORG "
        strQuery += "      INNER JOIN TBLCANCEL_TRX ON TBLTRANSACTIONMSG_ORG.SERIAL_NO = TBLCANCEL_TRX.SERIAL_NO_ORG "
        strQuery += "            AND TBLTRANSACTIONMSG_ORG.TRX_DATE = TBLCANCEL_TRX.TRX_DATE "
        strQuery += " WHERE TBLTRANSACTIONMSG_ORG.MSG_KEY = '" + strMSG_ID_ORG + "'"
        dt = objDAL.fcnExecQuery(strQuery)
        If dt.Tables(0).Rows.Count = 0 Then
            'Day len neu la giao dich can huy
            If Not fcnIsCCondition(dts.Tables(0).Rows(0)("MSG_KEY").ToString()) Then
                Call subNew()
                Exit Sub
            End If
            Dim dr As DataRow
            For Each dr In dts.Tables(0).Rows
                dr("STATUS_S_TRX") = ""
            Next
        Else
            '--Luu mang danh sach cac giao dich --------------------------
            Dim al As New ArrayList()
            Dim i As Integer
            Dim thisData(1) As String
            Dim bolCHKKQ As Boolean = False

            al = Session("TaoLenhHuyGiaoDich_MsgKey")

            If al Is Nothing Then
                lblTongSo.Text = "1/1"
                al = New ArrayList
                al.Add(New String() {dts.Tables(0).Rows(0)("MSG_KEY").ToString, dt.Tables(0).Rows(0)("MSG_KEY").ToString})
                Session("TaoLenhHuyGiaoDich_MsgKey") = al
            Else
                ' Duplicates are detected by the cancel key (element 1), whereas ShowCancel_Trx
                ' compares the original key.
                For i = 0 To al.Count - 1
                    thisData = al(i)
                    If thisData(1) = dt.Tables(0).Rows(0)("MSG_KEY").ToString Then
                        bolCHKKQ = True
                        Exit For
                    End If
                Next
                If bolCHKKQ = False Then
                    al.Add(New String() {dts.Tables(0).Rows(0)("MSG_KEY").ToString, dt.Tables(0).Rows(0)("MSG_KEY").ToString})
                    Session("TaoLenhHuyGiaoDich_MsgKey") = al
                End If
                lblTongSo.Text = (al.Count) & " / " & (al.Count)
            End If

            Dim dr As DataRow 'bo sung them
            For Each dr In dts.Tables(0).Rows
                dr("STATUS_S_TRX") = clsCommon.fcnGetStatus_S_Trx(dt.Tables(0).Rows(0)("MSG_KEY").ToString, "TBLCANCEL_TRX") 'Bo sung them
            Next

        End If

        Dim drMain As DataRow = dts.Tables(0).Rows(0)

        ' Hien thi tieu de dich vu theo ngon ngu
        Select Case Session("gstrLanguage").ToString
            Case "en-US"
                lblServ_Name.Text = drMain.Item("NAME_E").ToString
            Case "vi-VN"
                lblServ_Name.Text = drMain.Item("NAME_V").ToString
        End Select

        txtServ_Code.Text = drMain.Item("SERV_CODE").ToString + " " + lblServ_Name.Text

        txtOCI_Code.Text = drMain.Item("CI_CODE_O").ToString
        lblOCI_Name.Text = drMain.Item("CI_NAME_O").ToString

        txtRCI_Code.Text = drMain.Item("CI_CODE_R").ToString
        lblRCI_Name.Text = drMain.Item("CI_NAME_R").ToString

        txtAmount.Text = clsCommon.fcnFomatAmount(drMain.Item("AMOUNT").ToString)

        txtCurrency.Text = drMain.Item("CURRENCY").ToString

        ' SD_TIME is split as yyyyMMddHHmmss and reassembled as dd/MM/yyyy HH:mm:ss, so it must be
        ' at least 14 characters or Substring throws.
        If drMain.Item("SD_TIME").ToString <> "" Then
            StrDate = drMain.Item("SD_TIME").ToString
            StrYear = StrDate.Substring(0, 4)
            StrMonth = StrDate.Substring(4, 2)
            StrDay = StrDate.Substring(6, 2)
            StrHour = StrDate.Substring(8, 2)
            StrMinute = StrDate.Substring(10, 2)
            StrSecond = StrDate.Substring(12, 2)

            txtDisplaySDTime.Text = StrDay & "/" & StrMonth & "/" & StrYear & " " & StrHour & ":" & StrMinute & ":" & StrSecond
        Else
            txtDisplaySDTime.Text = ""
        End If

        txtRelation_No.Text = drMain.Item("RELATION_NO").ToString

        ' The displayed date is the working date, not the original's TRX_DATE, and carries no time
        ' part.
        StrDate = Application("gstrCI_Date").ToString
        StrYear = StrDate.Substring(0, 4)
        StrMonth = StrDate.Substring(4, 2)
        StrDay = StrDate.Substring(6, 2)

        txtDate.Text = Format(DateSerial(CType(StrYear, Integer), CType(StrMonth, Integer), CType(StrDay, Integer)), "dd/MM/yyyy")

        txtSerial_No.Text = drMain.Item("SERIAL_NO").ToString

        txtStatus.Text = drMain.Item("STATUS_S_TRX").ToString

        'Kiem tra Ly do huy kieu Trx da luu
        If dt.Tables(0).Rows.Count = 0 Then
            txtCancel_Reasion.Text = ""
        Else
            txtCancel_Reasion.Text = dt.Tables(0).Rows(0).Item("CANCEL_REASON").ToString
        End If

        txtSD_Name.Text = drMain.Item("SD_NAME").ToString

        txtSD_Code.Text = drMain.Item("SD_Code").ToString

        txtSD_ADDR.Text = drMain.Item("SD_ADDR").ToString

        txtSD_ACCNT.Text = drMain.Item("SD_ACCNT").ToString

        txtO_Indirect_Code.Text = drMain.Item("O_INDIRECT_CODE_O").ToString
        lblO_Indirect_Name.Text = drMain.Item("O_INDIRECT_NAME_O").ToString

        txtSD_Indentify.Text = drMain.Item("SD_IDENTIFY").ToString

        txtTax_Code.Text = drMain.Item("TAX_CODE").ToString

        txtRV_Name.Text = drMain.Item("RV_Name").ToString

        If (drMain.Item("RV_CODE").ToString & "") <> "" Then
            Dim mdlTBLCI_LIST As New TBLCI_LISTModule
            Dim lstTBLCI_LIST As List(Of TBLCI_LIST) = mdlTBLCI_LIST.GetByQueryString("FROM TBLCI_LIST WHERE CI_CODE = '" & Replace(drMain.Item("RV_CODE").ToString, "'", "''") & "'")
            If lstTBLCI_LIST.Count > 0 Then
                Dim oTBLCI_LIST As TBLCI_LIST
                oTBLCI_LIST = lstTBLCI_LIST(0)
                txtRV_Code.Text = oTBLCI_LIST.CI_CODE
                lblRV_Code_Name.Text = oTBLCI_LIST.CI_NAME
            Else
                txtRV_Code.Text = drMain.Item("RV_CODE").ToString
                lblRV_Code_Name.Text = ""
            End If
        End If

        txtRV_ADDR.Text = drMain.Item("RV_ADDR").ToString

        txtRV_ACCNT.Text = drMain.Item("RV_ACCNT").ToString

        txtR_Indirect_Code.Text = drMain.Item("R_INDIRECT_CODE_O").ToString
        lblR_Indirect_Name.Text = drMain.Item("R_INDIRECT_NAME_O").ToString

        txtRV_Indentify.Text = drMain.Item("RV_IDENTIFY").ToString

        txtReference.Text = drMain.Item("REFERENCE").ToString

        txtContent.Text = drMain.Item("CONTENT").ToString

        txtOPRT1.Text = drMain.Item("OPERT1").ToString

        lblDisplay_OP1.Text = drMain.Item("NAME_OPERT1").ToString

        ' Same fixed-width REFERENCE parsing and length preconditions as in ShowCancel_Trx.
        If (drMain.Item("OPERT2").ToString & "") <> "" Then
            txtOPRT2.Text = drMain.Item("OPERT2").ToString

            Dim mdlTBLOPERATION2 As New TBLOPERATION2Module
            Dim oTBLOPERATION2 As TBLOPERATION2
            'kiem tra co ton tai ma tra ve check vao KQ ko, neu kg tra ve null thi dung ma 2 vao day
            oTBLOPERATION2 = mdlTBLOPERATION2.GetById(txtOPRT2.Text)
            If oTBLOPERATION2 Is Nothing Then
                'kiem tra code = 4 ki tu cuoi
                Dim StrContent As String
                Dim strOPERFPTTYPE As String
                StrContent = txtReference.Text
                txtReference.Text = ""
                strOPERFPTTYPE = StrContent.Substring(0, 8)
                dtpTRX_Date.Text = strOPERFPTTYPE.Substring(0, 2) & "/" & strOPERFPTTYPE.Substring(2, 2) & "/" & strOPERFPTTYPE.Substring(4, 4)

                'Hien thi loai giao dic
                Dim mdlTBLTRX_TYPE As New TBLTRX_TYPEModule
                Dim oTBLTRX_TYPE As TBLTRX_TYPE
                oTBLTRX_TYPE = mdlTBLTRX_TYPE.GetById(txtOPRT2.Text)
                txtTrxType.Text = oTBLTRX_TYPE.ID
                If Session("gstrLanguage").ToString = "en-US" Then
                    lblTrxType.Text = oTBLTRX_TYPE.NAME_E
                Else
                    lblTrxType.Text = oTBLTRX_TYPE.NAME_V
                End If
                lblDisplay_OP2.Text = lblTrxType.Text
                'lay lai suat
                txtLaiSuat.Text = StrContent.Substring(8, 5)
                'ky han
                txtKyHan.Text = StrContent.Substring(13, 4)

                'Hien thi loai tien
                Dim mdlTBLCURRENCY As New TBLCURRENCYModule
                Dim oTBLCURRENCY As TBLCURRENCY
                oTBLCURRENCY = mdlTBLCURRENCY.GetById(StrContent.Substring(17, 2))
                txtCurrency2.Text = oTBLCURRENCY.ID
                lblCurrency.Text = oTBLCURRENCY.CURRENCY
                'Neu la GTCG
                If (oTBLTRX_TYPE.ID.Equals("902")) Then
                    Dim mdlTBLVALUABLE_PAPERS As New TBLVALUABLE_PAPERSModule
                    Dim oTBLVALUABLE_PAPERS As TBLVALUABLE_PAPERS
                    oTBLVALUABLE_PAPERS = mdlTBLVALUABLE_PAPERS.GetById(StrContent.Substring(19, StrContent.Length - 19))
                    txtValuablePapers.Text = oTBLVALUABLE_PAPERS.ID
                    If Session("gstrLanguage").ToString = "en-US" Then
                        lblValuablePapers.Text = oTBLVALUABLE_PAPERS.NAME_E
                    Else
                        lblValuablePapers.Text = oTBLVALUABLE_PAPERS.NAME_V
                    End If
                End If

            Else
                lblDisplay_OP2.Text = oTBLOPERATION2.NAME
            End If
        End If

        txtFee_Flag.Text = drMain.Item("FEE_FLAG").ToString

        txtFeeCICode.Text = drMain.Item("FEE_CI_CODE").ToString
        lblFeeCIName.Text = drMain.Item("FEE_CI_NAME").ToString

        'Gan cac hidden
        hidO_CI_ID.Value = drMain.Item("O_CI_ID").ToString
        hidTrx_Date.Value = ""
        hidR_CI_ID.Value = drMain.Item("R_CI_ID").ToString
        hidSD_Time.Value = drMain.Item("SD_TIME").ToString

        hidO_Indirect_ID.Value = drMain.Item("O_INDIRECT_ID").ToString
        hidR_Indirect_ID.Value = drMain.Item("R_INDIRECT_ID").ToString
        hidFeeCI_ID.Value = drMain.Item("FEE_CI_ID").ToString

        If dt.Tables(0).Rows.Count = 0 Then
            hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value = drMain.Item("MSG_KEY").ToString()
            hidMsg_Key_TBLCANCEL_TRX.Value = ""
            hidTrx_Type.Value = drMain.Item("TRX_TYPE").ToString
            hidTrx_Status.Value = drMain.Item("TRX_STATUS").ToString
        Else
            If dt.Tables(0).Rows(0).Item("PROCESS").ToString() = "3" Then
                txtUser_ID.Text = dt.Tables(0).Rows(0).Item("ORIG_ID").ToString()
            Else
                txtUser_ID.Text = dt.Tables(0).Rows(0).Item("APPR_ID").ToString()
            End If
            'Khi khach hang Huy tu ngoai vao thi khong biet nguoi nao nhap.
            hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value = dts.Tables(0).Rows(0)("MSG_KEY").ToString
            hidMsg_Key_TBLCANCEL_TRX.Value = dt.Tables(0).Rows(0)("MSG_KEY").ToString
            hidTrx_Type.Value = dt.Tables(0).Rows(0)("TRX_TYPE").ToString
            hidTrx_Status.Value = dt.Tables(0).Rows(0)("TRX_STATUS").ToString
        End If

        hidTAD_ID.Value = drMain.Item("TAD_ID").ToString
        hidMAC.Value = drMain.Item("MAC").ToString
        hidMsg_Type.Value = drMain.Item("MSG_TYPE").ToString
        hidInput_Type.Value = drMain.Item("INPUT_TYPE").ToString
        hidE_Sign.Value = drMain.Item("E_SIGN").ToString
        hidProcess.Value = drMain.Item("PROCESS").ToString
        hidORIG_ID.Value = drMain.Item("ORIG_ID").ToString
        'Khi hien du lieu thi khong cho phep nhap so tien
        If dt.Tables(0).Rows.Count = 0 Then
            Session("iStatus") = "2"
            btnSave.Enabled = True
            btnPrint.Enabled = False
            btnDelete.Enabled = False
        Else
            Session("iStatus") = "1"
            btnSave.Enabled = True
            subShowRecord()
        End If
        drMain = Nothing
        If (txtTrxType.Text.Trim() & "") <> "" Then
            fdsInterbankMarket.Visible = True
        Else
            fdsInterbankMarket.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Create New Transaction
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subNew()
        ' Resets to new-entry mode. Failed lookups and checks call this so the form is emptied,
        ' the counter cleared and Save disabled until a valid original is loaded.
        Session("iStatus") = "2"
        lblTongSo.Text = ""
        ClearLNH()
        subUpdateUI(CitadDBAction.NOTSET)
    End Sub

    ''' <summary>
    ''' Clear Linh
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearLNH()
        ' Resets only the receiver-code and interbank-market fields. ShowCancel_Trx and
        ' subShowRecordByRELATION_NO fill these conditionally, so they must be cleared before a
        ' different record loads.
        fdsInterbankMarket.Visible = False
        txtRV_Code.Text = ""
        txtRV_Code.ReadOnly = True
        lblRV_Code_Name.Text = ""

        dtpTRX_Date.Text = ""
        dtpTRX_Date.ReadOnly = True

        txtTrxType.Text = ""
        txtTrxType.ReadOnly = True

        lblTrxType.Text = ""

        txtLaiSuat.Text = ""
        txtLaiSuat.ReadOnly = True

        txtKyHan.Text = ""
        txtKyHan.ReadOnly = True

        txtCurrency2.Text = ""
        txtCurrency2.ReadOnly = True

        lblCurrency.Text = ""

        txtValuablePapers.Text = ""
        txtValuablePapers.ReadOnly = True

        lblValuablePapers.Text = ""


    End Sub

    ''' <summary>
    ''' True when at least one cancel row joins the original by serial number and date. COUNT always
    ''' returns exactly one row, so Rows(0) is present even when nothing matches. btnSave_Click uses
    ''' this to choose between update and insert.
    ''' </summary>
    Private Function fcnIsCanceled(ByVal i_strMSG_KEY_ORG As String) As Boolean
        Dim strQuery As String
        strQuery = ""
        strQuery &= " SELECT  COUNT(C.MSG_KEY)"
        strQuery &= " FROM TBLCANCEL_TRX C "
        strQuery &= "   INNER JOIN TBLTRANSACTIONMSG_ORG O ON O.SERIAL_NO = C.SERIAL_NO_ORG "
        strQuery &= "       AND O.TRX_DATE = C.TRX_DATE "
        strQuery &= " WHERE O.MSG_KEY = '" + Replace(i_strMSG_KEY_ORG, "'", "''") + "'"
        Dim objDAL As New clsDAL
        Dim dr As DataSet
        dr = objDAL.fcnExecQuery(strQuery)
        If Convert.ToInt32(dr.Tables(0).Rows(0).Item(0)) = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
#End Region

    ''' <summary>
    ''' The message box control needs the page's ScriptManager on every request, postbacks included,
    ''' so it is assigned before the IsPostBack test.
    ''' </summary>
    Private Sub DetailCancel_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        MessageBox1.ScriptManager1 = ScriptManager1

        Try
            If Not Page.IsPostBack Then
                btnNew.Attributes.Add("onclick", "document.getElementById('txtRelation_No').focus();")
                ' The delete button asks for a client-side confirmation with message MSRPC1;
                ' returning false from the handler cancels the postback.
                btnDelete.Attributes.Add("onclick", "javascript:return confirm('" & clsCommon.fcnGetMessage("MSRPC1") & "');")
                ' Session("iStatus") is an Object compared with the integer 2 through late
                ' binding, so a stored "2" matches. Nothing or "" goes to Case Else, which blanks
                ' the mode, then shows the current or first list entry through subNext and sets
                ' the mode with subShowRecord.
                Select Case Session("iStatus")
                    Case 2
                        If Session("TaoLenhHuyGiaoDich_MsgKey") Is Nothing Then
                            lblTongSo.Text = ""
                            subUpdateUI(CitadDBAction.NOTSET)
                        Else
                            Dim al As New ArrayList()
                            Dim thisData(1) As String
                            al = Session("TaoLenhHuyGiaoDich_MsgKey")
                            thisData = al(0)
                            ' The list is cleared before branching, so either path starts with an
                            ' empty navigation list. A first entry whose element 0 is the marker
                            ' "RELATION_NO" carries a relation number in element 1, which is
                            ' looked up as if the user had typed it.
                            Session("TaoLenhHuyGiaoDich_MsgKey") = Nothing
                            If thisData(0).ToString = "RELATION_NO" Then
                                subNew()
                                txtRelation_No.Text = thisData(1)
                                txtRelation_No_TextChanged(sender, e)
                            Else
                                lblTongSo.Text = ""
                                subUpdateUI(CitadDBAction.NOTSET)
                            End If

                        End If

                    Case Else
                        Session("iStatus") = ""
                        Call subNext()
                        subShowRecord()
                End Select
            End If
        Catch ex As Exception
            MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), Global.CITAD.Common.MessageBoxType.Warning)
        End Try

    End Sub

    Protected Sub btnNew_Click(ByVal sender As Object, ByVal e As EventArgs)
        subNew()
    End Sub

    ''' <summary>
    ''' SaveButton
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Validates the reason, then acts on the mode. "0" refuses with TRXMSG73 and disables
        ' Save. "1" updates an existing cancel row and moves the label to its position in the
        ' list. "2" inserts a new row unless fcnIsCanceled finds one already, then points the
        ' label and hidden cancel key at the newly appended last pair. In mode "1" with no cancel
        ' row found, nothing happens.
        Try
            'Kiem tra hop le cac truong nhap lieu
            If Not fcnValidForm() Then
                Return
            End If
            Dim i As Long
            Dim al As New ArrayList
            Dim al3 As String()
            'Kiem tra giao dich truoc khi update
            Select Case Session("iStatus").ToString
                Case "0"
                    MessageBox1.Show("TRXMSG73: " + clsCommon.fcnGetMessage("Trxmsg73"), Global.CITAD.Common.MessageBoxType.Warning)
                    btnSave.Enabled = False
                    Return
                Case "1"
                    'Neu giao dich huy da ton tai
                    If fcnIsCanceled(hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value) Then
                        ' After a successful update the mode is recalculated without repeating the
                        ' MAC warning, because fcnUpdate_Trx has just written a fresh MAC.
                        If fcnUpdate_Trx(hidMsg_Key_TBLCANCEL_TRX.Value.ToString) Then
                            subShowRecord(False)
                            al = Session("TaoLenhHuyGiaoDich_MsgKey")
                            For i = 0 To al.Count - 1
                                al3 = al(i)
                                If al3(1) = hidMsg_Key_TBLCANCEL_TRX.Value.ToString Then
                                    'hien thi chi tiet giao dich
                                    subShowRecord(False)
                                    lblTongSo.Text = (i + 1) & " / " & al.Count
                                    Exit For
                                End If
                            Next
                        End If
                        Exit Sub
                    End If
                Case "2"
                    If fcnIsCanceled(hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value) Then Return

                    'Them giao dich
                    If fcnSave_Trx(hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value.ToString) Then
                        subShowRecord(False)
                        al = Session("TaoLenhHuyGiaoDich_MsgKey")
                        lblTongSo.Text = al.Count & " / " & al.Count
                        ' fcnSave_Trx appends the new pair at the end of the session list, so the
                        ' last entry's element 1 is the new cancel ID. Storing it lets later
                        ' Delete and Save calls find the row.
                        hidMsg_Key_TBLCANCEL_TRX.Value = al(al.Count - 1)(1)
                    End If
            End Select
        Catch ex As Exception
            MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), Global.CITAD.Common.MessageBoxType.Warning)
        End Try

    End Sub

    Protected Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Delete runs only when a saved cancel row is loaded. The client confirm added in
            ' DetailCancel_Load has already run.
            If hidMsg_Key_TBLCANCEL_TRX.Value.ToString <> "" Then
                fcnDelete(hidMsg_Key_TBLCANCEL_TRX.Value.ToString)
            End If
        Catch ex As Exception
            MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), Global.CITAD.Common.MessageBoxType.Warning)
        End Try
    End Sub

    Protected Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Protected Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            subPrint()
        Catch ex As Exception
            MessageBox1.Show("MSG001: " + clsCommon.fcnGetMessage("MSG001"), Global.CITAD.Common.MessageBoxType.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' Previous Transaction
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub btnPrevios_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim al As ArrayList
        Dim thisData() As String
        '--- Kiem tra UI truoc khi move
        Select Case Session("iStatus").ToString
            Case "2"
                ' In new state the cancel key is blank. Both keys are set to the last list entry's
                ' keys so that moving starts from the end of the list (subPrev looks up the order
                ' key).
                thisData = New String() {"", ""}
                al = Session("TaoLenhHuyGiaoDich_MsgKey")
                If Not al Is Nothing Then
                    thisData = al(al.Count - 1)
                    hidMsg_Key_TBLCANCEL_TRX.Value = thisData(1)
                    hidMsg_Key_TBLTRANSACTIONMSG_ORG.Value = thisData(0)
                End If

        End Select
        ' The mode is blanked so that subPrev and the subShowRecord it calls decide it afresh for
        ' the record they load.
        Session("iStatus") = ""
        Call subPrev()
    End Sub

    ''' <summary>
    ''' Next Transaction
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim al As ArrayList
        Dim thisData() As String
        '--- Kiem tra UI truoc khi move
        Select Case Session("iStatus").ToString
            ' In new mode the cancel key is set to the last pair's cancel ID, so subNext wraps to
            ' the first entry. Example: with 3 pairs it matches index 2, wraps to 0 and shows "1 /
            ' 3". From the same state, Previous matches index 2 by original key and shows "2 / 3".
            Case "2"
                thisData = New String() {"", ""}
                al = Session("TaoLenhHuyGiaoDich_MsgKey")
                If Not al Is Nothing Then
                    thisData = al(al.Count - 1)
                    hidMsg_Key_TBLCANCEL_TRX.Value = thisData(1)
                End If
        End Select
        Session("iStatus") = ""
        Call subNext()
    End Sub

    ''' <summary>
    ''' Close button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub btnClose1_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The mode is set to read-only before leaving, so a later visit does not open in new-entry
        ' mode. Redirect without a second argument ends the response here.
        Session("iStatus") = "0"
        Response.Redirect("Cancel.aspx")
    End Sub

    ''' <summary>
    ''' Kiem tra xem nhap so tham chieu
    ''' Neu khong nhap so tham chieu thi bao loi
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub txtRelation_No_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' A blank relation number shows VMSG36 and resets the form to new mode; subUpdateUI with
        ' "2" blanks every field.
        If txtRelation_No.Text.Trim <> "" Then
            Call subShowRecordByRELATION_NO(txtRelation_No.Text.Trim)
        Else
            MessageBox1.Show("VMSG36: " + clsCommon.fcnGetMessage("Vmsg36"), Global.CITAD.Common.MessageBoxType.Warning)
            Session("iStatus") = "2"
            lblTongSo.Text = ""
            subUpdateUI(CitadDBAction.NOTSET)
        End If
    End Sub

    ''' <summary>
    ''' ASP.NET runs InitializeCulture before controls are created, so setting both thread cultures
    ''' from Session("gstrLanguage") here makes resource and date formatting follow the user's
    ''' language for the whole request. An invalid culture name throws, and the empty Catch then
    ''' also skips the base call.
    ''' </summary>
    Protected Overrides Sub InitializeCulture()
        Try
            'Get value in Culture from Session

            If Not Session("gstrLanguage") Is Nothing Then
                Dim sCultureName As String = Session("gstrLanguage").ToString()
                Dim Culture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(sCultureName)
                System.Threading.Thread.CurrentThread.CurrentCulture = Culture
                System.Threading.Thread.CurrentThread.CurrentUICulture = Culture
            End If
            MyBase.InitializeCulture()
        Catch ex As Exception
        End Try

    End Sub

End Class
End Namespace
