' Imports the files in the outgoing folder into the database, and checks or builds the MAC and
' code fields on transfer rows passed between CI and gateway. subImportFileGateway picks a file
' definition by import style and parses each file into a DataTable. It normalises AMOUNT, then
' hands the rows to Table2DB with ValidateGWFromImport as the row check. It then writes a result
' log, response entries and error-detail rows for each file and moves the file to the error or
' backup folder. The row validators rewrite the DataRow they receive, so the caller sees the
' converted bank codes, CHECK_CODE, TYPE_FLAG or MAC afterwards; none of them sets rescode or
' sFieldName.
Imports Common.CommonFuncs
Imports Common.CommonConst
Imports Common.CommonVariable
Imports System.IO
Imports Common.clsExcelClient
Imports DBTools
Imports libwscdnet
Imports System.Drawing
Imports System.Windows.Forms
Imports Common.CommonUsing
Imports System.Threading
Partial Public Class clsGWCITAD
#Region "Private Constants"
#End Region
#Region "Validate Message from CI to GW"

    ''' <summary>
    ''' Accepts a row only if its status flag and its MAC both hold. TRX_STATUS must have at least
    ''' six characters. If its sixth character is not "1", the function returns False and leaves
    ''' sErrorMsg untouched.
    ''' </summary>
    Private Function ValidateCI2GW(ByVal dr As DataRow, ByRef rescode As String, ByRef sErrorMsg As String, ByVal objDALTable As DAL, ByVal objDALValidate As DAL) As Boolean

        ' Prefix for sErrorMsg that names the CI, date and relation number of the failing row; the
        ' field name and its value are appended after "Error Field: ".
        Dim msgLogError2 As String = "CI:[" & obj2String(dr("O_CI_ID")) & _
                        "] TRX_DATE: [" & obj2String(dr("TRX_DATE")) & _
                        "]RELATION_NO: [" & obj2String(dr("RELATION_NO")) & _
                        "] Error Field: "

        Dim nameoffield As String = ""

        Dim strKQ As String

        'Chi check message ket qua
        If obj2String(dr("TRX_STATUS")).Substring(5, 1) <> "1" Then
            ' Only rows whose sixth TRX_STATUS character is "1" reach the MAC check, e.g. "ABCDE1"
            ' goes on while "ABCDE0" stops here.
            Return False
        End If

        ' The MAC input is the message built from MSG_KEY followed by TRX_STATUS, PROCESS,
        ' APPR_IN_ID and APPR_IN_TIME. Adding, dropping or reordering a field changes the computed
        ' MAC, so stored MACs would no longer match.
        strKQ = objCom.fcnMakeMessage(obj2String(dr("MSG_KEY")), objDALTable)
        strKQ = strKQ & obj2String(dr("TRX_STATUS")) & obj2String(dr("PROCESS")) & obj2String(dr("APPR_IN_ID")) & obj2String(dr("APPR_IN_TIME"))

        Dim strMAC As String = objCom.fcnCreateMAC(strKQ)
        ' On a mismatch the row is logged with RELATION_NO, MSG_KEY and SERIAL_NO, and sErrorMsg
        ' ends with MAC[stored value].
        If strMAC <> obj2String(dr("MAC")) Then
            Call subWriteLog(New String() {"Gateway", "ValidateCI2GW", _
              "Dữ liệu tại CI đã bị sửa đổi (Sai MAC): RELATION_NO = " + obj2String(dr("RELATION_NO")) + " MSGKEY = " + obj2String(dr("MSG_KEY")) + " SERIAL_NO = " + obj2String(dr("SERIAL_NO"))})
            nameoffield = "MAC"
            sErrorMsg = msgLogError2 & nameoffield & "[" & obj2String(dr(nameoffield)) & "]"
            Return False
        Else
            Return True
        End If
    End Function

    Private Function ValidateRescodeCI2GW(ByVal dr As DataRow, ByRef rescode As String, ByRef sErrorMsg As String, ByVal objDALTable As DAL, ByVal objDALValidate As DAL) As Boolean


        Try

            Return True


        Catch ex As Exception

            Call subWriteLog(New String() {"ValidateRescodeCI2GW", ex.Message})
            Return False
        End Try

    End Function

#End Region

#Region "Private Functions Validate CI2GW"

    ''' <summary>
    ''' Prepares a gateway row: it converts five bank fields with BankID2BankCode, sets CHECK_CODE
    ''' and stores a freshly computed MAC. It always returns True.
    ''' </summary>
    Private Function ValidateGWFromCI(ByVal dr As DataRow, ByRef rescode As String, ByRef sFieldName As String, _
                                   ByVal objDALTable As DAL, ByVal objDALValidate As DAL) As Boolean

        Dim mac As String = ""
        Dim strsql As String = ""
        Dim KQ As String = ""

        dr("O_CI_CODE") = BankID2BankCode(obj2String(dr("O_CI_CODE")))
        dr("R_CI_CODE") = BankID2BankCode(obj2String(dr("R_CI_CODE")))
        dr("O_INDIRECT_CODE") = BankID2BankCode(obj2String(dr("O_INDIRECT_CODE")))
        dr("R_INDIRECT_CODE") = BankID2BankCode(obj2String(dr("R_INDIRECT_CODE")))
        dr("FEE_CI_CODE") = BankID2BankCode(obj2String(dr("FEE_CI_CODE")))

        ' Rows whose originating CI is this bank get a CHECK_CODE from their response code; every
        ' other row gets "05".
        If obj2String(dr("O_CI_CODE")) = _BANK_CODE Then
            dr("CHECK_CODE") = "02"
            ' The response code is padded to four characters and its first character dropped,
            ' leaving the last three. "1000" gives "000" and CHECK_CODE "03"; "1518" gives "518"
            ' and keeps "02"; "1999" gives "999" and becomes "04". An empty code ends up blank and
            ' also gets "04".
            KQ = obj2String(dr("RESPONSE_CODE")).PadRight(4).Substring(1).Trim

            If KQ = "000" Then

                dr("CHECK_CODE") = "03"

            ElseIf KQ <> "103" And KQ <> "104" And KQ <> "105" And KQ <> "002" And KQ <> "100" And KQ <> "518" And KQ <> "502" Then

                dr("CHECK_CODE") = "04"

            End If

        Else

            dr("CHECK_CODE") = "05"

        End If

        ' The MAC is built last, over the row as rewritten above, so it covers the converted bank
        ' codes and CHECK_CODE. Any change to the row after this point leaves the stored MAC
        ' stale.
        KQ = fcnCreateMessage(dr, _MACFORGW, True)

        mac = fcnCreateMAC(KQ)
        dr("MAC") = mac


        Return True

    End Function

    ''' <summary>
    ''' Converts the same five bank fields and marks the row with TYPE_FLAG "1".
    ''' ValidateGWFromH_VCompare below differs only in setting "2". Both always return True.
    ''' </summary>
    Private Function ValidateGWFrom_VCompare(ByVal dr As DataRow, ByRef rescode As String, ByRef sFieldName As String, _
                                  ByVal objDALTable As DAL, ByVal objDALValidate As DAL) As Boolean

        dr("O_CI_CODE") = BankID2BankCode(obj2String(dr("O_CI_CODE")))
        dr("R_CI_CODE") = BankID2BankCode(obj2String(dr("R_CI_CODE")))
        dr("O_INDIRECT_CODE") = BankID2BankCode(obj2String(dr("O_INDIRECT_CODE")))
        dr("R_INDIRECT_CODE") = BankID2BankCode(obj2String(dr("R_INDIRECT_CODE")))
        dr("FEE_CI_CODE") = BankID2BankCode(obj2String(dr("FEE_CI_CODE")))

        dr("TYPE_FLAG") = "1"

        Return True

    End Function


    Private Function ValidateGWFromH_VCompare(ByVal dr As DataRow, ByRef rescode As String, ByRef sFieldName As String, _
            ByVal objDALTable As DAL, ByVal objDALValidate As DAL) As Boolean

        dr("O_CI_CODE") = BankID2BankCode(obj2String(dr("O_CI_CODE")))
        dr("R_CI_CODE") = BankID2BankCode(obj2String(dr("R_CI_CODE")))
        dr("O_INDIRECT_CODE") = BankID2BankCode(obj2String(dr("O_INDIRECT_CODE")))
        dr("R_INDIRECT_CODE") = BankID2BankCode(obj2String(dr("R_INDIRECT_CODE")))
        dr("FEE_CI_CODE") = BankID2BankCode(obj2String(dr("FEE_CI_CODE")))
        dr("TYPE_FLAG") = "2"

        Return True

    End Function

    ''' <summary>
    ''' Appends "00" to F27 when the column exists and holds a value, e.g. "150000" becomes
    ''' "15000000". A table without F27, or a null F27, passes unchanged, and the function always
    ''' returns True.
    ''' </summary>
    Private Function ValidateExportFromGW(ByVal dr As DataRow, ByRef rescode As String, ByRef sFieldName As String, _
                                ByVal objDALTable As DAL, ByVal objDALValidate As DAL) As Boolean

        Dim strID As String = ""
        Dim strIDList() As String = {"F187"}

        If dr.Table.Columns.Contains("F27") Then
            If Not dr("F27") Is DBNull.Value Then
                dr("F27") = dr("F27").ToString & "00"
            End If
        End If

        Return True

    End Function

