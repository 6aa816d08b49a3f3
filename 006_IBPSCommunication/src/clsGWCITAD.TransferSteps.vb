' Imports files from the outgoing folder and pairs database tables for clsGWCITAD.
' subImportFileGateway_Auto reads each file into a DataTable through FileProcessing, adjusts
' AMOUNT, stores the rows with Table2DB, and writes response files, result logs and error detail
' before moving the file to backup. Each of the other methods builds a WHERE clause from _TRX_DATE
' and the bank settings. It passes that clause, with validators, key columns and a map table, to
' DB2DB, DB2DB_ADD or DB2DB_RescodeCI2GW. The source and target pairs are TBLIMPORT with
' TBLTRANSACTIONMSG_GTW, TBLTRANSACTIONMSG_GTW with TBLTRANSACTIONMSG_ORG, and
' TBLTRANSACTIONMSG_ORG with TBLTRANSACTIONMSG_GTW.
Option Strict Off
Option Explicit On
Imports System
Imports System.Data
Imports DBTools
Imports Common.CommonUsing
Partial Public Class clsGWCITAD
#Region "Declaration"
#End Region


#Region "Public Variable"

    'Neu file uutgoing la Unicode, thi gia tri nay = 0 (False)
#End Region

    ''' <summary>
    ''' This imports every file in the outgoing folder, writes response files and result logs, then
    ''' moves each file to backup. An error in one file is logged, that file is still moved to
    ''' backup and the next file is read. The result is True once the folder has been read.
    ''' </summary>
    Private Function subImportFileGateway_Auto(ByVal objDALFileDefine As DAL, ByVal objDALTable As DAL) As Boolean
        'Neu thu muc rong thi thoat thu tuc
        Dim oFileProcessing As New FileProcessing
        ' With no type given and Option Strict Off, these counters are Object. They are reset for
        ' each file before it is read.
        Dim iFileRecord, iFileRecordError, iFileRecordOK
        iFileRecord = 0
        iFileRecordError = 0
        iFileRecordOK = 0
        Dim dsFile As New Data.DataTable
        Dim dtFileDefineTable As DataTable
        Dim sHeader As String, sMac As String, sReFileName As String
        Dim strFileFullPath As String, strFileList() As String, strFilename As String
        Dim sFooter, sInputSource As String, iLineCount As Integer
        ' Keys for storing the imported rows. The second set is for the error detail rows written
        ' after them.
        Dim PrimaryKeys() As String = {"RELATION_NO", "O_CI_CODE", "TRX_DATE", "TYPE_FLAG"}
        Dim PrimaryKeysResult() As String = {"FILE_NAME", "TRX_DATE", "LINEPOSITION", "ProcessingTime"}
        sHeader = ""
        sFooter = ""
        sMac = ""
        iLineCount = 0

        ' A missing folder leaves the result at its default of False, and nothing is logged.
        If Not System.IO.Directory.Exists(_PATH_FILE_OUTGOING_APP) Then
            Exit Function
        End If
        Try
            '1.Read Data From File

            If _IMPORTSTYLE = ImportExportStyle.NewStyle21 Then
                ' The import style picks the input source code. The code chooses the file
                ' definition and how AMOUNT is adjusted below: "02" drops the last two characters,
                ' "01" strips leading zeros, and "00" leaves the value unchanged.
                sInputSource = "00"
            ElseIf _IMPORTSTYLE = ImportExportStyle.NewStyle Then
                sInputSource = "01"
            Else
                sInputSource = "02"
            End If

            dtFileDefineTable = oFileProcessing.fcnGetFileDefineTable("0", objDALFileDefine, sInputSource)

            ' A missing definition table and an empty one get the same log entry, and both return
            ' False before any file is touched.
            If dtFileDefineTable Is Nothing Then
                subWriteLog(New String() {"subImportFileGateway_Auto", "Không thấy định nghĩa File input"})
                subImportFileGateway_Auto = False
                Exit Function
            End If
            If dtFileDefineTable.Rows.Count = 0 Then
                subWriteLog(New String() {"subImportFileGateway_Auto", "Không thấy định nghĩa File input"})
                subImportFileGateway_Auto = False
                Exit Function
            End If
            Dim i As Integer
            Dim strArr() As String
            ' GetFiles returns full paths for files at the top level of the folder only.
            ' Subfolders are not read.
            strFileList = System.IO.Directory.GetFiles(_PATH_FILE_OUTGOING_APP)
            If strFileList.Length > 0 Then
                ' flagImportSTP is set only when the folder holds at least one file.
                flagImportSTP = 1
                For i = 0 To strFileList.Length - 1
                    Try
                    iFileRecord = 0
                    iFileRecordOK = 0
                    iFileRecordError = 0
                    strFileFullPath = strFileList(i).Trim
                    ' The file name is taken as the text after the last backslash or separator.
                    strArr = strFileFullPath.Trim.Split("\"c, System.IO.Path.DirectorySeparatorChar)
                    strFilename = strArr(strArr.Length - 1).Trim
                    sReFileName = strFilename
                    strArr = Nothing
                    ' If a listed file is gone by the time it is checked, the whole function
                    ' returns False. Later files are then not read, and this file is not moved to
                    ' backup.
                    If Not fcnCheckExitsFile(strFileFullPath) Then
                        subWriteLog(New String() {"subImportFileGateway_Auto", fcnGetMessage("msgFileNotFound")})
                        subImportFileGateway_Auto = False
                        Exit Function
                    End If

                    ' A new data table is made for each file, but dsFile is shared by all files
                    ' and is only cleared at the end of each pass.
                    Dim dtFileTempData As New Data.DataTable
                    sHeader = ""
                    sFooter = ""
                    sMac = ""
                    iLineCount = 0
                    System.Threading.Thread.Sleep(1)
                    ' The Unicode conversion setting is applied again before each file is read.
                    oFileProcessing.ConvertTYpeFromFile = _CONVERT_OUTGOING_UNICODE
                    Dim iResult As Integer
                    ' File2DataTable fills dtFileTempData and dsFile. It uses the definition
                    ' table, the MAC check setting and _TRX_DATE. iLineCount, as left after the
                    ' call, is taken below as the file's record count.
                    iResult = oFileProcessing.File2DataTable(objDALFileDefine, _
                                                          strFileFullPath, _
                                                          dtFileTempData, _
                                                          dtFileDefineTable, _
                                                          sHeader, _
                                                          sFooter, _
                                                          sMac, _
                                                          iLineCount, _
                                                          _ALLOW_CHECK_MAC, _
                                                          dsFile, _
                                                          _TRX_DATE)
                    Dim sCurDateTime As String
                    ' One timestamp is shared by the result log, FileProcessingTime and
                    ' ProcessingTime, so all of them for one file match.
                    sCurDateTime = Date.Now.ToString(C_DATETIMEFORMAT)
                    ' A result of 0 is the only one that stores rows. Any other value takes the
                    ' error branch.
                    Select Case iResult

                        Case 0
                            ' The column is added when the file definition does not give it, so
                            ' the assignment in the loop cannot fail on a missing column.
                            If Not dtFileTempData.Columns.Contains("FileProcessingTime") Then
                                TableAddColumn(dtFileTempData, "FileProcessingTime", GetType(String), 14, True, "FileProcessingTime")
                            End If
                            For iCounter = 0 To dtFileTempData.Rows.Count - 1
                                ' Only the bare file name is stored, not the folder path.
                                dtFileTempData.Rows(iCounter)("FILE_NAME") = strFilename
                                dtFileTempData.Rows(iCounter)("FileProcessingTime") = sCurDateTime
                                If (sInputSource = "02") Then
                                    If (dtFileTempData.Columns.Contains("AMOUNT")) Then
                                        If (Not dtFileTempData.Rows(iCounter)("AMOUNT") Is System.DBNull.Value) Then
                                            Dim sValue As String = dtFileTempData.Rows(iCounter)("AMOUNT").ToString.Trim()
                                            ' A value shorter than two characters becomes empty. The
                                            ' last two are dropped as the minor unit, so "150000"
                                            ' becomes "1500".
                                            Dim sUnitValue As String = sValue.Substring(0, Math.Max(sValue.Length - 2, 0))
                                            dtFileTempData.Rows(iCounter)("AMOUNT") = sUnitValue
                                        End If
                                    End If

                                End If
                                If (sInputSource = "01") Then
                                    If (dtFileTempData.Columns.Contains("AMOUNT")) Then
                                        If (Not dtFileTempData.Rows(iCounter)("AMOUNT") Is System.DBNull.Value) Then
                                            ' A round trip through UInt64 strips leading zeros, so
                                            ' "0001500" becomes "1500". A value that does not
                                            ' parse is left as it is.
                                            Dim uAmount As UInt64
                                            If UInt64.TryParse(obj2String(dtFileTempData.Rows(iCounter)("AMOUNT")), uAmount) Then
                                                dtFileTempData.Rows(iCounter)("AMOUNT") = _
                                                    Convert.ToString(uAmount)
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                            ' The record count comes from the line count reported by the reader,
                            ' not from the number of rows in the table.
                            iFileRecord = iLineCount
                            ' Table2DB checks each row with ValidateGWFromImport and keeps its
                            ' per-row outcome in dsFile. The counts below come from that table.
                            ' For example, 10 lines and 7 rows in dsFile give 7 OK and 3 errors.
                            Table2DB(dtFileTempData, PrimaryKeys, AddressOf ValidateGWFromImport, objDALTable, objDALFileDefine, dsFile)
                            iFileRecordOK = dsFile.Rows.Count
                            iFileRecordError = iFileRecord - iFileRecordOK
                            ' The result log gets status "04" when at least one row counted as OK,
                            ' otherwise "03". Both are written to the response folder.
                            If (iFileRecordOK > 0) Then
                                fcnWriteLogProcessResult(_PATH_FILE_OUTGOING_APP_RESPONSE, objDALTable, strFilename, _TRX_DATE, "04", "01", iFileRecord, iFileRecordError, iFileRecordOK, "", sCurDateTime)
                            Else
                                fcnWriteLogProcessResult(_PATH_FILE_OUTGOING_APP_RESPONSE, objDALTable, strFilename, _TRX_DATE, "03", "01", iFileRecord, iFileRecordError, iFileRecordOK, "", sCurDateTime)
                            End If
                            For iCounter = 0 To dsFile.Rows.Count - 1
                                dsFile.Rows(iCounter)("FILE_NAME") = strFilename
                                ' DataColumnCollection lookups ignore case, so the column added as
                                ' "CREATEDON" satisfies this check and the "CreatedOn" assignment
                                ' on later rows.
                                If Not dsFile.Columns.Contains("CreatedOn") Then
                                    TableAddColumn(dsFile, "CREATEDON", GetType(String), 14, True)
                                End If
                                dsFile.Rows(iCounter)("CreatedOn") = Date.Now.ToString(C_DATETIMEFORMAT)
                                ' An ErrorMsg longer than four characters is treated as text. It
                                ' is appended to MsgContent, and "1XXX" is sent as the code. A
                                ' value of four characters or fewer, such as "0000", is itself
                                ' passed as the code.
                                If obj2String(dsFile.Rows(iCounter)("ErrorMsg")).Length > 4 Then
                                    fcnCreateResponseFile(_TRX_DATE, sReFileName, _PATH_FILE_OUTGOING_APP_RESPONSE, obj2String(dsFile.Rows(iCounter)("MsgContent")) & " " & obj2String(dsFile.Rows(iCounter)("ErrorMsg")), "1XXX")
                                Else
                                    fcnCreateResponseFile(_TRX_DATE, sReFileName, _PATH_FILE_OUTGOING_APP_RESPONSE, obj2String(dsFile.Rows(iCounter)("MsgContent")), obj2String(dsFile.Rows(iCounter)("ErrorMsg")))
                                End If
                            Next
                            ' The table is renamed before the second Table2DB call, which gets no
                            ' validator and no result table. Its rows are stored with the
                            ' FILE_NAME, TRX_DATE, LINEPOSITION and ProcessingTime keys.
                            dsFile.TableName = "FILEERRORDETAIL"
                            If (Not dsFile.Columns.Contains("ProcessingTime")) Then
                                TableAddColumn(dsFile, "ProcessingTime", GetType(String), 14, True, "ProcessingTime")
                            End If
                            For iCounter = 0 To dsFile.Rows.Count - 1
                                dsFile.Rows(iCounter)("ProcessingTime") = sCurDateTime
                            Next
                            Table2DB(dsFile, PrimaryKeysResult, Nothing, objDALTable, objDALFileDefine, Nothing)
                            '7.Write log error
                        Case Else
                            ' On a read failure, the reader's error message goes into a response
                            ' file and into a result log with status "01" and zero counts. The log
                            ' is written to the outgoing folder rather than the response folder,
                            ' and the file is passed to the error folder routine.
                            fcnCreateResponseFile(_TRX_DATE, sReFileName, _PATH_FILE_OUTGOING_APP_RESPONSE, oFileProcessing.FileErrorCode.getErrorMsg, "1XXX")
                            fcnWriteLogProcessResult(_PATH_FILE_OUTGOING_APP, objDALTable, strFilename, _TRX_DATE, "01", "01", 0, 0, 0, oFileProcessing.FileErrorCode.getErrorMsg, sCurDateTime)
                            fcnRemoveFileError(strFilename, _PATH_FILE_OUTGOING_APP, _PATH_FILE_OUTGOING_APP_ERR)
                            subWriteLog(New String() {"subImportFileGateway_Auto", oFileProcessing.FileErrorCode.getErrorMsg})
                    End Select
                    ' Rows are cleared even after a failed read, so the table holds nothing once
                    ' the file is done.
                    If Not dtFileTempData Is Nothing Then
                        dtFileTempData.Rows.Clear()
                    End If
                    Catch exFile As Exception
                        subWriteLog(New String() {"subImportFileGateway_Auto Exception", exFile.Message})
                    End Try
                    ' This runs outside the inner Try, so dsFile is emptied even after an
                    ' exception. The next file's OK count then starts from zero.
                    If Not dsFile Is Nothing Then
                        dsFile.Clear()
                    End If
                    ' Every file that passed the existence check reaches this move, whether its
                    ' read succeeded, failed or threw, including files already sent to the error
                    ' folder.
                    fcnRemoveFileToBackUp(strFilename, _PATH_FILE_OUTGOING_APP, _PATH_FILE_OUTGOING_APP_BACKUP)
                Next
            End If
            ' Reached only when the loop ends. An exception caught by the outer handler leaves the
            ' result False.
            subImportFileGateway_Auto = True
        Catch ex As Exception
            subWriteLog(New String() {"subImportFileGateway_Auto Exception", ex.Message})
        End Try
    End Function
    ''' <summary>
    ''' Pairs TBLIMPORT rows with TBLTRANSACTIONMSG_GTW through DB2DB. The gateway side is keyed on
    ''' TRX_DATE, O_CI_CODE, RELATION_NO and TYPE_FLAG and limited to CHECK_CODE '00' or '01'.
    ''' </summary>
    Private Sub subProcessImPortTrx(ByVal objDAL As DAL, ByVal objDALGW As DAL)
        Dim sTable As String = "TBLIMPORT"
        Dim sWhere As String

        Dim sCITValueColumns() As String = {"F110", "F21", "F12"}
        Dim sGWValueColumns() As String
        Dim sGWValueColumns1() As String

        ' Selects rows not yet marked as imported, whose F12 starts with the transaction date and
        ' whose F21 is the bank code. Unlike the other methods, there is no row cap.
        sWhere = "(import = 0 or import is null) and F12 like '" & _TRX_DATE & "%' AND F21 ='" & gBANK_CODE & "'"
        Try
            'Neu TU Import thi dung transaction loai B (Bo qua tat ca cac table que isVALIDATE tra ve "False")
            DB2DB(sTable, sCITValueColumns, sWhere, AddressOf ValidateIMPORT2GW, _
            New String() {"IMPORT", "F10"}, New String() {"1", Nothing}, _
            objDALGW, AddressOf ExecuteSQL, _
            "TBLTRANSACTIONMSG_GTW", New String() {"TRX_DATE", "O_CI_CODE", "RELATION_NO", "TYPE_FLAG"}, _
            " CHECK_CODE in ('00','01') ", AddressOf ValidateGWFromImport, _
            New String() {"CHECK_CODE"}, New String() {"00"}, _
            objDALGW, AddressOf ExecuteSQL, _
            _MapIMPORT2GWTable, MapTable.MapType.A, objDAL)
        Catch ex As Exception
            subWriteLog(New String() {"subProcessImPortTrx DB2DB", ex.Message})
        Finally
            ' The collection runs whether DB2DB succeeded or threw.
            GC.Collect()
        End Try
    End Sub
    'Lay giao dich CITAD gui vao Gateway qua table temp roi qua table chinh cua gateway
    Private Sub subGateWay2CITAD(ByVal objDAL As DAL, ByVal objDALGW As DAL)

        ' Pairs gateway rows with TBLTRANSACTIONMSG_ORG, keyed on TRX_DATE, O_CI_ID and
        ' RELATION_NO. The validators are ValidateGW2CI and ValidateCIfromGW, and the map is
        ' _MapGW2CITable.
        Dim sTable As String = "TBLTRANSACTIONMSG_GTW"
        Dim sWhere As String
        Dim sCITValueColumns() As String = {"TRX_DATE", "O_CI_CODE", "RELATION_NO", "TYPE_FLAG"}
        Dim sGWValueColumns() As String
        Dim sGWValueColumns1() As String

        ' Rows for the transaction date with CHECK_CODE '00' and OPTIONCODE '0' or null. For any
        ' database type other than "SQL", rownum <= 1000 caps one pass at 1000 rows.
        If Common.CommonUsing.DBType.ToUpper() = "SQL" Then
            sWhere = " TRX_DATE = '" & _TRX_DATE & "' AND CHECK_CODE = '00' AND (OPTIONCODE ='0' OR OPTIONCODE is Null)"
        Else
            sWhere = " TRX_DATE = '" & _TRX_DATE & "' AND CHECK_CODE = '00' AND (OPTIONCODE ='0' OR OPTIONCODE is Null)  AND rownum  <= 1000 "
        End If
        Try
            'Neu TU Import thi dung transaction loai B (Bo qua tat ca cac table que isVALIDATE tra ve "False")
            DB2DB(sTable, sCITValueColumns, sWhere, AddressOf ValidateGW2CI, _
            New String() {"CHECK_CODE", "RESPONSE_CODE", "ERR_MSG"}, New String() {"02", Nothing, Nothing}, _
            objDALGW, AddressOf ExecuteSQL, _
            "TBLTRANSACTIONMSG_ORG", New String() {"TRX_DATE", "O_CI_ID", "RELATION_NO"}, _
            "", AddressOf ValidateCIfromGW, _
            New String() {"GTW_FLAG"}, New String() {"0"}, _
            objDAL, AddressOf ExecuteSQLCI, _
            _MapGW2CITable, MapTable.MapType.A, objDAL)
        Catch ex As Exception
            subWriteLog(New String() {"subGateWay2CITAD DB2DB", ex.Message})
        Finally
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' Same filter and tables as subGateWay2CITAD, but it calls DB2DB_ADD with ValidateADDCIfromGW
    ''' and _MapGWADD2CITable.
    ''' </summary>
    Private Sub subGateWayADD2CITAD(ByVal objDAL As DAL, ByVal objDALGW As DAL)

        Dim sTable As String = "TBLTRANSACTIONMSG_GTW"
        Dim sWhere As String
        Dim sCITValueColumns() As String = {"TRX_DATE", "O_CI_CODE", "RELATION_NO", "TYPE_FLAG"}
        Dim sGWValueColumns() As String
        Dim sGWValueColumns1() As String

        If Common.CommonUsing.DBType.ToUpper() = "SQL" Then
            sWhere = " TRX_DATE = '" & _TRX_DATE & "' AND CHECK_CODE = '00' AND (OPTIONCODE ='0' OR OPTIONCODE is Null)"
        Else
            sWhere = " TRX_DATE = '" & _TRX_DATE & "' AND CHECK_CODE = '00' AND (OPTIONCODE ='0' OR OPTIONCODE is Null) AND rownum  <= 1000 "
        End If
        Try
            'Neu TU Import thi dung transaction loai B (Bo qua tat ca cac table que isVALIDATE tra ve "False")
            DB2DB_ADD(sTable, sCITValueColumns, sWhere, AddressOf ValidateGW2CI, _
            New String() {"CHECK_CODE", "RESPONSE_CODE", "ERR_MSG"}, New String() {"02", Nothing, Nothing}, _
            objDALGW, AddressOf ExecuteSQL, _
            "TBLTRANSACTIONMSG_ORG", New String() {"TRX_DATE", "O_CI_ID", "RELATION_NO"}, _
            "", AddressOf ValidateADDCIfromGW, _
            New String() {"GTW_FLAG"}, New String() {"0"}, _
            objDAL, AddressOf ExecuteSQLCI, _
            _MapGWADD2CITable, MapTable.MapType.A, objDAL)
        Catch ex As Exception
            subWriteLog(New String() {"subGateWayADD2CITAD DB2DB", ex.Message})
        Finally
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' Takes only rows with OPTIONCODE '1', which subGateWay2CITAD does not select. It uses
    ''' ValidateCIfromGW_Auto on the target side.
    ''' </summary>
    Private Sub subGateWay2CITAD_Auto(ByVal objDAL As DAL, ByVal objDALGW As DAL)
        Dim sTable As String = "TBLTRANSACTIONMSG_GTW"
        Dim sWhere As String
        Dim sCITValueColumns() As String = {"TRX_DATE", "O_CI_CODE", "RELATION_NO", "TYPE_FLAG"}
        Dim sGWValueColumns() As String
        Dim sGWValueColumns1() As String

        If Common.CommonUsing.DBType.ToUpper() = "SQL" Then
            sWhere = " TRX_DATE = '" & _TRX_DATE & "' AND CHECK_CODE = '00' AND OPTIONCODE ='1'"
        Else
            sWhere = " TRX_DATE = '" & _TRX_DATE & "' AND CHECK_CODE = '00' AND OPTIONCODE ='1' AND rownum  <= 1000 "
        End If
        Try
            'Neu TU Import thi dung transaction loai B (Bo qua tat ca cac table que isVALIDATE tra ve "False")
            DB2DB(sTable, sCITValueColumns, sWhere, AddressOf ValidateGW2CI, _
            New String() {"CHECK_CODE", "RESPONSE_CODE", "ERR_MSG"}, New String() {"02", Nothing, Nothing}, _
            objDALGW, AddressOf ExecuteSQL, _
            "TBLTRANSACTIONMSG_ORG", New String() {"TRX_DATE", "O_CI_ID", "RELATION_NO"}, _
            "", AddressOf ValidateCIfromGW_Auto, _
            New String() {"GTW_FLAG"}, New String() {"0"}, _
            objDAL, AddressOf ExecuteSQLCI, _
            _MapGW2CITable, MapTable.MapType.A, objDAL)
        Catch ex As Exception
            ' Uses the same log label as subGateWay2CITAD.
            subWriteLog(New String() {"subGateWay2CITAD DB2DB", ex.Message})
        Finally
            GC.Collect()
        End Try
    End Sub
    'Cap nhat ket qua tu CITAD vao Gateway qua table temp roi qua table chinh cua Gateway
    Private Sub RescodeCI2GW(ByVal objDAL As DAL, ByVal objDALGW As DAL)
        ' Pairs TBLTRANSACTIONMSG_ORG rows with gateway rows using map type B. The gateway side is
        ' keyed on TRX_DATE, O_CI_CODE and RELATION_NO and limited to CHECK_CODE '02', '03' or
        ' '04'.
        Dim sTable As String = "TBLTRANSACTIONMSG_ORG"
        Dim sWhere As String
        Dim sCITValueColumns() As String = {"MSG_KEY", "MAC"}
        Dim sGWValueColumns() As String
        Dim sGWValueColumns1() As String

        ' Rows sent by this bank on the transaction date with INPUT_TYPE 'H' or 'M', GTW_FLAG '0'
        ' or null and PROCESS '9'. Two RESPONSE_CODE values are left out. No rownum cap is added
        ' for either database type.
        sWhere = "TRX_DATE = '" & _TRX_DATE & _
        "' AND O_CI_ID = '" & _BANK_ID & _
        "' AND INPUT_TYPE in ('H','M') AND (GTW_FLAG = '0' OR GTW_FLAG is null) AND PROCESS='9' AND  RESPONSE_CODE NOT IN('????','ZZZZ')"

        Try
            'Neu TU Import thi dung transaction loai B (Bo qua tat ca cac table que isVALIDATE tra ve "False")
            DB2DB_RescodeCI2GW(sTable, sCITValueColumns, sWhere, AddressOf ValidateRescodeCI2GW, _
            New String() {"GTW_FLAG"}, New String() {"1"}, _
            objDAL, AddressOf ExecuteSQLCI, _
            "TBLTRANSACTIONMSG_GTW", New String() {"TRX_DATE", "O_CI_CODE", "RELATION_NO"}, _
            "CHECK_CODE in ('02','03','04')", AddressOf ValidateGWFromCI, _
            New String() {"CHECK_CODE", "CREATE_FILE_RESULT_FLAG", "RESPONSE_CODE"}, New String() {Nothing, "0", Nothing}, _
            objDALGW, AddressOf ExecuteSQL, _
            _MapGW2CITable, MapTable.MapType.B, objDAL)
        Catch ex As Exception
            subWriteLog(New String() {"RescodeCI2GW DB2DB", ex.Message})
        Finally
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' Same source filter and tables as CITAD2Gateway, but it calls DB2DB_ADD with
    ''' _MapGWADD2CITable.
    ''' </summary>
    Private Sub CITAD_ADD2Gateway(ByVal objDAL As DAL, ByVal objDALGW As DAL)
        Dim sTable As String = "TBLTRANSACTIONMSG_ORG"
        Dim sWhere As String
        Dim sCITValueColumns() As String = {"MSG_KEY", "MAC"}
        Dim sGWValueColumns() As String
        Dim sGWValueColumns1() As String
        sWhere = ""
        If Common.CommonUsing.DBType.ToUpper() = "SQL" Then
            ' Rows received by this bank from BackDate(_TRX_DATE, iBackDate) onward. '_000'
            ' matches any one character followed by 000. '_____1%' requires a 1 in the sixth
            ' position of TRX_STATUS. PROCESS must be '7' or '11'.
            sWhere = " TRX_DATE >= '" & BackDate(_TRX_DATE, iBackDate) & _
            "' AND R_CI_ID = '" & _BANK_ID & _
            "' AND (GTW_FLAG = '0' or GTW_FLAG is null) AND Response_code like '_000' AND TRX_STATUS like '_____1%' AND Process in ('7','11') "
        Else
            sWhere = " TRX_DATE >= '" & BackDate(_TRX_DATE, iBackDate) & _
            "' AND R_CI_ID = '" & _BANK_ID & _
            "' AND (GTW_FLAG = '0' or GTW_FLAG is null) AND Response_code like '_000' AND TRX_STATUS like '_____1%' AND Process in ('7','11') AND rownum <= 1000 "
        End If
        Try
            'Neu TU Import thi dung transaction loai B (Bo qua tat ca cac table que isVALIDATE tra ve "False")
            DB2DB_ADD(sTable, sCITValueColumns, sWhere, AddressOf ValidateCI2GW, _
            New String() {"GTW_FLAG"}, New String() {"1"}, _
            objDAL, AddressOf ExecuteSQLCI, _
            "TBLTRANSACTIONMSG_GTW", New String() {"O_CI_CODE", "TRX_DATE", "RELATION_NO", "TYPE_FLAG"}, _
            "", AddressOf ValidateGWFromCI, _
            New String() {"CHECK_CODE", "CREATE_FILE_RESULT_FLAG"}, New String() {"05", "0"}, _
            objDALGW, AddressOf ExecuteSQL, _
            _MapGWADD2CITable, MapTable.MapType.B, objDAL)
        Catch ex As Exception
            ' Uses the same log label as CITAD2Gateway.
            subWriteLog(New String() {"CITAD2Gateway DB2DB", ex.Message})
        Finally
            GC.Collect()
        End Try
    End Sub
    'Cap nhat trang thai giao dich CITAD chuyen sang Gateway qua table temp roi qua table chinh cua gateway
    Private Sub CITAD2Gateway(ByVal objDAL As DAL, ByVal objDALGW As DAL)
        ' Uses the same filter as CITAD_ADD2Gateway. It calls DB2DB with _MapGW2CITable and map
        ' type B, and the gateway side is keyed on O_CI_CODE, TRX_DATE, RELATION_NO and TYPE_FLAG.
        Dim sTable As String = "TBLTRANSACTIONMSG_ORG"
        Dim sWhere As String
        Dim sCITValueColumns() As String = {"MSG_KEY", "MAC"}
        Dim sGWValueColumns() As String
        Dim sGWValueColumns1() As String
        sWhere = ""
        If Common.CommonUsing.DBType.ToUpper() = "SQL" Then
            sWhere = " TRX_DATE >= '" & BackDate(_TRX_DATE, iBackDate) & _
            "' AND R_CI_ID = '" & _BANK_ID & _
            "' AND (GTW_FLAG = '0' or GTW_FLAG is null) AND Response_code like '_000' AND TRX_STATUS like '_____1%' AND Process in ('7','11') "
        Else
            ' For any database type other than "SQL", one pass is capped at 1000 rows. The SQL
            ' branch has no cap.
            sWhere = " TRX_DATE >= '" & BackDate(_TRX_DATE, iBackDate) & _
            "' AND R_CI_ID = '" & _BANK_ID & _
            "' AND (GTW_FLAG = '0' or GTW_FLAG is null) AND Response_code like '_000' AND TRX_STATUS like '_____1%' AND Process in ('7','11') AND rownum <= 1000 "
        End If

        Try
            'Neu TU Import thi dung transaction loai B (Bo qua tat ca cac table que isVALIDATE tra ve "False")
            DB2DB(sTable, sCITValueColumns, sWhere, AddressOf ValidateCI2GW, _
            New String() {"GTW_FLAG"}, New String() {"1"}, _
            objDAL, AddressOf ExecuteSQLCI, _
            "TBLTRANSACTIONMSG_GTW", New String() {"O_CI_CODE", "TRX_DATE", "RELATION_NO", "TYPE_FLAG"}, _
            "", AddressOf ValidateGWFromCI, _
            New String() {"CHECK_CODE", "CREATE_FILE_RESULT_FLAG"}, New String() {"05", "0"}, _
            objDALGW, AddressOf ExecuteSQL, _
            _MapGW2CITable, MapTable.MapType.B, objDAL)
        Catch ex As Exception
            subWriteLog(New String() {"CITAD2Gateway DB2DB", ex.Message})
        Finally
            ' Collection runs after both success and failure.
            GC.Collect()
        End Try
    End Sub


End Class
