' Runs the communication form's recurring jobs and lets the user reorder rows in the message-queue
' grid. subDownloadFile copies the checked rows of the file-queue grid into a table, receives each
' file, and then either moves it to the receive grid or marks it as failed where it is. Each
' subBackGround* method creates its BackGroundProcessingX object on first use and passes it one
' worker method, gated by that job's Boolean flag. The view methods clear their flag while
' reloading and set it again afterwards, so no second reload is scheduled while one is running.
' The row movers reorder dgvMsgQueue either by changing the hidden NO column and re-sorting, or by
' copying cell values between rows.
Option Explicit On

Imports System.IO
Imports System.ServiceProcess
Imports System.Threading
Imports System.ComponentModel
Imports Common.CommonUsing
Imports DBTools

Partial Public Class frmCommunication
    Inherits System.Windows.Forms.Form

#Region "System Declaration"

#End Region

    ''' <summary>
    ''' Receives every checked file in dgvFileQueue into gFileDownloadDir and updates the queue
    ''' grid, the receive grid and both total labels along the way.
    ''' </summary>
    Public Sub subDownloadFile()
        Dim drAdd As DataRow
        Dim sFILE_NAME, sFILE_DIR, sFILE_TYPE, sFILE_DESC, sFILE_DESC_EN, sFILE_SIZE As String
        Dim sFILE_KEY, sPROCESS_STATUS, sPROCESS_CODE As String
        Dim sRESULT_CODE, sFILE_ENVELOPE, sCHECK_ENCODER, sFILE_OPTION, sOPTION_CODE_FTL, _
            sSTATUS, sSTATUS_EN, sResult, sRESULT_TEXT, sResultFail, sRESULT_TEXT_FAIL As String
        sPROCESS_CODE = ""
        sPROCESS_STATUS = ""
        Dim dtFileInQueueProcess As DataTable
        Try
            ' subSelectAllFile runs only for auto types "02" and "03", and it runs before the
            ' checked rows are read below.
            If sAUTO_TYPE = "02" Or sAUTO_TYPE = "03" Then
                subSelectAllFile()
            End If
            ' The download directory is created if it is missing, so fcnReceiveFile always has a
            ' target folder.
            If Not Directory.Exists(gFileDownloadDir) Then
                Directory.CreateDirectory(gFileDownloadDir)
            End If

            Dim frqDown As New ArrayList
            sFILE_NAME = ""
            sFILE_DIR = ""
            sFILE_TYPE = ""
            sFILE_DESC = ""
            sFILE_DESC_EN = ""
            sFILE_SIZE = ""
            ' These values are the same for every file in this pass. Each status and result text
            ' has a Vietnamese and an English form, which go to grid columns 6 and 7.
            sRESULT_CODE = "00"
            sFILE_ENVELOPE = "R"
            sCHECK_ENCODER = "N"
            sFILE_OPTION = "N"
            sFILE_KEY = ""
            sOPTION_CODE_FTL = ""
            sSTATUS = "Đang nhận file"
            sSTATUS_EN = "File is downloading"
            sResult = "Nhận file thành công"
            sResultFail = "Nhận file không thành công"
            sRESULT_TEXT = "File received"
            sRESULT_TEXT_FAIL = "Received file False"

            'Step 1: Get file qua list trong Grid File Queue
            dtFileInQueueProcess = fcnCreateDatatableFileQueue()
            ' Counts failed receives in this pass. After the loop it is compared with the number
            ' of rows still in the queue.
            Dim iTotalFileProcessError As Integer = 0
            ' The checked rows are copied into a table first because successful files are removed
            ' from dgvFileQueue during the second loop, which would shift the indexes of a loop
            ' over the grid itself. Column 0 is the checkbox, columns 1 to 5 are name, type,
            ' description, English description and size, column 8 is the key, and FILE_DIR is read
            ' by name.
            For i As Integer = 0 To dgvFileQueue.RowCount - 1
                If dgvFileQueue.Rows(i).Cells(0).Value = True Then
                    sFILE_NAME = dgvFileQueue.Rows(i).Cells(1).Value.ToString.Trim
                    sFILE_TYPE = dgvFileQueue.Rows(i).Cells(2).Value.ToString.Trim
                    sFILE_DESC = dgvFileQueue.Rows(i).Cells(3).Value.ToString.Trim
                    sFILE_DESC_EN = dgvFileQueue.Rows(i).Cells(4).Value.ToString.Trim
                    sFILE_SIZE = dgvFileQueue.Rows(i).Cells(5).Value.ToString.Trim
                    sFILE_DIR = dgvFileQueue.Rows(i).Cells("FILE_DIR").Value.ToString.Trim
                    drAdd = dtFileInQueueProcess.NewRow
                    drAdd("FILE_NAME") = sFILE_NAME.Trim
                    drAdd("FILE_TYPE") = sFILE_TYPE.Trim
                    drAdd("FILE_DESC") = sFILE_DESC.Trim
                    drAdd("FILE_DESC_EN") = sFILE_DESC_EN.Trim
                    drAdd("FILE_SIZE") = sFILE_SIZE.Trim
                    sFILE_KEY = dgvFileQueue.Rows(i).Cells(8).Value.ToString.Trim
                    drAdd("FILE_KEY") = sFILE_KEY
                    drAdd("FILE_DIR") = sFILE_DIR
                    dtFileInQueueProcess.Rows.Add(drAdd)
                End If
            Next
            Dim m As Integer
            ' Grid rows are found by file name rather than by index, since earlier iterations may
            ' already have removed rows.
            For i As Integer = 0 To dtFileInQueueProcess.Rows.Count - 1
                drAdd = dtFileInQueueProcess.Rows(i)
                'Nhan file ve
                For m = 0 To dgvFileQueue.RowCount - 1
                    If dgvFileQueue.Rows(m).Cells(1).Value.ToString.Trim = drAdd("FILE_NAME").ToString.Trim Then
                        dgvFileQueue.Rows(m).Cells(6).Value = sSTATUS
                        dgvFileQueue.Rows(m).Cells(7).Value = sSTATUS_EN
                        dgvFileQueue.Rows(m).Cells(0).Value = False
                        Exit For
                    End If
                Next
                ' The global routing, bank, block-size and message settings are combined with this
                ' file's name, size, key and directory. Only a True result counts as success.
                If fcnReceiveFile(gROUTING_CODE, gERROR_CODE, gOPTION_CODE, gBANK_ID, drAdd("FILE_NAME").ToString, gFileDownloadDir, gBLOCK_SIZE, gSYSTEM_CODE, _
                                  gMSG_TYPE_FTL, drAdd("FILE_SIZE").ToString, sOPTION_CODE_FTL, drAdd("FILE_KEY").ToString, clsDALFileDownload, drAdd("FILE_DIR").ToString) = True Then
                    'If not exist in File_Receive_Log then keep log
                    If Not fcnCheckFileInFileReceive(drAdd("FILE_NAME").ToString) Then
                        ' A file name already logged as received is not added again; its existing
                        ' row in dgvFileReceive only gets the success texts in columns 6 and 7.
                        subAddRow2FileReceive(dgvFileReceive, False, drAdd("FILE_NAME").ToString, drAdd("FILE_TYPE").ToString _
                                              , drAdd("FILE_DESC").ToString, drAdd("FILE_DESC_EN"), drAdd("FILE_SIZE").ToString _
                                              , sResult, sRESULT_TEXT, sRESULT_CODE, False)
                        subSetText(Me.lblFileProcessTotal, dgvFileReceive.Rows.Count.ToString)
                    Else
                        For j As Integer = 0 To Me.dgvFileReceive.RowCount - 1
                            If Me.dgvFileReceive.Rows(j).Cells(1).Value = drAdd("FILE_NAME").ToString Then
                                Me.dgvFileReceive.Rows(j).Cells(6).Value = sResult
                                Me.dgvFileReceive.Rows(j).Cells(7).Value = sRESULT_TEXT
                                Exit For
                            End If
                        Next
                    End If
                    'Remove row from grid File Queue
                    subRemoveRowFromFileQueue(drAdd("FILE_NAME").ToString)
                    ' The queue label is updated after subRemoveRowFromFileQueue, so it shows the
                    ' count with this file already gone.
                    subSetText(Me.lblFileQueueTotal, dgvFileQueue.Rows.Count.ToString)
                    Call subSetControlRefresh(Me)
                Else
                    ' A failed file stays in the queue, unchecked and showing the failure text, so
                    ' it is not retried until it is checked again.
                    iTotalFileProcessError = iTotalFileProcessError + 1
                    For k As Integer = 0 To Me.dgvFileQueue.RowCount - 1
                        If Me.dgvFileQueue.Rows(k).Cells(1).Value = drAdd("FILE_NAME").ToString Then
                            Me.dgvFileQueue.Rows(k).Cells(6).Value = sResultFail
                            Me.dgvFileQueue.Rows(k).Cells(7).Value = sRESULT_TEXT_FAIL
                            Me.dgvFileQueue.Rows(k).Cells(0).Value = False
                            Exit For
                        End If
                    Next
                End If
                System.Threading.Thread.Sleep(10)
            Next
            ' The first = is the assignment and the second is a comparison. Example: a queue of 2
            ' rows, both checked and both failing, gives 2 = 2, which is True. A queue of 4 where
            ' the 2 checked rows fail gives 2 = 4, which is False. If every file succeeds and the
            ' queue empties, 0 = 0 is also True.
            isExistFileQueueError = iTotalFileProcessError = dgvFileQueue.RowCount
            ' The queue is reloaded only when all remaining rows failed in this pass or nothing is
            ' left.
            If isExistFileQueueError Or Me.dgvFileQueue.RowCount = 0 Then
                subRefreshFileQueue()
            End If
            If dtFileInQueueProcess IsNot Nothing Then
                dtFileInQueueProcess.Dispose()
                dtFileInQueueProcess = Nothing
            End If
        Catch ex As Exception
            ' Any exception ends the whole pass, so files after the failing one wait for the next
            ' run. The Finally block still forces a collection.
            subWriteLog(Me.Name + ".subDownloadFile", ex.ToString)
        Finally
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Reloads today's message queue into dgvMsgQueue. isGettingMessage is False while the load
    ''' runs and is set back to True on both success and failure, so subBackGroundViewMessageInQueue
    ''' will schedule again.
    ''' </summary>
    Public Sub subViewMsgInQueue()
        Dim sTotal As String
        Try
            isGettingMessage = False
            sTotal = ""
            ' sTotal is passed in empty and later shown after the grid's row count, as
            ' "rows/total".
            dtQueue = objCom.fcnGetQueueData(gTRX_DATE, clsDALQueue, sTotal)
            ' Copy followed by Rows.Clear keeps only the table's columns, so
            ' _dgvMsgQueue_datasource has the queue's schema but no rows.
            _dgvMsgQueue_datasource = dtQueue.Copy
            _dgvMsgQueue_datasource.Rows.Clear()
            subSetDataSource2DataGridViewCallback(Me.dgvMsgQueue, dtQueue)
            ' The grid is ordered by NO and that column is then hidden. The move methods below
            ' rely on this, because they reorder rows by changing NO and re-sorting.
            subSetSortDataGridViewCallback(Me.dgvMsgQueue, "NO")
            subSetVisibleColumnDataGridViewCallback(Me.dgvMsgQueue, "NO", False)
            subSetText(Me.lblMsgQueueTotal, dgvMsgQueue.Rows.Count.ToString + "/" + sTotal)
            isGettingMessage = True
        Catch ex As Exception
            subWriteLog("ViewMsgInQueue Exception:", ex.Message)
            isGettingMessage = True
        Finally
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' Reloads the sent messages for gTRX_DATE, using isGettingMessageSent in the same way
    ''' subViewMsgInQueue uses isGettingMessage.
    ''' </summary>
    Public Sub subViewMsgResult()
        Try
            isGettingMessageSent = False
            dtResult = objCom.fcnGetMsgSent(gTRX_DATE, clsDAL)
            subSetDataSource2DataGridViewCallback(Me.dgvMsgResult, dtResult)
            subSetVisibleColumnDataGridViewCallback(Me.dgvMsgResult, "NO", False)
            subSetText(Me.lblMsgSentTotal, dgvMsgResult.Rows.Count.ToString)
            isGettingMessageSent = True
        Catch ex As Exception
            subWriteLog("ViewMsgResult Exception:", ex.ToString)
            isGettingMessageSent = True
        Finally
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' Starts subSendMessage on a new thread only when RPC is connected, no send is in progress and
    ''' the queue has rows. isProcessSend is cleared before the start so the next call does not
    ''' start a second thread.
    ''' </summary>
    Public Sub subRunThreadSendMessage()
        Try
            If isConnectRPC And isProcessSend And dgvMsgQueue.RowCount > 0 Then
                isProcessSend = False
                mThreadProcessSend = New Thread(AddressOf subSendMessage)
                mThreadProcessSend.Start()
            End If
        Catch ex As Exception
            ' If creating or starting the thread throws, the flag is restored so a later call can
            ' try again.
            isProcessSend = True
            subWriteLog("ThreadSendMessage Exception:", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Has the same gate as subRunThreadSendMessage but does not clear isProcessSend itself. It
    ''' runs through objConnectRPC, the same object subBackGroundConnectRPC uses.
    ''' </summary>
    Public Sub subBackGroundSendMessage()
        Try
            If isConnectRPC And isProcessSend And dgvMsgQueue.RowCount > 0 Then
                If objConnectRPC Is Nothing Then
                    objConnectRPC = New BackGroundProcessingX()
                End If
                objConnectRPC.RunBackground(AddressOf subSendMessage, 1, 300)
            End If
        Catch ex As Exception
            isProcessSend = True
            subWriteLog("BackGroundSendMessage Exception:", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the other schedulers, this one has no flag check and no exception handling. It shares
    ''' objConnectRPC with the send job.
    ''' </summary>
    Public Sub subBackGroundConnectRPC()
        If objConnectRPC Is Nothing Then
            objConnectRPC = New BackGroundProcessingX()
        End If
        objConnectRPC.RunBackground(AddressOf subConnectRPC, 1, 100)
    End Sub
    ''' <summary>
    ''' Schedules subRunDownloadFile while isDownLoadFile is set. If scheduling throws, the flag is
    ''' set to True so the next call retries.
    ''' </summary>
    Public Sub subBackGroundDownLoadFile()
        Try
            If isDownLoadFile Then
                If objFileDownload Is Nothing Then
                    objFileDownload = New BackGroundProcessingX()
                End If
                objFileDownload.RunBackground(AddressOf subRunDownloadFile, 1, 300)
            End If
        Catch ex As Exception
            isDownLoadFile = True
            subWriteLog("DownLoadFile Exception:", ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Each scheduler from here on follows the same pattern: check its flag, create its own
    ''' BackGroundProcessingX once and keep it in a field, then pass it its worker. A failure sets
    ''' the flag back to True.
    ''' </summary>
    Public Sub subBackGroundCI2Core()
        Try
            If isCI2Core Then
                If objCI2Core Is Nothing Then
                    objCI2Core = New BackGroundProcessingX()
                End If
                objCI2Core.RunBackground(AddressOf subCI2Core, 1, 300)
            End If
        Catch ex As Exception
            isCI2Core = True
            subWriteLog("BackGroundCI2Core Exception:", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Gated by isCIRecon2Core and runs subCIRecon2Core on objCIRecon2Core.
    ''' </summary>
    Public Sub subBackGroundCIRecon2Core()
        Try
            If isCIRecon2Core Then
                If objCIRecon2Core Is Nothing Then
                    objCIRecon2Core = New BackGroundProcessingX()
                End If
                objCIRecon2Core.RunBackground(AddressOf subCIRecon2Core, 1, 100)
            End If
        Catch ex As Exception
            isCIRecon2Core = True
            subWriteLog("BackGroundCIRecon2Core Exception:", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Gated by isCIRescode2Core, and the worker it hands over is subUpdateResCodeCI2GW.
    ''' </summary>
    Public Sub subBackGroundRescodeCore2CI()
        Try
            If isCIRescode2Core Then
                If objCIRescode2Core Is Nothing Then
                    objCIRescode2Core = New BackGroundProcessingX()
                End If
                objCIRescode2Core.RunBackground(AddressOf subUpdateResCodeCI2GW, 1, 100)
            End If
        Catch ex As Exception
            isCIRescode2Core = True
            subWriteLog("subBackGroundRescodeCore2CI Exception:", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Gated by isCIExport2Core, and the worker it hands over is subExportGW2Core.
    ''' </summary>
    Public Sub subBackGroundCIExport2Core()
        Try
            If isCIExport2Core Then
                If objCIExport2Core Is Nothing Then
                    objCIExport2Core = New BackGroundProcessingX()
                End If
                objCIExport2Core.RunBackground(AddressOf subExportGW2Core, 1, 100)
            End If
        Catch ex As Exception
            isCIExport2Core = True
            subWriteLog("subBackGroundCIExport2Core Exception:", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Gated by isCore2CI and runs subCore2CI on objCore2CI.
    ''' </summary>
    Public Sub subBackGroundCore2CI()
        Try
            If isCore2CI Then
                If objCore2CI Is Nothing Then
                    objCore2CI = New BackGroundProcessingX()
                End If
                objCore2CI.RunBackground(AddressOf subCore2CI, 1, 300)
            End If
        Catch ex As Exception
            isCore2CI = True
            subWriteLog("BackGroundCore2CI Exception:", ex.ToString)
        End Try
    End Sub
#Region "ProcessFile"

    ''' <summary>
    ''' Gated by isProcessFile and runs subRunProcessFile on objFileProcess.
    ''' </summary>
    Public Sub subBackGroundProcessFile()
        Try
            If isProcessFile Then
                If objFileProcess Is Nothing Then
                    objFileProcess = New BackGroundProcessingX()
                End If
                objFileProcess.RunBackground(AddressOf subRunProcessFile, 1, 100)
            End If
        Catch ex As Exception
            isProcessFile = True
            subWriteLog("BackGroundProcessFile Exception:", ex.ToString)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Schedules a queue reload only when the previous one has finished, because subViewMsgInQueue
    ''' holds isGettingMessage False while it runs.
    ''' </summary>
    Public Sub subBackGroundViewMessageInQueue()
        If isGettingMessage Then
            If objMsgQueue Is Nothing Then
                objMsgQueue = New BackGroundProcessingX()
            End If
            objMsgQueue.RunBackground(AddressOf subViewMsgInQueue, 1, 100)
        End If
    End Sub
    ''' <summary>
    ''' Schedules a sent-message reload only when isGettingMessageSent shows that no reload is
    ''' running.
    ''' </summary>
    Public Sub subBackGroundViewMessageInResult()
        If isGettingMessageSent Then
            If objMsgSent Is Nothing Then
                objMsgSent = New BackGroundProcessingX()
            End If
            objMsgSent.RunBackground(AddressOf subViewMsgResult, 1, 100)
        End If
    End Sub
#Region "Move row in grid message queue"
    ''' <summary>
    ''' Moves the selected row to the top by giving it a NO one less than the first row's and
    ''' sorting ascending. Example: if the first row has NO 1, the selected row gets 0 and sorts to
    ''' index 0. subMoveRowOnTop calls this with dgvMsgQueue.
    ''' </summary>
    Public Sub subTop(ByVal dgv As DataGridView)
        If dgv.RowCount > 0 Then
            Dim iCurrentRow As Integer
            If dgvMsgQueue.RowCount < 2 Then
                Exit Sub
            End If
            If dgvMsgQueue.SelectedRows(0).Index >= 1 Then
                iCurrentRow = dgvMsgQueue.SelectedRows(0).Index
                ' The NO cell is subtracted from directly, so this step depends on NO holding a
                ' number.
                dgvMsgQueue.Rows(iCurrentRow).Cells("NO").Value = dgvMsgQueue.Rows(0).Cells("NO").Value - 1
                dgvMsgQueue.Sort(dgvMsgQueue.Columns("NO"), System.ComponentModel.ListSortDirection.Ascending)

                'Focus on current row
                subFocusGridRow(0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the selected row to the top by copying values instead of using NO. With two rows it
    ''' swaps them; row 0 does not move.
    ''' </summary>
    Public Sub subTop2(ByVal dgv As DataGridView)
        If dgv.RowCount > 0 Then
            Dim i, iCurrentRow As Integer
            Dim saFirstRow(dgv.ColumnCount - 1) As String

            iCurrentRow = dgv.SelectedRows(0).Index
            If dgv.RowCount = 2 And iCurrentRow <> 0 Then
                subChangeRowPosition(0, 1)
                Exit Sub
            ElseIf iCurrentRow = 0 Then
                Exit Sub
            Else
                For i = 0 To dgv.ColumnCount - 1
                    ' Every cell is saved as a string before the row is removed, so the moved row
                    ' comes back with string values.
                    saFirstRow(i) = dgv.Rows(iCurrentRow).Cells(i).Value.ToString
                Next

                dgv.Rows.RemoveAt(iCurrentRow)
                ' The copy of row 1 becomes the new row 0 and is then overwritten with the saved
                ' values.
                dgv.Rows.InsertCopy(1, 0)
                dgv.Rows(0).SetValues(saFirstRow)

                ' When the second row moves up, the row now at index 1 gets the opposite back
                ' colour of row 0, keeping the White/LemonChiffon stripes alternating.
                If iCurrentRow = 1 Then
                    If dgv.Rows(0).DefaultCellStyle.BackColor = Color.White Then
                        dgv.Rows(1).DefaultCellStyle.BackColor = Color.LemonChiffon
                    Else
                        dgv.Rows(1).DefaultCellStyle.BackColor = Color.White
                    End If
                End If

                'Focus on current row
                subFocusGridRow(0)


                ' When the row came from further down, the rows from its old index onward are
                ' recoloured, each one opposite to the row above it.
                If iCurrentRow > 1 Then
                    For i = iCurrentRow To dgv.RowCount - 1
                        If dgv.Rows(i - 1).DefaultCellStyle.BackColor = Color.White Then
                            dgv.Rows(i).DefaultCellStyle.BackColor = Color.LemonChiffon
                        Else
                            dgv.Rows(i).DefaultCellStyle.BackColor = Color.White
                        End If
                    Next
                End If
                Erase saFirstRow
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the selected row to the end of the grid by removing it and re-inserting its values.
    ''' The last row is left as it is.
    ''' </summary>
    Public Sub subBottom(ByVal dgv As DataGridView)
        If dgv.RowCount > 0 Then
            Dim i, iCurrentRow As Integer
            Dim saLatestRow(dgv.ColumnCount - 1) As String

            iCurrentRow = dgv.SelectedRows(0).Index
            If iCurrentRow = dgv.RowCount - 1 Then
                Exit Sub
            Else
                For i = 0 To dgv.ColumnCount - 1
                    saLatestRow(i) = dgv.Rows(iCurrentRow).Cells(i).Value.ToString
                Next

                dgv.Rows.RemoveAt(iCurrentRow)
                ' After the removal RowCount is one less, so inserting at RowCount appends the
                ' row.
                dgv.Rows.Insert(dgv.RowCount, saLatestRow)

                ' Rows from the old index onward are restriped, each opposite to the row above it.
                ' Index 0 is skipped because it has no row above.
                For i = iCurrentRow To dgv.RowCount - 1
                    If i >= 1 Then
                        If dgv.Rows(i - 1).DefaultCellStyle.BackColor = Color.White Then
                            dgv.Rows(i).DefaultCellStyle.BackColor = Color.LemonChiffon
                        Else
                            dgv.Rows(i).DefaultCellStyle.BackColor = Color.White
                        End If
                    End If
                Next
                dgv.Rows(dgv.RowCount - 1).Selected = True
                Erase saLatestRow
            End If
        End If
    End Sub

    Public Sub subMoveRowOnTop()
        subTop(Me.dgvMsgQueue)
    End Sub

    ''' <summary>
    ''' Moves the selected row to the bottom by giving it the last row's NO plus one and re-sorting.
    ''' Example: if the last NO is 9, the row gets 10. Single-row grids and a row that is already
    ''' last exit early.
    ''' </summary>
    Public Sub subMoveRowOnBottom()
        Dim iCurrentRow As Integer

        If dgvMsgQueue.RowCount < 2 Then
            Exit Sub
        End If
        If dgvMsgQueue.SelectedRows(0).Index = dgvMsgQueue.RowCount - 1 Then
            Exit Sub
        End If
        If dgvMsgQueue.RowCount > 0 Then
            iCurrentRow = dgvMsgQueue.SelectedRows(0).Index
            dgvMsgQueue.Rows(iCurrentRow).Cells("NO").Value = dgvMsgQueue.Rows(dgvMsgQueue.RowCount - 1).Cells("NO").Value + 1
            dgvMsgQueue.Sort(dgvMsgQueue.Columns("NO"), System.ComponentModel.ListSortDirection.Ascending)
            subFocusGridRow(dgvMsgQueue.RowCount - 1)
        End If
    End Sub
    ''' <summary>
    ''' Swaps all cell values of two rows in dgvMsgQueue, each converted to a string. The *2 movers
    ''' and subTop2 use it; a failure is only logged.
    ''' </summary>
    Public Sub subChangeRowPosition(ByVal indexRow1 As Integer, ByVal indexRow2 As Integer)
        Dim ColumnValue1(), ColumnValue2() As String
        Dim tmp As Integer
        Try
            If dgvMsgQueue.RowCount > 0 Then
                tmp = 0
                ReDim ColumnValue1(dgvMsgQueue.ColumnCount - 1)
                ReDim ColumnValue2(dgvMsgQueue.ColumnCount - 1)

                For tmp = 0 To dgvMsgQueue.ColumnCount - 1
                    ColumnValue1(tmp) = dgvMsgQueue.Rows(indexRow2).Cells(tmp).Value.ToString
                    ColumnValue2(tmp) = dgvMsgQueue.Rows(indexRow1).Cells(tmp).Value.ToString
                Next

                ' Both rows were read into arrays before either is written, so the second write
                ' does not read values the first one just overwrote.
                dgvMsgQueue.Rows(indexRow1).SetValues(ColumnValue1)
                dgvMsgQueue.Rows(indexRow2).SetValues(ColumnValue2)
                Call subSetControlRefresh(dgvMsgQueue)
            End If
        Catch ex As Exception
            subWriteLog(Me.Name + "subChangeRowPosition", ex.Message)
        End Try
    End Sub

    Public Sub subMoveRow2Position(ByVal indexRowSelected As Integer, ByVal iPosition As Integer)
        Dim tmp As Integer
        Dim drCurRow As DataGridViewRow
        Dim ColumnValue1() As String
        Try
            If dgvMsgQueue.RowCount > 0 Then
                tmp = 0
                drCurRow = New DataGridViewRow
                ReDim ColumnValue1(dgvMsgQueue.ColumnCount - 1)

                For tmp = 0 To dgvMsgQueue.ColumnCount - 1
                    ColumnValue1(tmp) = dgvMsgQueue.Rows(indexRowSelected).Cells(tmp).Value.ToString
                    drCurRow.SetValues(ColumnValue1)
                Next

                Call subSetControlRefresh(dgvMsgQueue)
            End If
        Catch ex As Exception
            subWriteLog(Me.Name + "subChangeRowPosition", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Needs at least two rows and a selected row below the first. It reorders by NO, so the grid
    ''' must be bound to a table with a numeric NO column.
    ''' </summary>
    Public Sub subMoveRowToPrevious()
        Dim iCurrentRow, iOtherRow, iTemp As Integer
        If dgvMsgQueue.RowCount < 2 Then
            Exit Sub
        End If
        If dgvMsgQueue.SelectedRows(0).Index >= 1 Then
            iOtherRow = dgvMsgQueue.SelectedRows(0).Index - 1
            iCurrentRow = dgvMsgQueue.SelectedRows(0).Index
            ' The two rows swap NO values and the grid is re-sorted, so only these two change
            ' places. Example: NO 7 and 6 become 6 and 7. The other row is held by its data item,
            ' since the bound rows re-sort as soon as the first value is set.
            iTemp = dgvMsgQueue.Rows(iCurrentRow).Cells("NO").Value
            Dim drvOther As DataRowView = dgvMsgQueue.Rows(iOtherRow).DataBoundItem

            'Move row up
            dgvMsgQueue.Rows(iCurrentRow).Cells("NO").Value = drvOther("NO")
            drvOther("NO") = iTemp
            dgvMsgQueue.Sort(dgvMsgQueue.Columns("NO"), System.ComponentModel.ListSortDirection.Ascending)

            'Focus on current row
            subFocusGridRow(iOtherRow)
        End If
    End Sub
    ''' <summary>
    ''' Moves the selected row up by swapping its cell values with the row above. Sort order and NO
    ''' are not used; only the values change places.
    ''' </summary>
    Public Sub subMoveRowToPrevious2()
        If dgvMsgQueue.RowCount < 2 Then
            Exit Sub
        End If
        If dgvMsgQueue.SelectedRows(0).Index >= 1 Then
            ' The selection still points at the old index after the swap, so focus goes to the
            ' index above, where the moved values now are.
            subChangeRowPosition(dgvMsgQueue.SelectedRows(0).Index - 1, dgvMsgQueue.SelectedRows(0).Index)
            'Focus on current row
            subFocusGridRow(dgvMsgQueue.SelectedRows(0).Index - 1)
        End If
    End Sub

    ''' <summary>
    ''' Mirror of subMoveRowToPrevious: the selected row and the row below swap NO values and the
    ''' grid is re-sorted. Example: NO 4 and 5 become 5 and 4.
    ''' </summary>
    Public Sub subMoveRowToNext()
        Dim iOtherRow, iTemp As Integer
        If dgvMsgQueue.RowCount < 2 Then
            Exit Sub
        End If
        If dgvMsgQueue.SelectedRows(0).Index < dgvMsgQueue.RowCount - 1 Then
            iOtherRow = dgvMsgQueue.SelectedRows(0).Index + 1
            iTemp = dgvMsgQueue.SelectedRows(0).Cells("NO").Value
            ' As in subMoveRowToPrevious, the row below is held by its data item so a re-sort
            ' triggered by setting the first value cannot change which row is updated.
            Dim drvOther As DataRowView = dgvMsgQueue.Rows(iOtherRow).DataBoundItem

            'Move row below to up
            dgvMsgQueue.SelectedRows(0).Cells("NO").Value = drvOther("NO")
            drvOther("NO") = iTemp
            dgvMsgQueue.Sort(dgvMsgQueue.Columns("NO"), System.ComponentModel.ListSortDirection.Ascending)
            'Focus on current row
            subFocusGridRow(iOtherRow)
        End If
    End Sub
    ''' <summary>
    ''' Moves the selected row down by swapping its cell values with the next row, then focuses the
    ''' index below.
    ''' </summary>
    Public Sub subMoveRowToNext2()
        If dgvMsgQueue.RowCount < 2 Then
            Exit Sub
        End If
        If dgvMsgQueue.SelectedRows(0).Index < dgvMsgQueue.RowCount - 1 Then
            subChangeRowPosition(dgvMsgQueue.SelectedRows(0).Index + 1, dgvMsgQueue.SelectedRows(0).Index)
            'Focus on current row
            subFocusGridRow(dgvMsgQueue.SelectedRows(0).Index + 1)
        End If
    End Sub

    ''' <summary>
    ''' Selects the first cell of the given row in dgvMsgQueue. Callers pass an index they have
    ''' already bounded against RowCount.
    ''' </summary>
    Private Sub subFocusGridRow(ByVal iCurrentRow As Integer)
        'Focus on current row
        dgvMsgQueue.Rows(iCurrentRow).Cells(0).Selected = True
    End Sub
#End Region

End Class
