Imports Common.CommonMessage
Imports Common.CommonConstant
Imports Common.CommonUsing
Partial Public Class frmCommunication
    Inherits System.Windows.Forms.Form

#Region " Variables "
#End Region

#Region " Set - Get variables"

#End Region

#Region " Threading"
    Public Sub subRunThreading_BK()
        Try

            'Set date from type '
            Call subGetBankInfo()
            ' Hien thi Trx Date '
            txtTRX_DATE.Text = fcnGetDate(gTRX_DATE).ToString("dd/MM/yyyy")

            ' Lay noi dung tin nhan ve Queue '
            If dgvMsgQueue.RowCount = 0 And isGettingMessage Then
                ' The queue is reloaded only when the grid is empty and fetching is on, so a
                ' background pass never replaces rows already shown.
                subBackGroundViewMessageInQueue()
            End If

            ' Process File '
            If isProcessFile Then
                If bWRITE_LOG Then subWriteLog("Threading_BK ProcessFile begin")
                subBackGroundProcessFile()
                If bWRITE_LOG Then subWriteLog("Threading_BK ProcessFile end")
            End If

            ' KIEM TRA DB GATEWAY : Ket noi DB '
            If gUseGateway = "1" And isConnectDBGateway Then

                ' Khoi tao DBGateway '
                If objGWCITAD Is Nothing Then
                    ' The gateway object is created once. Its parameters are re-applied on every
                    ' pass.
                    objGWCITAD = New clsGWCITAD("", "")
                End If
                objGWCITAD.subSetGWParam()

                ' Xet cauu hinh co truyen file hay khong '
                If isCore2CI Then
                    If bWRITE_LOG Then subWriteLog("Threading_BK Core2CI begin")
                    subBackGroundCore2CI()
                    If bWRITE_LOG Then subWriteLog("Threading_BK Core2CI end")
                End If

                ' Received File From Core '
                If isCI2Core Then
                    Try
                        If bWRITE_LOG Then subWriteLog("Threading_BK CI2Core begin")
                        subBackGroundCI2Core()
                        If bWRITE_LOG Then subWriteLog("Threading_BK CI2Core end")
                    Catch ex As Exception
                        ' A failure here is logged. The flag is set so the next pass tries
                        ' CI2Core again.
                        Call subWriteLog(Me.Name & ".subBackGroundCI2Core", ex.Message)
                        isCI2Core = True
                    End Try
                End If
            End If
        Catch ex As Exception
            Call subWriteLog(Me.Name & ".subRunThreading", ex.Message)
        Finally
            ' This runs after every pass, including failed ones.
            GC.Collect()

        End Try
    End Sub
