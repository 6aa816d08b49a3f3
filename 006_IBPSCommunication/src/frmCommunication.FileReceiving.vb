' Fetches the list of files offered for download into the file-queue grid, and lets the user tick
' or untick all of them. It then processes whatever files are sitting in the download folder. Each
' file is looked up in tblFILE_LIST by name with FILE_STATUS '00', then decrypted and applied
' through objCom. Its result code ('01' done, '02' decrypt failed, '03' update failed) is written
' to the table and to the receive grid, and the file is copied to the process, error or lost-entry
' folder. Version packages, recognised by a name prefix, are unzipped and recorded as the new
' version. Reprocessing returns ticked files to the download folder and resets their status to
' '00', so the next processing pass picks them up again.
Imports Common
Imports Common.TripleDESEncry
Imports FormCommon
Imports DBTools
Imports System.Net.Sockets
Imports System.IO
Imports System.Threading
Imports Dialup
Imports CICompress
Imports libwscdnet
Imports IBPSCommunication.frmROUTING_MAP_INFO

Partial Public Class frmCommunication
    Inherits System.Windows.Forms.Form

#Region "FIELD"

    'Dieu khien thao tac 

#End Region

    'Dua danh sach file co the download tu CI.RECV.<BankID> vao DataGridView
    Sub subShowFileCanRecvFromRPC()
        ' Any exception is only logged under the form's name and swallowed, so the queue-total
        ' label below is not refreshed in that case.
        Try
            Dim objFt_Defines As New clsFt_Defines
            If Not Directory.Exists(gFileDownloadDir) Then
                Directory.CreateDirectory(gFileDownloadDir)
            End If


            Dim dtbFileReceive As New DataTable
            ' A False result is handled exactly like an empty list: the grid is cleared and the
            ' FTP connection is closed.
            If fcnReceiveFileList(gROUTING_CODE, gERROR_CODE, gOPTION_CODE, gSYSTEM_CODE, objFt_Defines.MSG_TYPE_RQ_FILE_LST, gBANK_ID, dtbFileReceive) Then
                ' The loop below writes FILE_TYPE, DESC, DESC_EN, STATUS and STATUS_EN into each
                ' row, so those columns must exist in the table after this call.
                objCom.subAddColumnDataTableFileReceive(dtbFileReceive)
                If dtbFileReceive.Rows.Count > 0 Then
                    Dim sDESC As String = ""
                    Dim sDESC_EN As String = ""
                    For i As Integer = 0 To dtbFileReceive.Rows.Count - 1
                        sDESC = ""
                        sDESC_EN = ""

                        ' The two description variables are reset before each row, so a row whose
                        ' lookup fills nothing gets empty text rather than the previous row's
                        ' descriptions.
                        dtbFileReceive.Rows(i)("FILE_TYPE") = fcnGetDescriptionFile_Type(dtbFileReceive.Rows(i)("FILE_NAME").ToString, sDESC, sDESC_EN)
                        dtbFileReceive.Rows(i)("DESC") = sDESC
                        dtbFileReceive.Rows(i)("DESC_EN") = sDESC_EN
                        dtbFileReceive.Rows(i)("STATUS") = "Chờ xử lý"
                        dtbFileReceive.Rows(i)("STATUS_EN") = "Waiting process"

                    Next

                    ' The grid is cleared only after the whole table has been filled, and then
                    ' rebuilt row by row from it.
                    subClearRowDataGridViewCallback(dgvFileQueue)

                    For i As Integer = 0 To dtbFileReceive.Rows.Count - 1

                        ' Every offered file enters the queue unticked (first argument False),
                        ' with the waiting status in both languages.
                        subAddRow2FileQueue(dgvFileQueue, False, dtbFileReceive.Rows(i)("FILE_NAME").ToString, dtbFileReceive.Rows(i)("FILE_TYPE").ToString, dtbFileReceive.Rows(i)("DESC").ToString, dtbFileReceive.Rows(i)("DESC_EN").ToString, dtbFileReceive.Rows(i)("FILE_SIZE").ToString, dtbFileReceive.Rows(i)("STATUS").ToString, dtbFileReceive.Rows(i)("STATUS_EN").ToString, dtbFileReceive.Rows(i)("FILE_KEY").ToString, dtbFileReceive.Rows(i)("FILE_DIR").ToString)


                    Next


                Else

                    ' With nothing offered for download, the grid is emptied and the FTP connection
                    ' is closed.
                    subClearRowDataGridViewCallback(dgvFileQueue)
                    If Not gFTP_FCE Is Nothing Then
                        gFTP_FCE.DisConnect()
                    End If
                End If
            Else
                ' The list request failed, so the grid and FTP connection are reset as for an
                ' empty list.
                subClearRowDataGridViewCallback(dgvFileQueue)

                If Not gFTP_FCE Is Nothing Then
                    gFTP_FCE.DisConnect()
                End If
            End If
            ' The total is read back from the grid, so it counts the rows actually shown.
            subSetText(lblFileQueueTotal, dgvFileQueue.Rows.Count.ToString)
        Catch ex As Exception
            subWriteLog(Me.Name & ".subShowFileCanRecvFromRPC", ex.ToString)
        End Try

    End Sub

    Public Sub subSelectAllFile()
        If dgvFileQueue.Rows.Count > 0 Then

            'Chon tat ca cac file co the down ve
            For i As Integer = 0 To dgvFileQueue.Rows.Count - 1
                ' Cell 0 is the tick-box column that selects a file.
                dgvFileQueue.Rows(i).Cells(0).Value = True
            Next

        End If
    End Sub

    Public Sub subUnSelectAllFile()
        If dgvFileQueue.Rows.Count > 0 Then

            'Bo chon tat ca cac file 
            For i As Integer = 0 To dgvFileQueue.Rows.Count - 1
                ' Clearing cell 0 unticks the row.
                dgvFileQueue.Rows(i).Cells(0).Value = False
            Next

        End If
    End Sub

    'Kiem tra xem file co trong datagridview hay ko
    Public Function fcnCheckFileInFileReceive(ByVal sFileName As String) As Boolean
        ' Searches dgvFileReceive, not the download queue, comparing the file name in cell 1. The
        ' search stops at the first match and returns False for an empty grid.
        Dim bRes As Boolean = False
        For Each dgvRow As DataGridViewRow In dgvFileReceive.Rows
            If dgvRow.Cells(1).Value = sFileName Then
                bRes = True
                Exit For
            End If
        Next
        Return bRes
    End Function

    'Xu ly file trong thu muc file nhan ve
    Sub subProcessFile()
        ' On an exception the remaining files of this pass are skipped, the error is logged and
        ' isProcessFile is set to True.
        Try
            Dim bExecResult As Boolean
            Dim sMsgID As String = ""


            ' gUseGateway may be switched off for a single file below. The saved value is restored
            ' after each file and again after the loop.
            Dim sUseGateway As String = gUseGateway
            'Doi tuong file va thu muc ma day len
            Dim DirInfo As New DirectoryInfo(gFileDownloadDir)

            Dim iRowCount As Integer = 0
            Dim jRowCount As Integer = 0
            Dim strTemp2 As String = ""
            Dim strTemp3 As String = ""
            If Not Directory.Exists(gFileDownloadDir) Then Directory.CreateDirectory(gFileDownloadDir)

            If Not Directory.Exists(gFileProcessDir) Then Directory.CreateDirectory(gFileProcessDir)

            Dim sFileFullPath As String = ""
            Dim sFileName As String = ""
            Dim strTemp As String = "00"
            Dim sUpdateSucc As String = "N"
            Dim sRecordCount As String = "N"
            Dim sTRX_FILENAME As String = ""

            ' An empty folder ends the pass before any database work.
            If DirInfo.GetFiles.Length = 0 Then Exit Sub
            ' GetFiles takes a snapshot here, so files arriving during the loop wait for the next
            ' call.
            For Each FileinArray As FileInfo In DirInfo.GetFiles
                sFileName = FileinArray.Name
                sFileFullPath = FileinArray.FullName
                ' Only the type code returned from the file name is used here; the empty
                ' description arguments are not read.
                sMsgID = fcnGetDescriptionFile_Type(sFileName, "", "")
                ' For type "05", when characters 3 to 5 of the bank id are 204 and characters 7 to
                ' 14 of the file name equal the current transaction date, gateway use is turned
                ' off for this one file.
                If sMsgID = "05" And Mid(gBANK_ID, 3, 3) = 204 And Mid(sFileName, 7, 8) = gTRX_DATE Then gUseGateway = "0"
                ' Only a row still at status '00' (listed and not yet processed) matches. Quotes
                ' in the name are doubled so the name stays a literal.
                Dim _sSql As String = "SELECT SD_TIME,UPDATE_SUCC,FILE_STATUS,FILE_SIZE,RECORD_COUNT,FILE_KEY FROM tblFILE_LIST WHERE TRX_FILE_NAME='" & sFileName.Replace("'", "''") & "' AND FILE_STATUS='00'"
                If Not clsDALUpdateFile.isConnected Then
                    clsDALUpdateFile.Connect()
                End If
                Dim _dtbFile As DataTable = clsDALUpdateFile.ExecQuery(_sSql, "tbl")
                ' A file whose first six characters equal the prefix is a version package. It is
                ' handled here but still falls through to the table check below.
                If Mid(sFileName, 1, 6) = Common.CommonUsing.sPrefix Then
                    Dim bip As Boolean
                    Dim sError As String
                    ' If any one of the three update folders is missing, the user is warned and
                    ' the whole pass stops, leaving this and every later file in the download
                    ' folder.
                    bip = Not Directory.Exists(gCITAD_DIR) Or Not Directory.Exists(gUPDATER_DIR) Or Not Directory.Exists(gVERSION_DIR)
                    If bip Then
                        If gLang = "VN" Then
                            sError = "Chưa khai báo tham số cập nhật phiên bản"
                        Else
                            sError = "Incorect information for version update"

                        End If

                        If bWRITE_LOG Then
                            Common.CommonUsing.subWriteLog("TelvoTix.subProcessFile", sError)

                        End If

                        subShowFormMessage(sError)
                        Exit Sub
                    End If

                    ' The package is unzipped into the version folder before the zip itself is
                    ' moved away.
                    Common.CommonUsing.ExtractZipFile(sFileFullPath, gVERSION_DIR)

                    If fcnCopyFile(FileinArray.FullName, gFileProcessDir) Then
                        FileinArray.Delete()
                    End If
                    ' The version is everything from character 15 on, minus ".zip", and characters
                    ' 7 to 14 go to DESCRIPTION. For example, a name made of a 6-character prefix
                    ' plus "12345678V2.zip" gives version "V2" and description "12345678".
                    gNEW_VERSION = Mid(sFileName, 15).Replace(".zip", "")
                    gDATE_NEW_VERSION = Mid(sFileName, 7, 8)

                    _sSql = "UPDATE tblENV_CONTROL SET VALUE='" & gNEW_VERSION.Replace("'", "''") & "',DESCRIPTION='" & Mid(sFileName, 7, 8).Replace("'", "''") & "' WHERE TYPE='NEW_VERSION'"
                    bExecResult = clsDALUpdateFile.ExecNonQuery(_sSql, True)

                    ' The folder checked is the version folder plus the package name without
                    ' ".zip".
                    subCheckVersionContain(gVERSION_DIR & "\" & sFileName.Replace(".zip", ""), clsDALUpdateFile)

                    subCheckVersionUpdate()

                End If
                ' A matching row means the file was listed for this bank and is still pending, so
                ' it is decrypted and applied.
                If _dtbFile.Rows.Count > 0 Then
                    System.Threading.Thread.Sleep(10)
                    Dim _dtrFile As System.Data.DataRow
                    Dim sSiginingData As String = ""
                    Dim sErrCode As String
                    Dim sDecryptInfo As String = ""
                    Dim arrTAG As String() = Nothing
                    Dim arrTAGKey As String() = Nothing
                    Dim bUpdateSucc As Boolean
                    ''Lay thong tin Bank_ID va Trx_Date va parser file ma hoa
                    _dtrFile = _dtbFile.Rows(0)
                    ' FILE_KEY from the list table is passed to fcnDecryptFile as its last
                    ' argument.
                    sTRX_FILENAME = _dtrFile("FILE_KEY").ToString

                    Dim bHasErr As Boolean = False
                    ' Cells 6, 7 and 8 hold the Vietnamese status, the English status and the
                    ' status code. subReProcessFile later reads cell 8 to know which folder holds
                    ' the file.
                    For jRowCount = 0 To dgvFileReceive.Rows.Count - 1
                        If sFileName = dgvFileReceive.Rows(jRowCount).Cells(1).Value.ToString Then
                            dgvFileReceive.Rows(jRowCount).Cells(6).Value = "Đang cập nhật file"
                            dgvFileReceive.Rows(jRowCount).Cells(7).Value = "File is processing"
                            dgvFileReceive.Rows(jRowCount).Cells(8).Value = "00"
                            Exit For
                        End If
                    Next
                    ' sRecordCount is reset to "N" so a count from the previous file is not
                    ' written for this one.
                    sErrCode = ""
                    bUpdateSucc = True
                    sRecordCount = "N"
                    ' The returned code picks the branch. Any code other than "00", "01" or "02"
                    ' leaves the file in the download folder and its table row at '00'.
                    sErrCode = objCom.fcnDecryptFile(sFileFullPath, sSiginingData, arrTAG, arrTAGKey, sDecryptInfo, sTRX_FILENAME)
                    Dim i_Count As Integer

                    Select Case sErrCode
                        ' "00" is logged as having no records in the data. It is still marked
                        ' processed ('01', UPDATE_SUCC 'A'), but RECORD_COUNT stays 'N'.
                        Case "00"
                            strTemp2 = "Đã cập nhật dữ liệu thành công"
                            strTemp3 = "Updated file succeed"
                            strTemp = "01"
                            bHasErr = False ' cho Update successful -> Khong add file vao file loi
                            sUpdateSucc = "A"
                            ' Every branch writes the same three columns; only the values of
                            ' UPDATE_SUCC, FILE_STATUS and RECORD_COUNT differ.
                            _sSql = "UPDATE tblFILE_LIST SET UPDATE_SUCC='" & sUpdateSucc & "',FILE_STATUS='" & strTemp & "', RECORD_COUNT='" & sRecordCount & "' WHERE TRX_FILE_NAME='" & sFileName.Replace("'", "''") & "'"
                            If Not clsDALUpdateFile.isConnected Then
                                clsDALUpdateFile.Connect()
                            End If
                            bExecResult = clsDALUpdateFile.ExecNonQuery(_sSql, True)

                            ' The source file is deleted only after the copy into the process
                            ' folder succeeds.
                            If fcnCopyFile(FileinArray.FullName, gFileProcessDir) Then
                                FileinArray.Delete()
                            End If


                            If bWRITE_LOG Then
                                Common.CommonUsing.subWriteLog("TelvoTix.subProcessFile", sFileName, "00:Khong co ban ghi nao trong data")
                            End If
                        Case "01"
                            ' The decrypted records are applied to the database. On success the
                            ' file is marked '01' with its record count.
                            If objCom.fcnUpdateDataMsg(sFileName, sSiginingData, arrTAG, arrTAGKey, sDecryptInfo, bUpdateSucc) Then
                                strTemp2 = "Đã cập nhật dữ liệu thành công"
                                strTemp3 = "Updated file succeed"
                                bHasErr = False ' De khong add vao err file

                                strTemp = "01"
                                sUpdateSucc = "A"
                                ' The record count is the number of entries in arrTAG; for
                                ' example, three tags store RECORD_COUNT '3'.
                                i_Count = arrTAG.Length
                                sRecordCount = i_Count.ToString
                                _sSql = "UPDATE tblFILE_LIST SET UPDATE_SUCC='" & sUpdateSucc & "',FILE_STATUS='" & strTemp & "', RECORD_COUNT='" & sRecordCount & "' WHERE TRX_FILE_NAME='" & sFileName.Replace("'", "''") & "'"
                                If Not clsDALUpdateFile.isConnected Then
                                    clsDALUpdateFile.Connect()
                                End If
                                bExecResult = clsDALUpdateFile.ExecNonQuery(_sSql, True)


                                If fcnCopyFile(FileinArray.FullName, gFileProcessDir) Then
                                    FileinArray.Delete()
                                End If
                                If bWRITE_LOG Then
                                    Common.CommonUsing.subWriteLog("TelvoTix.subProcessFile", sFileName, " 01:Process Success")
                                End If

                            Else
                                ' The file moves to the UPDATE error folder with status '03' only
                                ' while bUpdateSucc is True. Otherwise nothing is copied or
                                ' written, the row stays at '00', and a later pass tries the file
                                ' again.
                                If bUpdateSucc Then
                                    If fcnCopyFile(FileinArray.FullName, gFileErrorProcessDir & "\UPDATE") Then
                                        FileinArray.Delete()
                                    End If
                                    sUpdateSucc = "N"
                                    strTemp2 = "Lỗi không cập nhật được dữ liệu"
                                    strTemp3 = "Updated file fail"
                                    strTemp = "03"
                                    bHasErr = True
                                    If Not clsDALUpdateFile.isConnected Then
                                        clsDALUpdateFile.Connect()
                                    End If
                                    _sSql = "UPDATE tblFILE_LIST SET UPDATE_SUCC='" & sUpdateSucc & "',FILE_STATUS='" & strTemp & "', RECORD_COUNT='" & sRecordCount & "' WHERE TRX_FILE_NAME='" & sFileName.Replace("'", "''") & "'"
                                    bExecResult = clsDALUpdateFile.ExecNonQuery(_sSql, True)

                                    If bWRITE_LOG Then
                                        Common.CommonUsing.subWriteLog("TelvoTix.subProcessFile", sFileName, " 03:Process ERROR UPDATE", _sSql)
                                    End If
                                End If
                            End If
                        Case "02"

                            ' Decryption failures go to the DECRYPT error folder with status '02'.
                            If fcnCopyFile(FileinArray.FullName, gFileErrorProcessDir & "\DECRYPT") Then
                                FileinArray.Delete()
                            End If
                            sUpdateSucc = "N"
                            strTemp2 = "Giải mã không thành công"
                            strTemp3 = "Decrypted file fail"
                            strTemp = "02"
                            bHasErr = True
                            _sSql = "UPDATE tblFILE_LIST SET UPDATE_SUCC='" & sUpdateSucc & "',FILE_STATUS='" & strTemp & "', RECORD_COUNT='" & sRecordCount & "' WHERE TRX_FILE_NAME='" & sFileName.Replace("'", "''") & "'"
                            If Not clsDALUpdateFile.isConnected Then
                                clsDALUpdateFile.Connect()
                            End If
                            bExecResult = clsDALUpdateFile.ExecNonQuery(_sSql, True)
                            If bWRITE_LOG Then
                                Common.CommonUsing.subWriteLog("TelvoTix.subProcessFile", sFileName, " 02:Process ERROR DECRYPT", _sSql)
                            End If

                    End Select

                    System.Threading.Thread.Sleep(1)

                    ' This writes the final result into the same grid row marked as processing
                    ' above.
                    For jRowCount = 0 To dgvFileReceive.Rows.Count - 1
                        If sFileName = dgvFileReceive.Rows(jRowCount).Cells(1).Value Then

                            dgvFileReceive.Rows(jRowCount).Cells(6).Value = strTemp2
                            dgvFileReceive.Rows(jRowCount).Cells(7).Value = strTemp3
                            dgvFileReceive.Rows(jRowCount).Cells(8).Value = strTemp


                            ' Failed files ('02' or '03') are shown in bold red so they stand out
                            ' for reprocessing.
                            If bHasErr Then

                                dgvFileReceive.Rows(jRowCount).DefaultCellStyle.Font = (New Font("Arial", 8, FontStyle.Bold))
                                dgvFileReceive.Rows(jRowCount).DefaultCellStyle.ForeColor = Color.Red
                            End If

                            Exit For
                        End If
                    Next jRowCount

                Else

                    ' No pending row means the file is unlisted or already processed. It goes to
                    ' the lost-entry folder unless its full path contains "VERTAD".
                    If Not FileinArray.FullName.Contains("VERTAD") Then
                        If fcnCopyFile(FileinArray.FullName, gLostEntry) Then
                            FileinArray.Delete()
                            If bWRITE_LOG Then
                                Common.CommonUsing.subWriteLog("TelvoTix.subProcessFile", sFileName, "File khong co trong danh muc")
                            End If

                        End If
                    End If
                    If bWRITE_LOG Then
                        Common.CommonUsing.subWriteLog("TelvoTix.subProcessFile", sFileName, "File phien ban")
                    End If
                End If
                ' Restores the gateway setting so a per-file switch never carries over to the next
                ' file.
                gUseGateway = sUseGateway

            Next
            gUseGateway = sUseGateway

        Catch ex As Exception
            Common.CommonUsing.subWriteLog("frmCommunication.subProcessFile Exception", ex.ToString)
            isProcessFile = True
        End Try

    End Sub

    ''' <summary>
    ''' Opens its own connection from the DB settings, sets each named file back to status '00',
    ''' then disconnects. An empty list opens no connection.
    ''' </summary>
    Sub subUpdateFileStatus(ByVal arrTRX_FILE_NAME As ArrayList)
        If arrTRX_FILE_NAME.Count > 0 Then
            Dim clsDAL As New DBTools.DAL("SQL")
            Dim _sSql As String
            clsDAL.DBType = DBType
            clsDAL.ServerName = DBServerName
            clsDAL.DatabaseName = DBDatabaseName
            clsDAL.UserName = DBUserName
            clsDAL.Password = DBPassword
            If Not clsDAL.isConnected Then clsDAL.Connect()
            For i As Integer = 0 To arrTRX_FILE_NAME.Count - 1
                ' Status '00' is what subProcessFile's query looks for, so these files are
                ' processed again on its next pass.
                _sSql = "UPDATE TBLFILE_LIST SET FILE_STATUS ='00' WHERE TRX_FILE_NAME='" & arrTRX_FILE_NAME(i).ToString.Replace("'", "''") & "'"
                clsDAL.ExecNonQuery(_sSql, True)
            Next
            clsDAL.Disconnect()
            clsDAL.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' For each ticked row, the row's status code picks where the earlier pass left the file. The
    ''' file is brought back to the download folder and its name is collected so the status can be
    ''' reset afterwards.
    ''' </summary>
    Sub subReProcessFile()
        Dim isExist As Boolean
        Dim objFile As FileInfo
        Dim objNewFile As FileInfo
        Dim strDir As String = ""
        Dim Reprocess As String = ""
        Dim ReprocessEn As String = ""
        Dim arrTRX_FILE_NAME As New ArrayList
        For i As Integer = 0 To dgvFileReceive.RowCount - 1
            isExist = False
            Dim _dgvRow As DataGridViewRow = dgvFileReceive.Rows(i)
            If _dgvRow.Cells(0).Value = True Then
                ' Codes other than '01', '02' or '03' are ignored, but the row is still unticked
                ' below.
                Select Case _dgvRow.Cells(8).Value
                    Case "01"
                        ' The processed copy is looked up under a subfolder named from characters
                        ' 7 to 14 of the file name.
                        strDir = gFileProcessDir & "\" & Mid(_dgvRow.Cells(1).Value.ToString, 7, 8) & "\" & _dgvRow.Cells(1).Value.ToString
                        objFile = New FileInfo(strDir)
                        objNewFile = New FileInfo(gFileDownloadDir & "\" & _dgvRow.Cells(1).Value.ToString)
                        If objFile.Exists Then
                            isExist = True
                            ' Attributes are reset to Normal so a read-only file can still be
                            ' overwritten or moved.
                            objFile.Attributes = FileAttributes.Normal
                            If objNewFile.Exists Then
                                objNewFile.Attributes = FileAttributes.Normal
                                ' If a copy already sits in the download folder it is overwritten
                                ' and the source stays. Otherwise the source is moved.
                                My.Computer.FileSystem.CopyFile(objFile.FullName, objNewFile.FullName, True)
                            Else
                                objFile.MoveTo(gFileDownloadDir & "\" & _dgvRow.Cells(1).Value.ToString)
                            End If
                            ' Only files actually found are queued for the status reset. A missing
                            ' file is just reported as not existing in the grid.
                            arrTRX_FILE_NAME.Add(objFile.Name)
                        End If
                        If isExist Then
                            Reprocess = "Đang cập nhật file"
                            ReprocessEn = "File is processing"
                        Else
                            Reprocess = "Không tồn tại file"
                            ReprocessEn = "File is not exist"
                        End If

                        dgvFileReceive.Rows(i).Cells(6).Value = Reprocess
                        dgvFileReceive.Rows(i).Cells(7).Value = ReprocessEn
                    Case "02"
                        ' Decrypt failures are looked up in the DECRYPT error subfolder, again
                        ' under the date-part subfolder.
                        strDir = gFileErrorProcessDir & "\DECRYPT\" & Mid(_dgvRow.Cells(1).Value.ToString, 7, 8) & "\" & _dgvRow.Cells(1).Value.ToString
                        objFile = New FileInfo(strDir)
                        objNewFile = New FileInfo(gFileDownloadDir & "\" & _dgvRow.Cells(1).Value.ToString)
                        If objFile.Exists Then
                            isExist = True
                            objFile.Attributes = FileAttributes.Normal
                            If objNewFile.Exists Then
                                objNewFile.Attributes = FileAttributes.Normal
                                My.Computer.FileSystem.CopyFile(objFile.FullName, objNewFile.FullName, True)
                            Else
                                objFile.MoveTo(gFileDownloadDir & "\" & _dgvRow.Cells(1).Value.ToString)
                            End If
                            arrTRX_FILE_NAME.Add(objFile.Name)
                        End If

                        If isExist Then
                            Reprocess = "Đang cập nhật file"
                            ReprocessEn = "File is processing"
                        Else
                            Reprocess = "Không tồn tại file"
                            ReprocessEn = "File is not exist"
                        End If

                        dgvFileReceive.Rows(i).Cells(6).Value = Reprocess
                        dgvFileReceive.Rows(i).Cells(7).Value = ReprocessEn
                    Case "03"
                        ' Update failures are looked up in the UPDATE error subfolder, again under
                        ' the date-part subfolder.
                        strDir = gFileErrorProcessDir & "\UPDATE\" & Mid(_dgvRow.Cells(1).Value.ToString, 7, 8) & "\" & _dgvRow.Cells(1).Value.ToString
                        objFile = New FileInfo(strDir)
                        objNewFile = New FileInfo(gFileDownloadDir & "\" & _dgvRow.Cells(1).Value.ToString)
                        If objFile.Exists Then
                            isExist = True
                            objFile.Attributes = FileAttributes.Normal
                            If objNewFile.Exists Then
                                objNewFile.Attributes = FileAttributes.Normal
                                My.Computer.FileSystem.CopyFile(objFile.FullName, objNewFile.FullName, True)
                            Else
                                objFile.MoveTo(gFileDownloadDir & "\" & _dgvRow.Cells(1).Value.ToString)
                            End If
                            arrTRX_FILE_NAME.Add(objFile.Name)

                        Else

                        End If

                        If isExist Then
                            Reprocess = "Đang cập nhật file"
                            ReprocessEn = "File is processing"
                        Else
                            Reprocess = "Không tồn tại file"
                            ReprocessEn = "File is not exist"
                        End If

                        dgvFileReceive.Rows(i).Cells(6).Value = Reprocess
                        dgvFileReceive.Rows(i).Cells(7).Value = ReprocessEn
                End Select
            End If
            ' Every row is unticked, whether or not it was reprocessed.
            dgvFileReceive.Rows(i).Cells(0).Value = False
        Next
        'UPDATE file vao bang tblFILE_LIST
        subUpdateFileStatus(arrTRX_FILE_NAME)
        arrTRX_FILE_NAME.Clear()
    End Sub

    ''' <summary>
    ''' isDownLoadFile acts as a gate. It is cleared while subDownloadFile runs, so a call made
    ''' meanwhile does nothing, and it is set back afterwards even when an exception occurs.
    ''' </summary>
    Sub subRunDownloadFile()

        Try
            If isDownLoadFile Then
                isDownLoadFile = False

                subDownloadFile()
                isDownLoadFile = True

            End If

        Catch ex As Exception
            ' The exception is swallowed without logging; only the gate is reopened.
            isDownLoadFile = True
        End Try
    End Sub

    Sub subReceive()

        ' Receiving only delegates to the background download routine.
        subBackGroundDownLoadFile()

    End Sub

End Class
