' Deletes rows older than a cutoff date from the main database and, when the gateway is enabled,
' from the gateway database, after first dropping and rebuilding a set of indexes. It also opens
' helper forms, re-exports the day's incoming transactions, queues a single message from a button,
' saves a test-log switch and starts or stops a refresh timer. The two letter jobs follow one path
' on each TimerLetter tick: subRunThreadingLetter prepares the shared objGWCITAD, then each
' subBackGround method hands its worker to a BackGroundProcessingY instance. Each worker sets its
' shared flag False while it runs and True again when it ends. A tick that arrives while the flag
' is False starts no second run of that direction.
Imports DBTools
Imports Common.CommonUsing
Imports System.Data.OracleClient.OracleConnection
Imports CI_TAD.DULIEU
Imports CI_TAD.DULIEUTK
Imports CI_TAD.DULIEUTT
Imports CI_TAD.PROGRESS
Imports FormCommon.clsCommon

Partial Public Class frmCommunication
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds two batches of statements and runs them with DBTools.DAL: the gateway batch first, if
    ''' the gateway is used, then the main batch. The cutoff is compared as text in every statement,
    ''' so it must have the same form and field order as the stored date columns. A row is removed
    ''' only when its column sorts strictly before the cutoff. Rows dated exactly on the cutoff
    ''' stay.
    ''' </summary>
    Public Sub subDeleteData(ByVal strDate As String)
        Dim bResult As Boolean

        Dim iCount As Int32
        ' The array has 64 slots, 0 to 63. Both database branches fill every slot, because the
        ' main loop runs over the full array length.
        Dim sSQL(63) As String
        ' Eight slots. The database-specific branch fills slots 0 and 1, and the shared lines
        ' after it fill slots 2 to 7.
        Dim sSQLGW(7) As String
        Dim arrSQL As New ArrayList
        Dim objDALGW As DBTools.DAL = Nothing
        Dim objDAL As DBTools.DAL = Nothing

        Try
            ' Doubles any single quote so the cutoff stays inside the quoted literal of each
            ' statement. For example, ab'c becomes ab''c.
            Dim strDateSQL As String = Replace(strDate, "'", "''")

            ' DBType "ORA" selects Oracle syntax: a bare index name in DROP INDEX, and substr. Any
            ' other value uses the table-qualified DROP INDEX form and substring.
            If DBType = "ORA" Then
                ' Slots 0 to 35 come in pairs, a drop on the even slot and a create on the odd
                ' slot with the same name and columns. Each drop must come before its create,
                ' because the create would collide with an index of the same name that still
                ' exists. All 18 pairs run before any delete.
                sSQL(0) = "drop index TBLTRANSACTIONMSG_ORG_IDX"
                sSQL(1) = "create index TBLTRANSACTIONMSG_ORG_IDX on	TBLTRANSACTIONMSG_ORG	(TRX_DATE,O_CI_ID,SERIAL_NO)"

                sSQL(2) = "drop index TBLTRANSACTIONMSG_AUD_IDX"
                sSQL(3) = "create index TBLTRANSACTIONMSG_AUD_IDX on	TBLTRANSACTIONMSG_AUDIT	(TRX_DATE,O_CI_ID,SERIAL_NO)"

                sSQL(4) = "drop index TBLLETTER_MSG_IDX"
                sSQL(5) = "create index TBLLETTER_MSG_IDX on	TBLLETTER_MSG	(TRX_DATE,O_CI_ID,SERIAL_NO)"

                sSQL(6) = "drop index TBLLETTER_MSGX_IDX"
                sSQL(7) = "create index TBLLETTER_MSGX_IDX on	TBLLETTER_MSGX	(TRX_DATE,O_CI_ID,SERIAL_NO)"

                sSQL(8) = "drop index TBLFUND_RETURN_IDX"
                sSQL(9) = "create index TBLFUND_RETURN_IDX on	TBLFUND_RETURN	(TRX_DATE,O_CI_ID,SERIAL_NO)"

                sSQL(10) = "drop index TBLFUND_RETURNX_IDX"
                sSQL(11) = "create index TBLFUND_RETURNX_IDX on	TBLFUND_RETURNX	(TRX_DATE,O_CI_ID,SERIAL_NO)"

                sSQL(12) = "drop index TBLPRE_AUTH_DEBITX_IDX"
                sSQL(13) = "create index TBLPRE_AUTH_DEBITX_IDX on	TBLPRE_AUTH_DEBITX	(TRX_DATE,O_CI_ID,SERIAL_NO)"

                sSQL(14) = "drop index TBLCANCEL_TRX_IDX"
                sSQL(15) = "create index TBLCANCEL_TRX_IDX on	TBLCANCEL_TRX	(TRX_DATE,SERIAL_NO,TRX_TYPE)"

                sSQL(16) = "drop index TBLINQ_TRX_IDX"
                sSQL(17) = "create index TBLINQ_TRX_IDX on	TBLINQ_TRX	(TRX_DATE,SERIAL_NO,TRX_TYPE,SERIAL_NO_ORG)"

                sSQL(18) = "drop index TBLINQ_BALANCE_IDX"
                sSQL(19) = "create index TBLINQ_BALANCE_IDX on	TBLINQ_BALANCE	(TRX_DATE,SERIAL_NO)"

                sSQL(20) = "drop index TBLINQ_OVERALL_LIMIT_IDX"
                sSQL(21) = "create index TBLINQ_OVERALL_LIMIT_IDX on	TBLINQ_OVERALL_LIMIT	(TRX_DATE,SERIAL_NO)"

                sSQL(22) = "drop index TBLREG_WARNING_BALANCE_IDX"
                ' TBLPROGRESS is filtered on TODATE, not TRX_DATE.
                sSQL(23) = "create index TBLREG_WARNING_BALANCE_IDX on	TBLREG_WARNING_BALANCE	(TRX_DATE,SERIAL_NO,O_CI_ID)"

                sSQL(24) = "drop index TBLRECOVERY_IDX"
                sSQL(25) = "create index TBLRECOVERY_IDX on	TBLRECOVERY	(TRX_DATE,O_CI_ID,SERIAL_NO)"

                sSQL(26) = "drop index TBLHHV_COMPARE_IDX"
                sSQL(27) = "create index TBLHHV_COMPARE_IDX on	TBLHHV_COMPARE	(TRX_DATE,O_CI_ID,SERIAL_NO,RESPONSE_CODE)"

                sSQL(28) = "drop index TBLHLV_COMPARE_IDX"
                sSQL(29) = "create index TBLHLV_COMPARE_IDX on	TBLHLV_COMPARE	(TRX_DATE,O_CI_ID,SERIAL_NO,RESPONSE_CODE)"

                sSQL(30) = "drop index TBLHV_COMPARE_IDX"
                sSQL(31) = "create index TBLHV_COMPARE_IDX on	TBLHV_COMPARE	(TRX_DATE,O_CI_ID,SERIAL_NO,RESPONSE_CODE)"

                sSQL(32) = "drop index TBLLV_COMPARE_IDX"
                sSQL(33) = "create index TBLLV_COMPARE_IDX on	TBLLV_COMPARE	(TRX_DATE,O_CI_ID,SERIAL_NO,RESPONSE_CODE)"

                sSQL(34) = "drop index TBLMESSAGE_QUEUE_IDX"
                sSQL(35) = "create index TBLMESSAGE_QUEUE_IDX on	TBLMESSAGE_QUEUE	(TRX_DATE,SERIAL_NO,TRX_TYPE,PROCESS,RESPONSE_CODE)"


                sSQL(36) = "Delete TBLTRANSACTIONMSG_ORG Where TRX_DATE < '" & strDateSQL & "'"

                sSQL(37) = "Delete TBLTRANSACTIONMSG_AUDIT Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(38) = "Delete TBLWARNING_BALANCE Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(39) = "Delete TBLWARNING_OVERALL_LIMIT Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(40) = "Delete TBLREG_WARNING_BALANCE Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(41) = "Delete TBLPRE_AUTH_DEBITX Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(42) = "Delete TBLMESSAGE_QUEUE Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(43) = "Delete TBLCANCEL_TRX Where TRX_DATE < '" & strDateSQL & "'"

                sSQL(44) = "Delete TBLLETTER_MSG Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(45) = "Delete TBLLETTER_MSGX Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(46) = "Delete TBLINQ_TRX Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(47) = "Delete TBLINQ_OVERALL_LIMIT Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(48) = "Delete TBLLV_COMPARE Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(49) = "Delete TBLLV_COMPARE_COLLECT Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(50) = "Delete TBLINQ_BALANCE Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(51) = "Delete TBLHV_COMPARE_COLLECT Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(52) = "Delete TBLHV_COMPARE Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(53) = "Delete TBLHLV_COMPARE_COLLECT Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(54) = "Delete TBLHLV_COMPARE Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(55) = "Delete TBLHHV_COMPARE_COLLECT Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(56) = "Delete TBLHHV_COMPARE Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(57) = "Delete TBLFUND_RETURN Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(58) = "Delete TBLFUND_RETURNX Where TRX_DATE < '" & strDateSQL & "'"

                sSQL(59) = "Delete TBLTRAILERFILE Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(60) = "Delete TBLHEADERFILE Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(61) = "Delete TBLFILE_LIST Where TRX_DATE < '" & strDateSQL & "'"

                ' Only the first eight characters of ACTION_TIME are compared, so the cutoff is
                ' expected to be eight characters long as well.
                sSQL(62) = "Delete TBLPROGRESS Where TODATE < '" & strDateSQL & "'"
                sSQL(63) = "Delete TBLUSER_LOG Where substr(ACTION_TIME,1,8) < '" & strDateSQL & "'"
            Else
                ' In this branch every dropped index is named as table.index. The create
                ' statements and the deletes match the Oracle branch except for substring in the
                ' last slot.
                sSQL(0) = "drop index TBLTRANSACTIONMSG_ORG.TBLTRANSACTIONMSG_ORG_IDX"
                sSQL(1) = "create index TBLTRANSACTIONMSG_ORG_IDX on TBLTRANSACTIONMSG_ORG (TRX_DATE,O_CI_ID,SERIAL_NO)"

                sSQL(2) = "drop index TBLTRANSACTIONMSG_AUDIT.TBLTRANSACTIONMSG_AUD_IDX"
                sSQL(3) = "create index TBLTRANSACTIONMSG_AUD_IDX on TBLTRANSACTIONMSG_AUDIT (TRX_DATE,O_CI_ID,SERIAL_NO)"

                sSQL(4) = "drop index TBLLETTER_MSG.TBLLETTER_MSG_IDX"
                sSQL(5) = "create index TBLLETTER_MSG_IDX on TBLLETTER_MSG (TRX_DATE,O_CI_ID,SERIAL_NO)"

                sSQL(6) = "drop index TBLLETTER_MSGX.TBLLETTER_MSGX_IDX"
                sSQL(7) = "create index TBLLETTER_MSGX_IDX on TBLLETTER_MSGX (TRX_DATE,O_CI_ID,SERIAL_NO)"

                sSQL(8) = "drop index TBLFUND_RETURN.TBLFUND_RETURN_IDX"
                sSQL(9) = "create index TBLFUND_RETURN_IDX on TBLFUND_RETURN (TRX_DATE,O_CI_ID,SERIAL_NO)"

                sSQL(10) = "drop index TBLFUND_RETURNX.TBLFUND_RETURNX_IDX"
                sSQL(11) = "create index TBLFUND_RETURNX_IDX on TBLFUND_RETURNX (TRX_DATE,O_CI_ID,SERIAL_NO)"

                sSQL(12) = "drop index TBLPRE_AUTH_DEBITX.TBLPRE_AUTH_DEBITX_IDX"
                sSQL(13) = "create index TBLPRE_AUTH_DEBITX_IDX on TBLPRE_AUTH_DEBITX (TRX_DATE,O_CI_ID,SERIAL_NO)"

                sSQL(14) = "drop index TBLCANCEL_TRX.TBLCANCEL_TRX_IDX"
                sSQL(15) = "create index TBLCANCEL_TRX_IDX on TBLCANCEL_TRX (TRX_DATE,SERIAL_NO,TRX_TYPE)"

                sSQL(16) = "drop index TBLINQ_TRX.TBLINQ_TRX_IDX"
                sSQL(17) = "create index TBLINQ_TRX_IDX on TBLINQ_TRX (TRX_DATE,SERIAL_NO,TRX_TYPE,SERIAL_NO_ORG)"

                sSQL(18) = "drop index TBLINQ_BALANCE.TBLINQ_BALANCE_IDX"
                sSQL(19) = "create index TBLINQ_BALANCE_IDX on TBLINQ_BALANCE (TRX_DATE,SERIAL_NO)"

                sSQL(20) = "drop index TBLINQ_OVERALL_LIMIT.TBLINQ_OVERALL_LIMIT_IDX"
                sSQL(21) = "create index TBLINQ_OVERALL_LIMIT_IDX on TBLINQ_OVERALL_LIMIT (TRX_DATE,SERIAL_NO)"

                sSQL(22) = "drop index TBLREG_WARNING_BALANCE.TBLREG_WARNING_BALANCE_IDX"
                sSQL(23) = "create index TBLREG_WARNING_BALANCE_IDX on TBLREG_WARNING_BALANCE (TRX_DATE,SERIAL_NO,O_CI_ID)"

                sSQL(24) = "drop index TBLRECOVERY.TBLRECOVERY_IDX"
                sSQL(25) = "create index TBLRECOVERY_IDX on TBLRECOVERY (TRX_DATE,O_CI_ID,SERIAL_NO)"

                sSQL(26) = "drop index TBLHHV_COMPARE.TBLHHV_COMPARE_IDX"
                sSQL(27) = "create index TBLHHV_COMPARE_IDX on TBLHHV_COMPARE (TRX_DATE,O_CI_ID,SERIAL_NO,RESPONSE_CODE)"

                sSQL(28) = "drop index TBLHLV_COMPARE.TBLHLV_COMPARE_IDX"
                sSQL(29) = "create index TBLHLV_COMPARE_IDX on TBLHLV_COMPARE (TRX_DATE,O_CI_ID,SERIAL_NO,RESPONSE_CODE)"

                sSQL(30) = "drop index TBLHV_COMPARE.TBLHV_COMPARE_IDX"
                sSQL(31) = "create index TBLHV_COMPARE_IDX on TBLHV_COMPARE (TRX_DATE,O_CI_ID,SERIAL_NO,RESPONSE_CODE)"

                sSQL(32) = "drop index TBLLV_COMPARE.TBLLV_COMPARE_IDX"
                sSQL(33) = "create index TBLLV_COMPARE_IDX on TBLLV_COMPARE (TRX_DATE,O_CI_ID,SERIAL_NO,RESPONSE_CODE)"

                sSQL(34) = "drop index TBLMESSAGE_QUEUE.TBLMESSAGE_QUEUE_IDX"
                sSQL(35) = "create index TBLMESSAGE_QUEUE_IDX on TBLMESSAGE_QUEUE (TRX_DATE,SERIAL_NO,TRX_TYPE,PROCESS,RESPONSE_CODE)"

                sSQL(36) = "Delete TBLTRANSACTIONMSG_ORG Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(37) = "Delete TBLTRANSACTIONMSG_AUDIT Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(38) = "Delete TBLWARNING_BALANCE Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(39) = "Delete TBLWARNING_OVERALL_LIMIT Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(40) = "Delete TBLREG_WARNING_BALANCE Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(41) = "Delete TBLPRE_AUTH_DEBITX Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(42) = "Delete TBLMESSAGE_QUEUE Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(43) = "Delete TBLCANCEL_TRX Where TRX_DATE < '" & strDateSQL & "'"

                sSQL(44) = "Delete TBLLETTER_MSG Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(45) = "Delete TBLLETTER_MSGX Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(46) = "Delete TBLINQ_TRX Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(47) = "Delete TBLINQ_OVERALL_LIMIT Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(48) = "Delete TBLLV_COMPARE Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(49) = "Delete TBLLV_COMPARE_COLLECT Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(50) = "Delete TBLINQ_BALANCE Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(51) = "Delete TBLHV_COMPARE_COLLECT Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(52) = "Delete TBLHV_COMPARE Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(53) = "Delete TBLHLV_COMPARE_COLLECT Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(54) = "Delete TBLHLV_COMPARE Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(55) = "Delete TBLHHV_COMPARE_COLLECT Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(56) = "Delete TBLHHV_COMPARE Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(57) = "Delete TBLFUND_RETURN Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(58) = "Delete TBLFUND_RETURNX Where TRX_DATE < '" & strDateSQL & "'"

                sSQL(59) = "Delete TBLTRAILERFILE Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(60) = "Delete TBLHEADERFILE Where TRX_DATE < '" & strDateSQL & "'"
                sSQL(61) = "Delete TBLFILE_LIST Where TRX_DATE < '" & strDateSQL & "'"

                sSQL(62) = "Delete TBLPROGRESS Where TODATE < '" & strDateSQL & "'"
                sSQL(63) = "Delete TBLUSER_LOG Where substring(ACTION_TIME,1,8) < '" & strDateSQL & "'"
            End If

            ' The gateway engine is chosen by DBTypeGW, separately from DBType, so the two
            ' databases can use different syntax.
            If DBTypeGW = "ORA" Then
                sSQLGW(0) = "Delete TBLEXPORT Where substr(F12,1,8) < '" & strDateSQL & "'"
                sSQLGW(1) = "Delete TBLIMPORT Where substr(F12,1,8) < '" & strDateSQL & "'"
            Else
                sSQLGW(0) = "Delete TBLEXPORT Where substring(F12,1,8) < '" & strDateSQL & "'"
                sSQLGW(1) = "Delete TBLIMPORT Where substring(F12,1,8) < '" & strDateSQL & "'"
            End If
            ' Slots 2 to 5 compare the whole F102 column. Slots 0 and 1 compare only the first
            ' eight characters of F12.
            sSQLGW(2) = "Delete TBLHHV11D Where F102 < '" & strDateSQL & "'"
            sSQLGW(3) = "Delete TBLHLV11D Where F102 < '" & strDateSQL & "'"
            sSQLGW(4) = "Delete TBLHV11D Where F102 < '" & strDateSQL & "'"
            sSQLGW(5) = "Delete TBLLV11D Where F102 < '" & strDateSQL & "'"
            sSQLGW(6) = "Delete TBLFILES_GTW Where TRX_DATE < '" & strDateSQL & "'"
            sSQLGW(7) = "Delete TBLTRANSACTIONMSG_GTW Where TRX_DATE < '" & strDateSQL & "'"

            ' The gateway purge runs only when gUseGateway is exactly "1". Its completion message
            ' appears before the main purge begins.
            If gUseGateway = "1" Then
                ' Both DAL objects are built with "SQL". The engine actually used comes from the
                ' DBType property set next.
                objDALGW = New DBTools.DAL("SQL")
                With objDALGW
                    .DBType = DBTypeGW
                    .ServerName = DBServerNameGW
                    .DatabaseName = DBDatabaseNameGW
                    .UserName = DBUserNameGW
                    .Password = DBPasswordGW
                    If Not .isConnected Then .Connect()
                    ' Each statement runs in order. The loop does not stop when ExecNonQuery
                    ' returns False. Only an exception leaves it, and that jumps to the Catch
                    ' block.
                    For iCount = 0 To sSQLGW.Length - 1
                        bResult = .ExecNonQuery(sSQLGW(iCount), True)
                    Next

                    If gLang = "VN" Then
                        MsgBox("Hoàn thành xóa dữ liệu thử nghiệm Gateway trước ngày " & strDate, MsgBoxStyle.Information, Me.Text)
                    Else
                        MsgBox("Finished deleting data Gateway  before " & strDate, MsgBoxStyle.Information, Me.Text)
                    End If

                    .Disconnect()
                    .Dispose()
                End With
                ' Clearing the reference after Dispose stops the Catch block from disposing this
                ' object again if the main purge fails later.
                objDALGW = Nothing
            End If

            objDAL = New DBTools.DAL("SQL")

            With objDAL
                .DBType = DBType
                .ServerName = DBServerName
                .DatabaseName = DBDatabaseName
                .UserName = DBUserName
                .Password = DBPassword
                ' Connects only if the object is not already connected, as the gateway block does.
                If Not .isConnected Then .Connect()
                For iCount = 0 To sSQL.Length - 1
                    bResult = .ExecNonQuery(sSQL(iCount), True)

                Next
                If gLang = "VN" Then
                    MsgBox("Hoàn thành xóa dữ liệu thử nghiệm trước ngày " & strDate)
                Else
                    MsgBox("Finished deleting data before " & strDate)
                End If

                .Disconnect()
                .Dispose()

            End With
            ' Cleared for the same reason as objDALGW, so the Catch block touches only an object
            ' that failed before its normal Dispose.
            objDAL = Nothing


        Catch ex As Exception
            ' Closes and disposes whichever DAL object is still referenced when the exception
            ' occurred. Either may be Nothing, depending on how far the run got.
            If objDALGW IsNot Nothing Then
                If objDALGW.isConnected Then objDALGW.Disconnect()
                objDALGW.Dispose()
            End If
            If objDAL IsNot Nothing Then
                If objDAL.isConnected Then objDAL.Disconnect()
                objDAL.Dispose()
            End If
            ' The error box shows the exception message. Statements that ran before the failing
            ' one are not re-run or reversed here.
            If gLang = "VN" Then
                MsgBox("Lỗi trong quá trình xóa dữ liệu thử nghiệm " & strDate & " " & ex.Message)
            Else
                MsgBox("Delete data error " & strDate & " " & ex.Message)
            End If

        End Try

    End Sub

    Private Sub pnlFile_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlFile.Paint

    End Sub

    ''' <summary>
    ''' Tests connection "0" first and tests "1" only if the first succeeds, so blnCore stays False
    ''' when the first test fails. If either result is False, subDisConnectRPC2 runs and no success
    ''' box is shown. This handler checks for "EN", so any other gLang value shows the Vietnamese
    ''' text. Elsewhere the code checks for "VN", so any other value shows English.
    ''' </summary>
    Private Sub CheckDBConnectionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckDBConnectionToolStripMenuItem.Click
        Try
            Dim blnCI As Boolean = fcnTestConnectDB("0")
            Dim blnCore As Boolean
            If blnCI Then
                blnCore = fcnTestConnectDB("1")
            End If

            If Not (blnCI And blnCore) Then
                subDisConnectRPC2()
            Else
                If gLang = "EN" Then
                    MsgBox("Test DB Connection OK", MsgBoxStyle.Information, Me.Text)
                Else
                    MsgBox("Kiểm tra kết nối thành công", MsgBoxStyle.Information, Me.Text)
                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Re-exports the current transaction date with three codes, "0", "1" and "2", then runs the LM
    ''' and LMX exports. There is no Try here, so an exception from any call ends the handler and
    ''' skips the exports after it.
    ''' </summary>
    Private Sub ExportIncommingTrxToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportIncommingTrxToolStripMenuItem.Click
        Dim objGWCITAD As New clsGWCITAD("", "")

        objGWCITAD.ReExportData(gTRX_DATE, "0")

        objGWCITAD.ReExportData(gTRX_DATE, "1")

        objGWCITAD.ReExportData(gTRX_DATE, "2")

        objGWCITAD.ReExportDataLM(gTRX_DATE)

        objGWCITAD.ReExportDataLMX(gTRX_DATE)
    End Sub


    ''' <summary>
    ''' Keeps at most one delete form alive. A new form is created only when none exists yet or the
    ''' old one has been closed and disposed. Focus and Visible run on every path, so an existing
    ''' hidden form is brought back as well.
    ''' </summary>
    Public Sub subShowFormDeleteData()
        If fDelete Is Nothing Then
            fDelete = New frmDeleteData()
            fDelete.Show()
        ElseIf fDelete.IsDisposed Then
            fDelete = New frmDeleteData()
            fDelete.Show()
        End If
        fDelete.Focus()
        fDelete.Visible = True
    End Sub

    ''' <summary>
    ''' Same single-instance rule as subShowFormDeleteData, applied to the backup form.
    ''' </summary>
    Public Sub subShowFormBackupData()
        If fBackup Is Nothing Then
            fBackup = New frmBackup()
            fBackup.Show()
        ElseIf fBackup.IsDisposed Then
            fBackup = New frmBackup()
            fBackup.Show()
        End If
        fBackup.Focus()
        fBackup.Visible = True
    End Sub

    ''' <summary>
    ''' This menu item opens the backup form through the single-instance helper.
    ''' </summary>
    Private Sub ClearToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearToolStripMenuItem.Click
        subShowFormBackupData()
    End Sub

    ''' <summary>
    ''' Runs once per TimerLetter tick. It refreshes bank info and the displayed date, then starts
    ''' the letter jobs only when the gateway is enabled and its database is connected. Core2CI is
    ''' started before CI2Core. Each start has its own Try, so a failure in one does not prevent the
    ''' other. A failure resets the flag to True so the next tick can try again.
    ''' </summary>
    Public Sub subRunThreadingLetter()
        Try

            subGetBankInfo()

            ' gTRX_DATE is converted with fcnGetDate and shown in the dd/MM/yyyy form.
            Me.txtTRX_DATE.Text = Common.CommonUsing.fcnGetDate(gTRX_DATE).ToString("dd/MM/yyyy")
            If gUseGateway = "1" And isConnectDBGateway Then
                ' The gateway object is created once and kept in mdlCommon, and both letter
                ' workers use it.
                If mdlCommon.objGWCITAD Is Nothing Then
                    mdlCommon.objGWCITAD = New clsGWCITAD("", "")
                End If

                ' Runs on every tick, before either worker is started, so the workers use the
                ' parameters loaded on that tick.
                mdlCommon.objGWCITAD.subSetGWParam()

                If isLetterCore2CI Then
                    Try
                        subBackGroundLetterCore2CI()
                    Catch ex As Exception
                        subWriteLog(Me.Name & ".subRunThreadingLetter", ex.Message)
                        isLetterCore2CI = True
                    End Try

                End If

                If isLetterCI2Core Then
                    Try
                        subBackGroundLetterCI2Core()
                    Catch ex As Exception
                        subWriteLog(Me.Name & ".subRunThreadingLetter", ex.Message)
                        isLetterCI2Core = True
                    End Try


                End If

            End If

        Catch ex As Exception
            ' Failures outside the two inner Try blocks are logged under the tag subRunThreading.
            subWriteLog(Me.Name & ".subRunThreading", ex.Message)
        Finally
            ' Forces a garbage collection at the end of every tick, whether the tick succeeded or
            ' failed.
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' Starts the CI-to-Core worker only while isLetterCI2Core is True. The BackGroundProcessingY
    ''' instance is created on first use and reused afterwards. If starting fails, the Catch sets
    ''' the flag back to True so later ticks are not blocked.
    ''' </summary>
    Public Sub subBackGroundLetterCI2Core()
        Try
            If isLetterCI2Core Then
                If objLetterCI2Core Is Nothing Then
                    objLetterCI2Core = New BackGroundProcessingY
                End If

                objLetterCI2Core.RunBackground(New BackGroundProcessingY.DelegateMethod(AddressOf subLetterCI2Core), 1, 100)
            End If
        Catch ex As Exception
            isLetterCI2Core = True
        End Try
    End Sub
    Public Sub subLetterCI2Core()
        ' The flag is set True again when LetterCI2Core ends, whether it returns normally or
        ' throws.
        isLetterCI2Core = False
        Try
            If bWRITE_LOG Then subWriteLog("subLetterCI2Core begin")
            ' Uses the shared objGWCITAD that subRunThreadingLetter set up before the start. Begin
            ' and end are logged only when bWRITE_LOG is set.
            mdlCommon.objGWCITAD.LetterCI2Core()
            If bWRITE_LOG Then subWriteLog("subLetterCI2Core end")
        Finally
            isLetterCI2Core = True
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors subBackGroundLetterCI2Core for the Core-to-CI direction, using its own flag and its
    ''' own background object.
    ''' </summary>
    Public Sub subBackGroundLetterCore2CI()
        Try
            If isLetterCore2CI Then
                If objLetterCore2CI Is Nothing Then
                    objLetterCore2CI = New BackGroundProcessingY
                End If

                objLetterCore2CI.RunBackground(New BackGroundProcessingY.DelegateMethod(AddressOf subLetterCore2CI), 1, 100)
            End If
        Catch ex As Exception
            isLetterCore2CI = True
        End Try
    End Sub
    Public Sub subLetterCore2CI()
        ' While the flag is False, subBackGroundLetterCore2CI does not start another run. The
        ' Finally block restores the flag on both normal and failing exits.
        isLetterCore2CI = False
        Try
            If bWRITE_LOG Then subWriteLog("subLetterCore2CI begin")
            ' This direction calls LetterGW2CI on the shared gateway object.
            mdlCommon.objGWCITAD.LetterGW2CI()
            If bWRITE_LOG Then subWriteLog("subLetterCore2CI end")
        Finally
            isLetterCore2CI = True
        End Try
    End Sub


    ''' <summary>
    ''' Every tick runs the full cycle in subRunThreadingLetter.
    ''' </summary>
    Private Sub TimerLetter_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerLetter.Tick
        subRunThreadingLetter()
    End Sub

    ''' <summary>
    ''' Opens a new modal status window each time and waits until it is closed.
    ''' </summary>
    Private Sub mnuViewStatusJob_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewStatusJob.Click
        Dim frm As New frmViewStatusJob
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens a new modal log window each time and waits until it is closed.
    ''' </summary>
    Private Sub mnuViewLogJob_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewLogJob.Click
        Dim frm As New frmViewLogJob
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Builds a message with fcnMakeMessageMLNS from the trimmed key and queues it as one row in
    ''' tblmessage_queue. The INSERT gives no column list, so the values must follow the table's
    ''' column order: key, '501001', serial number, transaction date, message, NULL, 'F', 0,
    ''' timestamp, NULL, NULL, receiving CI id. There is no Try, so a failure while building or
    ''' connecting ends the handler.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateVSTQ.Click
        If Not clsDALMessage.isConnected Then clsDALMessage.Connect()

        Dim strKEY = txtMSG_KEY.Text.Trim()
        Dim strSQL As String
        Dim strMSG_CI As String
        strSQL = ""

        strMSG_CI = objCom.fcnMakeMessageMLNS(strKEY, clsDALMessage)

        ' The message text is quote-doubled before it is placed in the literal, as are the key,
        ' the serial number and the receiving CI id.
        Dim strReplace As String = strMSG_CI.Replace("'", "''")

        strSQL = strSQL & " INSERT INTO tblmessage_queue Values('" & strKEY.Replace("'", "''") & "','501001','" & txtSerialNo.Text.Replace("'", "''") & "','" & gTRX_DATE & "','" & strReplace & "' "
        ' The timestamp is gTRX_DATE followed by the current time as six digits. For example, at
        ' 14:05:09 the value ends in 140509.
        strSQL = strSQL & ", NULL, 'F', 0,'" & gTRX_DATE & Now.ToString("HHmmss") & "',NULL ,NULL ,"
        strSQL = strSQL & "'" & txtR_CI_ID.Text.Replace("'", "''") & "')"
        ' When the insert returns False, the statement is written to the log and nothing else is
        ' done.
        If Not (clsDALMessage.ExecNonQuery(strSQL, True)) Then
            subWriteLog("subApproverTrxCorebank: 10000018 Loi Insert to Queue. Rollback", strSQL)
        End If
    End Sub


    ''' <summary>
    ''' Makes the menu check mark match bWRITE_LOG_TEST.
    ''' </summary>
    Private Sub subSetWRITELOG_TEST_State()
        If bWRITE_LOG_TEST Then
            Me.mnuWRITELOGTEST.CheckState = CheckState.Checked
        Else
            Me.mnuWRITELOGTEST.CheckState = CheckState.Unchecked
        End If
    End Sub
    ''' <summary>
    ''' Reads the menu's check state, stores '1' or '0' in the WRITE_LOG_TEST row of TBLENV_CONTROL
    ''' and sets the in-memory flag to match. The flag is set before the update runs and is kept
    ''' even when the update returns False. The menu is then re-synced from the flag.
    ''' </summary>
    Private Sub mnuWRITELOG_TEST_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWRITELOGTEST.Click
        Try
            If Not clsDAL.isConnected Then clsDAL.Connect()

            Dim strSql As String
            strSql = ""
            If mnuWRITELOGTEST.CheckState = CheckState.Checked Then

                strSql = "UPDATE TBLENV_CONTROL SET VALUE = '1' WHERE TYPE = 'WRITE_LOG_TEST' "
                bWRITE_LOG_TEST = True
            Else
                strSql = "UPDATE TBLENV_CONTROL SET VALUE = '0' WHERE TYPE = 'WRITE_LOG_TEST' "
                bWRITE_LOG_TEST = False
            End If

            clsDAL.ExecNonQuery(strSql, True)

            subSetWRITELOG_TEST_State()
        Catch ex As Exception
            subWriteLog("WRITELOG_TEST_State Exception:", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Each tick refreshes the view of sent messages.
    ''' </summary>
    Private Sub TimerRefreshMsgSend_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerRefreshMsgSend.Tick
        subBackGroundViewMessageInResult()
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both check and uncheck, so the handler acts only when Auto becomes
    ''' checked. It enables and starts the refresh timer.
    ''' </summary>
    Private Sub rdbAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbAuto.CheckedChanged
        If rdbAuto.Checked Then
            TimerRefreshMsgSend.Enabled = True
            TimerRefreshMsgSend.Start()
        End If
    End Sub

    ''' <summary>
    ''' Acts only when Manual becomes checked, and stops the refresh timer so the view is refreshed
    ''' no more on its own.
    ''' </summary>
    Private Sub rdbManual_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbManual.CheckedChanged
        If rdbManual.Checked Then
            TimerRefreshMsgSend.Stop()
            TimerRefreshMsgSend.Enabled = False
        End If
    End Sub


End Class