#End Region

#Region "Private subs & function"

    ''' <summary>
    ''' Returns False when the folder is missing, no file definition is found, a listed file can no
    ''' longer be found, or an exception escapes the loop; otherwise it returns True. Each handled
    ''' file gets a result log row, response entries for its errors, and a move to the error or
    ''' backup folder.
    ''' </summary>
    Private Function subImportFileGateway(ByVal objDALFileDefine As DAL, ByVal objDALTable As DAL) As Boolean
        Dim objFileProcessing As New FileProcessing
        Dim RecordProcess As Object = 0
        Dim RecordInsertDBSucessed As Object = 0
        Dim RecordInsertDBError As Object = 0
        Dim oTableErrorDetail As New DataTable
        Dim ft As DataTable
        Dim fileTable As DataTable
        Dim sDBColumnValidateList() As String = {"RELATION_NO", "O_CI_CODE", "TRX_DATE", "TYPE_FLAG"}
        Dim sDBColumnValidateStatusList() As String = {"FILE_NAME", "TRX_DATE", "LINEPOSITION", "ProcessingTime"}
        Dim sHeader As String = ""
        Dim sFooter As String = ""
        Dim sMac As String = ""
        Dim iLineCount As Integer = 0
        Dim type2read As String
        Dim FileNameGen As String
        Try
            Dim sProcessingTime As String
            Dim sFileName As String
            Dim fullFileName As String
            Dim tempStr() As String

            If Not Directory.Exists(_PATH_FILE_OUTGOING) Then
                Exit Function
            End If


            '' Lay File define
            If _IMPORTSTYLE = ImportExportStyle.NewStyle21 Then
                ' The import style picks the file definition to read: NewStyle21 reads "00",
                ' NewStyle reads "01", and any other style reads "02". The same code later decides
                ' how AMOUNT is normalised.
                type2read = "00"
            ElseIf _IMPORTSTYLE = ImportExportStyle.NewStyle Then
                type2read = "01"
            Else
                type2read = "02"
            End If

            ' A Nothing or empty definition table stops the run before any file is touched.
            ft = objFileProcessing.fcnGetFileDefineTable("0", objDALFileDefine, type2read)
            If ft Is Nothing Then
                Call subWriteLog(New String() {"subImportFileGateway", "Không thấy định nghĩa File input"})
                Return False
            End If
            If ft.Rows.Count = 0 Then
                Call subWriteLog(New String() {"subImportFileGateway", "Không thấy định nghĩa File input"})
                Return False
            End If
            ' Every file in the folder is taken, with no name filter.
            Dim allFiles() As String = Directory.GetFiles(_PATH_FILE_OUTGOING)
            If allFiles.Length > 0 Then

                ' flagImportSTP is reset once per run, not once per file.
                flagImportSTP = 0
                For i As Integer = 0 To allFiles.Length - 1
                    Try
                    ' The counters are reset for each file because they feed that file's result
                    ' log.
                    RecordProcess = 0
                    RecordInsertDBSucessed = 0
                    RecordInsertDBError = 0
                    '----------------------------------------
                    fullFileName = allFiles(i).Trim
                    ' sFileName holds the bare file name. It is used as FILE_NAME and to move the
                    ' file, while sProcessingTime holds the timestamp.
                    tempStr = fullFileName.Trim.Split("\"c, Path.DirectorySeparatorChar)
                    sFileName = tempStr(tempStr.Length - 1).Trim
                    FileNameGen = sFileName
                    tempStr = Nothing
                    '-------------------------------------------------------
                    If Not fcnCheckExitsFile(fullFileName) Then
                        ' This return ends the whole run: later files stay in the folder and the
                        ' current one is not moved.
                        Call subWriteLog(New String() {"subImportFileGateway", fcnGetMessage("msgFileNotFound")})
                        Return False
                    End If
                    fileTable = New DataTable
                    sHeader = ""
                    sFooter = ""
                    sMac = ""
                    iLineCount = 0
                    System.Threading.Thread.Sleep(1)
                    objFileProcessing.ConvertTYpeFromFile = _CONVERT_OUTGOING_UNICODE
                    ' File2DataTable fills fileTable and receives the header, footer, MAC and
                    ' line-count variables, _ALLOW_CHECK_MAC and oTableErrorDetail. A result of 0
                    ' is the only value treated as success.
                    Dim result As Integer = objFileProcessing.File2DataTable(objDALFileDefine, fullFileName, fileTable, ft, sHeader, sFooter,
                                                                         sMac, iLineCount, _ALLOW_CHECK_MAC, oTableErrorDetail, _TRX_DATE)

                    ' One timestamp per file, taken after parsing, goes on every row, the result
                    ' log and the error-detail rows, so all of them share the same value.
                    sProcessingTime = Date.Now.ToString(C_DATETIMEFORMAT)
                    If result = 0 Then


                        ' FileProcessingTime is added as a 14-character string column when the
                        ' parsed table lacks it.
                        If Not fileTable.Columns.Contains("FileProcessingTime") Then TableAddColumn(fileTable, "FileProcessingTime", GetType(System.String), 14, True, "FileProcessingTime")

                        Try
                        For ii As Integer = 0 To fileTable.Rows.Count - 1
                            fileTable.Rows(ii)("FILE_NAME") = sFileName
                            fileTable.Rows(ii)("FileProcessingTime") = sProcessingTime

                            If type2read = "02" Then
                                If fileTable.Columns.Contains("AMOUNT") Then
                                    If Not fileTable.Rows(ii)("AMOUNT") Is DBNull.Value Then
                                        Dim sAmount As String
                                        sAmount = fileTable.Rows(ii)("AMOUNT").ToString.Trim
                                        ' Style "02" drops the last two characters of AMOUNT, e.g.
                                        ' "15000000" becomes "150000". An amount shorter than two
                                        ' characters makes Substring throw, and the catch below
                                        ' rejects the whole file.
                                        fileTable.Rows(ii)("AMOUNT") = sAmount.Substring(0, sAmount.Length - 2)
                                    End If

                                End If
                            End If
                            If type2read = "01" Or type2read = "00" Then
                                If fileTable.Columns.Contains("AMOUNT") Then
                                    If Not fileTable.Rows(ii)("AMOUNT") Is DBNull.Value Then

                                        ' Styles "00" and "01" round-trip the amount through
                                        ' UInt64 to drop leading zeros, e.g. "000150000" becomes
                                        ' "150000". A blank, signed or decimal amount throws and
                                        ' moves the file to the error folder.
                                        fileTable.Rows(ii)("AMOUNT") = Convert.ToString(Convert.ToUInt64(obj2String(fileTable.Rows(ii)("AMOUNT"))))

                                    End If

                                End If
                            End If

                        Next
                        Catch ex As Exception
                            ' A failure on any row rejects the whole file: a "1XXX" response
                            ' entry, a result log with status "01" and zero counts, and a move to
                            ' the error folder. Continue For then skips the clean-up and backup
                            ' move at the end of the loop, which is why the error details are
                            ' cleared here.
                            Call subWriteLog(New String() {"subImportFileGateway", ex.Message})
                            Call fcnCreateResponseFile(_TRX_DATE, FileNameGen, _PATH_FILE_OUTGOING_RESPONSE, ex.Message, "1XXX")
                            Call fcnWriteLogProcessResult(_PATH_FILE_OUTGOING, objDALTable, sFileName, _TRX_DATE, "01", "01", _
                                                                      0, 0, 0, ex.Message, sProcessingTime)
                            Call fcnRemoveFileError(sFileName, _PATH_FILE_OUTGOING, _PATH_FILE_OUTGOING_ERR)
                            oTableErrorDetail.Clear()
                            Continue For
                        End Try

                        ' The processed count comes from the line count reported by
                        ' File2DataTable, not from fileTable.Rows.Count.
                        RecordProcess = iLineCount
                        ' The counts below treat every row in oTableErrorDetail after this call as
                        ' a failed record.
                        Call Table2DB(fileTable, sDBColumnValidateList, AddressOf ValidateGWFromImport, objDALTable, objDALFileDefine, oTableErrorDetail)
                        ''-----------------------
                        RecordInsertDBError = oTableErrorDetail.Rows.Count
                        ' Successes are processed lines minus error rows. For example, 10 lines
                        ' with 3 error rows log 7 successes and 3 errors under status "04"; with
                        ' no error rows the status is "03".
                        RecordInsertDBSucessed = RecordProcess - RecordInsertDBError
                        If RecordInsertDBError > 0 Then
                            Call fcnWriteLogProcessResult(_PATH_FILE_OUTGOING, objDALTable, sFileName, _TRX_DATE, "04", "01", _
                                                                      RecordProcess, RecordInsertDBSucessed, RecordInsertDBError, "", sProcessingTime)
                        Else

                            Call fcnWriteLogProcessResult(_PATH_FILE_OUTGOING, objDALTable, sFileName, _TRX_DATE, "03", "01", _
                                                                       RecordProcess, RecordInsertDBSucessed, RecordInsertDBError, "", sProcessingTime)

                        End If


                        ' Each error row gets the file name, a creation time and one response
                        ' entry.
                        For ii As Integer = 0 To oTableErrorDetail.Rows.Count - 1
                            oTableErrorDetail.Rows(ii)("FILE_NAME") = sFileName

                            If Not oTableErrorDetail.Columns.Contains("CreatedOn") Then TableAddColumn(oTableErrorDetail, "CREATEDON", GetType(System.String), 14, True, "")

                            oTableErrorDetail.Rows(ii)("CreatedOn") = Date.Now.ToString(C_DATETIMEFORMAT)

                            ' An ErrorMsg longer than four characters is treated as text: it is
                            ' appended to MsgContent and sent with code "1XXX". A shorter ErrorMsg
                            ' is passed as the response code itself, with MsgContent as the text.
                            If obj2String(oTableErrorDetail.Rows(ii)("ErrorMsg")).Length > 4 Then
                                fcnCreateResponseFile(_TRX_DATE, FileNameGen, _PATH_FILE_OUTGOING_RESPONSE, _
                                                          obj2String(oTableErrorDetail.Rows(ii)("MsgContent")) & " " & obj2String(oTableErrorDetail.Rows(ii)("ErrorMsg")), "1XXX")
                            Else
                                fcnCreateResponseFile(_TRX_DATE, FileNameGen, _PATH_FILE_OUTGOING_RESPONSE, _
                                                                   obj2String(oTableErrorDetail.Rows(ii)("MsgContent")), obj2String(oTableErrorDetail.Rows(ii)("ErrorMsg")))
                            End If

                        Next
                        'Insert error detail table
                        oTableErrorDetail.TableName = "FILEERRORDETAIL"
                        ' ProcessingTime carries the file's timestamp, so the error rows share the
                        ' value written to that file's result log.
                        If Not oTableErrorDetail.Columns.Contains("ProcessingTime") Then TableAddColumn(oTableErrorDetail, "ProcessingTime", GetType(System.String), 14, True, "ProcessingTime")

                        For ii As Integer = 0 To oTableErrorDetail.Rows.Count - 1
                            oTableErrorDetail.Rows(ii)("ProcessingTime") = sProcessingTime
                        Next
                        ' The error rows are inserted with no row check and no error table of
                        ' their own.
                        Call Table2DB(oTableErrorDetail, sDBColumnValidateStatusList, Nothing, objDALTable, objDALFileDefine, Nothing)

                    Else
                        ' A file that fails to parse gets a response entry, a status "01" log with
                        ' zero counts and a move to the error folder. Unlike the catch above, this
                        ' branch does not skip the rest of the loop body, so the backup move below
                        ' still runs for the same file name.
                        Call fcnCreateResponseFile(_TRX_DATE, FileNameGen, _PATH_FILE_OUTGOING_RESPONSE, objFileProcessing.FileErrorCode.getErrorMsg, "1XXX")
                        Call fcnWriteLogProcessResult(_PATH_FILE_OUTGOING, objDALTable, sFileName, _TRX_DATE, "01", "01", _
                                                                      0, 0, 0, objFileProcessing.FileErrorCode.getErrorMsg, sProcessingTime)
                        Call fcnRemoveFileError(sFileName, _PATH_FILE_OUTGOING, _PATH_FILE_OUTGOING_ERR)
                        Call subWriteLog(New String() {"subImportFileGateway", objFileProcessing.FileErrorCode.getErrorMsg})
                    End If
                    Catch exFile As Exception
                        ' Any other exception for this file is only logged; the loop goes on to
                        ' the clean-up and backup move below.
                        Call subWriteLog(New String() {"subImportFileGateway Exception", exFile.Message})
                    End Try

                    ' Both tables are reused across files, so they are emptied before the next
                    ' one; fileTable keeps its columns.
                    If Not fileTable Is Nothing Then
                        fileTable.Rows.Clear()
                    End If
                    If Not oTableErrorDetail Is Nothing Then
                        oTableErrorDetail.Clear()
                    End If
                    ' Runs for every file except those rejected in the inner catch.
                    Call fcnRemoveFileToBackUp(sFileName, _PATH_FILE_OUTGOING, _PATH_FILE_OUTGOING_BACKUP)
                Next
            End If
            ' Reached once all files are handled, even if some of them were rejected.
            Return True
        Catch ex As Exception
            ' An exception outside the files, such as reading the definitions, ends the run here. One
            ' in a file is logged in the loop, and that file is still moved to backup.
            Call subWriteLog(New String() {"subImportFileGateway Exception", ex.Message})
        End Try
    End Function
#End Region
End Class
