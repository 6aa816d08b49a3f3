' Turns letter and reply messages stored in gateway tables into output files, and checks letter
' rows before they are used. ReplyGateway2File selects reply rows that have no file yet and passes
' them to LetterDB2File. LetterDB2File loads the rows, runs a per-row validator delegate on each,
' stamps fixed update values, and writes one file or several according to the stored file
' definition. It then writes the stamped rows back and logs a process result.
' fcnCheckLetterDataFormat and fcnValidateLetter check one row's field formats, parties, amount
' and date, returning the failing field and a response code through ByRef arguments.
Imports System.Data.OleDb
Imports DBTools

Imports System.Math
Imports Common.CommonUsing
Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Partial Public Class clsGWCITAD


    ''' <summary>
    ''' Row validator for letters headed to export, with the fcnIsvalidate shape that LetterDB2File
    ''' calls for every row. Besides checking the row, it rewrites RESPONSE_CODE, CHECK_CODE or
    ''' TRX_TYPE in place, so those changes reach the database when the row is written back.
    ''' </summary>
    Private Function ValidateLetterGW2Export( _
   ByVal dr As DataRow _
   , ByRef rescode As String _
   , ByRef sErrorMsg As String _
   , ByVal objDALTable As DAL _
   , ByVal objDALValidate As DAL) As Boolean

        ' Prefix that identifies the row in sErrorMsg; the failing field name and its value are
        ' appended after "Error Field: ".
        Dim sErrorInfo As String = "CI:[" & obj2String(dr("O_CI_CODE")) & "] TRX_DATE: [" & obj2String(dr("TRX_DATE")) & "]SERIAL_NO: [" & obj2String(dr("SERIAL_NO")) & "] Error Field: "

        Dim sFieldName As String

        'Kiem tra chi tiet th giao dien
        If rescode <> "" Then
            ' A response code supplied by the caller marks the row as rejected with CHECK_CODE
            ' "07" before any other check runs. LetterDB2File resets the code to "" before each
            ' call, so this branch does not fire from there.
            dr("RESPONSE_CODE") = rescode
            dr("CHECK_CODE") = "07"
            Return False
        End If
        ' Only rows addressed to this bank pass; any other receiver gets response code 1335.
        If obj2String(dr("R_CI_CODE")) <> _BANK_CODE.Trim Then
            rescode = "1335"
            dr("RESPONSE_CODE") = rescode
            sFieldName = "R_CI_CODE"
            sErrorMsg = sErrorInfo & sFieldName & "[" & obj2String(dr(sFieldName)) & "]"
            Return False
        End If
        ' TRX_TYPE_ORG must hold at least two characters, or Substring throws. For example,
        ' "201234" gives TRX_TYPE "206001", and any other prefix gives "106001".
        If obj2String(dr("TRX_TYPE_ORG")).Substring(0, 2) = "20" Then
            dr("TRX_TYPE") = "206001"
        Else
            dr("TRX_TYPE") = "106001"
        End If


        Return True
    End Function

    ''' <summary>
    ''' Same checks as ValidateLetterGW2Export without the TRX_TYPE mapping; this is the validator
    ''' used for reply rows.
    ''' </summary>
    Private Function ValidateReplyGW2Export( _
   ByVal dr As DataRow _
   , ByRef rescode As String _
   , ByRef sErrorMsg As String _
   , ByVal objDALTable As DAL _
   , ByVal objDALValidate As DAL) As Boolean

        Dim sErrorInfo As String = "CI:[" & obj2String(dr("O_CI_CODE")) & "] TRX_DATE: [" & obj2String(dr("TRX_DATE")) & "]SERIAL_NO: [" & obj2String(dr("SERIAL_NO")) & "] Error Field: "
        Dim sFieldName As String

        'Kiem tra chi tiet th giao dien
        If rescode <> "" Then
            dr("RESPONSE_CODE") = rescode
            dr("CHECK_CODE") = "07"
            Return False
        End If
        If obj2String(dr("R_CI_CODE")) <> _BANK_CODE.Trim Then
            rescode = "1335"
            dr("RESPONSE_CODE") = rescode
            sFieldName = "R_CI_CODE"
            sErrorMsg = sErrorInfo & sFieldName & "[" & obj2String(dr(sFieldName)) & "]"
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Chuyen CITAD Letter tu GTW_LETTER_MESSAGE thanh file
    ''' </summary>
    Private Sub ReplyGateway2File(ByVal objDAL As DAL, ByVal objDALGW As DAL)

        ' Key columns that Table2DB uses to match the stamped rows back to their database records.
        Dim sPrimarykey() As String = {"TRX_DATE", "SERIAL_NO", "O_CI_CODE", "TRX_TYPE"}
        Dim sUpdateField() As String = {"CREATE_FILE_RESULT_FLAG", "FILE_NAME"}
        ' Paired by index with sUpdateField: every selected row gets CREATE_FILE_RESULT_FLAG "1"
        ' and FILE_NAME "". FILE_NAME is overwritten later with the real file name.
        Dim sValue() As String = {"1", ""}
        Try
            ' Selects rows with CHECK_CODE '05' that have not been filed yet (flag '0' or null)
            ' and whose date falls on or after _TRX_DATE moved back iBackDate days. The result
            ' flag set above keeps these rows out of the next run once they are written back.
            LetterDB2File("TBLLETTERMSGX_GTW", sPrimarykey, " CHECK_CODE = '05' and (CREATE_FILE_RESULT_FLAG = '0' or CREATE_FILE_RESULT_FLAG is null) and trx_date >= '" + BackDate(_TRX_DATE, iBackDate) + "'", AddressOf ValidateReplyGW2Export, sUpdateField, sValue, objDALGW, objDAL, AddressOf ExecuteSQL, "06GWIRM", _BANK_CODE)
        Catch ex As Exception
            subWriteLog("Gateway", "LetterGateway2File", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Chuyen CITAD Letter tu GTW_LETTER_MESSAGE thanh file
    ''' </summary>
    Private Sub LetterDB2File(ByVal sTableName As String, _
   ByVal sPrimarykey() As String, _
   ByVal sWhere As String, _
   ByVal ValidateFunction As fcnIsvalidate, _
   ByVal sUpdateField() As String, _
   ByVal sValue() As String, _
   ByVal objDALTable As DAL, _
   ByVal objDALFileDefine As DAL, _
   ByVal ExecuteSQLFunction As ExecuteSQLDelegate, _
   ByVal sFileCode As String, _
   Optional ByVal sFreeText As String = "", _
   Optional ByVal sFieldNameNumber As String = Nothing)


        ' Holds one chunk of rows when the output is split across several files; it stays Nothing
        ' when a single file is written.
        Dim tblDetail As DataTable = Nothing

        Dim numrecord, numrecordUpdatefailed, NumrecordInsertFailed As Integer


        Dim i, j, k, l, lineEachFile, iNo As Integer

        Dim sNewFile, sNewFileName, sLetterType As String
        sNewFile = ""
        Dim iValue As Integer
        Dim objDataFile As New FileProcessing
        Dim dr As DataRow
        lineEachFile = 0
        sLetterType = ""
        iValue = 0
        Dim sRescode As String = ""
        Dim sError As String = ""

        Try
            ' A Nothing free text is turned into "", so the file name format always receives a
            ' string.
            If sFreeText = Nothing Then sFreeText = ""
            ' The first row of the file definition supplies the LineCount, Header, Footer and
            ' FileNameFormat used below. With no definition, nothing is written.
            Dim tblFileDefine As DataTable = objDataFile.fcnGetFileDefineTable("1", objDALFileDefine, sFileCode)

            If tblFileDefine Is Nothing Then
                subWriteLog("Gateway", "Không tìm được Danh sách file Output : " & sFileCode)
                Exit Sub
            End If

            If tblFileDefine.Rows.Count <= 0 Then
                Exit Sub
            End If

            '1. Lay du lieu trong DB
            Dim tblData As DataTable = DB2Table(sTableName, sWhere, objDALTable)


            '3.2 Validate 
            ' 3.2.2
            If Not ValidateFunction Is Nothing Then

                ' The validator's Boolean result is not used here; a row still goes to the file
                ' whatever its checks set. Only the fields the validator changes in the row take
                ' effect. sError is shared across all calls.
                For i = 0 To tblData.Rows.Count - 1
                    sRescode = ""
                    ValidateFunction(tblData.Rows(i), sRescode, sError, objDALTable, objDALFileDefine)
                Next i
            End If
            ' 3.2.3
            If Not sUpdateField Is Nothing Then

                ' The field names in the caller's array are uppercased in place, and that same
                ' array is later passed to Table2DB. A Nothing value leaves that column unchanged.
                For i = 0 To tblData.Rows.Count - 1
                    For j = 0 To sUpdateField.Length - 1
                        sUpdateField(j) = sUpdateField(j).ToUpper
                        If Not sValue(j) Is Nothing Then tblData.Rows(i)(sUpdateField(j)) = sValue(j)
                    Next j
                Next i
            End If
            ' 3.3 Doc cau truc File
            If tblData Is Nothing Then Exit Sub
            If tblData.Rows.Count <= 0 Then Exit Sub

            '3.5 Dua du luu tu table vao file

            Dim sSplitter As String = objDataFile.GetFormatSplitter

            ' LineCount caps how many rows go into one file. A blank or non-numeric value leaves
            ' it at 0, which means no limit.
            If obj2String(tblFileDefine.Rows(0)("LineCount")) <> "" Then
                If IsNumeric(obj2String(tblFileDefine.Rows(0)("LineCount"))) Then
                    lineEachFile = CInt(Val(obj2String(tblFileDefine.Rows(0)("LineCount"))))
                End If
            End If
            ' Splitting happens only when there are more rows than the cap. For example, a cap of
            ' 100 with 250 rows gives files of 100, 100 and 50 rows, while 100 rows or fewer go to
            ' the single-file branch below.
            If lineEachFile <> 0 And tblData.Rows.Count > lineEachFile Then

                l = 0
                ' Copy then Clear keeps the source schema, so the rows added next accept the
                ' source ItemArray values.
                If tblDetail Is Nothing Then tblDetail = tblData.Copy
                tblDetail.Clear()
                For i = 0 To tblData.Rows.Count - 1
                    Threading.Thread.Sleep(1)

                    dr = tblDetail.NewRow
                    dr.ItemArray = tblData.Rows(i).ItemArray
                    tblDetail.Rows.Add(dr)

                    l = l + 1
                    ' A chunk is flushed when it reaches the cap or when the last source row is
                    ' reached. The final, shorter chunk is flushed through the second condition.
                    If l = lineEachFile Or i = tblData.Rows.Count - 1 Then

                        ' Header and footer receive the row count of this chunk, not the total.
                        ' For example, 100 for a full chunk and 50 for the last one above.
                        Dim sHeader As String = objDataFile.MakeValueFromFormat(obj2String(tblFileDefine.Rows(0)("Header")), sSplitter, _BANK_CODE, l, String2Date(_TRX_DATE))
                        Dim sFooter As String = objDataFile.MakeValueFromFormat(obj2String(tblFileDefine.Rows(0)("Footer")), sSplitter, _BANK_CODE, l, String2Date(_TRX_DATE))

                        ' The number passed into the file name comes from sFieldNameNumber in the
                        ' chunk's first row. It is 0 when no field is given or the value is not
                        ' numeric.
                        If sFieldNameNumber Is Nothing Then
                            iNo = 0
                        Else
                            If IsNumeric(obj2String(tblDetail.Rows(0)(sFieldNameNumber))) Then
                                iNo = CInt(Val(obj2String(tblDetail.Rows(0)(sFieldNameNumber))))
                            Else
                                iNo = 0
                            End If
                        End If

                        ' Holds the name built for the previous chunk before any counter suffix
                        ' was added. Nothing for the first chunk, so the first chunk never
                        ' matches.
                        Dim sOldFile As String = sNewFileName

                        ' The time part of the name uses the current clock time to the second, so
                        ' chunks built within the same second can produce the same name.
                        sNewFileName = objDataFile.MakeValueFromFormat(obj2String(tblFileDefine.Rows(0)("FileNameFormat")), sSplitter, sFreeText, iNo, String2DateTime(_TRX_DATE & DateTime.Now.ToString("HHmmss")))
                        ' Only a match with the previous chunk's built name adds a bracketed
                        ' counter. Any other name resets the counter to 0.
                        If sOldFile = sNewFileName Then
                            iValue = iValue + 1
                            sNewFile = sNewFileName & "(" & iValue & ")"
                        Else
                            sNewFile = sNewFileName
                            iValue = 0
                        End If


                        ' This path is rebuilt after the length adjustment below, and that rebuilt
                        ' value is the one used.
                        Dim sFileName As String = _PATH_LETTER_INCOMING & "\" & _TRX_DATE & "\" & sNewFile

                        If sFileCode = "06GWILM" Then
                            sLetterType = "17"

                        ElseIf sFileCode = "06GWIRM" Then
                            sLetterType = "19"
                        End If

                        ' A name of exactly 13 characters loses its twelfth character, keeping
                        ' characters 1 to 11 and the thirteenth. Names of any other length are
                        ' used unchanged.
                        If sNewFile.Length = 13 Then

                            sNewFile = sNewFile.Substring(0, 11) & sNewFile.Substring(12, 1)
                        End If
                        sFileName = _PATH_LETTER_INCOMING & "\" & _TRX_DATE & "\" & sNewFile
                        ' Each row in the chunk records its file name, which is then saved to the
                        ' database by Table2DB.
                        For k = 0 To tblDetail.Rows.Count - 1
                            tblDetail.Rows(k)("FILE_NAME") = sNewFile
                        Next k
                        ' A nonzero return means the file was not written; the rows are then not
                        ' written back, keep their unfiled flag, and can be selected again on a
                        ' later run.
                        If objDataFile.DataTable2File(objDALFileDefine, tblDetail, tblFileDefine, sFileName, sHeader, sFooter) <> 0 Then
                            subWriteLog("Gateway", "LetterDB2File", sNewFile, objDataFile.FileErrorCode.getErrorMsg)
                        Else
                            ' Writes the chunk back by primary key, limited to the update fields.
                            ' This saves the result flag and file name and fills the record
                            ' counters used in the log call below.
                            Table2DB(tblDetail, sPrimarykey, Nothing, objDALTable, objDALFileDefine, Nothing, numrecord, numrecordUpdatefailed, NumrecordInsertFailed, sUpdateField)

                            If sFileCode = "06GWILM" Then
                                sLetterType = "17"

                            ElseIf sFileCode = "06GWIRM" Then
                                sLetterType = "19"
                            End If

                            ' Letter type is "17" for file code 06GWILM and "19" for 06GWIRM.
                            ' Other codes keep the previous value, which starts as "". The count
                            ' logged is the sum of successful and failed updates.
                            fcnWriteLogProcessResult(_PATH_LETTER_OUTGOING, objDALTable, sNewFile, _TRX_DATE, "02", sLetterType, numrecord + numrecordUpdatefailed, numrecord + numrecordUpdatefailed, 0, "", "")
                        End If

                        ' Resetting the counter and the chunk table starts the next file from an
                        ' empty chunk.
                        l = 0
                        tblDetail.Clear()
                    End If
                Next i


            Else
                ' Single-file branch: header and footer receive the total row count.
                Dim sHeader As String = objDataFile.MakeValueFromFormat(obj2String(tblFileDefine.Rows(0)("Header")), sSplitter, _BANK_CODE, tblData.Rows.Count, String2Date(_TRX_DATE))
                Dim sFooter As String = objDataFile.MakeValueFromFormat(obj2String(tblFileDefine.Rows(0)("Footer")), sSplitter, _BANK_CODE, tblData.Rows.Count, String2Date(_TRX_DATE))

                If sFieldNameNumber Is Nothing Then
                    iNo = 0
                Else
                    If IsNumeric(obj2String(tblData.Rows(0)(sFieldNameNumber))) Then
                        iNo = CInt(Val(obj2String(tblData.Rows(0)(sFieldNameNumber))))
                    Else
                        iNo = 0
                    End If
                End If

                ' sNewFile is still its initial "" here, because this branch runs once per call; a
                ' counter is added only if the built name is also "".
                Dim sOldFile As String = sNewFile

                sNewFileName = objDataFile.MakeValueFromFormat(obj2String(tblFileDefine.Rows(0)("FileNameFormat")), sSplitter, sFreeText, iNo, String2DateTime(_TRX_DATE & DateTime.Now.ToString("HHmmss")))
                If sOldFile = sNewFileName Then
                    iValue = iValue + 1
                    sNewFile = sNewFileName & "(" & iValue & ")"
                Else
                    sNewFile = sNewFileName
                    iValue = 0
                End If


                Dim sFileName As String = _PATH_LETTER_INCOMING & "\" & _TRX_DATE & "\" & sNewFile

                If sFileCode = "06GWILM" Then
                    sLetterType = "17"

                ElseIf sFileCode = "06GWIRM" Then
                    sLetterType = "19"
                End If

                ' Same 13-character adjustment as in the chunked branch.
                If sNewFile.Length = 13 Then

                    sNewFile = sNewFile.Substring(0, 11) & sNewFile.Substring(12, 1)
                End If
                sFileName = _PATH_LETTER_INCOMING & "\" & _TRX_DATE & "\" & sNewFile
                For k = 0 To tblData.Rows.Count - 1
                    tblData.Rows(k)("FILE_NAME") = sNewFile
                Next k
                If objDataFile.DataTable2File(objDALFileDefine, tblData, tblFileDefine, sFileName, sHeader, sFooter) <> 0 Then
                    subWriteLog("Gateway", "LetterDB2File", sNewFile, objDataFile.FileErrorCode.getErrorMsg)
                Else
                    ' As in the chunked branch, rows are written back only after the file was
                    ' written successfully.
                    Table2DB(tblData, sPrimarykey, Nothing, objDALTable, objDALFileDefine, Nothing, numrecord, numrecordUpdatefailed, NumrecordInsertFailed, sUpdateField)
                    If sFileCode = "06GWILM" Then
                        sLetterType = "17"

                    ElseIf sFileCode = "06GWIRM" Then
                        sLetterType = "19"
                    End If

                    fcnWriteLogProcessResult(_PATH_LETTER_OUTGOING, objDALTable, sNewFile, _TRX_DATE, "02", sLetterType, numrecord + numrecordUpdatefailed, numrecord + numrecordUpdatefailed, 0, "", "")
                End If

            End If

        Catch ex As Exception
            subWriteLog("clsGWCITAD.LetterDB2File", ex.Message)

        End Try


    End Sub

    ''' <summary>
    ''' Checks the row's fields against a format table: intTypeLR 0 reads the letter format and 1
    ''' reads the reply format. The first violation sets sFieldName and srescode "1XXX" and returns
    ''' False, and values that pass are trimmed in place.
    ''' </summary>
    Private Function fcnCheckLetterDataFormat(ByVal intTypeLR As Integer, ByVal objDAL As DAL, _
                           ByVal dtrTrx As DataRow, _
                           ByRef srescode As String, ByRef sFieldName As String) As Boolean
        Dim sSQL As String = ""
        Try
            ' Only format rows with a positive value in the column named after the message table
            ' are used, ordered by that value.
            If intTypeLR = 0 Then
                sSQL = "SELECT FIELD_CODE,FIELD_TYPE,FIELD_SIZE FROM TBLLETTERFORMAT_GTW" _
                                & " WHERE TBLLETTERMSG_GTW IS NOT NULL and TBLLETTERMSG_GTW > 0" _
                                & " ORDER BY TBLLETTERMSG_GTW "
            ElseIf intTypeLR = 1 Then
                sSQL = "SELECT FIELD_CODE,FIELD_TYPE,FIELD_SIZE FROM TBLREPLYFORMAT_GTW" _
                                & " WHERE TBLLETTERMSGX_GTW IS NOT NULL and TBLLETTERMSGX_GTW > 0" _
                                & " ORDER BY TBLLETTERMSGX_GTW "
            End If
            Dim dtTrxLetterFormat As DataTable = objDAL.ExecQuery(sSQL, "tbl")

            For Each row As DataRow In dtTrxLetterFormat.Rows
                Dim sFieldCode As String = row("FIELD_CODE").ToString.Trim
                Dim sFieldType As String = IIf(row("FIELD_TYPE") Is DBNull.Value, "", row("FIELD_TYPE").ToString.Trim)
                ' Format fields the row has no column for are skipped.
                If dtrTrx.Table.Columns.Contains(sFieldCode.Trim) Then
                    If dtrTrx(sFieldCode.Trim) IsNot DBNull.Value Then
                        ' Only type "N" fields are checked for content and size; fields of other
                        ' types are only trimmed.
                        If sFieldType.Trim = "N" Then
                            ' A blank numeric field passes; non-blank text that IsNumeric rejects
                            ' fails.
                            If Not IsNumeric(dtrTrx(sFieldCode.Trim)) And Not obj2String(dtrTrx(sFieldCode.Trim)).Trim = "" Then
                                sFieldName = sFieldCode
                                srescode = "1XXX"
                                Return False
                            ElseIf Not obj2String(dtrTrx(sFieldCode.Trim)).Trim = "" Then
                                ' AMOUNT_ORG may be two characters longer than FIELD_SIZE. For
                                ' example, "1234567.00" has length 10, which counts as 8 and
                                ' passes a size of 8.
                                If sFieldCode = "AMOUNT_ORG" Then
                                    If obj2String(dtrTrx(sFieldCode.Trim)).ToString.Length - 2 > row("FIELD_SIZE") Then
                                        sFieldName = sFieldCode
                                        srescode = "1XXX"
                                        Return False
                                    End If
                                Else
                                    If obj2String(dtrTrx(sFieldCode.Trim)).ToString.Length > row("FIELD_SIZE") Then
                                        sFieldName = sFieldCode
                                        srescode = "1XXX"
                                        Return False
                                    End If
                                End If
                            End If
                        End If

                    Else
                        Dim sValue As String = "#"
                        For j As Int16 = 0 To CInt(dtrTrx(sFieldCode.Trim).ToString.Trim.Length) - 1
                            Dim lValue As String = dtrTrx(sFieldCode.Trim).ToString.Trim.Substring(j, 1)
                            If InStr(sValue.Trim, lValue) = -1 Then
                                sFieldName = sFieldCode
                                srescode = "1XXX"
                                Return False
                            End If
                        Next
                    End If
                    ' The trimmed value is written back into the row, so later checks and writes
                    ' see the value without surrounding spaces.
                    dtrTrx(sFieldCode.Trim) = obj2String(dtrTrx(sFieldCode.Trim)).Trim
                End If
            Next
            ' True when no format field failed, including when the format table has no rows.
            Return True
        Catch ex As Exception
            subWriteLog(ex.Message, "fcnCheckLetterDataFormat")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks sender, receiver, amount and date in that order, stopping at the first failure and
    ''' setting sRescode and sFieldName. Any exception is logged and returns False.
    ''' </summary>
    Private Function fcnValidateLetter(ByVal dtr As DataRow, ByRef sRescode As String, ByRef sFieldName As String, ByVal objDAL As DAL) As Boolean
        Dim strBankCode As String = ""
        Dim strBankID As String
        Dim tblBank As DataTable
        Dim sSQL As String
        Dim strValue As String = ""
        Dim strSender As String = ""
        Dim strTRX_DATE As String = ""
        Dim sErrorInfo As String = ""
        Try
            With dtr
                'check O_BANK_CODE
                strBankCode = IIf(Not .Item("O_CI_CODE") Is DBNull.Value, .Item("O_CI_CODE").ToString.Trim, "")
                strTRX_DATE = IIf(Not .Item("TRX_DATE") Is DBNull.Value, .Item("TRX_DATE").ToString.Trim, "")
                ' The sender must be present, map to a bank ID, and be a direct bank; each failure
                ' gives 1309 on O_CI_CODE.
                If strBankCode.Trim.Length <= 0 Then
                    sRescode = "1309"
                    sFieldName = "O_CI_CODE"
                    Return False
                End If
                strBankID = BankCode2BankID(strBankCode.Trim, objDAL)
                If strBankID = "" Then
                    sRescode = "1309"
                    sFieldName = "O_CI_CODE"
                    Return False
                End If
                If Not mdlCommon.fcnIsDirectBank(strBankID) Then
                    sRescode = "1309"
                    sFieldName = "O_CI_CODE"
                    Return False
                End If

                'check RECEIVER
                strBankCode = ""
                ' The receiver gets the same three checks and gives 1312 on R_CI_CODE.
                strBankCode = IIf(Not .Item("R_CI_CODE") Is DBNull.Value, .Item("R_CI_CODE").ToString.Trim, "")
                If strBankCode.Trim.Length <= 0 Then
                    sRescode = "1312"
                    sFieldName = "R_CI_CODE"
                    Return False
                End If
                strBankID = BankCode2BankID(strBankCode, objDAL).ToString.Trim
                If strBankID = "" Then
                    sRescode = "1312"
                    sFieldName = "R_CI_CODE"
                    Return False
                End If
                If Not mdlCommon.fcnIsDirectBank(strBankID) Then
                    sRescode = "1312"
                    sFieldName = "R_CI_CODE"
                    Return False
                End If
                strValue = ""
                ' Val reads the leading number of the text, so "", a null value, and "0" all fail.
                ' For example, "12abc" reads as 12 and passes.
                strValue = dtr("AMOUNT_ORG").ToString
                If Val(strValue) <= 0 Then
                    sRescode = "1XXX"
                    sFieldName = "AMOUNT_ORG"
                    Return False
                End If

                ' The row must belong to the current processing date _TRX_DATE, compared as
                ' trimmed text; otherwise it fails with 1313.
                If Not dtr("TRX_DATE").ToString.Trim = _TRX_DATE.Trim Then
                    sRescode = "1313"
                    sFieldName = "TRX_DATE"
                    Return False
                End If
            End With
            Return True
        Catch ex As Exception
            subWriteLog("fcnValidateLetter", ex.Message)
            Return False
        End Try
    End Function
End Class