#End Region

    Private Sub TimerGateway_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerGateway.Tick
        subRunThreading()

    End Sub

    Private Sub mnuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Dim fAbout As New AboutBox
        fAbout = New AboutBox
        fAbout.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        fAbout.Dispose()
    End Sub


    Private Sub dgvFileReceive_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvFileReceive.CellContentClick
        Try
            ' Kiem tra ket qua co ton tai
            If dgvFileReceive.Rows.Count > 0 Then
                ' Column 0 is a checkbox that toggles on click. A header click gives RowIndex -1,
                ' and the exception it raises is swallowed, leaving the grid unchanged.
                If dgvFileReceive.Rows(e.RowIndex).Cells(0).Value = True Then
                    dgvFileReceive.Rows(e.RowIndex).Cells(0).Value = False
                Else
                    dgvFileReceive.Rows(e.RowIndex).Cells(0).Value = True
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirst.Click
        subMoveRowOnTop()
    End Sub

    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        ' Move Row to Previous 
        subMoveRowToPrevious()

    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ' Move Row to next 
        subMoveRowToNext()
    End Sub

    Private Sub btnLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLast.Click
        ' Move row to Bottom 
        subMoveRowOnBottom()
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        subBackGroundViewMessageInQueue()
        ' The gateway object exists only after the first gateway pass, so the date is pushed only
        ' when it is present.
        If Not objGWCITAD Is Nothing Then
            objGWCITAD._TRX_DATE = gTRX_DATE
        End If
    End Sub
    Private Sub btnApprove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        ' Chon tat ca File '
        subSelectAllFile()

    End Sub
    Private Sub btnUnselect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnselect.Click
        ' Bo chon tat ca file '
        subUnSelectAllFile()
    End Sub

    Private Sub btnReceive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReceive.Click
        ' Nhan file Received tu Database, Write ra file
        subReceive()
    End Sub
    Private Sub btnReprocessFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReProcessFile.Click
        subReProcessFile()
    End Sub

    Private Sub btnCompare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileList.Click
        ' Dung de kiem tra bao gom File nhan khong thanh cong, va request lai '
        subViewFileListInTRX_DATE("")
    End Sub

    Private Sub btnRefreshFileQueue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefreshFileQueue.Click
        'Refresh File Queue
        subRefreshFileQueue()
    End Sub
    Private Sub tsbSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSend.Click
        subBackGroundSendMessage()
    End Sub


    Private Sub btnRefreshSent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefreshSent.Click
        subBackGroundViewMessageInResult()
    End Sub

    Private Sub mnuNoiDung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNoiDung.Click
        Dim msg As String
        msg = "Tran Van Binh"
        subShowFormMessage(msg)
    End Sub

    Private Sub mnuConfigDBCITAD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConfigDBCITAD.Click
        subShowConfigDB()
    End Sub

    Private Sub mnuConfigDBGateway_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConfigDBGateway.Click
        subShowConfigDBGW()
    End Sub


    Private Sub cboAutoOption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAutoOption.Click

    End Sub
    Private Sub cboAutoOption_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAutoOption.SelectionChangeCommitted
        Try
            ' The selected item's first column holds the mode code "00" to "03". Counters restart
            ' at 1 so the connect timing begins afresh. Any mode but "00" dials at once, and the
            ' choice is saved with language and order type.
            sAUTO_TYPE = cboAutoOption.SelectedItem.Row.ItemArray(0).ToString

            iCouter2 = 1
            iCouter = 1 'Increase Counter to get Message
            If sAUTO_TYPE <> "00" Then
                subConnectRPC2()
            End If

            subWriteLangConfig(gLang, sAUTO_TYPE, gOrder_Type)
        Catch ex As Exception
        End Try


    End Sub

    Private Sub TimerConnect_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerConnect.Tick
        ' Control event connect & disconnect
        subControlConnect2()
    End Sub
    Public Sub subControlConnect2()
        ' A code outside "00" to "03" leaves both timers as they were.
        Select Case sAUTO_TYPE
            Case "00" ' No auto
                TimerMsg.Enabled = False
                TimerFile.Enabled = False
            Case "01" ' Auto for Msg
                TimerMsg.Enabled = True
                TimerFile.Enabled = False
            Case "02" 'Auto for Files'
                TimerMsg.Enabled = False
                TimerFile.Enabled = True
            Case "03" ' Auto for Msg and Files'
                TimerMsg.Enabled = True
                TimerFile.Enabled = True
        End Select
        ' This runs on every TimerConnect tick, so the counters advance once per tick.
        subConnectAndDisconnect2(sAUTO_TYPE)

    End Sub
    Public Sub subControlConnect()
        ' Neu Auto khac tra cac option tang so dem
        Select Case sAUTO_TYPE
            Case "00" ' No auto
                TimerMsg.Enabled = False
                TimerFile.Enabled = False
            Case "01" ' Auto for Msg
                TimerMsg.Enabled = True
                TimerFile.Enabled = False
            Case "02" 'Auto for Files'
                TimerMsg.Enabled = False
                TimerFile.Enabled = True
            Case "03" ' Auto for Msg and Files'
                TimerMsg.Enabled = True
                TimerFile.Enabled = True
        End Select
        subConnectAndDisconnect(sAUTO_TYPE)

    End Sub


    ''' <summary>
    ''' Both counters rise on every call, even while another pass holds the guard. Starting from 1,
    ''' the idle hang-up check matches on the 19th call and the redial on the 39th, after which both
    ''' restart at 1.
    ''' </summary>
    Public Sub subConnectAndDisconnect(ByVal sAUTO_TYPE As String)

        ' Tang so dem
        iCouter = iCouter + 1
        iCouter2 = iCouter2 + 1
        ' The guard makes a tick that arrives mid-pass skip the block. It is cleared and restored
        ' only inside this block.
        If isProcessConnectRPC Then
            isProcessConnectRPC = False 'begin process

            ' Disconnect Dien thoai VISERO sau khoang 2 phut hoac them THOI GIAN AUTO DIAL '
            Select Case sAUTO_TYPE

                Case "00" ' No auto
                    iCouter2 = 1
                    iCouter = 1 'Increase Counter to get Message

                Case "01" ' Auto for Msg
                    ' Equality means the idle hang-up is tried once per cycle. A queue that still
                    ' holds rows at that moment keeps the link up until the next cycle.
                    If (dgvMsgQueue.RowCount = 0 And iCouter = 20) And isConnectRPC Then
                        subDisConnectRPC2()
                    End If
                    ' Neu hom trc bi truc tra ket noi hop voi dn co 0 tin '
                    If iCouter >= 20 And iCouter2 >= 40 Then
                        subConnectRPC2()
                        iCouter2 = 1
                        iCouter = 1 'Increase Counter to get Message
                    End If

                Case "02" 'Auto for Files'
                    If (dgvFileQueue.RowCount = 0 And iCouter = 20) And isConnectRPC Then
                        subDisConnectRPC2()
                    End If
                    ' Neu hom trc bi truc tra ket noi hop voi dn co 0 tin '
                    If iCouter >= 20 And iCouter2 >= 40 Then
                        subConnectRPC2()
                        iCouter2 = 1
                        iCouter = 1 'Increase Counter to get Message
                    End If

                Case "03" ' Auto for Msg and Files'
                    If (dgvMsgQueue.RowCount = 0 And dgvFileQueue.RowCount = 0 And iCouter = 20) And isConnectRPC Then
                        subDisConnectRPC2()
                    End If
                    ' Neu hom trc bi truc tra ket noi hop voi dn co 0 tin '
                    If iCouter >= 20 And iCouter2 >= 40 Then
                        subConnectRPC2()
                        iCouter2 = 1
                        iCouter = 1 'Increase Counter to get Message
                    End If
            End Select
            ' Truong hop bi tat '
            If Not DUN Is Nothing Then
                ' The link can drop outside this code. Running the hang-up path then keeps the
                ' form's connection state in step with the dial-up entry.
                If DUN.isConnect(sDialName) = False Then
                    subDisConnectRPC2()
                End If
            End If
            isProcessConnectRPC = True  'End process

        End If

    End Sub
    ''' <summary>
    ''' Thresholds come from configuration. iCouter rises only when the guard is free, and it
    ''' restarts at 1 after the disconnect threshold even if the queue was not empty, so a busy
    ''' queue waits a full period before the next check.
    ''' </summary>
    Public Sub subConnectAndDisconnect2(ByVal sAUTO_TYPE As String)
        If isProcessConnectRPC Then
            isProcessConnectRPC = False 'begin process
            iCouter = iCouter + 1 'Increase Counter to get Message
            ' Disconnect Dien thoai VISERO sau khoang 2 phut hoac them THOI GIAN AUTO DIAL '
            If isConnectRPC Then 'Disconnect '
                If iCouter >= gAuto_DisConnect Then
                    iCouter = 1
                    Select Case sAUTO_TYPE

                        Case "00" ' No auto
                        Case "01" ' Auto for Msg
                            If dgvMsgQueue.RowCount = 0 Then
                                subDisConnectRPC2()
                            End If

                        Case "02" 'Auto for Files'
                            If dgvFileQueue.RowCount = 0 Then
                                subDisConnectRPC2()
                            End If

                        Case "03" ' Auto for Msg and Files'
                            If dgvMsgQueue.RowCount = 0 And dgvFileQueue.RowCount = 0 Then
                                subDisConnectRPC2()
                            End If
                    End Select
                End If
            Else 'ConnectRPC
                ' A zero gAuto_Connect would make the threshold zero, so the second test is what
                ' turns automatic redial off instead of redialling on every tick. With
                ' gAuto_Connect = 2 the redial fires once iCouter reaches 120.
                If iCouter >= (gAuto_Connect * 60) And gAuto_Connect <> 0 Then
                    iCouter = 1
                    Select Case sAUTO_TYPE

                        Case "00" ' No auto
                        Case Else
                            subConnectRPC2()
                    End Select
                End If
            End If

            ' Truong hop bi tat '
            If Not DUN Is Nothing Then
                If DUN.isConnect(sDialName) = False Then
                    subDisConnectRPC2()
                    ' Unlike the first variant, this clears isConnectRPC directly, so the next
                    ' pass takes the redial branch.
                    isConnectRPC = False
                End If
            End If
            isProcessConnectRPC = True  'End process


        End If
    End Sub


    Private Sub mnuOrderByTrx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOrderByTrx.Click

        ' "01" orders by transaction and "00" is FIFO. The choice is saved, and then the queue is
        ' reloaded in the new order.
        gOrder_Type = "01"

        mnuOrderByTrx.Checked = True
        mnuOrderByFIFO.Checked = False
        subWriteLangConfig(gLang, sAUTO_TYPE, gOrder_Type)
        btnRefresh.PerformClick()
    End Sub

    Private Sub mnuOrderByFIFO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOrderByFIFO.Click
        gOrder_Type = "00"
        mnuOrderByTrx.Checked = False
        mnuOrderByFIFO.Checked = True
        subWriteLangConfig(gLang, sAUTO_TYPE, gOrder_Type)
        btnRefresh.PerformClick()
    End Sub

    Private Sub mnuSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSearch.Click
        subShowFormQuery()
    End Sub
    Public Sub subShowFormQuery()
        ' One search window is kept. A new one is made only when none exists or the previous one
        ' was closed, and formParent lets it reach back to this form.
        If fSeach Is Nothing Then
            fSeach = New FrmSearch
            fSeach.formParent = Me
            fSeach.Show()
        Else
            If fSeach.IsDisposed Then 'Check the form was closed
                fSeach = New FrmSearch
                fSeach.formParent = Me
                fSeach.Show()
            End If
        End If
        ' Focus and Visible also bring back a window that exists but was hidden.
        fSeach.Focus()
        fSeach.Visible = True
        Exit Sub
    End Sub

    Private Sub mnuHangup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHangup.Click
        ' DUN stays Nothing until a dial has been made, so there is nothing to hang up.
        If DUN Is Nothing Then
            Exit Sub
        End If
        ' Check co Connect voi Sever hay ko '
        If DUN.isConnect(sDialName) Then
            DUN.Hangup(sDialName)
        End If
    End Sub

    Private Sub cboAutoOption_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAutoOption.SelectedIndexChanged

    End Sub

    Private Sub dgvMsgResult_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvMsgResult.CellContentClick


    End Sub

    Private Sub dgvMsgResult_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvMsgResult.CellEndEdit
        Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handling this event stops the grid from showing its default error dialog for bad cell data.
    ''' </summary>
    Private Sub dgvMsgResult_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgvMsgResult.DataError
        Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuUpdateFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUpdateFile.Click
        subShowFormUpdateFile()
    End Sub

    Public Sub subShowFormUpdateFile()
        ' One update window is kept and is recreated only after it has been closed.
        If fUpdate Is Nothing Then
            fUpdate = New FrmUpdateFile
            fUpdate.Show()
        Else
            If fUpdate.IsDisposed Then 'Check the form was closed
                fUpdate = New FrmUpdateFile
                fUpdate.Show()
            End If
        End If
        fUpdate.Focus()
        fUpdate.Visible = True
    End Sub

End Class
