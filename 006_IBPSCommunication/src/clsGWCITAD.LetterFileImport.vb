' Imports letter files from the outgoing letter folder into the database and checks reply rows
' that go out to a CI. subLetterImportFile2GW loads the file definition table once, then for each
' file in the folder parses GTWOLM or GTWORM files with FileProcessing.File2DataTable, fills in
' file name, timestamp and file-based fields, and saves the rows through Table2DB with a
' validator. It then records a per-file result, writes one response line per rejected row, and
' saves those rows to FILEERRORDETAIL. The data table and error table are shared across files and
' emptied after each one, before the file is moved to backup. ValidateReplyGW2CI runs its checks
' in order, records failures against the file's counters and error detail, and sets a MAC on rows
' that pass.
Imports CommonDNet
Imports Common
Imports Common.CommonUsing
Imports Common.CommonDNet
Imports DBTools
Imports libWSCDNet

Partial Public Class clsGWCITAD

    ''' <summary>
    ''' Returns True once every file in the folder has been handled, even if some rows or files were
    ''' rejected. It returns False with no log entry if the folder is missing, and False when an
    ''' exception reaches the outer handler. It also returns False when the definition table is
    ''' empty or a listed file is gone; in that last case, later files are not read and the current
    ''' file is not moved to backup.
    ''' </summary>
    Private Function subLetterImportFile2GW(ByVal objDALFileDefine As DBTools.DAL, _
                                               ByVal objDALTable As DBTools.DAL) As Boolean

        Dim objFileProcessing As New FileProcessing
        Dim iRowAffect As Integer
        ' These are Object, so the subtraction below is late bound. For example, intFileCnt 10 and
        ' 3 error rows give _Succ_Import 7.
        Dim _Num_Succ As Object = 0
        Dim _Succ_Import As Object = 0
        Dim _Num_Reject As Object = 0
        ' One error table serves every file. File2DataTable and Table2DB both add rows to it, and
        ' it is emptied after each file.
        Dim dtbDataErr As New DataTable
        Dim i As Integer
        Dim j As Integer

        Dim dtbFileDefine As DataTable
        Dim dtb As DataTable
        Dim strnow As String
        Dim strResponseCode As String
        Dim strFileNamePath As String
        Dim strFileResponseCode As String = ""
        Dim strLetterDate As String = ""
        Dim strLetterSerial As String = ""
        Dim intFileCnt As Integer = 0
        Dim strCitadSign As String
        Dim sFileNamePaths() As String
        Dim objAllParts() As String
        Dim sFileName As String
        Dim strFiels() As String
        Dim drL As DataRow
        Dim strFielsLet() As String
        ' The field list handed to Table2DB when error rows are saved into FILEERRORDETAIL.
        Dim fstrMACFieldsErr() As String = _
            {"FILE_NAME", "TRX_DATE", "LINEPOSITION", "ProcessingTime"}
        Dim iFileCount As Integer

        If Not IO.Directory.Exists(_PATH_LETTER_OUTGOING) Then Exit Function
        ' An exception while a file is read, for example an unparsable amount, is logged; that
        ' file is still moved to backup and the next file is read.
        Try
            strResponseCode = "05"
            ' The same definition table is used to parse every file in this run.
            dtbFileDefine = objFileProcessing.fcnGetFileDefineTable("0", objDALFileDefine, strResponseCode)
            If dtbFileDefine Is Nothing Then
                subWriteLog("Gateway", "subLetterImportFile2GW", _
                            "Không thấy định nghĩa File input")
                Return False
            End If
            ' An empty definition table is treated the same as a missing one.
            If dtbFileDefine.Rows.Count = 0 Then
                subWriteLog("Gateway", "subLetterImportFile2GW", _
                            "Không thấy định nghĩa File input")
                Return False
            End If
            '*Đẩy xuống DB có ojbDALTable
            'Và response nếu lỗi Gateway não
            sFileNamePaths = IO.Directory.GetFiles(_PATH_LETTER_OUTGOING)
            ' Every file in the folder is listed, whatever its name. Only names starting GTWOLM or
            ' GTWORM are parsed; any other file goes straight to backup.
            If sFileNamePaths.Length > 0 Then
                For iFileCount = 0 To sFileNamePaths.Length - 1
                    Try

                    ' Counters restart for each file, so the result log reports that file alone.
                    _Num_Succ = 0
                    _Succ_Import = 0
                    _Num_Reject = 0

                    strFileNamePath = sFileNamePaths(iFileCount).Trim()

                    ' The name is the part after the last backslash. For example,
                    ' C:\out\GTWOLM01.txt gives GTWOLM01.txt, and its response file is
                    ' GTWOLM01.txt.log.
                    objAllParts = strFileNamePath.Trim.Split("\"c)
                    sFileName = objAllParts(objAllParts.Length - 1).Trim
                    strCitadSign = String.Concat(sFileName, ".log")


                    objAllParts = Nothing

                    ' Returning here skips the backup move and all remaining files.
                    If Not fcnCheckExitsFile(strFileNamePath) Then
                        subWriteLog("Gateway", "subLetterImportFile2GW", _
                                    fcnGetMessage("msgFileNotFound"))
                        Return False
                    End If

                    dtb = New DataTable

                    ' One timestamp is taken per file and written to the data rows, the error rows
                    ' and the result log. Later steps use it to tie these records together.
                    strnow = Date.Now.ToString(C_DATETIMEFORMAT)
                    ' A file matching this prefix can't match GTWORM, so at most one of the two
                    ' branches runs for a file.
                    If sFileName.StartsWith("GTWOLM") Then
                        strFiels = _
                       {"TRX_TYPE_ORG", "O_CI_CODE_ORG", "TRX_DATE_ORG", "SERIAL_NO_ORG", "CREATE_TIME"}
                        ' These ByRef outputs are reset so values from the previous file don't
                        ' carry over; File2DataTable fills intFileCnt.
                        strFileResponseCode = ""
                        strLetterDate = ""
                        strLetterSerial = ""
                        intFileCnt = 0
                        Threading.Thread.Sleep(1) ' 1 milisecond 
                        ' A return of 0 is the only case where rows are imported. Any other value
                        ' rejects the whole file using FileErrorCode.
                        iRowAffect = objFileProcessing.File2DataTable _
                            (objDALFileDefine, strFileNamePath, dtb, dtbFileDefine, _
                            strFileResponseCode, strLetterDate, strLetterSerial, intFileCnt, _
                            _ALLOW_CHECK_MAC, dtbDataErr, _TRX_DATE)

                        'Xay ra loi phai log lai
                        If iRowAffect = 0 Then
                            ' The column is added only once, because dtb keeps its columns when
                            ' its rows are cleared.
                            If Not dtb.Columns.Contains("FileProcessingTime") Then
                                TableAddColumn(dtb, "FileProcessingTime", _
                                                  GetType(String), 14, True, "FileProcessingTime")
                            End If

                            'Xu ly giong giong.. Trả kép
                            For i = 0 To dtb.Rows.Count - 1
                                dtb.Rows(i)("FILE_NAME") = sFileName
                                dtb.Rows(i)("FileProcessingTime") = strnow
                                ' Outside file-based import, only FILE_NAME and FileProcessingTime
                                ' are set on each row.
                                If Me._IMPORTTYPE = ImportExportType.FileBased Then
                                    ' Parsing through UInt64 drops leading zeros, so 000150000
                                    ' becomes 150000. A blank, signed or non-numeric amount
                                    ' throws, which ends this file in the per-file handler before
                                    ' anything is saved.
                                    dtb.Rows(i)("AMOUNT_ORG") = Convert.ToString(Convert.ToUInt64(obj2String(dtb.Rows(i)("AMOUNT_ORG"))))
                                    ' Finds the original letter by bank ID, date, serial and type.
                                    ' RELATION_NO_ORG is overwritten only when a row is found;
                                    ' otherwise the parsed value stays.
                                    drL = Serial2dr(BankCode2BankID(obj2String(dtb.Rows(i)("O_CI_CODE_ORG")), Nothing), _
                                                            obj2String(dtb.Rows(i)("TRX_DATE_ORG")), _
                                                            obj2String(dtb.Rows(i)("SERIAL_NO_ORG")), _
                                                            obj2String(dtb.Rows(i)("TRX_TYPE_ORG")))
                                    If Not (drL Is Nothing) Then
                                        dtb.Rows(i)("RELATION_NO_ORG") = obj2String(drL("RELATION_NO"))
                                    End If
                                    ' In file-based mode these status fields are blanked on every
                                    ' imported row.
                                    dtb.Rows(i)("SD_TIME") = ""
                                    dtb.Rows(i)("RESPONSE_CODE") = ""
                                    dtb.Rows(i)("E_SIGN") = ""
                                    dtb.Rows(i)("APPR_TIME") = ""
                                    dtb.Rows(i)("SERIAL_NO") = ""
                                End If

                            Next i

                            ' The success count comes from File2DataTable's count, not from
                            ' dtb.Rows.Count.
                            _Num_Succ = intFileCnt
                            ' Rows the validator rejects are added to dtbDataErr, so the reject
                            ' count below also includes any rows File2DataTable put there.
                            Table2DB(dtb, strFiels, New fcnIsvalidate(AddressOf ValidateLetterGWFromImport), _
                                    objDALTable, objDALFileDefine, dtbDataErr)
                            _Num_Reject = dtbDataErr.Rows.Count()
                            _Succ_Import = _Num_Succ - _Num_Reject

                            ' Status 04 is written when any row was rejected and 03 otherwise.
                            ' Code 16 marks this branch, 18 marks the GTWORM branch, and 01 marks
                            ' whole-file rejection.
                            If _Num_Reject > 0 Then
                                fcnWriteLogProcessResult(_PATH_LETTER_OUTGOING, _
                                                               objDALTable, sFileName, _
                                                               _TRX_DATE, "04", "16", _Num_Succ, _Succ_Import, _Num_Reject, "", strnow)
                            Else
                                fcnWriteLogProcessResult(_PATH_LETTER_OUTGOING, _
                                                                     objDALTable, sFileName, _
                                                                     _TRX_DATE, "03", "16", _Num_Succ, _Succ_Import, _Num_Reject, "", strnow)
                            End If

                            For i = 0 To dtbDataErr.Rows.Count() - 1
                                dtbDataErr.Rows(i)("FILE_NAME") = sFileName
                                If Not dtbDataErr.Columns.Contains("CreatedOn") Then
                                    TableAddColumn(dtbDataErr, "CREATEDON", _
                                                                  GetType(String), 14, True, "")
                                End If
                                dtbDataErr.Rows(i)("CreatedOn") = Date.Now.ToString(C_DATETIMEFORMAT)
                                ' An ErrorMsg longer than four characters is treated as text: it
                                ' is appended to the content and sent with code 1XXX. A value of
                                ' four characters or fewer, such as 1423, is sent as the code
                                ' itself.
                                If obj2String(dtbDataErr.Rows(i)("ErrorMsg")).Length > 4 Then
                                    fcnLetterCreateResponseFile(_TRX_DATE, False, _
                                                                strCitadSign, String.Concat(obj2String(dtbDataErr.Rows(i)("MsgContent")), " ", _
                                                                            obj2String(dtbDataErr.Rows(i)("ErrorMsg"))), "1XXX") 'Khong giong giong
                                Else
                                    fcnLetterCreateResponseFile(_TRX_DATE, False, _
                                                                strCitadSign, obj2String(dtbDataErr.Rows(i)("MsgContent")), _
                                                                obj2String(dtbDataErr.Rows(i)("ErrorMsg"))) 'Chi tiet ma loi
                                End If
                            Next i
                            'Add processingTime 
                            dtbDataErr.TableName = "FILEERRORDETAIL"
                            ' ProcessingTime gets the same value as the rows' FileProcessingTime,
                            ' so error details match the data saved from this file.
                            If Not dtbDataErr.Columns.Contains("ProcessingTime") Then
                                TableAddColumn(dtbDataErr, "ProcessingTime", GetType(String), 14, True, "ProcessingTime")
                            End If
                            For j = 0 To dtbDataErr.Rows.Count - 1
                                dtbDataErr.Rows(j)("ProcessingTime") = strnow
                            Next j
                            ' No validator is given, so every error row is saved.
                            Table2DB(dtbDataErr, fstrMACFieldsErr, Nothing, _
                                  objDALTable, objDALFileDefine, Nothing)

                        Else    'Tra Kep
                            ' A whole-file rejection gives one response line, a result log with
                            ' zero counts, and an application log entry, all carrying the same
                            ' error text.
                            fcnLetterCreateResponseFile(_TRX_DATE, False, _
                                                        strCitadSign, _
                                                        objFileProcessing.FileErrorCode.getErrorMsg(), _
                                                        "1XXX")
                            fcnWriteLogProcessResult(_PATH_LETTER_OUTGOING, _
                                            objDALTable, sFileName, _
                                            _TRX_DATE, "01", "16", 0, 0, 0, _
                                            objFileProcessing.FileErrorCode.getErrorMsg(), strnow)
                            subWriteLog("clsGWCITAD.subLetterImportFile2GW", _
                                        objFileProcessing.FileErrorCode.getErrorMsg())
                        End If
                    End If


                    ' Same flow as the GTWOLM branch, but for files whose rows refer to a letter
                    ' through the LET fields.
                    If sFileName.StartsWith("GTWORM") Then

                        ' These are the key fields handed to Table2DB for this branch.
                        strFielsLet = _
                       {"TRX_TYPE_LET", "O_CI_CODE_LET", "TRX_DATE_LET", "SERIAL_NO_LET"}
                        strFileResponseCode = ""
                        strLetterDate = ""
                        strLetterSerial = ""
                        intFileCnt = 0
                        Threading.Thread.Sleep(1) ' 1 milisecond 
                        iRowAffect = objFileProcessing.File2DataTable _
                            (objDALFileDefine, strFileNamePath, dtb, dtbFileDefine, _
                            strFileResponseCode, strLetterDate, strLetterSerial, intFileCnt, _
                            _ALLOW_CHECK_MAC, dtbDataErr, _TRX_DATE)

                        'Xay ra loi phai log lai
                        If iRowAffect = 0 Then
                            If Not dtb.Columns.Contains("FileProcessingTime") Then
                                TableAddColumn(dtb, "FileProcessingTime", _
                                                  GetType(String), 14, True, "FileProcessingTime")
                            End If

                            'Xu ly giong giong.. Trả kép
                            For i = 0 To dtb.Rows.Count - 1
                                dtb.Rows(i)("FILE_NAME") = sFileName
                                dtb.Rows(i)("FileProcessingTime") = strnow
                                If Me._IMPORTTYPE = ImportExportType.FileBased Then
                                    ' Amount is normalised the same way as in the GTWOLM branch,
                                    ' with the same failure when it can't be parsed.
                                    dtb.Rows(i)("AMOUNT_ORG") = Convert.ToString(Convert.ToUInt64(obj2String(dtb.Rows(i)("AMOUNT_ORG"))))
                                    ' The row values are passed as they are, not converted to
                                    ' strings. Unlike the GTWOLM branch, no result is assigned to
                                    ' the row here.
                                    GetRelation_no_orgGW2Reply(BankCode2BankID(obj2String(dtb.Rows(i)("O_CI_CODE_LET")), Nothing), _
                                                                dtb.Rows(i)("TRX_DATE_LET"), _
                                                                dtb.Rows(i)("SERIAL_NO_LET"), _
                                                                dtb.Rows(i)("TRX_TYPE_LET"), _
                                                                dtb.Rows(i)("RELATION_NO_ORG"), _
                                                                dtb.Rows(i)("O_CI_CODE_ORG"), _
                                                                dtb.Rows(i)("TRX_DATE_ORG"))
                                    dtb.Rows(i)("SD_TIME") = ""
                                    dtb.Rows(i)("RESPONSE_CODE") = ""
                                    dtb.Rows(i)("E_SIGN") = ""
                                    dtb.Rows(i)("APPR_TIME") = ""
                                    dtb.Rows(i)("SERIAL_NO") = ""
                                End If
                            Next i

                            _Num_Succ = intFileCnt
                            ' Rejected rows go into dtbDataErr, the same as in the GTWOLM branch.
                            Table2DB(dtb, strFielsLet, New fcnIsvalidate(AddressOf ValidateReplyGWFromImport), _
                                    objDALTable, objDALFileDefine, dtbDataErr)
                            _Num_Reject = dtbDataErr.Rows.Count()
                            _Succ_Import = _Num_Succ - _Num_Reject
                            If _Num_Reject > 0 Then
                                fcnWriteLogProcessResult(_PATH_LETTER_OUTGOING, _
                                                               objDALTable, sFileName, _
                                                               _TRX_DATE, "04", "18", _Num_Succ, _Succ_Import, _Num_Reject, "", strnow)
                            Else
                                fcnWriteLogProcessResult(_PATH_LETTER_OUTGOING, _
                                                                      objDALTable, sFileName, _
                                                                      _TRX_DATE, "03", "18", _Num_Succ, _Succ_Import, _Num_Reject, "", strnow)
                            End If

                            ' Each rejected row gets its file name, a creation time and its own
                            ' response line in the file's .log.
                            For i = 0 To dtbDataErr.Rows.Count() - 1
                                dtbDataErr.Rows(i)("FILE_NAME") = sFileName
                                If Not dtbDataErr.Columns.Contains("CreatedOn") Then
                                    TableAddColumn(dtbDataErr, "CREATEDON", _
                                                                  GetType(String), 14, True, "")
                                End If
                                dtbDataErr.Rows(i)("CreatedOn") = Date.Now.ToString(C_DATETIMEFORMAT)
                                If obj2String(dtbDataErr.Rows(i)("ErrorMsg")).Length > 4 Then
                                    fcnLetterCreateResponseFile(_TRX_DATE, False, _
                                                                strCitadSign, String.Concat(obj2String(dtbDataErr.Rows(i)("MsgContent")), " ", _
                                                                            obj2String(dtbDataErr.Rows(i)("ErrorMsg"))), "1XXX") 'Khong giong giong
                                Else
                                    fcnLetterCreateResponseFile(_TRX_DATE, False, _
                                                                strCitadSign, obj2String(dtbDataErr.Rows(i)("MsgContent")), _
                                                                obj2String(dtbDataErr.Rows(i)("ErrorMsg"))) 'Chi tiet ma loi
                                End If
                            Next i
                            'Add processingTime 
                            dtbDataErr.TableName = "FILEERRORDETAIL"
                            If Not dtbDataErr.Columns.Contains("ProcessingTime") Then
                                TableAddColumn(dtbDataErr, "ProcessingTime", GetType(String), 14, True, "ProcessingTime")
                            End If
                            For j = 0 To dtbDataErr.Rows.Count - 1
                                dtbDataErr.Rows(j)("ProcessingTime") = strnow
                            Next j

                            ' The error rows are saved with no validator, tagged with this file's
                            ' processing time.
                            Table2DB(dtbDataErr, fstrMACFieldsErr, Nothing, _
                                   objDALTable, objDALFileDefine, Nothing)
                        Else    'Tra Kep
                            ' The whole file is rejected here, with the same three outputs as the
                            ' GTWOLM branch.
                            fcnLetterCreateResponseFile(_TRX_DATE, False, _
                                                        strCitadSign, _
                                                        objFileProcessing.FileErrorCode.getErrorMsg(), _
                                                        "1XXX")
                            fcnWriteLogProcessResult(_PATH_LETTER_OUTGOING, _
                                            objDALTable, sFileName, _
                                            _TRX_DATE, "01", "18", 0, 0, 0, _
                                            objFileProcessing.FileErrorCode.getErrorMsg(), strnow)
                            subWriteLog("clsGWCITAD.subLetterImportFile2GW", _
                                        objFileProcessing.FileErrorCode.getErrorMsg())
                        End If


                    End If

                    Catch exFile As Exception
                        ' The error is only logged; processing continues with the cleanup and
                        ' backup below.
                        subWriteLog("Gateway", "subLetterImportFile2GW", exFile.Message)
                    End Try
                    ' Emptying both tables keeps rows from this file out of the next one. The
                    ' columns added above stay in place.
                    If Not dtb Is Nothing Then dtb.Rows.Clear()
                    If Not dtbDataErr Is Nothing Then dtbDataErr.Clear()
                    'BACKUP
                    fcnRemoveFileToBackUp(sFileName, _
                                        _PATH_LETTER_OUTGOING, _
                                        _PATH_LETTER_OUTGOING_BACKUP)

                Next iFileCount
            End If
            ' Reached after the loop, whether or not individual files failed.
            Return True
        Catch ex As Exception
            ' After an unexpected error, the function falls through and returns the default False.
            subWriteLog("Gateway", "subLetterImportFile2GW", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The checks run in order and each runs only while isValid is still True, so the first failure
    ''' sets rescode and sErrorMsg. Returns False when a row fails a check or when a database write
    ''' fails.
    ''' </summary>
    Private Function ValidateReplyGW2CI(ByVal dr As DataRow, _
                                       ByRef rescode As String, ByRef sErrorMsg As String, _
                                       ByVal objDALTable As DBTools.DAL, _
                                       ByVal objDALValidate As DBTools.DAL) As Boolean
        'Validate kiểu đơn giản
        Dim strTmpL As String = ""
        Dim drL As DataRow
        Dim errField As String
        Dim strErrorMsg As String
        Dim isValid As Boolean
        Dim strSQL As String
        Dim strMsg As String
        Dim strContentFromFile As String

        ' This prefix, with the CI code and transaction date, starts every error message built
        ' below.
        strErrorMsg = String.Concat("CI:[", obj2String(dr("O_CI_CODE")), "] TRX_DATE: [", _
                        obj2String(dr("TRX_DATE")), "] Error Field: ")
        errField = ""
        isValid = True
        ' The sender must be this bank's own code. Only this check also writes the response code
        ' into the row.
        If isValid And (obj2String(dr("O_CI_CODE")) <> _BANK_CODE.Trim()) Then
            rescode = "1335"
            dr("RESPONSE_CODE") = rescode
            errField = "O_CI_CODE"
            sErrorMsg = String.Concat(strErrorMsg, errField, "[", obj2String(dr(errField)), "]")
            isValid = False
        End If

        'Sender's FI = Receiver's FI
        If isValid And (obj2String(dr("O_CI_CODE")) = obj2String(dr("R_CI_CODE"))) Then
            rescode = "1111"
            errField = "O_CI_CODE"
            sErrorMsg = String.Concat(strErrorMsg, "O_CI_CODE[", obj2String(dr("O_CI_CODE")), _
                            "] R_CI_CODE[", obj2String(dr("R_CI_CODE")), _
                            "]")
            isValid = False
        End If

        'SERIAL_NO_LET: Số tham chiếu đến điện tra soát của NH gửi.Nếu D1010 thì trường này bằng FF+D1010.SERIAL_NO
        'Nếu D1018 thì bằng FA + D1018.SERIAL_NO_ORG của D1010
        If isValid Then
            ' The bank ID is resolved with objDALValidate. If no letter matches the LET bank,
            ' date, serial and type, the row fails with 1423.
            drL = CheckLetterExist2dr(BankCode2BankID(obj2String(dr("O_CI_CODE_LET")), objDALValidate), _
                                obj2String(dr("TRX_DATE_LET")), _
                                obj2String(dr("SERIAL_NO_LET")), _
                                obj2String(dr("TRX_TYPE_LET")))
            'CheckLetterExist
            If drL Is Nothing Then
                rescode = "1423"
                errField = "SERIAL_NO_LET"
                sErrorMsg = String.Concat(strErrorMsg, " Không tìm thấy lệnh tra soát gốc ", _
                                          errField, "[", _
                                          obj2String(dr(errField)), "]")
                isValid = False
            End If
        End If

        If Not isValid Then
            ' CHECK_CODE 01 marks the row as failed.
            dr("CHECK_CODE") = "01"
        End If


        ' In file-based export, one row moves from the success count to the error count. For
        ' example, SUCC_CNT 10 and ERR_CNT 0 become 9 and 1, and the file status becomes 04.
        ' Quotes are doubled before the values are put into the SQL text.
        If Not isValid And _EXPORTTYPE = ImportExportType.FileBased Then
            strSQL = _
            "Update tblfiles_GTW set FILE_STATUS ='04', SUCC_CNT = SUCC_CNT -1, ERR_CNT = ERR_CNT +1 where TRX_DATE = '" & _
            Replace(obj2String(dr("TRX_DATE")), "'", "''") & _
            "' and File_name = '" & _
            Replace(obj2String(dr("FILE_NAME")), "'", "''") & _
            "' and ProcessingTime = '" & _
            Replace(obj2String(dr("FIleProcessingTime")), "'", "''") & _
            "'"

            ' A failed write returns False at once. If the insert below fails, this counter update
            ' stays applied.
            If Not objDALTable.ExecNonQuery(strSQL, True) Then Return False
            strContentFromFile = dr("CONTENTFROMFILE")
            ' ErrorMsg is given the response code, not the message text, and ProcessingTime is
            ' given the row's file processing time.
            strSQL = _
                    "INSERT INTO FILEERRORDETAIL( " & _
                    " trx_date, File_Name, LinePosition, " & _
                    "MsgContent, ErrorMsg, CreatedOn, ProcessingTime " & _
                    " ) " & _
                    " Values ('" & Replace(obj2String(dr("TRX_DATE")), "'", "''") & "'," & _
                            "'" & Replace(obj2String(dr("File_Name")), "'", "''") & "'," & _
                            "'" & Replace(obj2String(dr("LinePosition")), "'", "''") & "'," & _
                            "'" & Replace(strContentFromFile, "'", "''") & "'," & _
                            "'" & Replace(rescode, "'", "''") & "'," & _
                            "'" & Date.Now.ToString(C_DATETIMEFORMAT) & "'," & _
                            "'" & Replace(obj2String(dr("FIleProcessingTime")), "'", "''") & "'" & _
                            ")"
            If Not objDALTable.ExecNonQuery(strSQL, True) Then Return False
            ' The response line goes to the file's .log, the same name the import step uses for
            ' its response file.
            fcnLetterCreateResponseFile(_TRX_DATE, False, _
                                        dr("FILE_NAME") & ".log", _
                                        sErrorMsg, _
                                        rescode)
        End If
        'MAC
        If isValid Then
            ' The MAC is computed only for rows that passed, from a message built with the
            ' _MACFORREPLYGW field set.
            strMsg = fcnCreateMessage(dr, _MACFORREPLYGW, True)
            strTmpL = fcnCreateMAC(strMsg)
            dr("MAC") = strTmpL
        End If
        ' Any text already in sErrorMsg, including text passed in by the caller, is also logged.
        If sErrorMsg.Trim() <> "" Then subWriteLog("ValidateReplyGW2CI", sErrorMsg)
        Return isValid
    End Function

End Class
