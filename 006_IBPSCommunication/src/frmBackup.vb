Imports libwscdnet.Class_
Imports libwscdnet.strSQL4CI
Imports libwscdnet
Imports System.Threading
Imports System.IO
Imports System.Text
Imports CICompress.CitadCompress
Imports Common
Imports Common.CommonUsing

''' <summary>
''' Backs up chosen categories of database rows into checksummed text files, zips them, restores
''' such files into the database by updating or inserting rows on their key columns, and purges
''' temporary rows in a date range. Each button starts its job through a BackGroundProcessingX
''' runner; the job sets isRun, and TimerProg_Tick reads it to drive the progress bar. In the backup
''' path, createFile records a TBLBACKUP_REQ row, then for each day and each type code calls
''' createFileByType, which collects file paths in listFILE_NAME for that day's zip. btnFile_Click
''' must run before any restore, because it sets sRST_ID, inserts the TBLRESTORE row and fills
''' grbRestore, all of which restoreType22 and subRestoreAll read. Every backup file is a [CRC]
''' line, a [BAK] header, then per table a [TBL], [LFD], [DTF] and [DAT] line followed by the
''' values, with fields joined by "#@#".
''' </summary>
Public Class frmBackup


#Region "Const"
    ''' <summary>
    ''' Result codes returned by restoreFile. restoreType21 and restoreType22 turn 0, 1, 3, 4 and 9
    ''' into the status codes BK00, BK10, BK11, BK13 and BK14. FILE_NOT_EXIST (2) has no case in
    ''' either mapping, so a missing file leaves the status text as it was.
    ''' </summary>
    Public Enum RESTORE_ERROR_TYPE
        SUCCESS = 0
        FILE_FORMAT_ERROR = 1
        FILE_NOT_EXIST = 2
        FILE_INVALID_MAC = 3
        TABLE_INFILE_NOT_FOUND = 4
        ERR = 9
    End Enum
    ''' <summary>
    ''' Appended to the names built in subCreateFileRq. Nothing in this class assigns it after
    ''' initialisation, so those names get no suffix.
    ''' </summary>
    Private m_strPrefixFile As String = ""
    ''' <summary>
    ''' Splits the comma-separated list of type codes that createFile stores in
    ''' TBLBACKUP_REQ.ERROR_DES and then reads back.
    ''' </summary>
    Private Const BACKUPTYPE_SEPERATOR As Char = ","c
    ''' <summary>
    ''' Field separator for every backup line: header parts, column names and values are joined with
    ''' it, and each reader splits on the same text. A value that itself contains these three
    ''' characters therefore splits into extra fields on restore.
    ''' </summary>
    Private v_strSeparator As String = "#@#"
    ''' <summary>
    ''' Extension of each per-type file inside a backup zip. btnFile_Click strips it to get the type
    ''' suffix back out of the file name.
    ''' </summary>
    Private Const EXTENSION_FILE As String = ".citad"
    ''' <summary>
    ''' btnFile_Click stores TBLRESTORE.PATH with ".zip" removed, and the restore routines append
    ''' this again to find the archive.
    ''' </summary>
    Private Const EXTENSION_FILE_ZIP As String = ".zip"
    ''' <summary>
    ''' Line break used by createFileByType and updateMAC_file. restoreFile reads after the first
    ''' line with ReadToEnd, so these breaks are part of the hashed text.
    ''' </summary>
    Private Const CR_LF As String = vbNewLine
#End Region

#Region "Variables"
    ''' <summary>
    ''' One runner per action, created on the first click and reused after that.
    ''' </summary>
    Private objBackupData, objRestoreData, objDeleteData As BackGroundProcessingX
#End Region

#Region "CONST"
    ''' <summary>
    ''' Type suffixes, meaning BACKUP_DEF_CODE without its first two characters (for example
    ''' "97AUDIT" gives AUDIT). createFileByType uses them to choose the direction filter, and
    ''' btnFile_Click uses them to choose a grid label.
    ''' </summary>
    Private Const TRXOUT As String = "TRXOUT"
    Private Const TRXIN As String = "TRXIN"
    Private Const MRCD As String = "MRCD"
    Private Const CCIIN As String = "CCIIN"
    Private Const CCIOUT As String = "CCIOUT"
    Private Const CHOOUT As String = "CHOOUT"
    Private Const CHOIN As String = "CHOIN"
    Private Const AUDIT As String = "AUDIT"

    ''' <summary>
    ''' Serves as the attempt cap in fcnCreateID and as the row interval at which createFileByType
    ''' flushes its buffer to disk.
    ''' </summary>
    Private Const MAX_RECORD_TO_WRITE As Integer = 1000
