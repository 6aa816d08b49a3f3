' Writes database rows out to fixed-format files and stores a MAC for inserted or updated message
' rows. DB2File loads rows with DB2Table, lets an optional validator and fixed field values adjust
' each row, and splits the rows into batches when the file definition's LineCount is exceeded. For
' each batch it builds the header, footer and a unique file name, picks the folder from sFileCode,
' writes the file, and only then saves the rows back with Table2DB and logs the result.
' ExecuteSQLCI and ExecuteSQLCI_LETTER run an insert or update for one row, creating MSG_KEY and
' SERIAL_NO on insert. They then compute a MAC over the message and status fields and write it to
' TBLTRANSACTIONMSG_ORG. All of them rely on the shared _TRX_DATE, the path settings and objCom.
#Region "Imports"

Imports System.IO
Imports System.Data.SqlClient
Imports DBTools
Imports Common.CommonUsing

#End Region 'Imports

Partial Public Class clsGWCITAD

#Region "variable"


#End Region 'variable

#Region "Ham Truyen Thong"

#Region "Log Action"


    ''' <summary>
    ''' iInsert 0 returns 0 without touching the database, 1 takes the insert path with key
    ''' generation, and any other value builds an update from PK, sWhere and sUpdateFields. After
    ''' any successful write the MAC is refreshed. Returns the affected count, or -1 on failure. If
    ''' an exception is caught it returns iRet, which is 0 before the write and the record count
    ''' after it.
    ''' </summary>
    Private Function ExecuteSQLCI(ByVal dr As DataRow, ByVal PK() As String, ByVal iInsert As Integer, ByVal sWhere As String, ByVal objDAL As DAL, ByVal sUpdateFields() As String) As Integer
        Dim iRet As Integer = 0
        Dim sSQL As String
        Dim sMAC As String
        Dim sMsg As String
        Dim sType As String
        Try
            If iInsert = 0 Then
                Return 0
            ElseIf iInsert = 1 Then
                sType = "O"
                ' Characters 3 to 5 of gBANK_CODE decide whether a serial number is generated and
                ' pushed to the related TRX record. When they equal "101", SERIAL_NO must already
                ' be in dr, or the empty check below returns -1. A code shorter than 5 characters
                ' throws here, and the catch makes the call return 0.
                If gBANK_CODE.Substring(2, 3) <> "101" Then
                    dr("SERIAL_NO") = objCom.fcnCreateSerialNo(_TRX_DATE, objDAL, False)
                    subUpdateSerialNo2TRX(CStr(dr("RELATION_NO")), BankID2BankCode(obj2String(dr("O_CI_ID"))), CStr(dr("TRX_DATE")), CStr(dr("SERIAL_NO")))
                End If
                ' The key comes from type "O", the first two characters of the service code for
                ' Trx_Type, and the two-digit year, e.g. 2024 gives "24". A service code shorter
                ' than 2 characters throws and the call returns 0.
                dr("MSG_KEY") = objCom.fcnCreateKey(sType, fcnGetServiceCode(objDAL, CStr(dr("Trx_Type"))).ToString().Trim().Substring(0, 2).Trim, Now.Year.ToString().Substring(2, 2).Trim, objDAL, False)
                If obj2String(dr("MSG_KEY")).Trim() = "" Or obj2String(dr("SERIAL_NO")).Trim() = "" Then
                    Return -1
                End If
                ' The insert is built from the whole row, so MSG_KEY and SERIAL_NO must be set on
                ' dr before this line.
                sSQL = subDataRow2InsertSql(dr.Table.TableName, dr)
            Else
                sSQL = subDataRow2UpdateSql(dr.Table.TableName, dr, PK, sWhere, sUpdateFields)
            End If
            ' A negative count from ExecNonQueryRecord means the statement failed. No MAC is
            ' written in that case.
            iRet = objDAL.ExecNonQueryRecord(sSQL, False)
            If iRet < 0 Then
                subWriteLog("ExecuteSQLCI ExecNonQueryRecord False:", sSQL)
                Return -1
            Else
                sMsg = objCom.fcnMakeMessage(obj2String((dr("MSG_KEY"))), objDAL)
                ' The MAC input is the stored message for the key, followed by status, process,
                ' approver id and approval time, joined with no separators. Any change to these
                ' columns after this point makes the stored MAC stale.
                sMsg = sMsg & obj2String(dr("TRX_STATUS")) & obj2String(dr("PROCESS")) & obj2String(dr("APPR_IN_ID")) & obj2String(dr("APPR_IN_TIME"))
                sMAC = objCom.fcnCreateMAC(sMsg)
                ' Single quotes are doubled so the MAC and key stay inside their SQL string
                ' literals.
                sSQL = "UPDATE TBLTRANSACTIONMSG_ORG SET MAC = '" & Replace(sMAC, "'", "''") & "' WHERE MSG_KEY = '" & Replace(obj2String((dr("MSG_KEY"))), "'", "''") & "'"
                If objDAL.ExecNonQuery(sSQL, False) Then
                    Return iRet
                Else
                    subWriteLog("ExecuteSQLCI ExecNonQuery False:", sSQL)
                    Return -1

                End If
            End If
        Catch ex As Exception
            ' The exception is only logged. The caller sees iRet, not -1.
            subWriteLog("ExecuteSQLCI Exception", iRet, ex.Message)
        End Try
        Return iRet
    End Function

    ''' <summary>
    ''' Unlike ExecuteSQLCI, the serial number is always generated, the key comes from
    ''' fcnCreateKeyLetter without a type letter, and the TRX record is updated only after both
    ''' values are non-empty. The MAC is refreshed only after inserts, so a successful update
    ''' returns its count with the MAC left unchanged.
    ''' </summary>
    Private Function ExecuteSQLCI_LETTER(ByVal dr As DataRow, ByVal PK() As String, ByVal iInsert As Integer, ByVal sWhere As String, ByVal objDAL As DAL, ByVal sUpdateFields() As String) As Integer
        Dim iRet As Integer = 0
        Dim sSQL As String
        Dim sMAC As String
        Dim sMsg As String
        Try
            If iInsert = 0 Then
                Return 0
            ElseIf iInsert = 1 Then
                dr("MSG_KEY") = objCom.fcnCreateKeyLetter(fcnGetServiceCode(objDAL, CStr(dr("Trx_Type"))).ToString().Trim().Substring(0, 2).Trim, Now.Year.ToString().Substring(2, 2).Trim, objDAL, False)
                dr("SERIAL_NO") = objCom.fcnCreateSerialNoLetter(_TRX_DATE, objDAL, False)
                If obj2String(dr("MSG_KEY")).Trim() = "" Or obj2String(dr("SERIAL_NO")).Trim() = "" Then
                    Return -1
                Else
                    subUpdateSerialNo2TRX(CStr(dr("RELATION_NO")), BankID2BankCode((obj2String(dr("O_CI_ID")))), CStr(dr("TRX_DATE")), CStr(dr("SERIAL_NO")))
                End If
                sSQL = subDataRow2InsertSql(dr.Table.TableName, dr)
            Else
                sSQL = subDataRow2UpdateSql(dr.Table.TableName, dr, PK, sWhere, sUpdateFields)
            End If

            iRet = objDAL.ExecNonQueryRecord(sSQL, False)
            If iRet < 0 Then
                subWriteLog("ExecuteSQLCI_LETTER ExecNonQueryRecord False:", sSQL)
                Return -1
            Else
                ' Updates skip this block and fall through to the final Return iRet.
                If iInsert = 1 Then
                    sMsg = objCom.fcnMakeMessage(obj2String((dr("MSG_KEY"))), objDAL)
                    sMsg = sMsg & obj2String(dr("TRX_STATUS")) & obj2String(dr("PROCESS")) & obj2String(dr("APPR_IN_ID")) & obj2String(dr("APPR_IN_TIME"))
                    sMAC = objCom.fcnCreateMAC(sMsg)
                    sSQL = "UPDATE TBLTRANSACTIONMSG_ORG SET MAC = '" & Replace(sMAC, "'", "''") & "' WHERE MSG_KEY = '" & Replace(obj2String((dr("MSG_KEY"))), "'", "''") & "'"
                    If objDAL.ExecNonQuery(sSQL, False) Then
                        Return iRet
                    Else
                        subWriteLog("ExecuteSQLCI_LETTER ExecNonQuery False:", sSQL)
                        Return -1
                    End If

                End If
            End If
        Catch ex As Exception
            subWriteLog("ExecuteSQLCI_LETTER Exception", iRet, ex.Message)
        End Try
        Return iRet
    End Function

#End Region 'Log Action

#Region "sap dang set tu database sang ghi file"

    ''' <summary>
    ''' sFileCode selects the file definition, the output folder and the service code. sFreeText and
    ''' sFieldNameNumber feed the file name format. sUpdateField and sValue are parallel arrays of
    ''' column names and values that are set on every row before writing. Errors are logged and
    ''' never raised to the caller.
    ''' </summary>
    Private Sub DB2File(ByVal sTableName As String, ByVal sPrimarykey() As String, ByVal sWhere As String, ByVal ValidateFunction As fcnIsvalidate, ByVal sUpdateField() As String, ByVal sValue() As String, ByVal objDALTable As DAL, ByVal objDALFileDefine As DAL, ByVal ExecuteSQLFunction As ExecuteSQLDelegate, ByVal sFileCode As String, Optional ByVal sFreeText As String = "", Optional ByVal sFieldNameNumber As String = Nothing)

        Dim dtData As DataTable = Nothing
        Dim dtDB As DataTable
        Dim dtFileDefine As DataTable
        Dim QuantityProcess As Integer
        Dim QuantityProcessTotal As Integer
        Dim ErrorCode As Integer
        Dim row As DataRow
        Dim iInsert As Integer
        Dim iUpdate As Integer
        Dim iIgnore As Integer

        Dim fileProcess As New FileProcessing
        Dim sFileNameNew As String = ""
        Dim i As Integer
        Dim CountTime As Integer = 0
        Dim sPosNumber As String = ""
        Dim sSeq As String = ""
        Dim sHead As String
        Dim sFoot As String
        Dim sFinalFileName As String

        Dim FileServiceName As String
        Dim FileNameTemp As String
        Dim sPrevFileName As String = ""
        Dim sSplitter As String
        Dim MServiceCode As String = ""
        Try
            fileProcess.ConvertTYpeToFile = _CONVERT_INCOMING_UNICODE
            If sFreeText = Nothing Then sFreeText = ""

            ' When no definition is found the error is logged. An empty definition returns
            ' silently.
            dtFileDefine = fileProcess.fcnGetFileDefineTable("1", objDALFileDefine, sFileCode)
            If dtFileDefine Is Nothing Then
                subWriteLog("Gateway", "Không tìm được Danh sách file Output : " & sFileCode)
                Return
            ElseIf dtFileDefine.Rows.Count <= 0 Then
                Return
            End If

            dtDB = DB2Table(sTableName, sWhere, objDALTable)

            ' The validator is called once per row with sSeq reset to "", while sPosNumber is not
            ' reset between rows.
            If ValidateFunction Is Nothing = False Then
                For i = 0 To dtDB.Rows.Count - 1
                    sSeq = ""
                    ValidateFunction(dtDB.Rows(i), sSeq, sPosNumber, objDALTable, objDALFileDefine)

                Next
            End If
            ' The caller's sUpdateField array is uppercased in place. A Nothing entry in sValue
            ' leaves that column unchanged. sValue must be at least as long as sUpdateField.
            If sUpdateField Is Nothing = False Then
                For i = 0 To dtDB.Rows.Count - 1
                    For j As Integer = 0 To sUpdateField.Length - 1
                        sUpdateField(j) = sUpdateField(j).ToUpper()
                        If sValue(j) Is Nothing = False Then
                            dtDB.Rows(i).Item(sUpdateField(j)) = sValue(j)
                        End If
                    Next
                Next
            End If

            If dtDB Is Nothing Then
                Return
            ElseIf dtDB.Rows.Count <= 0 Then
                Return
            End If
            sSplitter = fileProcess.GetFormatSplitter()
            ' An empty or non-numeric LineCount leaves QuantityProcessTotal at 0, and all rows
            ' then go into a single file.
            If obj2String(dtFileDefine.Rows(0).Item("LineCount")) <> "" Then
                If IsNumeric(obj2String(dtFileDefine.Rows(0).Item("LineCount"))) Then
                    QuantityProcessTotal = Val(obj2String(dtFileDefine.Rows(0).Item("LineCount")))
                End If
            End If
            ' Batching happens only when the row count exceeds the limit. For example, 250 rows
            ' with a LineCount of 100 give files of 100, 100 and 50 rows. Exactly 100 rows take
            ' the single-file branch.
            If QuantityProcessTotal <> 0 And dtDB.Rows.Count > QuantityProcessTotal Then
                QuantityProcess = 0
                If dtData Is Nothing Then
                    ' Copy then Clear keeps dtDB's columns in dtData with no rows, so rows can be
                    ' added batch by batch.
                    dtData = dtDB.Copy()
                End If
                dtData.Clear()

                If bWRITE_LOG Then subWriteLog("Gateway 2 File begin ", dtDB.Rows.Count.ToString())
                For i = 0 To dtDB.Rows.Count - 1
                    Threading.Thread.Sleep(1)
                    row = dtData.NewRow()
                    row.ItemArray = dtDB.Rows(i).ItemArray
                    dtData.Rows.Add(row)
                    QuantityProcess = QuantityProcess + 1

                    ' A batch is flushed when it reaches the limit or at the last row, so the
                    ' final partial batch is also written.
                    If QuantityProcess = QuantityProcessTotal Or i = dtDB.Rows.Count - 1 Then

                        ' The header and footer receive the bank code, the number of rows in this
                        ' batch and the transaction date.
                        sHead = fileProcess.MakeValueFromFormat(obj2String(dtFileDefine.Rows(0).Item("Header")), sSplitter, _BANK_CODE, QuantityProcess, String2Date(_TRX_DATE))
                        sFoot = fileProcess.MakeValueFromFormat(obj2String(dtFileDefine.Rows(0).Item("Footer")), sSplitter, _BANK_CODE, QuantityProcess, String2Date(_TRX_DATE))
                        ' The numeric value fed into the file name comes from the first row's
                        ' sFieldNameNumber column. It is 0 when no column is given or the value is
                        ' not numeric.
                        If sFieldNameNumber Is Nothing Then
                            ErrorCode = 0
                        ElseIf IsNumeric(obj2String(dtData.Rows(0).Item(sFieldNameNumber))) Then
                            ErrorCode = Val(obj2String(dtData.Rows(0).Item(sFieldNameNumber)))
                        Else
                            ErrorCode = 0
                        End If


                        FileNameTemp = sPrevFileName
                        ' The name's time part is the transaction date plus the current HHmmss, so
                        ' two batches in the same second can produce the same name.
                        FileServiceName = fileProcess.MakeValueFromFormat(obj2String(dtFileDefine.Rows(0).Item("FileNameFormat")), sSplitter, sFreeText, ErrorCode, String2DateTime(_TRX_DATE & Date.Now.ToString("HHmmss")))

                        ' If the name matches the previous batch's name, wait 1.5 seconds and
                        ' rebuild it. If it still matches, append a counter, e.g. X, X(1), X(2).
                        ' The counter resets whenever the names differ.
                        If FileNameTemp = FileServiceName Then
                            Threading.Thread.Sleep(1500)
                            FileServiceName = fileProcess.MakeValueFromFormat(obj2String(dtFileDefine.Rows(0).Item("FileNameFormat")), sSplitter, sFreeText, ErrorCode, String2DateTime(_TRX_DATE & Date.Now.ToString("HHmmss")))
                        End If

                        If FileNameTemp = FileServiceName Then
                            CountTime = CountTime + 1
                            sFileNameNew = FileServiceName & "(" & CountTime & ")"
                        Else
                            sFileNameNew = FileServiceName
                            CountTime = 0
                        End If
                        sPrevFileName = FileServiceName




                        sFinalFileName = _PATH_FILE_INCOMING & "\" & _TRX_DATE & "\" & sFileNameNew

                        ' For these incoming codes, a 13-character name drops the character at
                        ' index 11, e.g. ABCDEFGHIJKLM becomes ABCDEFGHIJKM. Both the path and the
                        ' FILE_NAME column use the shortened name.
                        If sFileCode = "01GWINC" Or sFileCode = "02CIINC" Or sFileCode = "03CIINC" Then ' nhan gw tu IBPS ve
                            MServiceCode = "03"

                            If sFileNameNew.Length = 13 Then
                                sFileNameNew = sFileNameNew.Substring(0, 11) & sFileNameNew.Substring(12, 1)
                            End If
                            sFinalFileName = _PATH_FILE_INCOMING & "\" & _TRX_DATE & "\" & sFileNameNew
                        ElseIf sFileCode = "02CIOCS" Or sFileCode = "01CIOCS" Then
                            MServiceCode = "01"
                        ElseIf sFileCode = "01GTWOCR" Then

                            MServiceCode = "02"
                            ' Only 01GTWOCR writes to the outgoing response folder.
                            sFinalFileName = _PATH_FILE_OUTGOING_RESPONSE & "\" & _TRX_DATE & "\" & sFileNameNew
                        Else
                            MServiceCode = "04"
                            sFinalFileName = _PATH_FILE_INCOMING & "\" & _TRX_DATE & "\" & sFileNameNew
                        End If

                        ' The file name is stored in FILE_NAME_RESULT for 01GTWOCR and in
                        ' FILE_NAME otherwise, so the matching column must exist in the table.
                        For iTemp As Integer = 0 To dtData.Rows.Count - 1
                            If sFileCode = "01GTWOCR" Then
                                dtData.Rows(iTemp)("FILE_NAME_RESULT") = sFileNameNew
                            Else
                                dtData.Rows(iTemp)("FILE_NAME") = sFileNameNew
                            End If
                            ' "00" is appended to AMOUNT as text, e.g. 1500 becomes 150000. This
                            ' happens before both the file write and Table2DB, so the saved row
                            ' also carries the suffixed value.
                            If sFileCode = "02CIINC" Or sFileCode = "03CIINC" Then
                                If dtData.Rows(iTemp).Table.Columns.Contains("AMOUNT") Then
                                    If dtData.Rows(iTemp)("AMOUNT") Is DBNull.Value = False Then
                                        dtData.Rows(iTemp)("AMOUNT") = dtData.Rows(iTemp)("AMOUNT").ToString().Trim() & "00"
                                    End If
                                End If
                            End If
                        Next

                        ' A non-zero result means the file was not written. Those rows are then
                        ' neither saved back nor logged as processed.
                        If fileProcess.DataTable2File(objDALFileDefine, dtData, dtFileDefine, sFinalFileName, sHead, sFoot) <> 0 Then
                            subWriteLog("Gateway", "DB2File", sFileNameNew, fileProcess.FileErrorCode.getErrorMsg())
                        Else
                            Table2DB(dtData, sPrimarykey, Nothing, objDALTable, objDALFileDefine, Nothing, iInsert, iUpdate, iIgnore, sUpdateField)
                            ' Same mapping as above: 03 for incoming, 01 for CIOCS, 02 for the
                            ' response file and 04 for the rest.
                            If sFileCode = "01GWINC" Or sFileCode = "02CIINC" Or sFileCode = "03CIINC" Then
                                MServiceCode = "03"
                            ElseIf sFileCode = "02CIOCS" Or sFileCode = "01CIOCS" Then
                                MServiceCode = "01"
                            ElseIf sFileCode = "01GTWOCR" Then
                                MServiceCode = "02"
                            Else
                                MServiceCode = "04"
                            End If ' nhan gw tu IBPS ve
                            ' iInsert + iUpdate is passed as both counts, with 0 in the count slot
                            ' that follows them.
                            fcnWriteLogProcessResult(_PATH_FILE_OUTGOING, objDALTable, sFileNameNew, _TRX_DATE, "02", MServiceCode, iInsert + iUpdate, iInsert + iUpdate, 0, "", "")

                        End If

                        ' Resetting the counter and clearing dtData starts the next batch empty.
                        ' sPrevFileName carries over so the next name can be compared.
                        QuantityProcess = 0
                        dtData.Clear()
                    End If
                Next
            Else
                ' In the single-file branch, the header and footer get the total row count.
                sHead = fileProcess.MakeValueFromFormat(obj2String(dtFileDefine.Rows(0).Item("Header")), sSplitter, _BANK_CODE, dtDB.Rows.Count, String2Date(_TRX_DATE))
                sFoot = fileProcess.MakeValueFromFormat(obj2String(dtFileDefine.Rows(0).Item("Footer")), sSplitter, _BANK_CODE, dtDB.Rows.Count, String2Date(_TRX_DATE))

                If sFieldNameNumber Is Nothing Then
                    ErrorCode = 0
                ElseIf IsNumeric(obj2String(dtDB.Rows(0).Item(sFieldNameNumber))) Then
                    ErrorCode = Val(obj2String(dtDB.Rows(0).Item(sFieldNameNumber)))
                Else

                    ErrorCode = 0
                End If

                ' sFileNameNew is still empty at this point, so the counter suffix applies only if
                ' the format yields an empty name. No 1.5-second retry is done in this branch.
                FileNameTemp = sFileNameNew
                FileServiceName = fileProcess.MakeValueFromFormat(obj2String(dtFileDefine.Rows(0).Item("FileNameFormat")), sSplitter, sFreeText, ErrorCode, String2DateTime(_TRX_DATE & Date.Now.ToString("HHmmss")))

                If FileNameTemp = FileServiceName Then
                    CountTime = CountTime + 1
                    sFileNameNew = FileServiceName & "(" & CountTime & ")"
                Else
                    sFileNameNew = FileServiceName
                    CountTime = 0
                End If

                sFinalFileName = _PATH_FILE_INCOMING & "\" & _TRX_DATE & "\" & sFileNameNew

                sFinalFileName = _PATH_FILE_INCOMING & "\" & _TRX_DATE & "\" & sFileNameNew
                If sFileCode = "01GWINC" Or sFileCode = "02CIINC" Or sFileCode = "03CIINC" Then ' nhan gw tu IBPS ve
                    MServiceCode = "03"
                    If sFileNameNew.Length = 13 Then
                        sFileNameNew = sFileNameNew.Substring(0, 11) & sFileNameNew.Substring(12, 1)
                    End If
                    sFinalFileName = _PATH_FILE_INCOMING & "\" & _TRX_DATE & "\" & sFileNameNew
                ElseIf sFileCode = "02CIOCS" Or sFileCode = "01CIOCS" Then
                    MServiceCode = "01"
                ElseIf sFileCode = "01GTWOCR" Then
                    MServiceCode = "02"
                    sFinalFileName = _PATH_FILE_OUTGOING_RESPONSE & "\" & _TRX_DATE & "\" & sFileNameNew
                Else
                    MServiceCode = "04"
                    sFinalFileName = _PATH_FILE_INCOMING & "\" & _TRX_DATE & "\" & sFileNameNew
                End If

                ' Applies the same file-name stamping and AMOUNT suffix as the batch loop,
                ' directly on dtDB.
                For iTemp As Integer = 0 To dtDB.Rows.Count - 1
                    If sFileCode = "01GTWOCR" Then
                        dtDB.Rows(iTemp)("FILE_NAME_RESULT") = sFileNameNew
                    Else
                        dtDB.Rows(iTemp)("FILE_NAME") = sFileNameNew
                    End If

                    If sFileCode = "02CIINC" Or sFileCode = "03CIINC" Then
                        If dtDB.Rows(iTemp).Table.Columns.Contains("AMOUNT") Then
                            If dtDB.Rows(iTemp)("AMOUNT") Is DBNull.Value = False Then
                                dtDB.Rows(iTemp)("AMOUNT") = dtDB.Rows(iTemp)("AMOUNT").ToString().Trim() & "00"
                            End If
                        End If
                    End If
                Next

                If fileProcess.DataTable2File(objDALFileDefine, dtDB, dtFileDefine, sFinalFileName, sHead, sFoot) <> 0 Then
                    subWriteLog("Gateway", "DB2File", sFileNameNew, fileProcess.FileErrorCode.getErrorMsg())
                Else
                    ' Rows are saved back only after the file is written successfully. The insert
                    ' and update counts from Table2DB feed the process log below.
                    Table2DB(dtDB, sPrimarykey, Nothing, objDALTable, objDALFileDefine, Nothing, iInsert, iUpdate, iIgnore, sUpdateField)
                    If sFileCode = "01GWINC" Or sFileCode = "02CIINC" Or sFileCode = "03CIINC" Then
                        MServiceCode = "03"
                    ElseIf sFileCode = "02CIOCS" Or sFileCode = "01CIOCS" Then
                        MServiceCode = "01"
                    ElseIf sFileCode = "01GTWOCR" Then
                        MServiceCode = "02"
                    Else
                        MServiceCode = "04"
                    End If ' nhan gw tu IBPS ve

                    fcnWriteLogProcessResult(_PATH_FILE_OUTGOING, objDALTable, sFileNameNew, _TRX_DATE, "02", MServiceCode, iInsert + iUpdate, iInsert + iUpdate, 0, "", "")

                End If
            End If
            If bWRITE_LOG Then subWriteLog("Gateway 2 File end ", dtDB.Rows.Count.ToString())
        Catch ex As Exception
            ' Any failure, including one partway through the batches, stops further batches. Files
            ' already written stay in place.
            subWriteLog("clsGWCITAD.DB2File", ex.Message)

        End Try

    End Sub

#End Region 'sap dang set tu database sang ghi file

#End Region  'Ham Truyen Thong

End Class 'clsGWCITAD