#End Region

    Private blnSucc As Boolean
    Private v_objThread As Thread
    ''' <summary>
    ''' Paths of the .citad files written for the day being processed. createFileByType adds to it
    ''' and createFile zips and then clears it. createFile creates the list, so createFileByType
    ''' must not run before that.
    ''' </summary>
    Private listFILE_NAME As List(Of String)
    ''' <summary>
    ''' Set by btnFile_Click to the new TBLRESTORE ID. The restore routines splice it into "RST_ID
    ''' IN (...)" clauses, so it must be set before any restore starts.
    ''' </summary>
    Private sRST_ID As String
    ''' <summary>
    ''' True while a background job runs. TimerProg_Tick switches the bar to marquee while it is
    ''' True and to full when it is False.
    ''' </summary>
    Private isRun As Boolean = False

    ''' <summary>
    ''' Zip password computed in frmBackup_Load from gBANK_ID. ZipFiles in createFile and UnZipFiles
    ''' in btnFile_Click and restoreType22 all receive it, so they use the same password whenever
    ''' gBANK_ID is unchanged.
    ''' </summary>
    Dim sPassZip As String
    ''' <summary>
    ''' Checks the folder textbox on the UI thread and then hands createFile to the background
    ''' runner. Errors raised before RunBackground are only logged. createFile itself writes under
    ''' gBACKUP_DIR, which tbnExecute_Click updates from this textbox first through
    ''' fcnCheckExistDir.
    ''' </summary>
    Public Sub subBackGroundBackupData()
        Try
            If objBackupData Is Nothing Then
                objBackupData = New BackGroundProcessingX
            End If
            If Not IO.Directory.Exists(txtFolderBackup.Text.Trim) Then
                MsgBox("Thư mục sao lưu dữ liệu không tồn tại. Hãy chọn lại!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
                Exit Sub
            End If
            objBackupData.RunBackground(AddressOf createFile, 1, 10)
        Catch ex As Exception
            subWriteLog("frmBackup.subBackGroundBackupData", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Chooses the restore routine by file type. A plain file goes to subRestoreAll, which is
    ''' driven by the TBLRESTORE row for sRST_ID. A zip goes to restoreType22, which works on the
    ''' grid rows btnFile_Click listed.
    ''' </summary>
    Public Sub subBackGroundRestoreData()
        Try
            If objRestoreData Is Nothing Then
                objRestoreData = New BackGroundProcessingX
            End If
            Dim strFilePath As String = txtFileImport.Text.Trim
            ' The plain Or evaluates both checks; File.Exists on an empty path returns False, so
            ' either case shows the message and stops.
            If strFilePath.Equals("") Or Not File.Exists(strFilePath) Then
                MsgBox("Phải chọn file dữ liệu phục hồi trước khi thực hiện", MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If

            If Not isZipFormat(strFilePath) Then
                objRestoreData.RunBackground(AddressOf subRestoreAll, 1, 10)
            Else
                objRestoreData.RunBackground(AddressOf restoreType22, 1, 10)
            End If
        Catch ex As Exception
            subWriteLog("frmBackup.subBackGroundRestoreData", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Starts subDeleteData in the background without any check; the date pickers are read inside
    ''' the job.
    ''' </summary>
    Public Sub subBackGroundDeleteData()
        Try
            If objDeleteData Is Nothing Then
                objDeleteData = New BackGroundProcessingX
            End If
            objDeleteData.RunBackground(AddressOf subDeleteData, 1, 10)

        Catch ex As Exception
            subWriteLog("subBackGroundDeleteData", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Turns DateTimePicker text into a Date by replacing the month digits with an English
    ''' abbreviation, so DateTime.Parse reads "dd-MMM-yyyy" whatever the culture's day/month order.
    ''' For example, "07/11/yyyy" becomes "07-NOV-yyyy". The text must have the day at positions
    ''' 0-1, the month at 3-4 and the year at 6-9; another picker format gives wrong pieces or an
    ''' exception.
    ''' </summary>
    Private Function fcnConvertDate(ByVal strDate As String) As Date
        Dim strDay, strMonth, strYear As String

        strYear = strDate.Substring(6, 4)
        strMonth = strDate.Substring(3, 2)
        strDay = strDate.Substring(0, 2)
        ' Any two-character month outside 01-12 is left as digits for Parse to deal with.
        Select Case strMonth
            Case "01"
                strMonth = "JAN"
            Case "02"
                strMonth = "FEB"
            Case "03"
                strMonth = "MAR"
            Case "04"
                strMonth = "APR"
            Case "05"
                strMonth = "MAY"
            Case "06"
                strMonth = "JUN"
            Case "07"
                strMonth = "JUL"
            Case "08"
                strMonth = "AUG"
            Case "09"
                strMonth = "SEP"
            Case "10"
                strMonth = "OCT"
            Case "11"
                strMonth = "NOV"
            Case "12"
                strMonth = "DEC"
        End Select

        Return DateTime.Parse(strDay + "-" + strMonth + "-" + strYear)
    End Function

    ''' <summary>
    ''' Doubles single quotes so the value can sit inside a '...' SQL literal; for example, it's
    ''' becomes it''s.
    ''' </summary>
    Public Shared Function fcnFomatString(ByVal i_strValue As String) As String
        Return i_strValue.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Hashes the string's UTF-16LE bytes with unkeyed SHA-1 and returns the 20-byte digest as 28
    ''' Base64 characters. Any change to the text changes the result. The value is used for the
    ''' [CRC] line of backup files and as the source of the zip password.
    ''' </summary>
    Public Shared Function fcnCreateMAC(ByVal sContentMsg As String) As String
        'Tao tage

        ' Convert the message string to binary data.
        Dim ByteSourceText As Byte() = Encoding.Unicode.GetBytes(sContentMsg)
        ' Create an SHA1 object to create the hash value from the source 
        Dim Sha1 As New Security.Cryptography.SHA1CryptoServiceProvider()
        ' Create the hash value from the array of bytes.
        Dim ByteHash() As Byte = Sha1.ComputeHash(ByteSourceText)
        ' Convert the hash value, byte array to a base64 string.
        fcnCreateMAC = Convert.ToBase64String(ByteHash)
    End Function

    ''' <summary>
    ''' Hashes the whole file text read as UTF-16, line breaks included, and returns "" when the
    ''' file does not exist. blnCRC has no effect here. createFileByType uses it on its temp file,
    ''' and restoreFile hashes everything after the [CRC] line the same way, so the two agree.
    ''' </summary>
    Private Function fcnCreateMACFile_ToEnd(ByVal strPathFile As String, ByVal blnCRC As Boolean) As String
        Dim strMAC As String = ""
        If File.Exists(strPathFile) Then
            Dim objStreadRFile As New StreamReader(strPathFile, System.Text.Encoding.Unicode)
            Dim strContent As String = ""
            strContent = objStreadRFile.ReadToEnd

            objStreadRFile.Close()
            strMAC = fcnCreateMAC(strContent)
        End If

        Return strMAC
    End Function

    ''' <summary>
    ''' Hashes the file's lines joined with no line breaks, skipping the first ([CRC]) line when
    ''' blnCRC is True. subCreateFileRq calls it with False on a temp file that has no [CRC] line,
    ''' and fcnCheckMACFile calls it with True on the final file, so both hash the same text. Peek
    ''' &gt; 0 ends the loop at end of file (-1). Errors are logged and rethrown as a plain
    ''' Exception carrying only the message.
    ''' </summary>
    Public Shared Function fcnCreateMACFile_ToLine(ByVal strPathFile As String, ByVal blnCRC As Boolean) As String
        Dim strMAC As String = ""
        Try
            If File.Exists(strPathFile) Then
                Dim objFileStream As New FileStream(strPathFile, FileMode.Open, FileAccess.Read)
                Dim objStreadRFile As New StreamReader(objFileStream, System.Text.Encoding.Unicode)
                Dim strContent As String
                'Doc dong dau tien
                If blnCRC Then
                    ' Reads the [CRC] line only to move past it, so the hash covers just the
                    ' content it was computed over.
                    Dim strCheckSum As String = objStreadRFile.ReadLine
                End If
                strContent = ""
                Do While objStreadRFile.Peek > 0
                    strContent += objStreadRFile.ReadLine
                Loop
                objFileStream.Close()
                objStreadRFile.Close()
                strMAC = fcnCreateMAC(strContent)
            End If
            Return strMAC
        Catch ex As Exception
            subWriteLog("frmBackup.fcnCreateMACFile_ToLine", ex.Message)
            Throw New Exception(ex.Message)
        Finally
            System.GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Builds the two-column FILE_NAME/FILE_PATH table that btnFile_Click fills and binds to
    ''' grbRestore. restoreType22 later reads the FILE_PATH cells of the checked rows.
    ''' </summary>
    Public Function fcnCreateDatatableRestore() As DataTable
        Dim objDataTable As New DataTable()
        'Tao col ten file
        Dim objColumn As New System.Data.DataColumn()
        objColumn.ColumnName = "FILE_NAME"
        objColumn.DataType = GetType(String)

        objDataTable.Columns.Add(objColumn)

        'Tao col path file
        objColumn = New DataColumn()
        objColumn.ColumnName = "FILE_PATH"
        objColumn.DataType = GetType(String)
        objDataTable.Columns.Add(objColumn)

        Return objDataTable
    End Function

    ''' <summary>
    ''' Gets the next ID for a table from TBLGENID. It reads the highest CURRENTID recorded for that
    ''' name and then tries to insert max+1, max+2 and so on until an INSERT returns True. For
    ''' example, with MAX_ID 41 it tries 42 first, and if that insert does not succeed it tries 43.
    ''' flagCommit is passed straight through to ExecNonQuery.
    ''' </summary>
    Private Function fcnCreateID(ByVal sTableName As String, ByVal objDAL As DBTools.DAL, Optional ByVal flagCommit As Boolean = True) As String
        Dim sSQL As String = ""
        Dim sNewID As Int32 = 0
        Dim sID As String = ""
        Dim blnResult As Boolean
        Dim i As Integer
        Dim objData As DataTable
        blnResult = False
        Try
            If CommonUsing.DBType = "SQL" Then
                ' ISNULL on SQL Server and DECODE otherwise both turn "no rows for this table
                ' name" into 0, so the first ID handed out is 1.
                sSQL = "SELECT ISNULL(MAX(CURRENTID),0) AS MAX_ID FROM TBLGENID WHERE TABLENAME = '" & sTableName & "'"

            Else
                sSQL = "SELECT DECODE( MAX(CURRENTID),null,0 ,MAX(CURRENTID)) AS MAX_ID FROM TBLGENID WHERE TABLENAME = '" & sTableName & "'"
            End If

            objData = objDAL.ExecQuery(sSQL, "tbl")

            If objData.Rows.Count > 0 Then
                sNewID = Convert.ToInt64(objData.Rows(0).Item("MAX_ID").ToString())
                objData.Dispose()
            Else
                sNewID = 0
            End If

            Do Until blnResult = True

                sNewID = sNewID + 1
                i = i + 1
                sSQL = "INSERT INTO TBLGENID(TABLENAME,CURRENTID) VALUES('" & sTableName & "','" & sNewID.ToString & "')"

                blnResult = objDAL.ExecNonQuery(sSQL, flagCommit)
                ' The attempt count is checked after each INSERT, so on the 1000th attempt the
                ' sentinel "111111111" is returned whatever that insert returned.
                If i >= MAX_RECORD_TO_WRITE Then
                    subWriteLog("frmBackup.fcnCreateID", "Create ID fail")
                    Return "111111111"
                End If
            Loop

            ' PadLeft's width is 8 minus the digit count, so 7 becomes "0000007", 42 becomes
            ' "000042", and numbers of four or more digits stay unchanged. Every caller except
            ' restoreFile passes the result through Convert.ToInt64, which drops the zeros.
            sID = sNewID.ToString.PadLeft(8 - sNewID.ToString.Length, "0"c)
            Return sID
        Catch ex As Exception
            subWriteLog("frmBackup.fcnCreateID", "Create ID fail", sID, ex.Message)
            Throw New Exception(ex.Message)
        Finally
            System.GC.Collect()
        End Try
    End Function

#Region "Buffering Data in a file"
    ''' <summary>
    ''' Builds the final file for subCreateFileRq: reads the whole temp file, recreates the target
    ''' empty, writes the "[CRC]" line, then writes the content with WriteLine. The extra line break
    ''' this adds at the end does not change the line-joined hash that fcnCheckMACFile later
    ''' compares, because an empty line adds no text.
    ''' </summary>
    Private Sub subUpdateToFile(ByVal i_strPathFileTemp As String, ByVal i_strPathFile As String, ByVal i_strCheckSumContent As String)
        Dim strCheckSum As String = "[CRC]" & i_strCheckSumContent
        Dim strContentALL As String = ""

        Try
            Dim objFileStream As New FileStream(i_strPathFileTemp, FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim objStreadRFile As New StreamReader(objFileStream, System.Text.Encoding.Unicode)

            strContentALL = objStreadRFile.ReadToEnd

            objStreadRFile.Close()
            objFileStream.Close()

            'Tao file output
            subCreateFileBackUp(i_strPathFile)
            'Write CheckSum line
            subWriteLineToFile(i_strPathFile, strCheckSum)
            'Write ALL file
            subWriteLineToFile(i_strPathFile, strContentALL)
        Catch ex As Exception
            subWriteLog("frmBackup.subUpdateToFile", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Appends text with no line break. Every call opens and closes the file, so subCreateFileRq,
    ''' which writes one value per call, reopens the file for every value. StreamWriter writes the
    ''' UTF-16 byte-order mark only when the stream starts at position 0, so only the first write
    ''' into an empty file gets one.
    ''' </summary>
    Private Sub subWriteToFile(ByVal i_strPathFile As String, ByVal i_strContent As String)
        Try
            Dim objFileStream As New FileStream(i_strPathFile, FileMode.Append, FileAccess.Write, FileShare.Write)
            Dim objStreamWFile As New StreamWriter(objFileStream, System.Text.Encoding.Unicode)

            objStreamWFile.Write(i_strContent)
            objStreamWFile.Flush()
            objStreamWFile.Close()
            objFileStream.Close()
        Catch ex As Exception
            subWriteLog("frmBackup.subWriteToFile", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same as subWriteToFile but ends the text with a line break. subCreateFileRq writes each
    ''' header line and the last value of each table through it.
    ''' </summary>
    Private Sub subWriteLineToFile(ByVal i_strPathFile As String, ByVal i_strContent As String)
        Try
            Dim objFileStream As New FileStream(i_strPathFile, FileMode.Append, FileAccess.Write, FileShare.Write)
            Dim objStreamWFile As New StreamWriter(objFileStream, System.Text.Encoding.Unicode)

            objStreamWFile.WriteLine(i_strContent)
            objStreamWFile.Flush()
            objStreamWFile.Close()
            objFileStream.Close()
        Catch ex As Exception
            subWriteLog("frmBackup.subWriteLineToFile", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Makes sure gBACKUP_DIR exists and creates or truncates the file to zero length
    ''' (FileMode.Create). Truncation matters because every later write appends. Only the root
    ''' folder is created here, so the file's own folder must already exist.
    ''' </summary>
    Private Sub subCreateFileBackUp(ByVal i_strPathFile As String)
        Try
            If Not Directory.Exists(gBACKUP_DIR) Then
                Directory.CreateDirectory(gBACKUP_DIR)
            End If
            Dim objFileStream As New FileStream(i_strPathFile, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
            objFileStream.Close()
        Catch ex As Exception
            subWriteLog("frmBackup.subCreateFileBackUp", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
#End Region

#Region "Create Backup File Request"
    ''' <summary>
    ''' Writes one backup file for one day from the tables listed in TBLBACKUP_TABLE for the
    ''' request: a header with the checked type codes, then a section per table that has rows that
    ''' day. It hashes the temp file, writes the final file with its [CRC] line, optionally deletes
    ''' the backed-up rows, removes the temp file, zips the result and records it in TBLBACKUP_FILE.
    ''' subCreateBKReq calls it once per day in its range.
    ''' </summary>
    Public Sub subCreateFileRq(ByVal dtDateBK As DateTime, ByVal lngReqID As Long, ByVal m_objDAL As DBTools.DAL)
        Dim arrBackupTypes, arrTableList As ArrayList
        Dim strPathDir, strPathFile, strSQL, strTable, strFILE_HEADER, strFILE_DATA As String
        strFILE_HEADER = ""
        Try
            ' The name is 14 characters of backup-day digits (yyyyMMdd) and current time (HHmmss),
            ' plus the prefix. The temp file inserts "_Temp" before the prefix. Both live in
            ' gBACKUP_DIR\gTRX_DATE\, which subCreateFileBackUp does not create.
            Dim strFILE_NAME As Object = dtDateBK.ToString("yyyyMMdd") + Date.Now.ToString("HHmmss") + m_strPrefixFile
            strPathDir = gBACKUP_DIR & "\" & gTRX_DATE & "\"
            Dim strPathFileTemp As String = gBACKUP_DIR & "\" & gTRX_DATE & "\" & dtDateBK.ToString("yyyyMMdd") + Date.Now.ToString("HHmmss") + "_Temp" + m_strPrefixFile
            strPathFile = strPathDir & strFILE_NAME
            'Tao file output
            subCreateFileBackUp(strPathFileTemp)
            'Thong tin file
            strFILE_HEADER = "[BAK]" & gTRX_DATE & v_strSeparator & gBANK_ID
            '
            arrTableList = New ArrayList()
            arrBackupTypes = New ArrayList()
            'Phan tich thong tin arrBackupTypes
            arrBackupTypes.Clear()
            ' Collects the BACKUP_DEF_CODE of each checked grid row; the comparison with True is
            ' done through late binding on the cell value.
            For intDKEY As Integer = 0 To grbBackup.RowCount - 1
                If grbBackup.Rows(intDKEY).Cells("chkUsed").Value = True Then
                    arrBackupTypes.Add(grbBackup.Rows(intDKEY).Cells("BACKUP_DEF_CODE").Value.ToString.Trim())
                End If
            Next
            'Lay list cac bang can sao luu
            If arrBackupTypes.Count > 0 Then
                Dim intT As Integer = 0
                For intT = 0 To arrBackupTypes.Count - 1
                    strFILE_HEADER = strFILE_HEADER + v_strSeparator + arrBackupTypes.Item(intT).ToString()
                Next
                'Write FILE_HEADER ra file
                subWriteLineToFile(strPathFileTemp, strFILE_HEADER)

                arrTableList.Clear()
                strSQL = "SELECT TABLE_NAME FROM TBLBACKUP_TABLE WHERE BAK_REQ_ID = " & lngReqID.ToString
                Dim objTable As New DataTable
                objTable = m_objDAL.ExecQuery(strSQL, "tbl")
                ' When the query gives Nothing, the method returns with only the header written to
                ' the temp file.
                If objTable Is Nothing Then
                    Return
                End If

                'Lay list cac bang can sao luu
                For j As Integer = 0 To objTable.Rows.Count - 1
                    arrTableList.Add(objTable.Rows(j)("TABLE_NAME").ToString())
                Next

                strFILE_DATA = "" : Dim strTABLE_INFO As String = "" : Dim strDATE_FIELD As String = "" : Dim strDAT As String = ""
                'Lay thong tin tennbang va du lieu can ghi vao file
                If arrTableList.Count > 0 Then
                    For iFDKEY As Integer = 0 To arrTableList.Count - 1
                        strTable = arrTableList(iFDKEY).ToString
                        ' Chooses the filter by substring: any name containing USER or GROUP, and
                        ' TBLENV_CONTROL, is copied whole, which includes TBLUSER_LOG.
                        ' TBLFILE_LIST keeps only the day's rows whose first six file-name
                        ' characters match a tblfile_info entry of type 04, 05 or 06. Every other
                        ' table is filtered on TRX_DATE equal to the backup day.
                        If strTable.Contains("USER") Or strTable.Contains("GROUP") Or strTable.Contains("TBLENV_CONTROL") Then
                            strSQL = "SELECT * FROM " & strTable
                        ElseIf strTable.Contains("TBLFILE_LIST") Then
                            If Common.CommonUsing.DBType = "ORA" Then
                                strSQL = "SELECT * FROM " & strTable & " WHERE TRX_DATE  ='" & Format(dtDateBK, "yyyyMMdd") & "'AND substr(trx_file_name,1,6) in (select file_name from tblfile_info where file_type in ('04','05','06'))"
                            Else
                                strSQL = "SELECT * FROM " & strTable & " WHERE TRX_DATE  ='" & Format(dtDateBK, "yyyyMMdd") & "'AND substring(trx_file_name,1,6) in (select file_name from tblfile_info where file_type in ('04','05','06'))"
                            End If

                        Else
                            strSQL = "SELECT * FROM " & strTable & " WHERE TRX_DATE  ='" & Format(dtDateBK, "yyyyMMdd") & "'"
                        End If

                        Dim tableData As DataTable = New DataTable()
                        tableData = m_objDAL.ExecQuery(strSQL, "tbl")
                        ' A table with no rows for the day gets no section at all, so readers of
                        ' these files never see a zero count from this writer.
                        If tableData.Rows.Count > 0 Then
                            strTABLE_INFO = "[TBL]" & strTable & v_strSeparator & tableData.Rows.Count.ToString
                            'Write master file - Table name
                            subWriteLineToFile(strPathFileTemp, strTABLE_INFO)

                            Dim intJ As Integer = 0 : Dim intI As Integer = 0

                            'Write master file - list column names
                            strFILE_DATA = "[LFD]"
                            ' Column names are joined with the separator and the last is appended
                            ' without one; for example, A, B, C gives "[LFD]A#@#B#@#C".
                            For intI = 0 To tableData.Columns.Count - 2
                                strFILE_DATA = strFILE_DATA + tableData.Columns(intI).ColumnName.ToString() + v_strSeparator
                            Next
                            strFILE_DATA += tableData.Columns(tableData.Columns.Count - 1).ColumnName.ToString()

                            'Write ra file
                            subWriteLineToFile(strPathFileTemp, strFILE_DATA)

                            'DATE COLUMN
                            Dim dateColumn As String = ""
                            Dim tableStruct As DataTable = Nothing
                            ' [DTF] carries DATE_FIELD from the table's first
                            ' TBLBACKUP_DEFINE_DETAIL row, or the literal text Nothing when there
                            ' is no row or the field is null. Restore only skips this line.
                            tableStruct = m_objDAL.ExecQuery("SELECT * FROM TBLBACKUP_DEFINE_DETAIL WHERE TABLE_NAME = '" & strTable & "'", "tbl")

                            If tableStruct.Rows.Count > 0 Then
                                If tableStruct.Rows(0)("DATE_FIELD") Is System.DBNull.Value Then
                                    dateColumn = "Nothing"
                                Else
                                    dateColumn = tableStruct.Rows(0)("DATE_FIELD").ToString
                                End If
                            Else
                                dateColumn = "Nothing"
                            End If
                            strDATE_FIELD = "[DTF]" & dateColumn
                            subWriteLineToFile(strPathFileTemp, strDATE_FIELD)

                            strDAT = "[DAT]"

                            'Write ra file
                            subWriteLineToFile(strPathFileTemp, strDAT)

                            ' Every value except the table's very last one is written followed by
                            ' the separator and no line break, so a table's data forms one line
                            ' that the final WriteLine closes. Rows are not marked, and readers
                            ' find a value at index row × columns + column. For example, with 2
                            ' rows of 3 columns the second row's last value is field 5. DBNull is
                            ' written as the text NULL, which restore cannot tell apart from a
                            ' stored string "NULL".
                            If tableData.Rows.Count > 0 Then
                                For intJ = 0 To tableData.Rows.Count - 1
                                    For intI = 0 To tableData.Columns.Count - 1
                                        If tableData.Rows(intJ).Item(intI) Is System.DBNull.Value Then
                                            If intI = tableData.Columns.Count - 1 And intJ = tableData.Rows.Count - 1 Then
                                                subWriteLineToFile(strPathFileTemp, "NULL")
                                            Else
                                                subWriteToFile(strPathFileTemp, "NULL" & v_strSeparator)
                                            End If
                                        Else
                                            If intI = tableData.Columns.Count - 1 And intJ = tableData.Rows.Count - 1 Then
                                                subWriteLineToFile(strPathFileTemp, tableData.Rows(intJ).Item(intI).ToString())
                                            Else
                                                subWriteToFile(strPathFileTemp, tableData.Rows(intJ).Item(intI).ToString() + v_strSeparator)
                                            End If
                                        End If
                                    Next
                                Next
                            End If
                        End If
                    Next
                End If

                ' Hashes the temp file's lines joined together; this value becomes the [CRC] line
                ' at the top of the final file.
                Dim strCheckSum As String = fcnCreateMACFile_ToLine(strPathFileTemp, False)
                subUpdateToFile(strPathFileTemp, strPathFile, strCheckSum)  ' Cap nhat thong tin CheckSum vao dau file

                'Thuc hien xoa du lieu sau khi Backup
                If chkDeleteData.Checked Then
                    If arrTableList.Count > 0 Then
                        For intL As Integer = 0 To arrTableList.Count - 1
                            Dim strSQLDel As String = ""
                            If arrTableList(intL).ToString() <> "TBLENV_CONTROL" Then
                                If arrTableList(intL).ToString().Contains("GROUP") Or arrTableList(intL).ToString() = "TBLUSER" Then
                                Else
                                    If arrTableList(intL).ToString = "TBLFILE_LIST" Then
                                        If Common.CommonUsing.DBType = "ORA" Then
                                            strSQLDel = "DELETE FROM " & arrTableList(intL).ToString & " WHERE TRX_DATE ='" & Format(dtDateBK, "yyyyMMdd") & "' AND substr(trx_file_name,1,6) in (select file_name from tblfile_info where file_type in ('04','05','06'))"
                                        Else
                                            strSQLDel = "DELETE FROM " & arrTableList(intL).ToString & " WHERE TRX_DATE ='" & Format(dtDateBK, "yyyyMMdd") & "' AND substring(trx_file_name,1,6) in (select file_name from tblfile_info where file_type in ('04','05','06'))"
                                        End If

                                    Else
                                        strSQLDel = "DELETE FROM " & arrTableList(intL).ToString & " WHERE TRX_DATE ='" & Format(dtDateBK, "yyyyMMdd") & "'"
                                    End If
                                    m_objDAL.ExecNonQuery(strSQLDel, True)
                                End If
                            End If
                        Next
                    End If
                End If

                'Xoa file tam
                File.Delete(strPathFileTemp)
                'Nen file
                toZip(strPathFile, True)

                'Update vao TABLE
                Dim strSQLBackupFile As String = "Insert Into TBLBACKUP_FILE(BAK_REQ_ID,BACKUP_FILE_ID,CREATE_TIME,FILE_NAME,PATH,STATUS) values('" & lngReqID.ToString & "','" & Convert.ToInt64(fcnCreateID("TBLBACKUP_FILE", m_objDAL)).ToString() & "','" & gTRX_DATE & Format(Now.AddSeconds(25 * 1), "HHmmss") & "','" & strFILE_NAME & "','" & gTRX_DATE & "/" & "','1')"
                m_objDAL.ExecNonQuery(strSQLBackupFile, True)
            Else
                MsgBox("Phải chọn loại dữ liệu sao lưu trước khi thực hiện", MsgBoxStyle.OkOnly, Nothing)
            End If
        Catch ex As Exception
            subWriteLog("frmBackup.subCreateFileRq", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a backup request from the checked type codes: one TBLBACKUP_REQ row plus one
    ''' TBLBACKUP_TABLE row for each matching TBLBACKUP_DEFINE_DETAIL row. It then calls
    ''' subCreateFileRq for every day from the From date to the To date inclusive, all on one
    ''' connection that the Finally block closes.
    ''' </summary>
    Private Sub subCreateBKReq()
        Dim m_objDAL As New DBTools.DAL("SQL")
        Try
            isRun = True

            Dim strFromDate As String = Format(dtpFromDate.Value, "yyyyMMdd")
            Dim strToDate As String = Format(dtpToDate.Value, "yyyyMMdd")
            Dim strSQLWhere As String = ""
            Dim strSQL As String = ""
            Dim objData As DataTable

            m_objDAL.DBType = CommonUsing.DBType
            m_objDAL.ServerName = CommonUsing.DBServerName
            m_objDAL.DatabaseName = CommonUsing.DBDatabaseName
            m_objDAL.UserName = CommonUsing.DBUserName
            m_objDAL.Password = CommonUsing.DBPassword

            If Not m_objDAL.isConnected Then
                m_objDAL.Connect()
            End If
            For intI As Integer = 0 To grbBackup.RowCount - 1
                If grbBackup.Rows(intI).Cells("chkUsed").Value = True Then
                    ' Builds a quoted IN list and then trims the final comma; for example, two
                    ' checked codes X and Y give 'X','Y'.
                    strSQLWhere = strSQLWhere + "'" + grbBackup.Rows(intI).Cells("BACKUP_DEF_CODE").Value.ToString.Trim() + "',"
                End If
            Next

            If Not strSQLWhere.Equals("") Then
                strSQLWhere = strSQLWhere.Substring(0, strSQLWhere.Length - 1)
                strSQL = "SELECT * FROM    TBLBACKUP_DEFINE_DETAIL  WHERE   BACKUP_DEF_CODE IN (" & strSQLWhere & ")"

                objData = m_objDAL.ExecQuery(strSQL, "tbl")
                Dim lngREQ_ID, lngBAK_TABLE_ID As Long
                ' When no detail rows match, lngREQ_ID stays 0 and the day loop below still runs
                ' with request 0. subCreateFileRq then finds no tables for it.
                If objData.Rows.Count <> 0 Then
                    lngREQ_ID = Convert.ToInt64(fcnCreateID("TBLBACKUP_REQ", m_objDAL))
                    Dim isDel As String
                    If chkDeleteData.Checked Then
                        isDel = "1"
                    Else
                        isDel = "0"
                    End If

                    Dim strRequestSQL As String = "Insert Into TBLBACKUP_REQ(BAK_REQ_ID,USER_ID,REQ_TIME,FROM_DATE,TO_DATE,IS_DEL,STATUS) values('" & lngREQ_ID.ToString & "','" & gUserName & "','" & gTRX_DATE & Format(Now.AddSeconds(25 * 1), "HHmmss") & "','" & strFromDate & "','" & strToDate & "','" & isDel & "','" & "0" & "')"
                    m_objDAL.ExecNonQuery(strRequestSQL, True)

                    'Ghi bang TBLBACKUP_TABLE
                    For i As Integer = 0 To objData.Rows.Count - 1
                        Dim strBK_TABLE As String = "Insert Into TBLBACKUP_TABLE(BAK_TABLE_ID,BAK_REQ_ID,TABLE_NAME) values('"
                        lngBAK_TABLE_ID = Convert.ToInt64(fcnCreateID("TBLBACKUP_TABLE", m_objDAL))
                        strSQL = strBK_TABLE & lngBAK_TABLE_ID.ToString & "','" & lngREQ_ID.ToString & "','" + objData.Rows(i).Item("TABLE_NAME") + "')"
                        m_objDAL.ExecNonQuery(strSQL, True)
                    Next
                End If
                Dim FromDate As DateTime = fcnConvertDate(dtpFromDate.Text)
                Dim ToDate As DateTime = fcnConvertDate(dtpToDate.Text)
                ' Counts whole days from FromDate to ToDate, so the For loop runs index + 1 times
                ' and covers both ends. Equal dates give one file, and a To date before the From
                ' date also leaves index at 0, giving one file for FromDate.
                Dim index As Integer = 0
                Dim REQ_ID As Long = lngREQ_ID
                While FromDate.AddDays(index) < ToDate
                    index = index + 1
                End While
                For i As Integer = 0 To index
                    subCreateFileRq(FromDate.AddDays(i), REQ_ID, m_objDAL)
                Next
                MsgBox("Sao lưu dữ liệu thành công", MsgBoxStyle.OkOnly, Nothing)
            Else
                MsgBox("MORG46: ", MsgBoxStyle.OkOnly, Nothing)
            End If
            isRun = False
        Catch ex As Exception
            isRun = False
            subWriteLog("frmBackup.subCreateBKReq", ex.Message)
            MsgBox("Có lỗi xảy ra trong quá trình sao lưu dữ liệu", MsgBoxStyle.OkOnly, Nothing)

        Finally
            m_objDAL.Disconnect()
            m_objDAL.Dispose()
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Fills grbBackup with the BACKUP_DEF_CODE values starting with '9', leaving out 97AUDIT
    ''' (createFile always adds it). It also leaves out 98User unless gBANK_CODE matches one of the
    ''' listed conditions. For those banks it first renames code 4User to 98User in both define
    ''' tables and then lists 98User. gLang "EN" selects NAME_E; anything else selects NAME_V.
    ''' </summary>
    Private Sub subLoadBackUp()
        Try
            Dim strSQL As String
            Dim objDT As DataTable
            Dim m_objDAL As New DBTools.DAL("SQL")
            m_objDAL.DBType = CommonUsing.DBType
            m_objDAL.ServerName = CommonUsing.DBServerName
            m_objDAL.DatabaseName = CommonUsing.DBDatabaseName
            m_objDAL.UserName = CommonUsing.DBUserName
            m_objDAL.Password = CommonUsing.DBPassword

            If Not m_objDAL.isConnected Then
                m_objDAL.Connect()
            End If

            ' All three tests run because of the plain Or, so gBANK_CODE needs at least five
            ' characters or Substring(2, 3) throws.
            If gBANK_CODE = "79614001" Or gBANK_CODE.Substring(2, 3) = "905" Or gBANK_CODE.Substring(2, 3) = "903" Then
                Dim arrsSql(1) As String
                arrsSql(0) = "update tblbackup_define set backup_def_code ='98User' where backup_def_code='4User'"
                arrsSql(1) = "update tblbackup_define_detail set backup_def_code ='98User' where backup_def_code='4User'"
                If Not m_objDAL.ExecNonQueries(arrsSql, True) Then
                    subWriteLog("subLoadBackUp.ExecNonQueries update tblbackup_define err")
                End If

                If CommonUsing.gLang = "EN" Then
                    strSQL = "SELECT NAME_E AS NAME, BACKUP_DEF_CODE FROM TBLBACKUP_DEFINE WHERE BACKUP_DEF_CODE like '9%' and BACKUP_DEF_CODE not in ('97AUDIT')"
                Else
                    strSQL = "SELECT NAME_V AS NAME, BACKUP_DEF_CODE FROM TBLBACKUP_DEFINE WHERE BACKUP_DEF_CODE like '9%' and BACKUP_DEF_CODE not in ('97AUDIT')"
                End If
            Else
                If CommonUsing.gLang = "EN" Then
                    strSQL = "SELECT NAME_E AS NAME, BACKUP_DEF_CODE FROM TBLBACKUP_DEFINE WHERE BACKUP_DEF_CODE like '9%' and BACKUP_DEF_CODE not in ('97AUDIT','98User')"
                Else
                    strSQL = "SELECT NAME_V AS NAME, BACKUP_DEF_CODE FROM TBLBACKUP_DEFINE WHERE BACKUP_DEF_CODE like '9%' and BACKUP_DEF_CODE not in ('97AUDIT','98User')"
                End If
            End If
            objDT = m_objDAL.ExecQuery(strSQL, "tbl")

            grbBackup.DataSource = objDT
            m_objDAL.Disconnect()
            m_objDAL.Dispose()
        Catch ex As Exception
            subWriteLog("frmBackup.subCreateFileRq", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Creates gBACKUP_DIR\gTRX_DATE, with '\' turned into the platform separator, and then creates
    ''' or truncates the target file. updateMAC_file relies on this before writing. Throw ex
    ''' rethrows the same exception but restarts its stack trace here.
    ''' </summary>
    Public Sub createFileBackUp(ByVal i_strPathFile As String)
        Try
            Dim strDir As String = (gBACKUP_DIR & "\" & gTRX_DATE).Replace("\"c, Path.DirectorySeparatorChar)
            If Not Directory.Exists(strDir) Then
                Directory.CreateDirectory(strDir)
            End If

            Dim objFileStream As New FileStream(i_strPathFile, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
            objFileStream.Close()
        Catch ex As Exception
            subWriteLog("frmBackup.createFileBackUp", ex.Message)
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Writes the final .citad file as "[CRC]" plus the hash, CR LF, and the temp file's text
    ''' exactly, using Write and not WriteLine. Everything after the first line is therefore
    ''' byte-for-byte what fcnCreateMACFile_ToEnd hashed, which is what restoreFile recomputes with
    ''' ReadToEnd.
    ''' </summary>
    Private Sub updateMAC_file(ByVal i_strPathFileTemp As String, ByVal i_strPathFile As String, ByVal i_strCheckSumContent As String)
        Dim strCheckSum As String = "[CRC]" & i_strCheckSumContent
        Dim strContentALL As String = ""

        Try
            Dim objFileStream As New FileStream(i_strPathFileTemp, FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim objStreadRFile As New StreamReader(objFileStream, System.Text.Encoding.Unicode)
            strContentALL = objStreadRFile.ReadToEnd()

            objStreadRFile.Close()
            objFileStream.Close()

            'Tao file output
            createFileBackUp(i_strPathFile)

            subWriteToFile(i_strPathFile, strCheckSum + CR_LF + strContentALL)
        Catch ex As Exception
            subWriteLog("frmBackup.updateMAC_file", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Writes one .citad file for one type code and one day and returns index, which stays 0. The
    ''' file is named gBACKUP_DIR\ + yyyyMMdd + HHmmss + "." + suffix + ".citad"; for example,
    ''' 97AUDIT at 101500 gives "&lt;yyyyMMdd&gt;101500.AUDIT.citad". Each section's rows are
    ''' appended in batches, the whole temp file is hashed, and the path is queued in listFILE_NAME.
    ''' The rows backed up are deleted afterwards when the request's IS_DEL is not "0".
    ''' </summary>
    Public Function createFileByType(ByVal type As String, ByVal objTBLBACKUP_REQ As DataTable, ByVal [date] As String, ByVal m_objDAL As DBTools.DAL) As Integer
        Dim index As Integer = 0
        Try
            Dim sTypeName As String = type.Substring(2)
            Dim sFILE_TEMP As String = (gBACKUP_DIR & "\" & [date] + DateTime.Now.ToString("HHmmss") + "." + sTypeName + ".tmp").Replace("\"c, Path.DirectorySeparatorChar)
            Dim sFILE_PATH As String = (gBACKUP_DIR & "\" & [date] + DateTime.Now.ToString("HHmmss") + "." + sTypeName + EXTENSION_FILE).Replace("\"c, Path.DirectorySeparatorChar)
            subCreateFileBackUp(sFILE_TEMP)
            Dim strSQL_def As String = "select * from TBLBACKUP_DEFINE_DETAIL where BACKUP_DEF_CODE = '" + type + "'"
            Dim dt_def As DataTable = m_objDAL.ExecQuery(strSQL_def, "tbl")
            Dim strSQL As String = "" : Dim strFROM As String = "" : Dim arrOutDel As New List(Of String)
            Dim strDEL_Query_OUT As String = ""
            Dim strCONTENT As New StringBuilder
            Dim strCONTENT_HEADER As String = ""

            strCONTENT_HEADER = strCONTENT_HEADER & "[BAK]" & gTRX_DATE & v_strSeparator & gBANK_ID & v_strSeparator & type & CR_LF
            subWriteToFile(sFILE_TEMP, strCONTENT_HEADER)

            For Each dr As DataRow In dt_def.Rows
                Dim tblName As String = dr.Item("TABLE_NAME").ToString
                ' Base filter per table: TBLUSER_LOG matches ACTION_TIME beginning with the day,
                ' the user, group and menu tables are taken whole, TBLFILE_LIST is limited to file
                ' types 04-06, and everything else matches TRX_DATE. strDEL_Query_OUT holds the
                ' complementary TBLFILE_LIST filter.
                If tblName = "TBLUSER_LOG" Then
                    strFROM = " FROM " & tblName & " WHERE ACTION_TIME like '" & [date] & "%'"
                ElseIf tblName = "TBLGROUP" Then
                    strFROM = " FROM " & tblName
                ElseIf tblName = "TBLGROUP_RIGHT" Then
                    strFROM = " FROM " & tblName
                ElseIf tblName = "TBLMENU_GROUP" Then
                    strFROM = " FROM " & tblName
                ElseIf tblName = "TBLUSER" Then
                    strFROM = " FROM " & tblName
                ElseIf tblName = "TBLUSER_GROUP" Then
                    strFROM = " FROM " & tblName
                ElseIf tblName = "TBLFILE_LIST" Then
                    If Common.CommonUsing.DBType = "ORA" Then
                        strFROM = " FROM " & tblName & " WHERE TRX_DATE = '" & [date] & "' AND (substr(trx_file_name,1,6) in (select file_name from tblfile_info where file_type in ('04','05','06')))"
                        strDEL_Query_OUT = " FROM " & tblName & " WHERE TRX_DATE = '" & [date] & "' AND (substr(trx_file_name,1,6) not in (select file_name from tblfile_info where file_type in ('04','05','06')))"
                    Else
                        strFROM = " FROM " & tblName & " WHERE TRX_DATE = '" & [date] & "' AND (substring(trx_file_name,1,6) in (select file_name from tblfile_info where file_type in ('04','05','06')))"
                        strDEL_Query_OUT = " FROM " & tblName & " WHERE TRX_DATE = '" & [date] & "' AND (substring(trx_file_name,1,6) not in (select file_name from tblfile_info where file_type in ('04','05','06')))"
                    End If
                Else
                    strFROM = " FROM " & tblName & " WHERE TRX_DATE = '" & [date] & "'"
                End If

                ' Adds the direction filter for the type suffix. OUT types keep rows where O_CI_ID
                ' is this bank and IN types rows where R_CI_ID is this bank, while COLLECT tables
                ' use SD_RV 'O' or 'R'. CHOIN and CHOOUT widen the match to every CI sharing this
                ' bank's ci_system_id. MRCD, AUDIT and User add nothing.
                Select Case sTypeName
                    Case TRXOUT
                        strFROM = strFROM & " AND O_CI_ID = " & gBANK_ID

                    Case TRXIN
                        strFROM = strFROM & " AND R_CI_ID = " & gBANK_ID

                    Case CCIIN
                        If tblName.Contains("COLLECT") Then
                            strFROM = strFROM & " AND SD_RV = 'R'"
                        Else
                            strFROM = strFROM & " AND R_CI_ID = " & gBANK_ID
                        End If

                    Case CCIOUT
                        If tblName.Contains("COLLECT") Then
                            strFROM = strFROM & " AND SD_RV = 'O'"
                        Else
                            strFROM = strFROM & " AND O_CI_ID = " & gBANK_ID
                        End If
                    Case CHOIN
                        If tblName.Contains("COLLECT") Then
                            strFROM = strFROM & " AND SD_RV = 'R'"
                        Else
                            strFROM = strFROM & " AND R_CI_ID IN (select ci_id from tblci_list where ci_system_id = (select ci_system_id from tblci_list where ci_id = '" & gBANK_ID & "'))"
                        End If
                    Case CHOOUT
                        If tblName.Contains("COLLECT") Then
                            strFROM = strFROM & " AND SD_RV = 'O'"
                        Else
                            strFROM = strFROM & " AND O_CI_ID IN (select ci_id from tblci_list where ci_system_id = (select ci_system_id from tblci_list where ci_id = '" & gBANK_ID & "'))"
                        End If
                End Select
                strSQL = "SELECT * " + strFROM
                ' Each table's DELETE reuses the exact FROM/WHERE text of its SELECT, so only
                ' backed-up rows are removed. Tables whose name contains GROUP, and TBLUSER, are
                ' never queued.
                If tblName = "TBLFILE_LIST" Then
                    arrOutDel.Add("DELETE " + strFROM)
                ElseIf tblName.Contains("GROUP") Or tblName = "TBLUSER" Then
                Else
                    arrOutDel.Add("DELETE " + strFROM)
                End If

                ' Section header: "[TBL]name#@#count", "[LFD]" with the columns (the last
                ' separator cut off), a fixed "[DTF]TRX_DATE" and "[DAT]". Tables with no rows
                ' still get these four lines, and restoreFile skips the three after [TBL] when the
                ' count is 0.
                Dim dt As DataTable = m_objDAL.ExecQuery(strSQL, "tbl")
                Dim strContentHeader As String = "[TBL]" & tblName & v_strSeparator & dt.Rows.Count.ToString & CR_LF
                strContentHeader = strContentHeader & "[LFD]"
                For Each obj As DataColumn In dt.Columns
                    strContentHeader = strContentHeader & obj.ColumnName & v_strSeparator
                Next
                strContentHeader = strContentHeader.Substring(0, strContentHeader.Length - v_strSeparator.Length)
                strContentHeader = strContentHeader & CR_LF
                strContentHeader = strContentHeader & "[DTF]TRX_DATE" & CR_LF
                strContentHeader = strContentHeader & "[DAT]" & CR_LF
                subWriteToFile(sFILE_TEMP, strContentHeader)
                ' Appends each value (DBNull as the text NULL) followed by the separator, except
                ' the table's last value, which is followed by CR LF. A table's data is therefore
                ' one line unless a value holds a line break. The buffer is written when i Mod
                ' 1000 = 0, that is after rows 0, 1000, 2000 and so on, and the rest is written
                ' after the loop. With 2500 rows the writes cover row 0, rows 1-1000, rows
                ' 1001-2000 and then rows 2001-2499.
                For i As Integer = 0 To dt.Rows.Count - 1
                    For j As Integer = 0 To dt.Columns.Count - 1
                        If dt.Rows(i).Item(j) Is System.DBNull.Value Then
                            strCONTENT.Append("NULL")
                        Else
                            strCONTENT.Append(dt.Rows(i).Item(j).ToString())
                        End If

                        'Write ra file
                        Dim intCheck As Integer
                        If i = dt.Rows.Count - 1 And j = dt.Columns.Count - 1 Then
                            intCheck = 1
                        Else
                            intCheck = 0
                        End If
                        If intCheck <> 0 Then
                            strCONTENT.Append(CR_LF)
                        Else
                            strCONTENT.Append(v_strSeparator)
                        End If
                    Next
                    If i Mod MAX_RECORD_TO_WRITE = 0 Then
                        subWriteToFile(sFILE_TEMP, strCONTENT.ToString)
                        strCONTENT.Remove(0, strCONTENT.Length)
                    End If
                Next
                If strCONTENT.Length > 0 Then
                    subWriteToFile(sFILE_TEMP, strCONTENT.ToString)
                    strCONTENT.Remove(0, strCONTENT.Length)
                End If
            Next

            ' Hashes the whole temp file, header included, writes the final file with its [CRC]
            ' line, deletes the temp file and queues the final path for createFile's zip.
            Dim strMACFile As String = fcnCreateMACFile_ToEnd(sFILE_TEMP, False)
            updateMAC_file(sFILE_TEMP, sFILE_PATH, strMACFile)
            File.Delete(sFILE_TEMP)
            listFILE_NAME.Add(sFILE_PATH)

            ' IS_DEL comes from the request row read back from the database. The deletes run as
            ' soon as this type's file exists, before that day's zip is built.
            If objTBLBACKUP_REQ.Rows(0).Item("IS_DEL") <> "0" Then
                For Each _StrSQL As String In arrOutDel
                    m_objDAL.ExecNonQuery(_StrSQL, True)
                Next
            End If
            Return index
        Catch ex As Exception
            subWriteLog("frmBackup.createFileByType", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Main backup job. It joins the checked codes and always appends 97AUDIT, stores the list in
    ''' TBLBACKUP_REQ.ERROR_DES and reads it back. For each day from the From date to the To date it
    ''' writes one file per code, zips that day's files with sPassZip into gBACKUP_DIR and records
    ''' the zip in TBLBACKUP_FILE, then marks the request STATUS 1. Connect runs before the Try, so
    ''' a connection error skips the Catch and Finally.
    ''' </summary>
    Public Sub createFile()
        Dim m_objDAL As New DBTools.DAL("SQL")
        m_objDAL.DBType = CommonUsing.DBType
        m_objDAL.ServerName = CommonUsing.DBServerName
        m_objDAL.DatabaseName = CommonUsing.DBDatabaseName
        m_objDAL.UserName = CommonUsing.DBUserName
        m_objDAL.Password = CommonUsing.DBPassword
        If Not m_objDAL.isConnected Then
            m_objDAL.Connect()
        End If
        Dim strSQLWhere As String = ""
        listFILE_NAME = New List(Of String)()
        Try
            isRun = True
            Dim sFROM_DATE As String = Format(dtpFromDate.Value, "yyyyMMdd")
            Dim sTO_DATE As String = Format(dtpToDate.Value, "yyyyMMdd")
            For intI As Integer = 0 To grbBackup.RowCount - 1
                If grbBackup.Rows(intI).Cells("chkUsed").Value = True Then
                    strSQLWhere = strSQLWhere + grbBackup.Rows(intI).Cells("BACKUP_DEF_CODE").Value.ToString.Trim() + ","
                End If
            Next

            If Not strSQLWhere.Equals("") Then
                ' For example, checked codes X and Y give "X,Y,97AUDIT," and then "X,Y,97AUDIT"
                ' after the trim.
                strSQLWhere += "97AUDIT,"
                strSQLWhere = strSQLWhere.Substring(0, strSQLWhere.Length - 1)

                Dim lngREQ_ID As Long
                Dim isDel As String
                lngREQ_ID = Convert.ToInt64(fcnCreateID("TBLBACKUP_REQ", m_objDAL))
                If chkDeleteData.Checked Then
                    isDel = "1"
                Else
                    isDel = "0"
                End If

                Dim strRequestSQL As String = "Insert Into TBLBACKUP_REQ(BAK_REQ_ID,USER_ID,REQ_TIME,FROM_DATE,TO_DATE,IS_DEL,ERROR_DES,STATUS) values('" & lngREQ_ID.ToString & "','" & gUserName & "','" & gTRX_DATE & Format(Now.AddSeconds(25 * 1), "HHmmss") & "','" & sFROM_DATE & "','" & sTO_DATE & "','" & isDel & "','" & strSQLWhere & "','" & "0" & "')"
                m_objDAL.ExecNonQuery(strRequestSQL, True)

                Dim strSelectREQ As String = "SELECT * FROM TBLBACKUP_REQ WHERE BAK_REQ_ID = " & lngREQ_ID.ToString
                Dim objTBLBACKUP_REQ As New DataTable
                objTBLBACKUP_REQ = m_objDAL.ExecQuery(strSelectREQ, "tbl")

                ' Splitting ERROR_DES gives the checked codes in grid order followed by 97AUDIT,
                ' and this order sets the order of files in each zip.
                Dim arr_type As String() = objTBLBACKUP_REQ.Rows(0)("ERROR_DES").Split(BACKUPTYPE_SEPERATOR)
                Dim index_file As Integer = 0
                Dim FILE_NAME As String = ""
                Dim FromDate As DateTime = fcnConvertDate(dtpFromDate.Text)
                Dim ToDate As DateTime = fcnConvertDate(dtpToDate.Text)
                ' Processes day by day; each day's files go into their own zip before
                ' listFILE_NAME is cleared for the next day.
                While FromDate <= ToDate
                    For Each type As String In arr_type
                        index_file = createFileByType(type, objTBLBACKUP_REQ, FromDate.ToString("yyyyMMdd"), m_objDAL)
                        FILE_NAME = FILE_NAME + index_file.ToString()
                    Next
                    ' The zip name uses ddMMyyyy plus the current HHmmss and ".citad.zip", while
                    ' the files inside use yyyyMMdd.
                    Dim strFILE_NAME As String = FromDate.ToString("ddMMyyyy") & DateTime.Now.ToString("HHmmss") & ".citad.zip"
                    ZipFiles(listFILE_NAME.ToArray(), gBACKUP_DIR, strFILE_NAME, sPassZip, True)
                    Dim sSQL3 As String = "Insert Into TBLBACKUP_FILE(BAK_REQ_ID,BACKUP_FILE_ID,CREATE_TIME,FILE_NAME,PATH,STATUS) values('" & objTBLBACKUP_REQ.Rows(0)("BAK_REQ_ID").ToString() & "','" & Convert.ToInt64(fcnCreateID("TBLBACKUP_FILE", m_objDAL)).ToString() & "','" & gTRX_DATE & Format(Now.AddSeconds(25 * 1), "HHmmss") & "','" & Path.GetFileName(strFILE_NAME) & "','" & gTRX_DATE & "/" & "','1')"
                    m_objDAL.ExecNonQuery(sSQL3, True)
                    listFILE_NAME.Clear()
                    FromDate = FromDate.AddDays(1)
                End While
                Dim sUpdateREQ As String = "Update TBLBACKUP_REQ set STATUS = '1' WHERE BAK_REQ_ID = '" & objTBLBACKUP_REQ.Rows(0)("BAK_REQ_ID").ToString() & "'"
                m_objDAL.ExecNonQuery(sUpdateREQ, True)
                isRun = False
                MsgBox("Sao lưu dữ liệu thành công", MsgBoxStyle.Information, Me.Text)
            Else
                isRun = False
                MsgBox("Phải chọn loại dữ liệu sao lưu trước khi thực hiện", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Catch ex As Exception
            isRun = False
            subWriteLog("frmBackup.createFile", ex.Message)
            MsgBox("Có lỗi xảy ra trong quá trình sao lưu dữ liệu", MsgBoxStyle.Critical, Me.Text)
            Throw New Exception(ex.Message)
        Finally
            m_objDAL.Disconnect()
            m_objDAL.Dispose()
            System.GC.Collect()
        End Try
    End Sub

#Region "Restore Data Folder Backup"

    ''' <summary>
    ''' Returns the PATH of the first TBLRESTORE row among sRST_ID still at STATUS '0' and sets
    ''' lngLST_ID to its RST_ID. It returns "" and 0 when no such row exists. Because subRestore
    ''' sets STATUS 1 when it finishes a file, repeated calls move through the pending rows one at a
    ''' time. A row whose file is missing stays at 0 and is returned again.
    ''' </summary>
    Private Function fcnGetRestore(ByRef lngLST_ID As Long, ByVal m_objDAL As DBTools.DAL) As String
        Dim strSQL As String

        Dim strRST_ID As String = sRST_ID
        Dim objData As DataTable
        'Sua theo MT #48102 - Xu ly tra soat
        strSQL = "SELECT RST_ID, PATH FROM TBLRESTORE WHERE   RST_ID IN (" & strRST_ID & ") AND STATUS = '0'"
        objData = m_objDAL.ExecQuery(strSQL, "tbl")
        If objData.Rows.Count = 0 OrElse objData Is Nothing Then
            lngLST_ID = 0
            Return ""
        End If
        lngLST_ID = Convert.ToInt64(objData.Rows(0).Item("RST_ID"))
        Return objData.Rows(0).Item("PATH").ToString()

    End Function

    ''' <summary>
    ''' Sets STATUS and one of the BK codes that fcnGetErrStatus maps onto a single TBLRESTORE row.
    ''' </summary>
    Private Sub subUpdateStatusRestore(ByVal strStatus As String, ByVal strError_des As String, ByVal lngRst_ID As Long, ByVal m_objDAL As DBTools.DAL)
        Try
            Dim strSQL As String = "Update TBLRESTORE set STATUS ='" & strStatus & "',ERROR_DES ='" & strError_des & "' " & _
                                   "Where  RST_ID ='" & lngRst_ID.ToString & "'"
            m_objDAL.ExecNonQuery(strSQL, True)
        Catch ex As Exception
            subWriteLog("frmBackup.subUpdateStatusRestore", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds an empty DataTable whose columns follow the [LFD] order, copying each column's type
    ''' and default value from the live table. It does this only when the file lists exactly as many
    ''' columns as the live table has; otherwise it returns a table with no columns, and
    ''' subRestore's intMaxColumn becomes 0. A file column missing from the live table is left out,
    ''' leaving fewer columns than the file has fields per row.
    ''' </summary>
    Private Function fcnMakeDataTable(ByVal i_strTableName As String, ByVal i_strLFDText As String, ByVal m_objDAL As DBTools.DAL) As DataTable
        Dim strSQL As String = "SELECT * FROM " & i_strTableName
        Dim dtTableStructure As DataTable = New DataTable(i_strTableName)
        Dim strArrLFD As String()
        Dim objDT As New DataTable
        Dim strSeparator As String = "#@#"

        objDT = m_objDAL.ExecQuery(strSQL, "tbl")

        ' doc column trong file - 1 dong
        strArrLFD = Split(i_strLFDText, strSeparator, -1, CompareMethod.Text)

        ''' ktra so column LFD trong file la 'bang' hay 'hon' source table
        ''' neu 'hon' ta se lay trong 'bang' lay cot cung ten
        If strArrLFD.Length = objDT.Columns.Count Then
            Dim i As Integer
            For i = 0 To strArrLFD.Length - 1
                If objDT.Columns.Contains(strArrLFD(i).ToString) Then
                    Dim sourceCol As DataColumn = objDT.Columns(strArrLFD(i).ToString)
                    Dim columCopy As New DataColumn()

                    columCopy.ColumnName = sourceCol.ColumnName
                    columCopy.DataType = sourceCol.DataType
                    columCopy.DefaultValue = sourceCol.DefaultValue
                    dtTableStructure.Columns.Add(columCopy)
                End If
            Next
        End If

        Return dtTableStructure
    End Function

    ''' <summary>
    ''' Returns the key values for one row in KEY_LIST order, taken from the flat value array at row
    ''' × column count + column index. Names are compared trimmed and upper-cased. For example, with
    ''' 4 columns and key B at index 1, row 2 reads value 9. A key name not found among the columns
    ''' leaves Nothing in its slot.
    ''' </summary>
    Private Function fcnGetDataKeyList(ByVal i_dtTable As DataTable, ByVal i_arrDAT As String(), ByVal i_arrKeyList As String(), ByVal i_iRows As Integer) As String()
        Dim strNewVal As String() = New String(i_arrKeyList.Length - 1) {}
        Dim intRecCount As Integer

        For intRecCount = 0 To i_dtTable.Columns.Count - 1
            For iKey As Integer = 0 To i_arrKeyList.Length - 1
                If i_dtTable.Columns(intRecCount).ColumnName.Trim().ToUpper = i_arrKeyList(iKey).ToString.Trim().ToUpper Then
                    Dim idex As Long = i_iRows * i_dtTable.Columns.Count + intRecCount
                    strNewVal(iKey) = i_arrDAT(idex).ToString()
                End If
            Next
        Next
        Return strNewVal
    End Function

    ''' <summary>
    ''' Wraps an already quote-escaped value in single quotes, with an N prefix for string columns
    ''' on non-Oracle databases so the literal is Unicode. Other types are quoted too (5 becomes
    ''' '5') and left to the database to convert.
    ''' </summary>
    Private Function fcnGetValue(ByVal i_dclTable As DataColumn, ByVal i_strValue As String, ByVal m_objDAL As DBTools.DAL) As String
        Dim strNewVal As String = ""
        If i_dclTable.DataType.ToString = System.Type.GetType("System.String").ToString Then
            If CommonUsing.DBType = "ORA" Then
                strNewVal = "'" & i_strValue & "'"
            Else
                strNewVal = "N'" & i_strValue & "'"
            End If
        Else
            strNewVal = "'" & i_strValue & "'"
        End If
        Return strNewVal
    End Function

    ''' <summary>
    ''' Compares the text after "[CRC]" on the first line with fcnCreateMACFile_ToLine(True), which
    ''' reopens the file. This matches files hashed with lines joined, as subCreateFileRq writes
    ''' them; files from createFileByType include line breaks in their hash and are checked by
    ''' restoreFile instead. It returns False for a missing file. Substring(5) expects the first
    ''' line to start with the five-character marker, which fcnCheckFileType checks first in
    ''' subRestoreAll.
    ''' </summary>
    Private Function fcnCheckMACFile(ByVal i_strPathFile As String) As Boolean
        Try
            Dim blnCheck As Boolean = False
            Dim strCheckSum_Header As String = ""
            If File.Exists(i_strPathFile) Then
                Dim objFileStream As New FileStream(i_strPathFile, FileMode.Open, FileAccess.Read)
                Dim objStreadRFile As New StreamReader(objFileStream, System.Text.Encoding.Unicode)
                'Doc dong dau tien
                Dim strHeader As String = objStreadRFile.ReadLine
                Dim strCONTENT As String = ""
                strCONTENT = objStreadRFile.ReadToEnd

                objFileStream.Close()
                objStreadRFile.Close()

                strCheckSum_Header = strHeader.Substring(5, strHeader.Length - 5)
                If strCheckSum_Header = fcnCreateMACFile_ToLine(i_strPathFile, True) Then
                    blnCheck = True
                End If
            End If
            Return blnCheck
        Catch ex As Exception
            subWriteLog("frmBackup.fcnCheckMACFile", ex.Message)
            Throw New Exception(ex.Message)
        Finally
            System.GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' For each pending restore row with a path, checks the file's hash and marks each mismatch as
    ''' STATUS 1 / BK11, returning how many failed. fcnCheckFileType has already set STATUS 1 on
    ''' files lacking [CRC], so this query excludes them and no file is counted twice.
    ''' </summary>
    Private Function fcnCheckMAC(ByVal m_objDAL As DBTools.DAL) As Integer
        Try
            Dim intMACErr As Integer = 0
            Dim strSQL As String
            Dim strRST_ID As String = sRST_ID
            Dim lngRst_ID As Long
            Dim strfilePath As String
            Dim objData As DataTable

            'Sua theo MT #48102 - Xu ly tra soat
            strSQL = "SELECT RST_ID, PATH FROM TBLRESTORE WHERE   RST_ID IN (" & strRST_ID & ") AND STATUS = '0'"
            objData = m_objDAL.ExecQuery(strSQL, "tbl")

            If objData.Rows.Count = 0 OrElse objData Is Nothing Then
                Return 0
            End If

            Dim intCountFile As Integer = 0
            For intCountFile = 0 To objData.Rows.Count - 1
                If objData.Rows(intCountFile).Item("PATH").ToString() <> "" Then
                    strfilePath = objData.Rows(intCountFile).Item("PATH").ToString()
                    lngRst_ID = Convert.ToInt64(objData.Rows(intCountFile).Item("RST_ID"))
                    'Get thong tin trong MAC file
                    If Not fcnCheckMACFile(strfilePath) Then
                        subUpdateStatusRestore("1", "BK11", lngRst_ID, m_objDAL)
                        intMACErr = intMACErr + 1
                    End If
                End If
            Next

            Return intMACErr
        Catch ex As Exception
            subWriteLog("frmBackup.fcnCheckMAC", ex.Message)
            Throw New Exception(ex.Message)
        Finally
            System.GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Opens each pending restore file and marks those whose first line lacks "[CRC]" as STATUS 1 /
    ''' BK10, returning the count. Each path must exist or the FileStream throws. For an empty file
    ''' ReadLine gives Nothing and the Contains call throws.
    ''' </summary>
    Private Function fcnCheckFileType(ByVal m_objDAL As DBTools.DAL) As Integer
        Dim strSQL As String
        Dim intCheck As Integer = 0
        Dim strRST_ID As String = sRST_ID
        Dim objData As DataTable
        'Sua theo MT #48102 - Xu ly tra soat
        strSQL = "SELECT RST_ID, PATH FROM TBLRESTORE WHERE   RST_ID IN (" & strRST_ID & ") AND STATUS = '0'"

        objData = m_objDAL.ExecQuery(strSQL, "tbl")

        If objData.Rows.Count = 0 OrElse objData Is Nothing Then
            Return 0
        End If

        For intCountFile As Integer = 0 To objData.Rows.Count - 1
            If objData.Rows(intCountFile).Item("PATH").ToString <> "" Then
                Dim strfilePath As String = objData.Rows(intCountFile).Item("PATH").ToString()
                Dim lngRst_ID As Long = Convert.ToInt64(objData.Rows(intCountFile).Item("RST_ID"))
                Dim objFileStream As New FileStream(strfilePath, FileMode.Open, FileAccess.Read)
                Dim objStreadRFile As New StreamReader(objFileStream, System.Text.Encoding.Unicode)

                'Doc dong dau tien
                Dim strHead As String
                strHead = objStreadRFile.ReadLine()
                If Not strHead.Contains("[CRC]") Then
                    subUpdateStatusRestore("1", "BK10", lngRst_ID, m_objDAL)
                    intCheck = intCheck + 1
                    objFileStream.Close()
                    objStreadRFile.Close()
                End If
                objFileStream.Close()
                objStreadRFile.Close()
            End If
        Next

        Return intCheck
    End Function

    ''' <summary>
    ''' Restores a plain (non-zip) file. sRST_ID holds one ID from btnFile_Click, so the split gives
    ''' a count of 1, from which the format and hash failures are subtracted. For example, one file
    ''' without [CRC] gives 1 - 1 - 0 = 0 and the warning. Otherwise subRestore runs once per
    ''' remaining file, each call taking the next pending row.
    ''' </summary>
    Private Sub subRestoreAll()

        Dim m_objDAL As New DBTools.DAL("SQL")
        Try
            isRun = True
            Dim arrRestore As String() ' mang chuoi filepath can phuc hoi
            Dim intCount As Integer
            Dim sFilePath As String
            Dim intRestoringCount As Integer

            m_objDAL.DBType = CommonUsing.DBType
            m_objDAL.ServerName = CommonUsing.DBServerName
            m_objDAL.DatabaseName = CommonUsing.DBDatabaseName
            m_objDAL.UserName = CommonUsing.DBUserName
            m_objDAL.Password = CommonUsing.DBPassword

            If Not m_objDAL.isConnected Then
                m_objDAL.Connect()
            End If
            sFilePath = sRST_ID
            'Lay list cac file can restore
            arrRestore = sFilePath.Split(","c)
            'Gan gia tri file can restore trong qua trinh restore
            intRestoringCount = arrRestore.Length
            intRestoringCount = intRestoringCount - fcnCheckFileType(m_objDAL) 'KT file da duoc ma hoa hay chua
            intRestoringCount = intRestoringCount - fcnCheckMAC(m_objDAL)    'Kt MAC file
            If intRestoringCount = 0 Then
                isRun = False
                MsgBox("Không đúng file hoặc dữ liệu đã bị sửa đổi", MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If

            For intCount = 0 To intRestoringCount - 1
                subRestore(m_objDAL)
            Next
            isRun = False
            MsgBox("Phục hồi dữ liệu thành công", MsgBoxStyle.Information, Me.Text)

        Catch ex As Exception
            isRun = False
            subWriteLog("frmBackup.subRestoreAll", ex.Message)
            MsgBox("Có lỗi xảy ra trong quá trình phục hồi:" & ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            m_objDAL.Disconnect()
            m_objDAL.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Empties the user, group, menu and group-right tables and the TBLGROUP counter in TBLGENID,
    ''' so restored groups fully replace the existing ones. subRestore adds a TBLGENID row back for
    ''' each group it inserts.
    ''' </summary>
    Private Sub subClearUser(ByVal m_objDAL As DBTools.DAL)
        m_objDAL.ExecNonQuery("DELETE FROM TBLUSER", True)
        m_objDAL.ExecNonQuery("DELETE FROM TBLGROUP", True)
        m_objDAL.ExecNonQuery("DELETE FROM TBLUSER_GROUP", True)
        m_objDAL.ExecNonQuery("DELETE FROM TBLMENU_GROUP", True)
        m_objDAL.ExecNonQuery("DELETE FROM TBLGROUP_RIGHT", True)
        m_objDAL.ExecNonQuery("DELETE FROM TBLGENID WHERE TABLENAME = 'TBLGROUP'", True)
    End Sub
    ''' <summary>
    ''' Restores one file whose hash covers lines joined together. It reads the header, loads the
    ''' TBLBACKUP_DEFINE_DETAIL rows for the header's type codes and walks the [TBL] sections. For
    ''' each row it looks the keys up and either updates the existing record or inserts a new one
    ''' with a freshly generated MSG_KEY or ID. It sets BK00 when the file is done, BK12 or BK13
    ''' when it stops early, and rethrows on exceptions.
    ''' </summary>
    Private Sub subRestore(ByVal m_objDAL As DBTools.DAL)
        Dim strFilePath As String = ""
        Dim lngRst_ID As Long = 0

        Dim strGroupID As String
        Dim strBankID As String        'ci_ID or ho_ID

        Dim strIS_MSG_KEY As String
        Dim strKeyList As String        'key to check exist table
        Dim objTBLBACK_DEF As DataTable

        strFilePath = fcnGetRestore(lngRst_ID, m_objDAL)  'File can restore

        If strFilePath = "" Then
            Return
        End If

        Try
            If IO.File.Exists(strFilePath) Then
                Dim objFileStream As New FileStream(strFilePath, FileMode.Open, FileAccess.Read)
                Dim objStreadRFile As New StreamReader(objFileStream, System.Text.Encoding.Unicode)

                'Doc dong dau tien
                Dim strCheckSumContent As String = objStreadRFile.ReadLine()
                'Doc dong thu 2
                Dim strContent As String = objStreadRFile.ReadLine()

                strGroupID = ""
                ' Characters 7-8 of the header are the third and fourth characters of the
                ' gTRX_DATE written after "[BAK]"; they are passed to fcnCreateKey as strBankID.
                strBankID = strContent.Substring(7, 2)
                ' Position 27 falls on the first type code only when the date and bank ID fields
                ' have the right lengths; for example, 8 characters each gives 5 + 8 + 3 + 8 + 3 =
                ' 27. Codes 90 and 91 set group O or I, and anything else leaves it "".
                Dim strTypeReceive_Send As Object = strContent.Substring(27, 2)
                If strTypeReceive_Send = "90" Then
                    strGroupID = "O"
                ElseIf strTypeReceive_Send = "91" Then
                    strGroupID = "I"
                End If
                Dim strArrDE_HDR() As String = Split(strContent, v_strSeparator, -1, CompareMethod.Text)
                'neu so truong trong dong <=2  thi loi bo qua
                objTBLBACK_DEF = New DataTable

                ' A usable header has at least three fields: "[BAK]date", the bank ID and one type
                ' code.
                If strArrDE_HDR.Length <= 2 Then
                    subUpdateStatusRestore("1", "BK12", lngRst_ID, m_objDAL)
                    MsgBox("Không có tên bảng sao lưu trong file Backup", MsgBoxStyle.Exclamation, Me.Text)
                    subWriteLog("subRestore", "Không có tên bảng sao lưu trong file Backup")
                    Return
                End If

                Dim strSQL As String = "SELECT * FROM TBLBACKUP_DEFINE_DETAIL "
                Dim strWhere As String = "WHERE BACKUP_DEF_CODE"

                ' Fields 2 to the end become the code filter; for example, 4 fields give IN
                ' ('f2','f3'), and exactly 3 fields give = 'f2'.
                If strArrDE_HDR.Length > 3 Then
                    strWhere = strWhere + " IN ("
                    For i As Integer = 2 To strArrDE_HDR.Length - 2
                        strWhere = strWhere + "'" + fcnFomatString(strArrDE_HDR(i).ToString()) + "',"
                    Next
                    strWhere = strWhere + "'" + fcnFomatString(strArrDE_HDR(strArrDE_HDR.Length - 1).ToString()) + "'"
                    strWhere = strWhere + ")"
                Else
                    strWhere = strWhere + " = '" + fcnFomatString(strArrDE_HDR(2).ToString()) + "'"
                End If
                strSQL += strWhere

                objTBLBACK_DEF = m_objDAL.ExecQuery(strSQL, "tbl")

                If objTBLBACK_DEF.Rows.Count = 0 Then
                    subUpdateStatusRestore("1", "BK13", lngRst_ID, m_objDAL)
                    subWriteLog("subRestore", "Không xác định được Table trong CSDL", strSQL)
                    objStreadRFile.Close()
                    objFileStream.Close()
                    Return
                End If

                ' strLine always holds the most recently read line. Each branch below has to leave
                ' it on the next [TBL] line for the While to move forward.
                Dim strFILE_DATA As String = objStreadRFile.ReadLine()
                Dim strLine As String = strFILE_DATA
                'Doc cuoi tap tin
                While objStreadRFile.Peek > 0
                    If strLine.Contains("[TBL]") Then

                        Dim strTBL As String = strLine.Substring(5, strLine.Length - 5)
                        Dim arrTBL() As String = Split(strTBL, v_strSeparator, -1, CompareMethod.Text)
                        Dim strTableNameMaster As String = arrTBL(0).ToString()
                        ' The section header is "[TBL]name#@#count"; a non-numeric count makes
                        ' Convert.ToInt32 throw.
                        Dim intRows As Integer = Convert.ToInt32(arrTBL(1).ToString())
                        Dim blnHavingInfile As Boolean = False
                        Dim iCount As Integer = 0
                        For iCount = 0 To objTBLBACK_DEF.Rows.Count - 1
                            If objTBLBACK_DEF.Rows(iCount).Item("TABLE_NAME").ToString() = strTableNameMaster Then
                                blnHavingInfile = True
                            End If
                        Next

                        ' A table not covered by the file's type codes stops the whole file with
                        ' BK13; rows already restored from earlier sections stay in the database.
                        If Not (blnHavingInfile) Then
                            subUpdateStatusRestore("1", "BK13", lngRst_ID, m_objDAL)
                            objStreadRFile.Close()
                            objFileStream.Close()
                            Exit Sub
                        End If

                        If intRows > 0 Then  ' Neu bang co du lieu
                            'Doc thong tin table define
                            strKeyList = ""
                            strIS_MSG_KEY = ""
                            ' If several define rows name this table, the last one supplies
                            ' KEY_LIST and IS_MSG_KEY.
                            For iFDKEY As Integer = 0 To objTBLBACK_DEF.Rows.Count - 1
                                If objTBLBACK_DEF.Rows(iFDKEY).Item("TABLE_NAME").ToString() = strTableNameMaster Then
                                    strKeyList = objTBLBACK_DEF.Rows(iFDKEY).Item("KEY_LIST").ToString()
                                    strIS_MSG_KEY = objTBLBACK_DEF.Rows(iFDKEY).Item("IS_MSG_KEY").ToString()
                                End If
                            Next

                            Dim strLFD As String = objStreadRFile.ReadLine()
                            strLFD = strLFD.Substring(5, strLFD.Length - 5)  'Bo phan [LFD]
                            'DTF
                            objStreadRFile.ReadLine()
                            'DAT
                            objStreadRFile.ReadLine()

                            ' Gathers the data text. Lines shorter than five characters are taken
                            ' as pieces of values that contained line breaks and are rejoined with
                            ' vbCr, so a stored CR LF comes back as CR. Lines keep being appended
                            ' until one starts with "[TBL]", which leaves strLine on the next
                            ' section. The Peek tests end each loop at end of file.
                            Dim strDAT As String = objStreadRFile.ReadLine()
                            strLine = objStreadRFile.ReadLine

                            If objStreadRFile.Peek > 0 Then
                                Do While (strLine.Length < 5 OrElse strLine = "")
                                    strDAT = strDAT + vbCr + strLine
                                    strLine = objStreadRFile.ReadLine

                                    If objStreadRFile.Peek <= 0 Then
                                        Exit Do
                                    End If
                                Loop

                                Do Until strLine.Substring(0, 5) = "[TBL]"
                                    strDAT = strDAT + vbCr + strLine
                                    strLine = objStreadRFile.ReadLine

                                    If objStreadRFile.Peek <= 0 Then
                                        Exit Do
                                    End If

                                    Do While (strLine.Length < 5 OrElse strLine = "")
                                        strDAT = strDAT + vbCr + strLine
                                        strLine = objStreadRFile.ReadLine

                                        If objStreadRFile.Peek <= 0 Then
                                            Exit Do
                                        End If
                                    Loop

                                    If objStreadRFile.Peek <= 0 Then Exit Do
                                Loop
                            End If

                            'Get record data
                            ' Tao table
                            Dim dtData As New DataTable
                            ' dtData's column order follows [LFD], and intMaxColumn is the number
                            ' of fields per row used to index arrDat.
                            dtData = fcnMakeDataTable(strTableNameMaster, strLFD, m_objDAL)
                            ' doc data
                            Dim arrDat As String() = Split(strDAT, v_strSeparator, -1, CompareMethod.Text)
                            ' doc arr key list
                            Dim arrKeyList As String() = strKeyList.Split(","c)
                            Dim intMaxColumn As Integer = dtData.Columns.Count
                            'xoa du lieu truoc khi phuc hoi
                            If strTableNameMaster = "TBLGROUP" Then
                                subClearUser(m_objDAL)
                            End If

                            'Phuc hoi db
                            For intInsRowCount As Integer = 0 To intRows - 1
                                ' Builds a WHERE on every key; for example, KEY_LIST "A,B" with
                                ' values 1 and x gives " WHERE A = '1' AND B = 'x'". The last key
                                ' is paired with the last key value.
                                Dim strAllKeyVal As String() = fcnGetDataKeyList(dtData, arrDat, arrKeyList, intInsRowCount)
                                ' thuc hien build query kiem tra table da ton tai cac key co gia tri g/tri cua  n dong n+1
                                Dim strSQLGetKey As String = "SELECT * FROM " & strTableNameMaster

                                Dim strAND As String = " WHERE "
                                Dim intKeyIndex As Integer = 0
                                While intKeyIndex < arrKeyList.Length - 1
                                    strAND = strAND & arrKeyList(intKeyIndex).ToString & " = '" & fcnFomatString(strAllKeyVal(intKeyIndex).ToString) & "' AND "
                                    intKeyIndex = intKeyIndex + 1
                                End While
                                strAND = strAND & arrKeyList(arrKeyList.Length - 1).ToString & " = '" & fcnFomatString(strAllKeyVal(strAllKeyVal.Length - 1).ToString) & "'"
                                strSQLGetKey = strSQLGetKey & strAND

                                Dim objTblKeyResult As New DataTable
                                objTblKeyResult = m_objDAL.ExecQuery(strSQLGetKey, "tbl")

                                ' For an existing row, every column whose file value is not the
                                ' text NULL is set, except MSG_KEY and ID. A NULL in the file
                                ' therefore never clears a stored value.
                                If objTblKeyResult.Rows.Count > 0 Then
                                    ' update table
                                    Dim strSQLUpdate As String = "UPDATE " & strTableNameMaster & " SET "
                                    Dim strTemp As String = ","
                                    For intUpdateCol As Integer = 0 To intMaxColumn - 1
                                        If arrDat(intInsRowCount * intMaxColumn + intUpdateCol).ToString() <> "NULL" AndAlso dtData.Columns(intUpdateCol).ColumnName.ToString <> "MSG_KEY" AndAlso dtData.Columns(intUpdateCol).ColumnName.ToString <> "ID" Then

                                            If intUpdateCol <> intMaxColumn - 1 Then
                                                strTemp = ","
                                            Else
                                                strTemp = ""
                                            End If
                                            strSQLUpdate = strSQLUpdate & dtData.Columns(intUpdateCol).ColumnName.ToString & " = " & fcnGetValue(dtData.Columns(intUpdateCol), fcnFomatString(arrDat(intInsRowCount * intMaxColumn + intUpdateCol).ToString()), m_objDAL) & strTemp

                                        End If

                                    Next
                                    ' Removes the trailing comma left when the last column was
                                    ' NULL or skipped.
                                    If strSQLUpdate.Substring(strSQLUpdate.Length - 1, 1) = "," Then
                                        strSQLUpdate = strSQLUpdate.Substring(0, strSQLUpdate.Length - 1)

                                    End If
                                    strSQLUpdate = strSQLUpdate & strAND

                                    m_objDAL.ExecNonQuery(strSQLUpdate, True)
                                Else
                                    'Insert vao DB
                                    Dim strSQLInsert As String
                                    Dim strINSERT_KEY As String
                                    Dim strY_M_D As String
                                    Dim VN As String = "("
                                    Dim RK As String = ")"
                                    Dim fgComma As String = ","
                                    Dim VALUES As String = " VALUES "
                                    Dim MsgKey As String = ""

                                    ' A new row gets a fresh key. With IS_MSG_KEY "1", letter
                                    ' tables call objCom.fcnCreateKeyLetter with the first two
                                    ' pairs of characters of the row's first value, and other
                                    ' tables call objCom.fcnCreateKey with the group, the first
                                    ' two characters and strBankID. With "0", it takes fcnCreateID
                                    ' for the table. Any other flag generates nothing.
                                    If strIS_MSG_KEY = "1" Then
                                        Dim strTransferKey As String = arrDat(intInsRowCount * intMaxColumn + 0).ToString()
                                        Dim strYYMM As String = strTransferKey.Substring(0, 2)
                                        If strTableNameMaster = "TBLLETTER_MSG" Or strTableNameMaster = "TBLLETTER_MSGX" Then
                                            MsgKey = objCom.fcnCreateKeyLetter(strTransferKey.Substring(0, 2), strTransferKey.Substring(2, 2), m_objDAL, True)
                                        Else
                                            MsgKey = objCom.fcnCreateKey(strGroupID, strYYMM, strBankID, m_objDAL, True) ' tao key
                                        End If

                                    ElseIf strIS_MSG_KEY = "0" Then
                                        Dim dblID As Long = Convert.ToInt64(fcnCreateID(strTableNameMaster, m_objDAL)) 'gen ID moi
                                        MsgKey = dblID.ToString
                                    End If

                                    strSQLInsert = "INSERT INTO " & strTableNameMaster
                                    strINSERT_KEY = ""
                                    strY_M_D = ""

                                    ' The generated key is written into dtData's first column, so
                                    ' the file must list the key column first for flags 0 and 1.
                                    If strIS_MSG_KEY = "0" Or strIS_MSG_KEY = "1" Then
                                        strINSERT_KEY = dtData.Columns(0).ColumnName + fgComma
                                        strY_M_D = fcnGetValue(dtData.Columns(0), fcnFomatString(MsgKey), m_objDAL) & fgComma
                                    End If

                                    ' Adds every non-NULL column except ID and MSG_KEY to the
                                    ' column and value lists; leftover commas are trimmed after
                                    ' the loop.
                                    Dim intColum As Integer = 0
                                    While intColum < intMaxColumn
                                        If Not arrDat(intInsRowCount * intMaxColumn + intColum) = "NULL" Then
                                            If Not intColum = intMaxColumn - 1 Then
                                                fgComma = ","
                                            Else
                                                fgComma = ""
                                            End If


                                            If dtData.Columns(intColum).ColumnName <> "ID" AndAlso dtData.Columns(intColum).ColumnName <> "MSG_KEY" Then
                                                strINSERT_KEY = strINSERT_KEY & dtData.Columns(intColum).ColumnName + fgComma
                                                strY_M_D = strY_M_D & fcnGetValue(dtData.Columns(intColum), fcnFomatString(arrDat(intInsRowCount * intMaxColumn + intColum).ToString()), m_objDAL) & fgComma

                                            End If
                                        End If

                                        intColum = intColum + 1
                                    End While
                                    If strINSERT_KEY.Substring(strINSERT_KEY.Length - 1, 1) = "," Then
                                        strINSERT_KEY = strINSERT_KEY.Substring(0, strINSERT_KEY.Length - 1)
                                    End If

                                    If strY_M_D.Substring(strY_M_D.Length - 1, 1) = "," Then
                                        strY_M_D = strY_M_D.Substring(0, strY_M_D.Length - 1)
                                    End If
                                    If strY_M_D.Substring(0, 1) = "," Then
                                        strY_M_D = strY_M_D.Substring(1, strY_M_D.Length - 1)
                                    End If


                                    strSQLInsert = strSQLInsert + VN + strINSERT_KEY + RK + VALUES + VN + strY_M_D + RK

                                    m_objDAL.ExecNonQuery(strSQLInsert, True)

                                    ' For TBLGROUP, the first inserted value, the generated ID
                                    ' with its quotes (for example '12'), is written to TBLGENID
                                    ' so later IDs continue after it.
                                    If strTableNameMaster = "TBLGROUP" Then
                                        Dim arrdata As String() = strY_M_D.Split(","c)
                                        Dim me_IDGroup As String = arrdata(0)
                                        m_objDAL.ExecNonQuery("INSERT INTO TBLGENID VALUES('TBLGROUP'," + me_IDGroup + ")", True)

                                    End If

                                End If
                            Next
                        Else
                            ' A zero-row [TBL] in a createFileByType file is followed by [LFD],
                            ' [DTF] and [DAT]; the fourth read leaves strLine on the next [TBL].
                            strLine = objStreadRFile.ReadLine
                            strLine = objStreadRFile.ReadLine
                            strLine = objStreadRFile.ReadLine
                            strLine = objStreadRFile.ReadLine
                        End If
                    End If
                End While
                objStreadRFile.Close()
                objFileStream.Close()

                'Update restore status
                subUpdateStatusRestore("1", "BK00", lngRst_ID, m_objDAL)
            End If
        Catch ex As Exception
            subWriteLog("frmBackup.subRestore", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub

#End Region

#Region "Restore Data Client"
    '
    ' -- Truncate table before restore --
    Public Sub setTBLRESTORE_restoring(ByVal arr_id As String, ByVal m_objDAL As DBTools.DAL)
        Dim sSQL As String = ""
        sSQL = "UPDATE TBLRESTORE SET ERROR_DES = 'BK01' WHERE RST_ID IN (" & arr_id & ")"
        m_objDAL.ExecNonQuery(sSQL, True)
    End Sub

    ''' <summary>
    ''' Quotes a value by the type of the named column in tbl, which in restoreFile is the empty
    ''' "WHERE 1=0" result. Unlike the other overload it escapes quotes itself, and it adds N for
    ''' strings on SQL Server. A name not in tbl leaves colType as Nothing, so ToString throws, and
    ''' restoreFile reports that as ERR.
    ''' </summary>
    Private Function fcnGetValue(ByVal column_name As String, ByVal value As String, ByVal m_objDAL As DBTools.DAL, ByRef tbl As DataTable) As String
        Dim c As Integer
        Dim colType As System.Type = Nothing
        For c = 0 To tbl.Columns.Count - 1 Step 1
            If tbl.Columns(c).ColumnName.Equals(column_name) Then
                colType = tbl.Columns(c).DataType
                Exit For
            End If
        Next

        Dim result As String = ""

        If colType.ToString = System.Type.GetType("System.String").ToString Then
            If CommonUsing.DBType = "SQL" Then
                result = "N"
            Else
                result = ""
            End If
            result = result + "'" + fcnFomatString(value) + "'"
        Else
            result = "'" + fcnFomatString(value) + "'"
        End If
        Return result
    End Function

    ''' <summary>
    ''' Maps a BK status code to its Vietnamese display text; unknown codes give "". It is Shared,
    ''' so it can be called without a form instance.
    ''' </summary>
    Public Shared Function fcnGetErrStatus(ByVal strDessErr As String) As String
        Select Case strDessErr
            Case "BK00"
                Return "Phục hồi thành công"
            Case "BK01"
                Return "Đang xử lý"
            Case "BK02"
                Return "Chưa xử lý"
            Case "BK10"
                Return "Không phải file sao lưu dữ liệu CI-TAD"
            Case "BK11"
                Return "Phục hồi thất bại: dữ liệu đã bị sửa bởi người khác"
            Case "BK12"
                Return "Phục hồi thất bại: không xác định được bảng sao lưu"
            Case "BK13"
                Return "Phục hồi thất bại: bảng không có trong CSDL"
            Case "BK14"
                Return "Phục hồi thất bại: kiểm tra file log."
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' sql_where must begin with a space and WHERE. The method returns True when count(*) is
    ''' anything other than "0", and False when no row comes back.
    ''' </summary>
    Public Function isExistRecord(ByVal table_name As String, ByVal sql_where As String, ByVal m_objDAL As DBTools.DAL) As Boolean
        Dim sSQL As String = "select count(*) from " + table_name + sql_where
        Dim tbl As DataTable = m_objDAL.ExecQuery(sSQL, "tbl")

        If tbl.Rows.Count = 0 Then
            Return False
        Else
            Return Not (tbl.Rows.Item(0).Item(0).ToString.Equals("0"))
        End If
    End Function

    ''' <summary>
    ''' Restores the archive named by the first TBLRESTORE row for sRST_ID after marking the rows
    ''' BK01. If PATH + ".zip" is not a zip it is passed to restoreFile directly. Otherwise it is
    ''' extracted into a folder named after the archive, each file is restored, logged and deleted,
    ''' and the overall status is BK00 when no file failed and BK14 otherwise. All sRST_ID rows then
    ''' get STATUS 1.
    ''' </summary>
    Public Sub restoreType21()
        Dim m_objDAL As New DBTools.DAL("SQL")

        Try
            m_objDAL.DBType = CommonUsing.DBType
            m_objDAL.ServerName = CommonUsing.DBServerName
            m_objDAL.DatabaseName = CommonUsing.DBDatabaseName
            m_objDAL.UserName = CommonUsing.DBUserName
            m_objDAL.Password = CommonUsing.DBPassword

            If Not m_objDAL.isConnected Then
                m_objDAL.Connect()
            End If

            Dim sSQL As String = "SELECT * FROM TBLRESTORE WHERE RST_ID IN (" & sRST_ID & ")"
            Dim tbl As DataTable = m_objDAL.ExecQuery(sSQL, "tbl")
            setTBLRESTORE_restoring(sRST_ID.ToString, m_objDAL)

            Dim sURL As String = ""
            Dim sERR_STATUS As String = ""
            Dim sURL_Code As String = ""
            Dim iRESULT_CODE As Integer = 0
            Dim arr_url As String = ""

            ' With no matching row, the BK01 update above matched nothing either, so nothing is
            ' left marked as in progress.
            If tbl.Rows.Count = 0 Then Exit Sub
            sURL = tbl.Rows(0).Item("PATH").ToString + EXTENSION_FILE_ZIP
            If Not CICompress.CitadCompress.isZipFormat(sURL) Then
                iRESULT_CODE = restoreFile(sURL, m_objDAL)

                Select Case iRESULT_CODE
                    Case 0
                        sERR_STATUS = "BK00"
                    Case 1
                        sERR_STATUS = "BK10"
                    Case 3
                        sERR_STATUS = "BK11"
                    Case 4
                        sERR_STATUS = "BK13"
                    Case 9
                        sERR_STATUS = "BK14"
                End Select
            Else
                Dim sFolderName As String = Path.GetDirectoryName(sURL) + "\" + System.IO.Path.GetFileNameWithoutExtension(sURL)
                Extract(sURL, sFolderName)
                Dim arrFiles As String() = IO.Directory.GetFiles(sFolderName)

                Dim sDESS_ERR As String = ""
                Dim iCountError As Integer = 0
                For Each sFile_path As String In arrFiles
                    iRESULT_CODE = restoreFile(sFile_path, m_objDAL)

                    Select Case iRESULT_CODE
                        Case 0
                            sDESS_ERR = fcnGetErrStatus("BK00")
                        Case 1
                            iCountError += 1
                            sDESS_ERR = fcnGetErrStatus("BK10")
                        Case 3
                            iCountError += 1
                            sDESS_ERR = fcnGetErrStatus("BK11")
                        Case 4
                            iCountError += 1
                            sDESS_ERR = fcnGetErrStatus("BK13")
                        Case 9
                            iCountError += 1
                            sDESS_ERR = fcnGetErrStatus("BK14")
                    End Select

                    arr_url = arr_url + IO.Path.GetFileName(sFile_path) + " : " & sDESS_ERR & " " & Chr(13) & Chr(10)
                    File.Delete(sFile_path)
                Next

                subWriteLog("RESTORE FILE " + System.IO.Path.GetFileName(sURL), arr_url)
                If iCountError = 0 Then
                    sERR_STATUS = "BK00"
                Else
                    sERR_STATUS = "BK14"
                End If
            End If

            sURL_Code = "1"
            sSQL = "UPDATE TBLRESTORE SET ERROR_DES = '" & sERR_STATUS & "', STATUS = '" & sURL_Code & "' WHERE RST_ID IN (" & sRST_ID & ")"
            m_objDAL.ExecNonQuery(sSQL, True)
        Catch ex As Exception
            subWriteLog("frmBackup.subRestore", ex.Message)
            MsgBox("Có lỗi xảy ra trong quá trình phục hồi:" & ex.Message)
        Finally
            m_objDAL.Disconnect()
            m_objDAL.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Restores the files that btnFile_Click listed from a zip. It first checks that at least one
    ''' grid row is checked, marks the rows BK01 and unzips the archive again, because btnFile_Click
    ''' deleted its extracted copies. It restores each checked plain file, deletes every listed file
    ''' whether checked or not, restores the AUDIT file last, removes the folder and writes the
    ''' final status.
    ''' </summary>
    Public Sub restoreType22()
        Dim m_objDAL As New DBTools.DAL("SQL")

        Try
            isRun = True
            m_objDAL.DBType = CommonUsing.DBType
            m_objDAL.ServerName = CommonUsing.DBServerName
            m_objDAL.DatabaseName = CommonUsing.DBDatabaseName
            m_objDAL.UserName = CommonUsing.DBUserName
            m_objDAL.Password = CommonUsing.DBPassword

            If Not m_objDAL.isConnected Then
                m_objDAL.Connect()
            End If

            Dim sArrAllFILE_ABA As String = ""
            For intI As Integer = 0 To grbRestore.RowCount - 1
                If grbRestore.Rows(intI).Cells("chkRes").Value = True Then
                    sArrAllFILE_ABA = sArrAllFILE_ABA + grbRestore.Rows(intI).Cells("FILE_PATH").Value.ToString.Trim() + ","
                End If
            Next

            If sArrAllFILE_ABA.Equals("") Then
                isRun = False
                MsgBox("Phải chọn loại dữ liệu phục hồi trước khi thực hiện", MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If

            'tblr_id
            Dim sSQL As String = "SELECT * FROM TBLRESTORE WHERE RST_ID IN (" & sRST_ID & ")"
            Dim dtrsID As DataTable = m_objDAL.ExecQuery(sSQL, "tbl")
            setTBLRESTORE_restoring(sRST_ID.ToString, m_objDAL)

            Dim sURL As String = ""
            Dim sfileZip As String = ""
            Dim sERR_STATUS As String = ""
            Dim sURL_Code As String = ""
            Dim iRESULT_CODE As Integer = 0
            Dim arr_url As String = ""
            If dtrsID.Rows.Count = 0 Then Exit Sub

            'kt zip
            sfileZip = dtrsID.Rows(0)("PATH").ToString + EXTENSION_FILE_ZIP
            ' PATH was stored without ".zip", so for "...\A.citad.zip" the folder is
            ' "...\A.citad". This is the same folder btnFile_Click extracted into, which is where
            ' the grid paths point.
            Dim sFolderName As String = (Path.GetDirectoryName(sfileZip) + "\" + System.IO.Path.GetFileNameWithoutExtension(sfileZip)).Replace("\"c, Path.DirectorySeparatorChar)
            If CICompress.CitadCompress.isZipFormat(sfileZip) Then
                UnZipFiles(sfileZip, sFolderName, sPassZip, False)
            End If

            ' lay cac file txt trong folder giai nen de restore
            For i As Integer = 0 To grbRestore.RowCount - 1
                sURL = grbRestore.Rows(i).Cells("FILE_PATH").Value.ToString.Trim()
                If grbRestore.Rows(i).Cells("chkRes").Value = True Then
                    If Not isZipFormat(sURL) Then
                        iRESULT_CODE = restoreFile(sURL, m_objDAL)

                        ' BK00 is set only while no status exists yet, and any failure overwrites
                        ' the status, so the result is the last failure seen or BK00. For example,
                        ' results 0, 3, 0 end as BK11.
                        Select Case iRESULT_CODE
                            Case 0
                                If sERR_STATUS = "" Then sERR_STATUS = "BK00"
                            Case 1
                                sERR_STATUS = "BK10"
                            Case 3
                                sERR_STATUS = "BK11"
                            Case 4
                                sERR_STATUS = "BK13"
                            Case 9
                                sERR_STATUS = "BK14"
                        End Select
                    End If
                End If
                ' Deletes each listed path whether or not it was restored; File.Delete does not
                ' throw when the file is already gone.
                File.Delete(sURL)
            Next

            ' restore file chua audit
            sURL = txtFileAudit.Text.Trim
            ' The AUDIT file, whose path btnFile_Click put in txtFileAudit, is restored after the
            ' checked types, with the same status rule.
            If Not isZipFormat(sURL) Then
                iRESULT_CODE = restoreFile(sURL, m_objDAL)

                Select Case iRESULT_CODE
                    Case 0
                        If sERR_STATUS = "" Then sERR_STATUS = "BK00"
                    Case 1
                        sERR_STATUS = "BK10"
                    Case 3
                        sERR_STATUS = "BK11"
                    Case 4
                        sERR_STATUS = "BK13"
                    Case 9
                        sERR_STATUS = "BK14"
                End Select
                File.Delete(sURL)
            End If

            'xoa folder tam
            Directory.Delete(sFolderName)
            sURL_Code = "1"
            sSQL = "UPDATE TBLRESTORE SET ERROR_DES = '" & sERR_STATUS & "', STATUS = '" & sURL_Code & "' WHERE RST_ID IN (" & sRST_ID & ")"
            m_objDAL.ExecNonQuery(sSQL, True)
            isRun = False
            MsgBox("Phục hồi dữ liệu thành công", MsgBoxStyle.Information, Me.Text)

        Catch ex As Exception
            isRun = False
            subWriteLog("frmBackup.restoreType22", ex.Message)
            MsgBox("Có lỗi xảy ra trong quá trình phục hồi:" & ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            m_objDAL.Disconnect()
            m_objDAL.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Restores one file from createFileByType and returns a RESTORE_ERROR_TYPE code. It rejects a
    ''' first line without "[CRC]", then compares that hash with fcnCreateMAC of everything after
    ''' it, line breaks included. It then rewinds and walks each [TBL] section, collecting values
    ''' and updating or inserting rows by key. Any exception is logged and returns ERR, and rows
    ''' already written stay, since each statement runs on its own as it is built. The Finally
    ''' closes the file on every path.
    ''' </summary>
    Public Function restoreFile(ByVal file_path As String, ByVal m_objDAL As DBTools.DAL) As Integer
        If Not IO.File.Exists(file_path) Then
            Return RESTORE_ERROR_TYPE.FILE_NOT_EXIST
        Else
            Dim objFileStream As New FileStream(file_path, FileMode.Open, FileAccess.Read)
            Dim objStreadRFile As New StreamReader(objFileStream, System.Text.Encoding.Unicode)
            Try
                Dim strCheckSum_Header As String
                Dim strCheckSumContent As String = objStreadRFile.ReadLine()

                If Not strCheckSumContent.Contains("[CRC]") Then
                    Return RESTORE_ERROR_TYPE.FILE_FORMAT_ERROR
                End If

                Dim sContent As String = objStreadRFile.ReadToEnd     'doc ca file

                strCheckSum_Header = strCheckSumContent.Substring(5)
                Dim strCheckSum_CONTENT As String = fcnCreateMAC(sContent)

                If strCheckSum_Header <> strCheckSum_CONTENT Then
                    Return RESTORE_ERROR_TYPE.FILE_INVALID_MAC
                End If

                sContent = Nothing
                ' Rewinding the base stream works here because ReadToEnd has emptied the reader's
                ' buffer, so the next ReadLine reads from byte 0 again and the first line is read
                ' and thrown away.
                objStreadRFile.BaseStream.Seek(0, SeekOrigin.Begin)

                'Doc dong dau tien
                objStreadRFile.ReadLine()


                'Doc dong thu 2
                Dim sFILE_HEAD As String = objStreadRFile.ReadLine()

                ' Doc thong tin luu trong FILE HEADER
                Dim strGroupID As String = ""
                ' strBankID again takes characters 7-8 (inside gTRX_DATE). The type code comes
                ' from field 2's first two characters, so 97AUDIT gives "97", and only 90 or 91
                ' sets a group.
                Dim strBankID As String = sFILE_HEAD.Substring(7, 2)
                Dim strTypeReceive_Send As Object = Split(sFILE_HEAD, v_strSeparator)(2).Substring(0, 2)
                If strTypeReceive_Send = "90" Then
                    strGroupID = "O"
                ElseIf strTypeReceive_Send = "91" Then
                    strGroupID = "I"
                End If

                Dim arrFILE_HEAD() As String = Split(sFILE_HEAD, v_strSeparator, -1, CompareMethod.Text)

                Dim strTransactionKey As String = arrFILE_HEAD(0).Substring(5, 8)
                Dim strSQL_DEF As String = "SELECT * FROM TBLBACKUP_DEFINE_DETAIL WHERE BACKUP_DEF_CODE "

                Dim tbl_def As DataTable = Nothing
                ' Fields 2 to the end become the code filter, built as in subRestore.
                If arrFILE_HEAD.Length > 3 Then
                    strSQL_DEF = strSQL_DEF + " IN ("
                    For i As Integer = 2 To arrFILE_HEAD.Length - 2
                        strSQL_DEF = strSQL_DEF + "'" + fcnFomatString(arrFILE_HEAD(i)) + "',"
                    Next
                    strSQL_DEF = strSQL_DEF + "'" + fcnFomatString(arrFILE_HEAD(arrFILE_HEAD.Length - 1)) + "')"
                Else
                    strSQL_DEF = strSQL_DEF + " = '" + fcnFomatString(arrFILE_HEAD(2).ToString()) + "'"
                End If

                tbl_def = m_objDAL.ExecQuery(strSQL_DEF, "tbl")

                'KT thong tin
                If tbl_def.Rows.Count = 0 Then
                    Return RESTORE_ERROR_TYPE.TABLE_INFILE_NOT_FOUND
                End If

                Dim isMsgKey As String = ""
                Dim _transaction_key As String = ""
                Dim keyList() As String = Nothing
                Dim tblData As DataTable = Nothing
                Dim msgBuilder As StringBuilder = Nothing
                ' Each pass must begin on a "[TBL]name#@#count" line; arrFILE_INFO(1) is the count
                ' and arrFILE_INFO(0) the marked name.
                While objStreadRFile.Peek >= 0
                    Dim sFILE_INFO As String = objStreadRFile.ReadLine()

                    Dim arrFILE_INFO() As String = Split(sFILE_INFO, v_strSeparator, -1, CompareMethod.Text)

                    Dim numRows As Integer = Convert.ToInt32(arrFILE_INFO(1))    'so luong dong

                    ' A zero-row section has only its [LFD], [DTF] and [DAT] lines, and reading
                    ' them moves to the next [TBL].
                    If numRows = 0 Then
                        objStreadRFile.ReadLine()
                        objStreadRFile.ReadLine()
                        objStreadRFile.ReadLine()
                        Continue While
                    Else
                        Dim sTABLE_NAME As String = arrFILE_INFO(0).Substring(5)
                        Dim strKeyList As String = ""

                        'Check pelroro nghia bang backup
                        For i As Integer = 0 To tbl_def.Rows.Count - 1
                            If tbl_def.Rows(i).Item("TABLE_NAME").ToString = sTABLE_NAME Then
                                strKeyList = tbl_def.Rows(i).Item("KEY_LIST").ToString
                                keyList = strKeyList.Split(","c)
                                isMsgKey = tbl_def.Rows(i).Item("IS_MSG_KEY").ToString
                                Exit For
                            End If
                        Next

                        If strKeyList = "" Then
                            'bang k ton tai trong db
                            objStreadRFile.ReadLine()
                            objStreadRFile.ReadLine()
                            objStreadRFile.ReadLine()
                            Continue While
                        End If

                        Dim strLFD As String = objStreadRFile.ReadLine()
                        Dim arrColName As String() = Split(strLFD.Substring(5), v_strSeparator, -1, CompareMethod.Text)
                        Dim numCols As Integer = arrColName.Length
                        Dim idx_Keys As New List(Of Integer)()

                        ' idx_Keys holds the file positions of the KEY_LIST columns, compared
                        ' against trimmed key names.
                        For idx As Integer = 0 To numCols - 1
                            If arrColName(idx).Equals("MSG_KEY") Or arrColName(idx).Equals("ID") Then
                                Dim x As Integer = idx
                            End If
                            For Each _strKey As String In keyList
                                If arrColName(idx) = _strKey.Trim() Then
                                    idx_Keys.Add(idx)
                                End If
                            Next
                        Next

                        ' "WHERE 1=0" returns only the table's schema, which fcnGetValue uses to
                        ' find column types.
                        tblData = m_objDAL.ExecQuery("SELECT * FROM " + sTABLE_NAME + " WHERE 1=0 ", "tbl")

                        'Thuc vao phuc hoi
                        objStreadRFile.ReadLine()
                        objStreadRFile.ReadLine()

                        'Doc cuoi tap tin
                        msgBuilder = New StringBuilder
                        msgBuilder.Append(objStreadRFile.ReadLine())
                        Dim arrDat As String() = Split(msgBuilder.ToString, v_strSeparator, -1, CompareMethod.Text)
                        Do While objStreadRFile.Peek >= 0 'Doc khi file chua het
                            If arrDat.Length Mod numCols = 0 Then
                                Exit Do
                            End If
                            msgBuilder.Append(vbCr & objStreadRFile.ReadLine())
                            ' Data thuc te cuoi cung
                            arrDat = Split(msgBuilder.ToString, v_strSeparator, -1, CompareMethod.Text)
                        Loop
                        For intRows As Integer = 0 To numRows - 1
                            Console.WriteLine(intRows)
                            Dim sKeys As String = " WHERE "
                            Dim sUpdateBuilder As String = " UPDATE " + sTABLE_NAME + " SET "
                            Dim sInsertBuilder As String = " INSERT INTO " + sTABLE_NAME + " ("
                            Dim sValueBuilder As String = " VALUES ("
                            ' One condition per key column: a value gives col = 'v' (escaped), and
                            ' the text NULL gives "col is NULL". For example, A=1 and B=NULL give
                            ' " WHERE A = '1' AND B is NULL AND ", and the trim below leaves a
                            ' trailing space.
                            For Each intIdx As Integer In idx_Keys
                                If Not arrDat(intRows * numCols + intIdx).Equals("NULL") Then
                                    sKeys = sKeys + arrColName(intIdx) + " = '" + fcnFomatString(arrDat(intRows * numCols + intIdx)) + "' AND "
                                Else
                                    sKeys = sKeys + arrColName(intIdx) + " is " + fcnFomatString(arrDat(intRows * numCols + intIdx)) + " AND "
                                End If
                            Next

                            ' Non-NULL values go into the SET and INSERT lists, except that ID is
                            ' dropped and MSG_KEY is kept in _transaction_key for key generation.
                            ' _transaction_key lives outside the row loop, so a row whose MSG_KEY
                            ' is NULL keeps the previous row's value.
                            For intIdx As Integer = 0 To numCols - 1
                                If Not arrDat(intRows * numCols + intIdx).Equals("NULL") Then
                                    Select Case arrColName(intIdx)
                                        Case "MSG_KEY"
                                            _transaction_key = arrDat(intRows * numCols + intIdx)
                                        Case "ID"
                                            Continue For
                                        Case Else
                                            sUpdateBuilder += arrColName(intIdx) + " = " + fcnGetValue(arrColName(intIdx), arrDat(intRows * numCols + intIdx), m_objDAL, tblData) + ","
                                            sInsertBuilder += arrColName(intIdx) + ","
                                            sValueBuilder += fcnGetValue(arrColName(intIdx), arrDat(intRows * numCols + intIdx), m_objDAL, tblData) + ","
                                    End Select
                                End If
                            Next

                            sKeys = sKeys.Substring(0, sKeys.Length - 4)
                            ' An existing row is updated with the trailing comma removed and the
                            ' key WHERE appended.
                            If isExistRecord(sTABLE_NAME, sKeys, m_objDAL) Then
                                sUpdateBuilder = sUpdateBuilder.Substring(0, sUpdateBuilder.Length - 1) + sKeys
                                m_objDAL.ExecNonQuery(sUpdateBuilder, True)
                            Else
                                ' A new row gets its key by IS_MSG_KEY: "0" appends ID with
                                ' fcnCreateID's text unquoted (for example 000042). "1" appends
                                ' MSG_KEY from objCom, built from pieces of the old key and, for
                                ' non-letter tables, strGroupID and strBankID. "2" adds nothing.
                                Select Case isMsgKey
                                    Case "0"
                                        Dim sNewID As String = fcnCreateID(sTABLE_NAME, m_objDAL)
                                        sInsertBuilder += "ID,"
                                        sValueBuilder += sNewID + ","
                                    Case "1"
                                        If sTABLE_NAME = "TBLLETTER_MSG" Or sTABLE_NAME = "TBLLETTER_MSGX" Then
                                            Dim strMSGKEY As String = fcnGetValue("MSG_KEY", objCom.fcnCreateKeyLetter(_transaction_key.Substring(0, 2), _transaction_key.Substring(2, 2), m_objDAL, True), m_objDAL, tblData)
                                            sValueBuilder += strMSGKEY + ","
                                        Else
                                            Dim sMSGKEY As String = fcnGetValue("MSG_KEY", objCom.fcnCreateKey(strGroupID, _transaction_key.Substring(0, 2), strBankID, m_objDAL, True), m_objDAL, tblData)
                                            sValueBuilder += sMSGKEY + ","
                                        End If

                                        sInsertBuilder += "MSG_KEY,"

                                    Case "2"
                                        ' bang group: da xuong dong truoc do

                                End Select

                                ' ket thuc xu ly insert
                                sValueBuilder = sValueBuilder.Substring(0, sValueBuilder.Length - 1) + ")"
                                sInsertBuilder = sInsertBuilder.Substring(0, sInsertBuilder.Length - 1) + ")" + sValueBuilder
                                m_objDAL.ExecNonQuery(sInsertBuilder, True)
                            End If
                        Next

                    End If 'end get data
                End While
                Return RESTORE_ERROR_TYPE.SUCCESS
            Catch ex As Exception
                subWriteLog("frmBackup.restoreFile", ex.Message)
                Return RESTORE_ERROR_TYPE.ERR
            Finally
                objFileStream.Close()
                objFileStream.Dispose()
                objStreadRFile.Close()
                objStreadRFile.Dispose()
            End Try
        End If
    End Function

#End Region

#Region "Delete Data Temp in Tables"
    ''' <summary>
    ''' Deletes temporary rows dated from dtpClearFrom to dtpClearTo inclusive. It first clears the
    ''' gateway tables on the gateway connection when gUseGateway is "1", then the main database.
    ''' Dates are yyyyMMdd text, so string comparison follows date order, and F12's first eight
    ''' characters are compared the same way. Each result goes into ret and is not examined, so a
    ''' failed DELETE does not stop the rest.
    ''' </summary>
    Public Sub subDeleteData()
        Dim arrSql As New ArrayList
        Dim objDAL As DBTools.DAL = Nothing
        Dim objDALGW As DBTools.DAL = Nothing

        Dim FromDate, ToDate As String

        Dim ret As Boolean
        Dim i As Integer

        ' arrSQLSrv has 18 slots, and only slot 1 is filled; the loop below hands every slot to
        ' ExecNonQuery, empty ones included.
        Dim arrSQLSrv(17) As String
        Dim arrGateway(8) As String
        FromDate = Format(dtpClearFrom.Value, "yyyyMMdd") ' vi du '20100710'
        ToDate = Format(dtpClearTo.Value, "yyyyMMdd") ' vi du '20100710'

        Try
            isRun = True
            If CommonUsing.DBType = "ORA" Then
                arrSQLSrv(1) = "Delete TBLRECOVERY WHERE  TRX_DATE>='" & FromDate & "' and TRX_DATE <='" & ToDate & "'"
            Else
                arrSQLSrv(1) = "Delete TBLRECOVERY WHERE  TRX_DATE >='" & FromDate & "' and TRX_DATE <='" & ToDate & "'"
            End If

            If CommonUsing.DBTypeGW = "ORA" Then
                arrGateway(0) = "Delete TBLEXPORT Where substr(F12,1,8) >= '" & FromDate & "' and substr(F12,1,8) <= '" & ToDate & "'"
                arrGateway(1) = "Delete TBLIMPORT Where substr(F12,1,8) >= '" & FromDate & "' and substr(F12,1,8) <= '" & ToDate & "'"
                arrGateway(2) = "Delete TBLHHV11D Where F102 >= '" & FromDate & "' and F102 <= '" & ToDate & "'"
                arrGateway(3) = "Delete TBLHLV11D Where F102 >= '" & FromDate & "' and F102 <= '" & ToDate & "'"
                arrGateway(4) = "Delete TBLHV11D Where F102 >= '" & FromDate & "' and F102 <= '" & ToDate & "'"
                arrGateway(5) = "Delete TBLLV11D Where F102 >= '" & FromDate & "' and F102 <= '" & ToDate & "'"
                arrGateway(6) = "Delete TBLFILES_GTW Where TRX_DATE >='" & FromDate & "' and TRX_DATE <='" & ToDate & "'"
                arrGateway(7) = "Delete TBLTRANSACTIONMSG_GTW Where TRX_DATE >='" & FromDate & "' and TRX_DATE <='" & ToDate & "'"
                arrGateway(8) = "Delete FILEERRORDETAIL WHERE  TRX_DATE >='" & FromDate & "' and TRX_DATE <='" & ToDate & "'"
            Else
                arrGateway(0) = "Delete TBLEXPORT Where substring(F12,1,8) >= '" & FromDate & "' and substring(F12,1,8) <= '" & ToDate & "'"
                arrGateway(1) = "Delete TBLIMPORT Where substring(F12,1,8) >= '" & FromDate & "' and substring(F12,1,8) <= '" & ToDate & "'"
                arrGateway(2) = "Delete TBLHHV11D Where F102 >= '" & FromDate & "' and F102 <= '" & ToDate & "'"
                arrGateway(3) = "Delete TBLHLV11D Where F102 >= '" & FromDate & "' and F102 <= '" & ToDate & "'"
                arrGateway(4) = "Delete TBLHV11D Where F102 >= '" & FromDate & "' and F102 <= '" & ToDate & "'"
                arrGateway(5) = "Delete TBLLV11D Where F102 >= '" & FromDate & "' and F102 <= '" & ToDate & "'"
                arrGateway(6) = "Delete TBLFILES_GTW Where TRX_DATE >='" & FromDate & "' and TRX_DATE <='" & ToDate & "'"
                arrGateway(7) = "Delete TBLTRANSACTIONMSG_GTW Where TRX_DATE >='" & FromDate & "' and TRX_DATE <='" & ToDate & "'"
                arrGateway(8) = "Delete FILEERRORDETAIL WHERE  TRX_DATE >='" & FromDate & "' and TRX_DATE <='" & ToDate & "'"
            End If

            If gUseGateway = "1" Then
                objDALGW = New DBTools.DAL("SQL")
                'Sua theo MT #48102 - Xu ly tra soat
                objDALGW.DBType = CommonUsing.DBTypeGW
                objDALGW.ServerName = CommonUsing.DBServerNameGW
                objDALGW.DatabaseName = CommonUsing.DBDatabaseNameGW
                objDALGW.UserName = CommonUsing.DBUserNameGW
                objDALGW.Password = CommonUsing.DBPasswordGW

                If Not objDALGW.isConnected Then
                    objDALGW.Connect()
                End If

                For i = 0 To arrGateway.Length - 1
                    ret = objDALGW.ExecNonQuery(arrGateway(i), True)
                Next

                objDALGW.Disconnect()
                objDALGW.Dispose()
                objDALGW = Nothing
            End If

            objDAL = New DBTools.DAL("SQL")
            'Sua theo MT #48102 - Xu ly tra soat
            objDAL.DBType = CommonUsing.DBType
            objDAL.ServerName = CommonUsing.DBServerName
            objDAL.DatabaseName = CommonUsing.DBDatabaseName
            objDAL.UserName = CommonUsing.DBUserName
            objDAL.Password = CommonUsing.DBPassword

            If Not objDAL.isConnected Then
                objDAL.Connect()
            End If

            For i = 0 To arrSQLSrv.Length - 1
                ret = objDAL.ExecNonQuery(arrSQLSrv(i), True)
            Next

            ' Any gLang other than "VN" gets the English message.
            isRun = False
            If gLang = "VN" Then

                MsgBox("Hoàn thành xóa bỏ dữ liệu tạm trong CSDL từ ngày: " & Common.CommonUsing.fcnGetDate(FromDate).ToString("dd/MM/yyyy") & " đến ngày: " & Common.CommonUsing.fcnGetDate(ToDate).ToString("dd/MM/yyyy"), MsgBoxStyle.Information, Me.Text)
            Else
                MsgBox("Finished deleting data temp from: " & Common.CommonUsing.fcnGetDate(FromDate).ToString("dd/MM/yyyy") & " to: " & Common.CommonUsing.fcnGetDate(ToDate).ToString("dd/MM/yyyy"), MsgBoxStyle.Information, Me.Text)
            End If

            ' Setting each reference to Nothing after disposal keeps the Finally block from
            ' disconnecting it a second time.
            objDAL.Disconnect()
            objDAL.Dispose()
            objDAL = Nothing
        Catch ex As Exception
            isRun = False
            subWriteLog("subDeleteData", "Delete data temp error from: " & Common.CommonUsing.fcnGetDate(FromDate).ToString("dd/MM/yyyy") & " to: " & Common.CommonUsing.fcnGetDate(ToDate).ToString("dd/MM/yyyy") & " - " & ex.Message)
            If gLang = "VN" Then
                MsgBox("Lỗi trong quá trình xóa bỏ dữ liệu tạm trong CSDL từ ngày: " & Common.CommonUsing.fcnGetDate(FromDate).ToString("dd/MM/yyyy") & " đến ngày: " & Common.CommonUsing.fcnGetDate(ToDate).ToString("dd/MM/yyyy") & _
                    vbNewLine & ex.Message, MsgBoxStyle.Critical, Me.Text)
            Else
                MsgBox("Delete data temp error from: " & Common.CommonUsing.fcnGetDate(FromDate).ToString("dd/MM/yyyy") & " to: " & Common.CommonUsing.fcnGetDate(ToDate).ToString("dd/MM/yyyy") & _
                     vbNewLine & ex.Message, MsgBoxStyle.Critical, Me.Text)
            End If
        Finally
            If objDALGW IsNot Nothing Then
                objDALGW.Disconnect()
                objDALGW.Dispose()
            End If
            If objDAL IsNot Nothing Then
                objDAL.Disconnect()
                objDAL.Dispose()
            End If
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Sets both date ranges to the transaction date and the folder textbox to gBACKUP_DIR, then
    ''' fills the backup grid. It also derives sPassZip from gBANK_ID and a fixed suffix through
    ''' fcnCreateMAC, which every zip and unzip in this form needs.
    ''' </summary>
    Private Sub frmBackup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dtpFromDate.Value = Common.CommonUsing.fcnGetDate(gTRX_DATE)
        dtpToDate.Value = Common.CommonUsing.fcnGetDate(gTRX_DATE)

        dtpClearFrom.Value = Common.CommonUsing.fcnGetDate(gTRX_DATE)
        dtpClearTo.Value = Common.CommonUsing.fcnGetDate(gTRX_DATE)
        txtFolderBackup.Text = gBACKUP_DIR
        sPassZip = fcnCreateMAC(gBANK_ID & "ZIP_PASSWORD_SALT")
        subLoadBackUp()
    End Sub

    ''' <summary>
    ''' Reserves a new TBLRESTORE ID in sRST_ID before the dialog opens, so cancelling still uses
    ''' one up. For a zip it stores PATH without ".zip", extracts the archive, lists each file with
    ''' a label chosen by its type suffix, and keeps the AUDIT file's path in txtFileAudit. It then
    ''' deletes the extracted files and folder, which restoreType22 extracts again. A plain file is
    ''' recorded as it is and leaves the grid empty.
    ''' </summary>
    Private Sub btnFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFile.Click
        Dim sTrxDate As String = gTRX_DATE & Date.Now.ToString("HHmmss")
        Dim sQuery As String
        Dim sFILE_STATUS, sSTATUS As String
        sSTATUS = "0"
        sFILE_STATUS = "BK02"
        Dim m_objDAL As New DBTools.DAL("SQL")
        Dim drNew As DataRow
        Dim dtGRID As DataTable = fcnCreateDatatableRestore()
        m_objDAL.DBType = CommonUsing.DBType
        m_objDAL.ServerName = CommonUsing.DBServerName
        m_objDAL.DatabaseName = CommonUsing.DBDatabaseName
        m_objDAL.UserName = CommonUsing.DBUserName
        m_objDAL.Password = CommonUsing.DBPassword

        If Not m_objDAL.isConnected Then
            m_objDAL.Connect()
        End If

        Try
            sRST_ID = Convert.ToInt64(fcnCreateID("TBLRESTORE", m_objDAL)).ToString()
            If OpenFileDialog.ShowDialog() = DialogResult.OK Then
                Dim sRestore As String
                txtFileImport.Text = OpenFileDialog.FileName
                sRestore = txtFileImport.Text
                If File.Exists(sRestore) Then
                    Dim objFileInfo As New FileInfo(sRestore)
                    Dim file_name As String = objFileInfo.Name
                    'file zip
                    If isZipFormat(sRestore) Then
                        Dim sPATHRES As String = sRestore.Replace(EXTENSION_FILE_ZIP, "")
                        sQuery = "Insert Into tblRESTORE(RST_ID,USER_ID,RST_TIME,FILE_NAME,PATH,STATUS,ERROR_DES) Values('" & sRST_ID & "','" & gUserName & "','" & sTrxDate & "','" & fcnFomatString(file_name) & "','" & fcnFomatString(sPATHRES) & "','" & sSTATUS & "','" & sFILE_STATUS & "')"
                        Dim sFolderName As String = (Path.GetDirectoryName(sRestore) + "\" + System.IO.Path.GetFileNameWithoutExtension(sRestore)).Replace("\"c, Path.DirectorySeparatorChar)
                        UnZipFiles(sRestore, sFolderName, sPassZip, False)
                        Dim arrFiles As String() = IO.Directory.GetFiles(sFolderName)
                        ' lay cac tap tin
                        For Each sFile_path As String In arrFiles
                            Dim objFile As New FileInfo(sFile_path)
                            Dim file_fullname As Object = objFile.Name
                            Dim file_shortname As String = file_fullname.Replace(EXTENSION_FILE, "")
                            ' The first 15 characters of a .citad name are yyyyMMdd, HHmmss and
                            ' the dot, so "<yyyyMMdd>101500.TRXIN" gives TRXIN.
                            Dim file_code As String = file_shortname.Substring(15, file_shortname.Length - 15)
                            Dim file_status As String = ""
                            Select Case file_code
                                Case TRXOUT
                                    file_status = "Dữ liệu giao dịch đi"
                                Case TRXIN
                                    file_status = "Dữ liệu giao dịch đến"
                                Case MRCD
                                    file_status = "Dữ liệu tra soát, hoàn chuyển, hủy, trả lời chuyển nợ, trả lời tra soát, trả lời hoàn chuyển"
                                Case CCIOUT
                                    file_status = "Dữ liệu đối chiếu giao dịch đi của chi nhánh (CI)"
                                Case CCIIN
                                    file_status = "Dữ liệu đối chiếu giao dịch đến của chi nhánh (CI)"
                                Case CHOOUT
                                    file_status = "Dữ liệu đối chiếu giao dịch đi của hội sở (HO)"
                                Case CHOIN
                                    file_status = "Dữ liệu đối chiếu giao dịch đến của hội sở (HO)"
                                Case AUDIT
                                    file_status = "Dữ liệu thao tác chương trình"
                                ' "User" is the suffix of code 98User.
                                Case "User"
                                    file_status = "Dữ liệu quản trị người sử dụng"
                            End Select

                            If Not file_code = AUDIT Then
                                drNew = dtGRID.NewRow()
                                drNew("FILE_NAME") = file_status.Trim
                                drNew("FILE_PATH") = sFile_path.Trim
                                dtGRID.Rows.Add(drNew)
                            Else
                                txtFileAudit.Text = sFile_path.Trim
                            End If
                            File.Delete(sFile_path)
                        Next
                        Directory.Delete(sFolderName)
                    Else
                        sQuery = "Insert Into tblRESTORE(RST_ID,USER_ID,RST_TIME,FILE_NAME,PATH,STATUS,ERROR_DES) Values('" & sRST_ID & "','" & gUserName & "','" & sTrxDate & "','" & fcnFomatString(file_name) & "','" & fcnFomatString(sRestore) & "','" & sSTATUS & "','" & sFILE_STATUS & "')"
                    End If
                    m_objDAL.ExecNonQuery(sQuery, True)
                    grbRestore.DataSource = dtGRID
                End If
            End If
        Catch ex As Exception
            subWriteLog("btnFile_Click", ex.Message)
            MsgBox("Có lỗi xảy ra trong quá trình phục hồi:" & ex.Message)
        End Try
        ' The connection is closed after the Try, so it runs whether or not an error was caught.
        m_objDAL.Disconnect()
        m_objDAL.Dispose()
    End Sub

    Private Sub btnRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestore.Click
        subBackGroundRestoreData()
        TimerProg.Enabled = True
    End Sub

    ''' <summary>
    ''' The backup starts only after fcnCheckExistDir has validated the folder and tried to save it
    ''' as gBACKUP_DIR.
    ''' </summary>
    Private Sub tbnExecute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbnExecute.Click
        If fcnCheckExistDir() = True Then
            subBackGroundBackupData()
            TimerProg.Enabled = True
        End If
    End Sub
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        subBackGroundDeleteData()
        TimerProg.Enabled = True
    End Sub
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click, btnReClose.Click, btnCloseClear.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Shows a marquee while a background job has isRun set and a full bar otherwise.
    ''' </summary>
    Private Sub TimerProg_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerProg.Tick
        If isRun = True Then
            ProgBar.Value = 0
            ProgBar.Style = ProgressBarStyle.Marquee
        Else
            ProgBar.Value = 100
            ProgBar.Style = ProgressBarStyle.Blocks
        End If
    End Sub

    ''' <summary>
    ''' Opens the folder picker on the current folder when it exists, or on the application's
    ''' startup folder otherwise.
    ''' </summary>
    Private Sub btnFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFolder.Click
        Try
            Dim strPath As String = ""
            If IO.Directory.Exists(txtFolderBackup.Text) Then
                strPath = txtFolderBackup.Text
            Else
                strPath = Application.StartupPath
            End If
            DirBackup.SelectedPath = strPath

            If DirBackup.ShowDialog = DialogResult.OK Then
                txtFolderBackup.Text = DirBackup.SelectedPath
            End If
        Catch ex As Exception
            MsgBox("Lỗi chọn thư mục: " & ex.ToString, MsgBoxStyle.Exclamation, Me.Text)
        End Try
    End Sub

#Region "FolderBackup Path"
    ''' <summary>
    ''' Returns False and focuses the textbox when the folder does not exist. Otherwise it saves the
    ''' folder and returns True even if the save fails; in that case gBACKUP_DIR keeps its previous
    ''' value, and the backup writes there.
    ''' </summary>
    Public Function fcnCheckExistDir() As Boolean
        Dim blnCheck As Boolean = True
        If Not IO.Directory.Exists(txtFolderBackup.Text) Then
            If gLang = "VN" Then
                MsgBox("Kiểm tra lại thông tin thư mục Backup!", MsgBoxStyle.Exclamation, Me.Text)
            Else
                MsgBox("Backup Directory is invalid!", MsgBoxStyle.Exclamation, Me.Text)
            End If
            txtFolderBackup.Focus()
            blnCheck = False
        Else
            subSaveBackupDir()
            blnCheck = True
        End If
        Return blnCheck
    End Function
    ''' <summary>
    ''' Writes the quote-escaped folder into tblENV_CONTROL (TYPE BACKUP_DIR) through the shared
    ''' mdlCommon.clsDAL, connecting if needed. gBACKUP_DIR changes only when ExecNonQuery reports
    ''' success.
    ''' </summary>
    Public Sub subSaveBackupDir()
        Dim strSQL As String
        Dim blnUpdate As Boolean
        strSQL = "UPDATE  tblENV_CONTROL SET VALUE='" & fcnFomatString(txtFolderBackup.Text) & "' WHERE TYPE='BACKUP_DIR'"

        If Not mdlCommon.clsDAL.isConnected Then
            mdlCommon.clsDAL.Connect()
        End If

        blnUpdate = mdlCommon.clsDAL.ExecNonQuery(strSQL, True)
        If blnUpdate Then
            gBACKUP_DIR = txtFolderBackup.Text
        Else
            If gLang = "VN" Then
                MsgBox("Không cập nhật được thư mục Backup!", MsgBoxStyle.Exclamation, Me.Text)
            Else
                MsgBox("Update Backup Directory FAIL!", MsgBoxStyle.Exclamation, Me.Text)
            End If
        End If
    End Sub
#End Region

End Class
