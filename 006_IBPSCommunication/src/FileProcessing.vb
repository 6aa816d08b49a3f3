' Converts between text files and DataTables, using layouts stored in TBLFILES_DEFINE (one row per
' file kind) and field maps stored in TBLFILES_DEFINE_DETAIL. To read a file, File2DataTable picks
' the layout whose FileNameFormat matches the file name, loads the text and cuts it into records
' by a separator or a fixed message length. It sets aside the MAC, header and footer and checks
' them, then fills one output row per record through Line2Datarow and Field2DatarowField.
' DataTable2File goes the other way through Row2Line and DataRowField2Field, then adds the header,
' footer and MAC before writing. Errors are kept in the shared FileErrorCode object and not
' thrown, and most methods return 0 or -1, so callers read FileErrorCode after a -1.
' GetRealLength, CheckStringFormat and MakeValueFromFormat share one '#'-separated format language
' of V, N, T, D and F tokens.
Imports DBTools
Imports Common
Imports System.IO
Imports System.Text
Imports CICompress

Public Class FileProcessing
    ''' <summary>
    ''' Text conversion applied to each field read from a file in Field2DatarowField: "01" runs
    ''' ABC2Unicode, "02" runs Unicode2ABC, and any other value leaves the text unchanged. Set it
    ''' before calling File2DataTable.
    ''' </summary>
    Public ConvertTYpeFromFile As String = "00"
    ''' <summary>
    ''' Same codes as ConvertTYpeFromFile, but applied in DataRowField2Field to each value before it
    ''' is padded and written to a file.
    ''' </summary>
    Public ConvertTYpeToFile As String = "00"

    ''' <summary>
    ''' Where the MAC sits among the records. DefineTypeCode.getFileMac maps the stored text "1" and
    ''' "2" to the two MAC positions, and every other value, including empty, to NoMac.
    ''' </summary>
    Public Enum FileMac
        NoMac = 0
        MacAtBeginOfFile = 1
        MacAtEndOfFile = 2
    End Enum
    ''' <summary>
    ''' How one record is cut into fields. With FieldCodeBase each piece starts with its own code of
    ''' ReadingmethodLength characters. With FieldOrderBase the code comes from the piece's order.
    ''' With FieldPosBase the pieces are cut at the positions the map gives.
    ''' </summary>
    Public Enum ReadingMethod
        FieldCodeBase = 0
        FieldOrderBase = 1
        FieldPosBase = 2
    End Enum
    ''' <summary>
    ''' Numbers 1 to 5 match the one-character codes that getEncode accepts as strings; getEncode
    ''' sends 0 and any other text to Encoding.Default.
    ''' </summary>
    Public Enum FileEnCode
        ANSIEncode = 0
        ASCIIEncode = 1
        UnicodeEnCode = 2
        UTF32EnCode = 3
        UTF7EnCode = 4
        UTF8EnCode = 5
    End Enum
    ''' <summary>
    ''' getFileType turns the stored text "1" into FixLength, although FixLength has the number 0
    ''' here, so the column value must not be cast straight to this enum. Only FixLength enables the
    ''' no-separator split in File2DataTable.
    ''' </summary>
    Public Enum FileType
        FixLength = 0
        VariableLength = 1
    End Enum
    Public Enum FileDirection
        Input = 0
        Output = 1
    End Enum
    ''' <summary>
    ''' Holds only the most recent error: each setErrorInfo call overwrites code, function name and
    ''' detail. The table maps four-digit codes to message texts. Going by the callers, 1xxx codes
    ''' cover file-level steps, 2xxx record length, 3xxx field splitting and lookup, 4xxx format
    ''' checks, 5xxx splitting, MAC, header and footer, and 9001 anything caught as an exception.
    ''' </summary>
    Public Class FileProcessingError
        Private ErrorCode As String
        Private FunctionName As String
        Private ErrorMsg As String
        Private ErrorContent As String
        Private hErrorTable As New Hashtable
        Public Sub New()
            ' Codes passed to setErrorInfo that are missing from this table, such as "3003" used
            ' in SplitString, give Nothing from the Hashtable, so getErrorMsg prints an empty
            ' middle part for them.
            hErrorTable.Add("1000", "Bắt đầu quá trình đọc file")
            hErrorTable.Add("1001", "Lỗi đóng file")
            hErrorTable.Add("1002", "Lỗi mở file")
            hErrorTable.Add("1003", "File không đúng định dạng")
            hErrorTable.Add("1004", "File Header không đúng định dạng")
            hErrorTable.Add("1005", "File Footer không đúng định dạng")
            hErrorTable.Add("1006", "Tên File không đúng định dạng")
            hErrorTable.Add("1007", "File không có dữ liệu")
            hErrorTable.Add("1008", "Mac file không đúng")
            hErrorTable.Add("1009", "Lỗi chưa xác định")
            hErrorTable.Add("1100", "Hoàn thành xử lý file đọc file")
            hErrorTable.Add("2000", "Bắt đầu quá trình đọc dòng trong file")
            hErrorTable.Add("2001", "Độ dài dữ liệu không hợp lệ")
            hErrorTable.Add("2002", "File có độ dài không có định")
            hErrorTable.Add("2003", "Dòng không có nội dung")
            hErrorTable.Add("3000", "Bắt đầu quá trình đọc trường dữ liệu trong file")
            hErrorTable.Add("3001", "Số thứ tự trong bảng định nghĩa không liên tục")
            hErrorTable.Add("3002", "FieldCode không đúng định dạng số")
            hErrorTable.Add("3011", "FieldCode rỗng")
            hErrorTable.Add("3012", "FieldCode Không tìm thấy")
            hErrorTable.Add("3021", "FieldLength không hợp lệ")
            hErrorTable.Add("3031", "FieldName không tìm thấy")
            hErrorTable.Add("3032", "Dữ liệu không được phép rỗng")
            hErrorTable.Add("3009", "Lỗi không xác định")
            hErrorTable.Add("4000", "Kiểm tra định dạng thành công")
            hErrorTable.Add("4001", "Độ dài không hợp lệ")
            hErrorTable.Add("4010", "Định nghĩa định dạng không chính xác cho loại N")
            hErrorTable.Add("4011", "Sai định dạng loại N")
            hErrorTable.Add("4020", "Định nghĩa định dạng không chính xác cho loại V")
            hErrorTable.Add("4022", "Sai định dạng loại V")
            hErrorTable.Add("4030", "Định nghĩa định dạng không chính xác cho loại F")
            hErrorTable.Add("4033", "Sai định dạng loại F")
            hErrorTable.Add("4040", "Định nghĩa định dạng không chính xác cho loại D")
            hErrorTable.Add("4044", "Sai định dạng loại D")
            hErrorTable.Add("4009", "Lỗi chưa xác định")
            hErrorTable.Add("5009", "Lỗi xử lý String chưa xác định")
            hErrorTable.Add("5001", "Sai MAC")
            hErrorTable.Add("5002", "MAC không đúng định dạng")
            hErrorTable.Add("5003", "Header không đúng định dạng")
            hErrorTable.Add("5004", "Footer không đúng định dạng")

            hErrorTable.Add("9001", "Lỗi chưa phân loại")
        End Sub
        Public Function getErrorCode() As String
            Return ErrorCode
        End Function
        Public Function getFunctionName() As String
            Return FunctionName
        End Function
        ''' <summary>
        ''' Builds "code-message-detail", for example "1006-&lt;text for 1006&gt;-sFileName: [x]".
        ''' File2DataTable copies this string into the error list for each record it rejects.
        ''' </summary>
        Public Function getErrorMsg() As String
            Return ErrorCode & "-" & hErrorTable(ErrorCode) & "-" & ErrorContent
        End Function
        ''' <summary>
        ''' The optional arguments default to "", so a call without them also clears the function
        ''' name and detail left by the previous error.
        ''' </summary>
        Public Sub setErrorInfo(ByVal sErrorCode As String, Optional ByVal sFunctionName As String = "", Optional ByVal sErrorContent As String = "")
            ErrorCode = sErrorCode
            FunctionName = sFunctionName
            ErrorContent = sErrorContent
        End Sub
    End Class
    ''' <summary>
    ''' Typed read-only view over one TBLFILES_DEFINE row. Every getter goes through getStringValue
    ''' or getIntValue, so a missing column or DBNull gives "" or 0 and never throws to the caller.
    ''' The column names come from the C_ constants of the outer class, which must match the SELECT
    ''' in fcnGetFileDefineTable.
    ''' </summary>
    Public Class DefineTypeCode
        Private dr As DataRow
        Sub New(ByVal drInput As DataRow)
            dr = drInput
        End Sub
        ''' <summary>
        ''' Returns "" for DBNull. A column name the row lacks throws inside the Try, which logs the
        ''' message and also returns "".
        ''' </summary>
        Public Function getStringValue(ByVal sName As String) As String
            Try
                getStringValue = ""
                If dr(sName) Is DBNull.Value Then Exit Function
                getStringValue = dr(sName).ToString
            Catch ex As Exception
                subWriteLog("getStringValue Exception", ex.Message)
                getStringValue = ""
            End Try
        End Function
        ''' <summary>
        ''' DBNull, a missing column and text that CInt cannot convert all give 0, with nothing
        ''' logged, so 0 cannot be told apart from a stored zero.
        ''' </summary>
        Public Function getIntValue(ByVal sName As String) As Integer
            Try
                getIntValue = 0
                If dr(sName) Is DBNull.Value Then Exit Function
                getIntValue = CInt(dr(sName))
            Catch ex As Exception
                getIntValue = 0
            End Try
        End Function
        Public Function getFileID() As Integer
            Return getIntValue(C_FILEID)
        End Function
        ''' <summary>
        ''' Only the text "1" means Output; any other value, including empty, means Input.
        ''' </summary>
        Public Function getFileDirection() As FileDirection
            Dim sValue As String = getStringValue(C_FILEDIRECTION)
            Select Case sValue
                Case "1"
                    getFileDirection = FileDirection.Output
                Case Else
                    getFileDirection = FileDirection.Input
            End Select
        End Function
        Public Function getFileNameFormat() As String
            Return getStringValue(C_FILENAMEFORMAT)
        End Function
        ''' <summary>
        ''' The text "1" means FixLength; everything else, including an empty column, means
        ''' VariableLength.
        ''' </summary>
        Public Function getFileType() As FileType
            Dim sValue As String = getStringValue(C_FILETYPE)
            Select Case sValue
                Case "1"
                    getFileType = FileType.FixLength
                Case Else
                    getFileType = FileType.VariableLength
            End Select
        End Function
        Public Function getMsgLength() As Integer
            Return getIntValue(C_MSGLENGTH)
        End Function
        Public Function getFileSpliter() As String
            Return getStringValue(C_FILESPLITER)
        End Function
        Public Function getLineSpliter() As String
            Return getStringValue(C_LINESPLITER)
        End Function
        ''' <summary>
        ''' "1" gives FieldOrderBase and "2" gives FieldPosBase; any other value falls back to
        ''' FieldCodeBase.
        ''' </summary>
        Public Function getReadingMethod() As ReadingMethod
            Dim sValue As String = getStringValue(C_READINGMETHOD)
            Select Case sValue
                Case "1"
                    getReadingMethod = ReadingMethod.FieldOrderBase
                Case "2"
                    getReadingMethod = ReadingMethod.FieldPosBase
                Case Else
                    getReadingMethod = ReadingMethod.FieldCodeBase
            End Select
        End Function
        ''' <summary>
        ''' Width of the field-code prefix on every field piece, which Line2Datarow strips and
        ''' DataRowField2Field writes; 0 when the column is null.
        ''' </summary>
        Public Function getReadingmethodLength() As Integer
            Return getIntValue(C_READINGMETHODLENGTH)
        End Function
        Public Function getHeaderFormat() As String
            Return getStringValue(C_HEADERFORMAT)
        End Function
        Public Function getFooterFormat() As String
            Return getStringValue(C_FOOTERFORMAT)
        End Function
        ''' <summary>
        ''' "1" puts the MAC first and "2" puts it last; any other value means the file has no MAC.
        ''' </summary>
        Public Function getFileMac() As FileMac
            Dim sValue As String = getStringValue(C_FILEMAC)
            Select Case sValue
                Case "1"
                    getFileMac = FileMac.MacAtBeginOfFile
                Case "2"
                    getFileMac = FileMac.MacAtEndOfFile
                Case Else
                    getFileMac = FileMac.NoMac
            End Select
        End Function
        Public Function getMACFormat() As String
            Return getStringValue(C_FILEMACFORMAT)
        End Function
        ''' <summary>
        ''' One-character code passed to getEncode when the whole file is read or written.
        ''' </summary>
        Public Function getFileEncode() As String
            Return getStringValue(C_FILEENCODE)
        End Function
        ''' <summary>
        ''' Two-character code: ConvertData2Row re-encodes from the first character's encoding to
        ''' the second's, and ConvertRow2Data goes the opposite way.
        ''' </summary>
        Public Function getRowEncode() As String
            Return getStringValue(C_ROWENCODE)
        End Function
        Public Function getLineCount() As Integer
            Return getIntValue(C_LINECOUNT)
        End Function
        ''' <summary>
        ''' Format string for a fixed block before each record; Line2Datarow drops its width and
        ''' Row2Line builds it with MakeValueFromFormat.
        ''' </summary>
        Public Function getPrefixFormat() As String
            Return getStringValue(C_PREFIXFORMAT)
        End Function
        ''' <summary>
        ''' Format string for the block after each record, handled like the prefix.
        ''' </summary>
        Public Function getSurfixFormat() As String
            Return getStringValue(C_SURFIXFORMAT)
        End Function
    End Class
    ''' <summary>
    ''' Separator between tokens in every format string (file name, header, footer, MAC, prefix,
    ''' suffix); for example "VAB#N3" holds the tokens "VAB" and "N3".
    ''' </summary>
    Private Const C_FORMATSPLITER As String = "#"
    ''' <summary>
    ''' Column names in TBLFILES_DEFINE that DefineTypeCode and CheckFileNameFormat read; each must
    ''' appear in the SELECT of fcnGetFileDefineTable.
    ''' </summary>
    Private Const C_FILEID As String = "FileID"
    Private Const C_FILEDIRECTION As String = "FileDirection"
    Private Const C_FILENAMEFORMAT As String = "FileNameFormat"
    Private Const C_FILETYPE As String = "FileType"
    Private Const C_MSGLENGTH As String = "MSGLength"
    Private Const C_FILESPLITER As String = "FileSpliter"
    Private Const C_LINESPLITER As String = "LineSpliter"
    Private Const C_READINGMETHOD As String = "ReadingMethod"
    Private Const C_READINGMETHODLENGTH As String = "ReadingmethodLength"
    Private Const C_HEADERFORMAT As String = "Header"
    Private Const C_FOOTERFORMAT As String = "Footer"
    Private Const C_FILEMAC As String = "FileMac"
    Private Const C_FILEMACFORMAT As String = "MACFormat"
    Private Const C_FILEENCODE As String = "FileEncode"
    Private Const C_ROWENCODE As String = "RowEncode"
    Private Const C_LINECOUNT As String = "LineCount"
    Private Const C_PREFIXFORMAT As String = "Prefix"
    Private Const C_SURFIXFORMAT As String = "Surfix"


    ''' <summary>
    ''' Exposes the "#" token separator so callers can build formats for MakeValueFromFormat with
    ''' the same separator.
    ''' </summary>
    Public Function GetFormatSplitter() As String
        Return C_FORMATSPLITER
    End Function
    ''' <summary>
    ''' Shared by every method of this instance and never cleared on success, so its contents mean
    ''' something only right after a method returns -1 or Nothing.
    ''' </summary>
    Public FileErrorCode As New FileProcessingError
    ''' <summary>
    ''' Column names in TBLFILES_DEFINE_DETAIL map rows; they must match the SELECT in
    ''' fcnGetMAPTable.
    ''' </summary>
    Private Const C_FIELDCODE As String = "FieldCode"
    Private Const C_FIELDNAME As String = "FieldName"
    Private Const C_VALUEPOS As String = "ValuePos"
    Private Const C_VALUELENGTH As String = "ValueLength"
    Private Const C_PADSTRING As String = "PadString"
    Private Const C_PADSIDE As String = "PadSide"
    Private Const C_FIELDLENGTH As String = "FieldLength"
    Private Const C_FIELDCHECKNULL As String = "CheckNull"
    ''' <summary>
    ''' Extra output column that File2DataTable adds to hold the record text as read. Records are
    ''' cut to 4000 characters before they are stored, while the column allows up to
    ''' C_CONTENTFROMFILELEN.
    ''' </summary>
    Private Const C_CONTENTFROMFILE As String = "ContentFromFile"
    Private Const C_CONTENTFROMFILELEN As Integer = 5000
    ''' <summary>
    ''' Column holding the 1-based number of a record among the data records, with the MAC and
    ''' header not counted.
    ''' </summary>
    Private Const C_LINEPOSITION As String = "LinePosition"
    ''' <summary>
    ''' Builds and appends one DataColumn. MaxLength is set only for String columns, and the caption
    ''' becomes sColumnTitle when that is not blank. A failure is shown in a message box and not
    ''' returned, so the caller goes on as if the column exists.
    ''' </summary>
    Private Sub TableAddColumn(ByVal tMyTable As DataTable, _
    ByVal sColumnName As String, _
    ByVal ColumnType As Type, _
    Optional ByVal ColumnLength As Integer = 0, _
    Optional ByVal is_NULL As Boolean = True, _
    Optional ByVal sColumnTitle As String = "")
        Dim ColumnAdd As New DataColumn
        Try
            'init all properties
            With ColumnAdd
                .ColumnName = sColumnName
                .DataType = ColumnType
                .Caption = sColumnName

                'column max Size : default = 0
                If ColumnType.ToString = "System.String" Then
                    .MaxLength = ColumnLength
                End If

                'is_NULL ?
                If is_NULL = True Then
                    .AllowDBNull = True
                Else
                    .AllowDBNull = False
                End If

                'Normal caption
                If Trim(sColumnTitle) <> "" Then
                    .Caption = sColumnTitle
                End If
            End With
            tMyTable.Columns.Add(ColumnAdd)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ColumnAdd.Dispose()
    End Sub
    ''' <summary>
    ''' Maps the stored code "1" to ASCII, "2" to UTF-16 little-endian (Encoding.Unicode), "3" to
    ''' UTF-32, "4" to UTF-7 and "5" to UTF-8; any other text, including empty, gives
    ''' Encoding.Default, the system ANSI code page.
    ''' </summary>
    Private Function getEncode(ByVal sInput As String) As Encoding
        Select Case sInput
            Case "1"
                getEncode = Encoding.ASCII
            Case "2"
                getEncode = Encoding.Unicode
            Case "3"
                getEncode = Encoding.UTF32
            Case "4"
                getEncode = Encoding.UTF7
            Case "5"
                getEncode = Encoding.UTF8
            Case Else
                getEncode = Encoding.Default
        End Select
    End Function
    ''' <summary>
    ''' Takes the string's bytes in the encoding named by the first RowEncode character and decodes
    ''' those bytes with the second. For RowEncode "05" the bytes come from Encoding.Default and are
    ''' read back as UTF-8. When RowEncode has fewer than two characters, Substring throws and the
    ''' input comes back unchanged, so an empty RowEncode means no conversion.
    ''' </summary>
    Private Function ConvertData2Row(ByVal sInput As String, ByVal TypeCode As DefineTypeCode) As String
        Try
            Dim sRowEncode As String = TypeCode.getRowEncode
            Dim sEncodeFrom As String = sRowEncode.Substring(0, 1)
            Dim sEncodeTo As String = sRowEncode.Substring(1, 1)
            Dim ArrayConvert() As Byte
            ArrayConvert = getEncode(sEncodeFrom).GetBytes(sInput)
            ConvertData2Row = getEncode(sEncodeTo).GetString(ArrayConvert)
        Catch ex As Exception
            ConvertData2Row = sInput
        End Try
    End Function


    ''' <summary>
    ''' Mirror of ConvertData2Row with the two RowEncode characters swapped; it is used on the write
    ''' path in DataRowField2Field, while ConvertData2Row is used on the read path.
    ''' </summary>
    Private Function ConvertRow2Data(ByVal sInput As String, ByVal TypeCode As DefineTypeCode) As String
        Try
            Dim sRowEncode As String = TypeCode.getRowEncode
            Dim sEncodeFrom As String = sRowEncode.Substring(1, 1)
            Dim sEncodeTo As String = sRowEncode.Substring(0, 1)
            Dim ArrayConvert() As Byte
            ArrayConvert = getEncode(sEncodeFrom).GetBytes(sInput)
            ConvertRow2Data = getEncode(sEncodeTo).GetString(ArrayConvert)
        Catch ex As Exception
            ConvertRow2Data = sInput
        End Try
    End Function
    ''' <summary>
    ''' Turning "hh" into "HH" makes a 12-hour pattern accept hours 13 to 23. ParseExact with a
    ''' Nothing provider uses the current culture and needs the whole string to match the pattern.
    ''' Any failure is logged and gives False.
    ''' </summary>
    Private Function isDateTime(ByVal sInputDateTimeString As String, ByVal sDateTimeFormat As String) As Boolean
        Try
            sDateTimeFormat = sDateTimeFormat.Replace("hh", "HH")
            Date.ParseExact(sInputDateTimeString, sDateTimeFormat, Nothing)
            Return True
        Catch ex As Exception
            subWriteLog("Validate DateTime Exception: ", ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A pattern passes when Date.Now.ToString does not throw with it. Most text passes, because
    ''' unknown letters are copied as literals, so this check rejects only patterns that the
    ''' formatter itself refuses.
    ''' </summary>
    Private Function CheckValidDateTimeFormat(ByVal sDateTimeFormat As String) As Boolean
        Try
            Dim sTime As String = Date.Now.ToString(sDateTimeFormat)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Sums the character width of a format. V adds the length of its literal, N, T and F add the
    ''' number after the letter, and D adds the length of the date pattern. Other letters add 0. For
    ''' example "VAB#N3#DyyyyMMdd" gives 2+3+8 = 13. An empty format gives 0, and a bad N or F
    ''' number or an exception gives -1, which callers subtract or compare without checking.
    ''' </summary>
    Private Function GetRealLength(ByVal sFormat As String, ByVal sSpliter As String) As Integer
        Dim iLen As Integer = 0
        Dim i As Integer
        Dim arrData() As String
        Dim sLenTemp As String
        Try
            arrData = SplitString(sFormat, sSpliter)
            ' Or does not short-circuit, so when SplitString returns Nothing the Length test still
            ' runs, throws, and the Catch returns -1 with code 4009.
            If arrData Is Nothing Or arrData.Length = 0 Then Return 0
            For i = 0 To arrData.Length - 1
                Select Case Mid(arrData(i), 1, 1)
                    Case "V"
                        sLenTemp = Right(arrData(i), arrData(i).Length - 1)
                        iLen += sLenTemp.Length
                    Case "N"
                        sLenTemp = Right(arrData(i), arrData(i).Length - 1)
                        If Not IsNumeric(sLenTemp) Then
                            FileErrorCode.setErrorInfo("4022", "GetRealLength", "Format: [" & arrData(i) & "]")
                            Return -1
                        End If
                        ' Val reads the leading number, so "N3" adds 3; IsNumeric above has
                        ' already rejected text that is not a number.
                        iLen += Val(sLenTemp)
                    Case "T"
                        sLenTemp = Right(arrData(i), arrData(i).Length - 1)
                        iLen += Val(sLenTemp)
                    Case "D"
                        sLenTemp = Right(arrData(i), arrData(i).Length - 1)
                        iLen += sLenTemp.Length
                    Case "F"
                        sLenTemp = Right(arrData(i), arrData(i).Length - 1)
                        If Not IsNumeric(sLenTemp) Then
                            FileErrorCode.setErrorInfo("4030", "GetRealLength", "Format: [" & arrData(i) & "]")
                            Return -1
                        End If
                        iLen += Val(sLenTemp)
                End Select
            Next
        Catch ex As Exception
            FileErrorCode.setErrorInfo("4009", "GetRealLength", ex.Message)
            Return -1
        End Try

        Return iLen
    End Function
    Private Function obj2String(ByVal sOutInput As Object) As String
        If sOutInput Is Nothing Then Return ""
        If sOutInput Is DBNull.Value Then Return ""
        Return sOutInput.ToString
    End Function

    ''' <summary>
    ''' Returns 0 when sInputString fits sFormat, or -1 after setting FileErrorCode. It first needs
    ''' the total length to equal GetRealLength. It then walks the tokens with a 1-based cursor: V
    ''' must match its literal, N must pass IsNumeric, T is skipped unchecked, D must parse with its
    ''' pattern, and F only checks its width. For example format "VAB#N3" with input "AB012": the
    ''' lengths are 5 and 5, "AB" matches and "012" is numeric, so the result is 0.
    ''' </summary>
    Private Function CheckStringFormat(ByVal sInputString As String, ByVal sFormat As String, ByVal sSpliter As String) As Integer
        Dim iCurentPos As Integer = 1
        Dim sData As String
        Dim i As Integer
        Dim arrData() As String
        Dim sLenTemp As String
        Try
            arrData = SplitString(sFormat, sSpliter)
            ' SplitString returns Nothing only when it throws, and in that case the format is
            ' reported as matching.
            If arrData Is Nothing Then Return CInt("0")
            ' This length check runs first, so the token loop's Mid calls stay inside the string
            ' as long as each token's width agrees with GetRealLength.
            If GetRealLength(sFormat, sSpliter) <> sInputString.Length Then
                FileErrorCode.setErrorInfo("4001", "CheckStringFormat", "Format: [" & sFormat & "] sInputString: [" & sInputString & "]")
                Return -1
            End If
            For i = 0 To arrData.Length - 1
                Select Case Mid(arrData(i), 1, 1)
                    Case "V"
                        sLenTemp = Right(arrData(i), arrData(i).Length - 1)
                        sData = Mid(sInputString, iCurentPos, sLenTemp.Length)
                        If sData <> sLenTemp Then
                            FileErrorCode.setErrorInfo("4022", "CheckStringFormat", "Format: [" & arrData(i) & "] Data: [" & sData & "]")
                            Return -1
                        End If
                        iCurentPos += sLenTemp.Length
                    Case "N"
                        sLenTemp = Right(arrData(i), arrData(i).Length - 1)
                        If Not IsNumeric(sLenTemp) Then
                            FileErrorCode.setErrorInfo("4010", "CheckStringFormat", "Format: [" & arrData(i) & "]")
                            Return -1
                        End If
                        sData = Mid(sInputString, iCurentPos, Val(sLenTemp))
                        ' IsNumeric also accepts signs, spaces and decimal points, so " 12" or
                        ' "1.5" pass an N token of the same width.
                        If Not IsNumeric(sData) Then
                            FileErrorCode.setErrorInfo("4011", "CheckStringFormat", "Format: [" & arrData(i) & "] Data: [" & sData & "]")
                            Return -1
                        End If
                        iCurentPos += Val(sLenTemp)
                    Case "T"
                        sLenTemp = Right(arrData(i), arrData(i).Length - 1)
                        sData = Mid(sInputString, iCurentPos, Val(sLenTemp))
                        iCurentPos += Val(sLenTemp)
                    ' The D width is the length of the pattern text, so a pattern whose output
                    ' length differs from its own length, such as "MMM", cannot line up with the
                    ' data.
                    Case "D"
                        sLenTemp = Right(arrData(i), arrData(i).Length - 1)
                        sData = Mid(sInputString, iCurentPos, sLenTemp.Length)
                        If Not CheckValidDateTimeFormat(sLenTemp) Then
                            FileErrorCode.setErrorInfo("4040", "CheckStringFormat", "Format: [" & arrData(i) & "]")
                            Return -1
                        End If
                        If Not isDateTime(sData, sLenTemp) Then
                            FileErrorCode.setErrorInfo("4044", "CheckStringFormat", "Format: [" & arrData(i) & "] Data: [" & sData & "]")
                            Return -1
                        End If
                        iCurentPos += sLenTemp.Length
                    Case "F"
                        sLenTemp = Right(arrData(i), arrData(i).Length - 1)
                        If Not IsNumeric(sLenTemp) Then
                            FileErrorCode.setErrorInfo("4030", "CheckStringFormat", "Format: [" & arrData(i) & "]")
                            Return -1
                        End If
                        sData = Mid(sInputString, iCurentPos, Val(sLenTemp))
                        If sData.Length <> Val(sLenTemp) Then
                            FileErrorCode.setErrorInfo("4033", "CheckStringFormat", "Format: [" & arrData(i) & "] Data: [" & sData & "]")
                            Return -1
                        End If
                        iCurentPos += Val(sLenTemp)
                End Select
            Next
        Catch ex As Exception
            FileErrorCode.setErrorInfo("4009", "CheckStringFormat Exception", ex.Message)
            Return -1
        End Try
        Return CInt("0")
    End Function


    ''' <summary>
    ''' Writes the whole string in one go, replacing any existing file, in the encoding given by the
    ''' FileEncode code. When the path has backslashes, the folder part is created first. Returns 0,
    ''' or -1 with code 1009.
    ''' </summary>
    Private Function String2File(ByVal sInputString As String, ByVal sFileName As String, ByVal sEncodeType As String) As Integer
        Dim writer As StreamWriter
        Dim arrFolder() As String
        Dim sFolderName As String

        Try
            arrFolder = sFileName.Split("\"c)
            If arrFolder.Length > 1 Then
                ' Folder = full name minus its last segment; "C:\out\a.txt" gives "C:\out\", which
                ' CreateDirectory makes along with any missing parents.
                sFolderName = sFileName.Substring(0, sFileName.Length - arrFolder(arrFolder.Length - 1).Length).Replace("\"c, Path.DirectorySeparatorChar)
                If Not Directory.Exists(sFolderName) Then
                    Directory.CreateDirectory(sFolderName)
                End If
            End If
            writer = New StreamWriter(sFileName, False, getEncode(sEncodeType))
            writer.Write(sInputString)
            writer.Close()
            Return CInt("0")
        Catch ex As Exception
            FileErrorCode.setErrorInfo("1009", "String2File", ex.Message)
            Return CInt("-1")
        End Try
    End Function
    ''' <summary>
    ''' Reads the whole file into sOutputString. This StreamReader constructor also honours a
    ''' byte-order mark, which then overrides the FileEncode encoding. Returns 0, or -1 with code
    ''' 1009.
    ''' </summary>
    Private Function File2String(ByVal sFileName As String, ByVal sEncodeType As String, ByRef sOutputString As String) As Integer
        Try
            Dim reader As StreamReader
            reader = New StreamReader(sFileName, getEncode(sEncodeType))
            sOutputString = reader.ReadToEnd()
            reader.Close()
            Return CInt("0")
        Catch ex As Exception
            FileErrorCode.setErrorInfo("1009", "File2String", ex.Message)
            Return CInt("-1")
        End Try
    End Function

    ''' <summary>
    ''' Finds the layout row for a file name. A trailing "(n)" with a numeric n is removed first, so
    ''' "IN001(2)" is checked as "IN001". Only the last path segment is compared. The first row in
    ''' dtFileList whose FileNameFormat passes CheckStringFormat wins, so row order decides between
    ''' overlapping formats. Each rejected row overwrites FileErrorCode, and the result is Nothing
    ''' when no row matches.
    ''' </summary>
    Private Function CheckFileNameFormat(ByVal dtFileList As DataTable, ByVal sFileName As String) As DataRow
        Dim drReturn As DataRow = Nothing
        Dim s_FileName As String
        Dim i, index As Integer
        Dim arrName() As String
        Dim s As String() = {"\", Path.DirectorySeparatorChar}
        Try
            s_FileName = sFileName
            ' An empty sFileName makes Substring(-1) throw, which ends in the Catch and returns
            ' Nothing with code 4009.
            If sFileName.Substring(sFileName.Length - 1) = ")" Then
                index = sFileName.IndexOf("(")
                If index >= 0 Then
                    If IsNumeric(sFileName.Substring(index + 1).Replace(")", "")) Then
                        s_FileName = sFileName.Substring(0, index)
                    End If
                End If
            End If
            arrName = s_FileName.Split(s, StringSplitOptions.RemoveEmptyEntries)
            If arrName Is Nothing Or arrName.Length <= 0 Then Return Nothing
            For i = 0 To dtFileList.Rows.Count - 1
                If CheckStringFormat(arrName(arrName.Length - 1), obj2String(dtFileList.Rows(i)(C_FILENAMEFORMAT)), C_FORMATSPLITER) = 0 Then
                    drReturn = dtFileList.Rows(i)
                    Exit For
                End If
            Next
        Catch ex As Exception
            FileErrorCode.setErrorInfo("4009", "CheckFileNameFormat", ex.Message)
            Return Nothing
        End Try
        Return drReturn
    End Function
    ''' <summary>
    ''' Trims the whole input, which also drops leading and trailing CR and LF, then splits on the
    ''' full separator string and not on its single characters. Empty entries are dropped, so
    ''' "a##b#" with "#" gives {"a", "b"}, and a field written as empty text leaves no slot.
    ''' </summary>
    Private Function SplitString(ByVal sInputString As String, ByVal sSpliter As String) As String()
        Dim arrReturn(0) As String
        Try
            arrReturn(0) = sSpliter
            Return sInputString.Trim.Split(arrReturn, StringSplitOptions.RemoveEmptyEntries)
        Catch ex As Exception
            FileErrorCode.setErrorInfo("5009", "SplitString", ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the code plus the iFieldLength characters after it, taken from the first
    ''' case-insensitive match anywhere in the line, so a code that also occurs inside an earlier
    ''' value is found there. When the code is absent, InStr gives 0, Mid throws, and the result is
    ''' "".
    ''' </summary>
    Private Function GetStringByCode(ByVal sInputString As String, ByVal sFieldCode As String, ByVal iFieldLength As Integer) As String
        Try
            Return Mid(sInputString, InStr(sInputString, sFieldCode, CompareMethod.Text), sFieldCode.Length + iFieldLength)
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Cuts a record that has no field separator using the map rows. Each returned piece starts
    ''' with a field code of ReadingmethodLength characters, because Line2Datarow strips that many
    ''' characters before taking the value. Returns Nothing after setting FileErrorCode for a
    ''' missing code, a non-numeric length, a non-numeric code or a gap in the order.
    ''' </summary>
    Private Function SplitString(ByVal dtMapTable As DataTable, ByVal sInputString As String, ByVal TypeCode As DefineTypeCode) As String()
        Dim arrMap() As DataRow
        Dim sCode As String
        Dim iPos As Integer
        Dim arrReturn() As String
        Dim i, iCurrentPos As Integer
        Dim sRemainString As String
        Dim TypeReadingMethod As ReadingMethod
        Dim iReadingmethodLength As Integer
        Try
            arrReturn = Nothing
            sRemainString = sInputString
            TypeReadingMethod = TypeCode.getReadingMethod
            iReadingmethodLength = TypeCode.getReadingmethodLength
            ' Rows come sorted by FieldCode according to that column's data type; a text column
            ' sorts "10" before "2", which would trip the order check in the FieldOrderBase
            ' branch.
            arrMap = dtMapTable.Select("", C_FIELDCODE)
            Select Case TypeReadingMethod
                ' Each field is located by searching the line for its code, so the pieces follow
                ' code order no matter where they sit in the line.
                Case ReadingMethod.FieldCodeBase
                    For i = 0 To arrMap.Length - 1
                        ReDim Preserve arrReturn(i)
                        sCode = obj2String(arrMap(i)(C_FIELDCODE))
                        If sCode = "" Then
                            FileErrorCode.setErrorInfo("3003", "SplitString", "ReadingMethod:[FieldCodeBase] FieldCode: [" & sCode & "]")
                            Return Nothing
                        End If
                        If Not IsNumeric(obj2String(arrMap(i)(C_FIELDLENGTH))) Then
                            FileErrorCode.setErrorInfo("3021", "SplitString", "ReadingMethod:[FieldCodeBase] FieldLength: [" & obj2String(dtMapTable.Rows(i)(C_FIELDLENGTH)) & "]")
                            Return Nothing
                        End If
                        iPos = Val(arrMap(i)(C_FIELDLENGTH))
                        arrReturn(i) = GetStringByCode(sRemainString, sCode, iPos)
                    Next
                ' Fields must follow one another in code order 1, 2, 3 with no gaps. Each piece is
                ' the next FieldLength + ReadingmethodLength characters. With lengths 3 and 2 and
                ' ReadingmethodLength 2, the line "01abc02xy" gives "01abc" and "02xy".
                Case ReadingMethod.FieldOrderBase
                    If Not arrMap Is Nothing Then
                        iCurrentPos = 0
                        For i = 0 To arrMap.Length - 1
                            ReDim Preserve arrReturn(i)
                            sCode = obj2String(arrMap(i)(C_FIELDCODE))
                            If sCode = "" Then
                                FileErrorCode.setErrorInfo("3003", "SplitString", "ReadingMethod:[FieldOrderBase] FieldCode: [" & sCode & "]")
                                Return Nothing
                            End If
                            If Not IsNumeric(obj2String(arrMap(i)(C_FIELDLENGTH))) Then
                                FileErrorCode.setErrorInfo("3021", "SplitString", "ReadingMethod:[FieldOrderBase] FieldLength: [" & obj2String(dtMapTable.Rows(i)(C_FIELDLENGTH)) & "]")
                                Return Nothing
                            End If
                            iPos = Val(arrMap(i)(C_FIELDLENGTH))
                            If Not IsNumeric(sCode) Then
                                FileErrorCode.setErrorInfo("3002", "SplitString", "ReadingMethod:[FieldOrderBase] FieldCode: [" & sCode & "]")
                                Return Nothing
                            End If
                            ' iCurrentPos counts the fields taken so far, so the n-th sorted row
                            ' must have code n; for example codes 1, 2, 4 fail at the third row
                            ' with 3001.
                            If iCurrentPos <> Val(sCode) - 1 Then
                                FileErrorCode.setErrorInfo("3001", "SplitString", "ReadingMethod:[FieldOrderBase] FieldOrder: [" & iCurrentPos & "] FieldCode: [" & sCode & "]")
                                Return Nothing
                            End If
                            iCurrentPos += 1
                            arrReturn(i) = Mid(sRemainString, 1, iPos + iReadingmethodLength)
                            ' Drops the piece just taken so the next field starts at the beginning
                            ' of the remainder; Right with a negative length throws, which ends in
                            ' the 3009 Catch when the line is shorter than the map.
                            sRemainString = Right(sRemainString, sRemainString.Length - iPos - iReadingmethodLength)
                        Next
                    End If
                ' FieldPosBase: FieldCode is read as a start position in the line, which is never
                ' shortened here. The piece is the code left-padded with zeros to
                ' ReadingmethodLength, followed by FieldLength characters from position code +
                ' ReadingmethodLength. For code 5, length 3 and ReadingmethodLength 2 this is "05"
                ' & Mid(line, 7, 3).
                Case Else
                    For i = 0 To arrMap.Length - 1
                        ReDim Preserve arrReturn(i)
                        sCode = obj2String(arrMap(i)(C_FIELDCODE))
                        If sCode = "" Then
                            FileErrorCode.setErrorInfo("3003", "SplitString", "ReadingMethod:[FieldPosBase] FieldCode: [" & sCode & "]")
                            Return Nothing
                        End If
                        If Not IsNumeric(obj2String(arrMap(i)(C_FIELDLENGTH))) Then
                            FileErrorCode.setErrorInfo("3021", "SplitString", "ReadingMethod:[FieldPosBase] FieldLength: [" & obj2String(dtMapTable.Rows(i)(C_FIELDLENGTH)) & "]")
                            Return Nothing
                        End If
                        iPos = Val(arrMap(i)(C_FIELDLENGTH))
                        If Not IsNumeric(sCode) Then
                            FileErrorCode.setErrorInfo("3002", "SplitString", "ReadingMethod:[FieldPosBase] FieldCode: [" & sCode & "]")
                            Return Nothing
                        End If
                        iCurrentPos = Val(sCode)
                        arrReturn(i) = iCurrentPos.ToString.PadLeft(iReadingmethodLength, "0"c) & Mid(sRemainString, iCurrentPos + iReadingmethodLength, iPos)
                    Next
            End Select
        Catch ex As Exception
            FileErrorCode.setErrorInfo("3009", "SplitString", ex.Message)
            subWriteLog("SplitString Exception", ex.Message)
            Return Nothing
        End Try
        Return arrReturn
    End Function

    ''' <summary>
    ''' Builds text from a format. V adds its literal, N adds iSTT left-padded with zeros, D adds
    ''' the date formatted with the pattern, and F adds the first characters of sFreeText,
    ''' left-padded with spaces to the width. T and unknown letters add nothing. With "VHD#N4", iSTT
    ''' 7 gives "HD0007". PadLeft never cuts, so iSTT 12345 under N3 stays "12345". Errors return
    ''' "", the same as an empty format.
    ''' </summary>
    Public Function MakeValueFromFormat(ByVal sFormat As String, ByVal sSpliter As String, Optional ByVal sFreeText As String = "", Optional ByVal iSTT As Integer = 0, Optional ByVal oDate As Object = Nothing) As String
        Dim iCurentPos As Integer = 1
        Dim dtDate As DateTime
        Dim i As Integer
        Dim arrData() As String
        Dim sLenTemp As String
        Dim sDone As String = ""
        Try
            arrData = SplitString(sFormat, sSpliter)
            If arrData Is Nothing Or arrData.Length = 0 Then Return ""

            ' No date given means the current time; an oDate that CDate cannot convert throws, and
            ' the Catch returns "".
            If oDate Is Nothing Then
                dtDate = Date.Now
            Else
                dtDate = CDate(oDate)
            End If
            For i = 0 To arrData.Length - 1
                Select Case Mid(arrData(i), 1, 1)
                    Case "V"
                        sLenTemp = Right(arrData(i), arrData(i).Length - 1)
                        sDone &= sLenTemp
                    Case "N"
                        sLenTemp = Right(arrData(i), arrData(i).Length - 1)
                        If Not IsNumeric(sLenTemp) Then
                            FileErrorCode.setErrorInfo("4010", "MakeValueFromFormat", "Format: [" & arrData(i) & "]")
                            Return ""
                        End If
                        sDone &= iSTT.ToString.PadLeft(Val(sLenTemp), "0"c)
                    Case "D"
                        sLenTemp = Right(arrData(i), arrData(i).Length - 1)
                        If Not CheckValidDateTimeFormat(sLenTemp) Then
                            FileErrorCode.setErrorInfo("4040", "MakeValueFromFormat", "Format: [" & arrData(i) & "]")
                            Return ""
                        End If
                        sDone &= dtDate.ToString(sLenTemp)
                    Case "F"
                        sLenTemp = Right(arrData(i), arrData(i).Length - 1)
                        If Not IsNumeric(sLenTemp) Then
                            FileErrorCode.setErrorInfo("4030", "MakeValueFromFormat", "Format: [" & arrData(i) & "]")
                            Return ""
                        End If
                        ' Free text longer than the width is cut to the width, and shorter text is
                        ' padded on the left with spaces, so the block is always exactly the F
                        ' width.
                        sDone &= Mid(sFreeText, 1, Val(sLenTemp)).PadLeft(Val(sLenTemp), " "c)
                End Select
            Next
        Catch ex As Exception
            FileErrorCode.setErrorInfo("4009", "MakeValueFromFormat.CheckStringFormat", ex.Message)
            Return ""
        End Try
        Return sDone

    End Function

    ''' <summary>
    ''' Loads the active layouts (UFLAG = '1') for one direction whose FILECODE starts with
    ''' sFileCode; an empty sFileCode becomes LIKE '%' and matches every code. Single quotes in the
    ''' arguments are doubled before they are put into the SQL text. Returns Nothing after logging
    ''' when the query fails.
    ''' </summary>
    Public Function fcnGetFileDefineTable(ByVal strFileDirection As String, ByVal objDAL As DAL, Optional ByVal sFileCode As String = "") As DataTable
        Try
            Dim strSQL As String

            strSQL = "SELECT FileID, FileDirection, FileNameFormat, FileType, MSGLength, FileSpliter, LineSpliter, ReadingMethod, ReadingmethodLength, Header, Footer, "
            strSQL &= " FileEncode, RowEncode, LineCount,TableName, ConDition, Prefix, Surfix,FileMAC, MACFORMAT"
            strSQL &= " FROM TBLFILES_DEFINE "
            strSQL &= " WHERE FileDirection = '" & strFileDirection.Trim.Replace("'", "''") & "'"
            strSQL &= " AND UFLAG = '1'"
            strSQL &= " AND FILECODE like '" & Replace(sFileCode, "'", "''") & "%'"
            Return objDAL.ExecQuery(strSQL, "tbl")
        Catch ex As Exception
            subWriteLog("fcnGetFileDefineTable Exception", ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Loads the field map of one layout ordered by fieldid; Row2Line sorts again by Fieldid, so
    ''' this order decides the field order of written lines.
    ''' </summary>
    Public Function fcnGetMAPTable(ByVal strFileID As String, ByVal objDAL As DAL) As DataTable
        Try
            Dim strSQL As String

            strSQL = "SELECT FieldID, FileID, FieldName, FieldCode, ValuePos, ValueLength, Datatype, PadString, PadSide, FieldLength,DefaultValue, CheckNull "
            strSQL &= " FROM         TBLFILES_DEFINE_DETAIL "
            strSQL &= " WHERE FileID = '" & strFileID.Trim.Replace("'", "''") & "' order by fieldid "
            Return objDAL.ExecQuery(strSQL, "tbl")
        Catch ex As Exception
            subWriteLog("FileProcessing.fcnGetMAPTable", ex.Message)
            Return Nothing
        End Try
    End Function
    Public Function FileProcess(ByVal FileName As String) As Integer
        Dim dtFileMapping As DataTable = Nothing
        Dim sLineContend As String = ""
        Dim sFiledContent As String = ""
    End Function

    ''' <summary>
    ''' Reads one file into dtOutput and returns 0, or -1 with FileErrorCode set. The ByRef values
    ''' sheader, sfooter, smac and linecount receive the header, footer, MAC and data record count.
    ''' A file-level problem (name, length, MAC, header or footer) stops the whole file. A record
    ''' that fails to parse is only added to dtErrorList and the loop goes on. dtErrorList is ByRef
    ''' so AddErrorList can create it when the caller passes Nothing.
    ''' </summary>
    Public Function File2DataTable(ByVal objDAL As DAL, _
    ByVal sFileName As String, _
    ByRef dtOutput As DataTable, _
    ByVal dtFileList As DataTable, _
    ByRef sheader As String, _
    ByRef sfooter As String, _
    ByRef smac As String, _
    ByRef linecount As Integer, _
    ByVal Checkmac As Boolean, _
    ByRef dtErrorList As DataTable, _
    Optional ByVal trx_date As String = "") As Integer
        Dim dr As DataRow
        Dim dr2 As DataRow
        Dim dtMap As DataTable
        Dim FileMac As FileMac
        Dim sHeaderFormat As String
        Dim sFooterformat As String
        Dim smacformat As String
        Dim sSpliter As String
        Dim iret As Integer
        Dim TypeCode As DefineTypeCode
        Dim s As String() = {"\", Path.DirectorySeparatorChar}
        Dim arr() As String
        Dim iPos As Integer
        Dim iMsgLength As Integer
        Dim i As Integer
        Dim strContent As String
        Dim arrData() As String = Nothing
        Dim start As Integer
        Dim sLine As String
        Try
            ' Starts with an empty array, not Nothing, so the fixed-length branch can grow it with
            ' ReDim Preserve arrData(arrData.Length) and read its Length.
            ReDim Preserve arrData(-1)
            dtOutput = Nothing
            ' The default transaction stamp uses the "yyyyMMddHHmmss" pattern and is written only
            ' to error rows.
            If trx_date = "" Then trx_date = Date.Now.ToString("yyyyMMddHHmmss")
            dr = CheckFileNameFormat(dtFileList, sFileName)
            If dr Is Nothing Then
                FileErrorCode.setErrorInfo("1006", "File2DataTable", "sFileName: [" & sFileName & "]")
                Return -1
            End If
            TypeCode = New DefineTypeCode(dr)
            sHeaderFormat = TypeCode.getHeaderFormat
            sFooterformat = TypeCode.getFooterFormat
            FileMac = TypeCode.getFileMac
            smacformat = TypeCode.getMACFormat
            strContent = ""
            ' The whole file is loaded as one string in the FileEncode encoding before any
            ' splitting.
            iret = File2String(sFileName, TypeCode.getFileEncode, strContent)
            If iret = -1 Then
                Return -1
            End If
            sSpliter = TypeCode.getFileSpliter
            ' With a file separator, each piece is one item. Any MAC, header and footer are simply
            ' the first or last pieces and are picked out further below.
            If sSpliter <> "" Then
                arrData = SplitString(strContent, sSpliter)
            Else
                iMsgLength = TypeCode.getMsgLength
                ' Without a separator the file must be fixed-length with a nonzero MSGLength;
                ' otherwise the 2002 error below is raised.
                If iMsgLength <> 0 And TypeCode.getFileType = FileType.FixLength Then
                    ' After removing CRLF and LF, the length minus the MAC, header and footer
                    ' widths must be a whole number of records. For example MAC 8, header 10,
                    ' footer 10 and a 150-character body give 178 - 28 = 150, and 150 Mod 50 = 0
                    ' for MSGLength 50.
                    If Not ((strContent.Replace(vbCrLf, "").Replace(vbLf, "").Length - GetRealLength(smacformat, C_FORMATSPLITER) - GetRealLength(sHeaderFormat, C_FORMATSPLITER) - GetRealLength(sFooterformat, C_FORMATSPLITER)) Mod (iMsgLength) = 0) Then
                        FileErrorCode.setErrorInfo("2001", "File2DataTable", "strData Length: [" & strContent.Length & "]MACFormat Length: [" & GetRealLength(smacformat, C_FORMATSPLITER) & "]HeaderFormat Length: [" & GetRealLength(sHeaderFormat, C_FORMATSPLITER) & "]FooterFormat Length: [" & GetRealLength(sFooterformat, C_FORMATSPLITER) & "]MSGLength: [" & iMsgLength & "]")
                        Return -1
                    End If
                    ' The MAC is cut from the raw text before line breaks are removed, so nothing
                    ' may come before it. It is stored as arrData(0) so that the later
                    ' MacAtBeginOfFile branch finds it in the first slot.
                    If FileMac = FileMac.MacAtBeginOfFile Then
                        smac = Mid(strContent, 1, GetRealLength(smacformat, C_FORMATSPLITER))
                        strContent = strContent.Substring(smac.Length, strContent.Length - smac.Length).Replace(vbCrLf, "").Replace(vbLf, "")
                        ReDim Preserve arrData(arrData.Length)
                        arrData(arrData.Length - 1) = smac
                    End If
                    ' The trailing MAC is cut from the raw end of the text and its value is kept
                    ' in smac.
                    If FileMac = FileMac.MacAtEndOfFile Then
                        smac = Mid(strContent, strContent.Length - GetRealLength(smacformat, C_FORMATSPLITER) + 1, GetRealLength(smacformat, C_FORMATSPLITER))
                        strContent = strContent.Substring(0, strContent.Length - smac.Length).Replace(vbCrLf, "").Replace(vbLf, "")
                    End If
                    ' The header is taken from the front of what remains and added after any MAC,
                    ' keeping the file's order in arrData.
                    If sHeaderFormat <> "" Then
                        sheader = Mid(strContent, 1, GetRealLength(sHeaderFormat, C_FORMATSPLITER))
                        strContent = strContent.Substring(sheader.Length, strContent.Length - sheader.Length).Replace(vbCrLf, "").Replace(vbLf, "")
                        ReDim Preserve arrData(arrData.Length)
                        arrData(arrData.Length - 1) = sheader
                    End If
                    ' The footer is cut from the end now but added only after the records, so
                    ' arrData ends up as MAC, header, records, footer.
                    If sFooterformat <> "" Then
                        sfooter = Mid(strContent, strContent.Length - GetRealLength(sFooterformat, C_FORMATSPLITER) + 1, GetRealLength(sFooterformat, C_FORMATSPLITER))
                        strContent = strContent.Substring(0, strContent.Length - sfooter.Length).Replace(vbCrLf, "").Replace(vbLf, "")
                    End If
                    ' Cuts the body into MSGLength chunks; a 150-character body with MSGLength 50
                    ' runs i = 0 to 2 and gives three records.
                    For i = 0 To strContent.Replace(vbCrLf, "").Replace(vbLf, "").Length \ iMsgLength - 1
                        ReDim Preserve arrData(arrData.Length)
                        arrData(arrData.Length - 1) = Mid(strContent.Replace(vbCrLf, "").Replace(vbLf, ""), i * iMsgLength + 1, iMsgLength)
                    Next
                    If sFooterformat <> "" Then
                        ReDim Preserve arrData(arrData.Length)
                        arrData(arrData.Length - 1) = sfooter
                    End If
                Else
                    FileErrorCode.setErrorInfo("2002", "File2DataTable", "FileSpliter: [" & sSpliter & "]TypeCode.getFileType: [" & TypeCode.getFileType & "]")
                    Return -1
                End If
            End If
            If arrData Is Nothing Or arrData.Length = 0 Then
                FileErrorCode.setErrorInfo("1007", "File2DataTable")
                Return -1
            End If
            ' linecount starts at the number of pieces and loses one for each MAC, header or
            ' footer found. start and iPos bound the data records. Example with the MAC first, a
            ' header, two records and a footer: five pieces, start 2, iPos 3 and linecount 2.
            linecount = arrData.Length
            start = 0
            iPos = arrData.Length - 1
            If FileMac = FileMac.MacAtBeginOfFile Then
                linecount -= 1
                start = 1
                smac = arrData(0)
                ' strContent is rebuilt without the leading MAC and its separator, which is the
                ' same text DataTable2File passed to fcnCreateMAC before putting the MAC in front.
                If sSpliter <> "" Then
                    strContent = strContent.Substring(smac.Length + sSpliter.Length, strContent.Length - smac.Length - sSpliter.Length)
                Else
                    ' For fixed-length files the text used for the MAC is the remaining pieces
                    ' joined with no separator.
                    strContent = String.Join("", arrData, 1, arrData.Length - 1)
                End If
                If sHeaderFormat <> "" And arrData.Length >= 2 Then
                    linecount -= 1
                    ' CR is removed from the header, so a file split on LF alone still gives a
                    ' clean header when its lines end in CRLF.
                    sheader = arrData(1).Replace(vbCr, "")
                    start = 2
                End If
                If sFooterformat <> "" And arrData.Length >= 1 Then
                    linecount -= 1
                    sfooter = arrData(arrData.Length - 1)
                    iPos = arrData.Length - 2
                End If
            ElseIf FileMac = FileMac.MacAtEndOfFile Then
                linecount -= 1
                iPos = arrData.Length - 1
                smac = arrData(arrData.Length - 1)
                ' The trailing separator and MAC are removed, matching DataTable2File, which adds
                ' them after computing the MAC over everything before them.
                strContent = strContent.Substring(0, strContent.Length - smac.Length - sSpliter.Length)
                If sHeaderFormat <> "" And arrData.Length >= 1 Then
                    linecount -= 1
                    sheader = arrData(0)
                    start = 1
                End If
                If sFooterformat <> "" And arrData.Length >= 2 Then
                    linecount -= 1
                    sfooter = arrData(arrData.Length - 2)
                    iPos = arrData.Length - 3
                End If
            Else
                If sHeaderFormat <> "" And arrData.Length >= 1 Then
                    linecount -= 1
                    sheader = arrData(0)
                    start = 1
                End If
                If sFooterformat <> "" And arrData.Length >= 1 Then
                    linecount -= 1
                    sfooter = arrData(arrData.Length - 1)
                    iPos = arrData.Length - 2
                End If
            End If

            ' The MAC layout check runs only when Checkmac is True, while the header and footer
            ' are always checked against their formats.
            If FileMac = FileMac.MacAtBeginOfFile Or FileMac = FileMac.MacAtEndOfFile Then
                If Checkmac And CheckStringFormat(smac, smacformat, C_FORMATSPLITER) <> 0 Then
                    FileErrorCode.setErrorInfo("5002", "File2DataTable", "smac: [" & smac & "]MACFormat: [" & smacformat & "]")
                    Return -1
                End If
            End If
            If sHeaderFormat <> "" Then
                If CheckStringFormat(sheader, sHeaderFormat, C_FORMATSPLITER) <> 0 Then
                    FileErrorCode.setErrorInfo("5003", "File2DataTable", "sheader: [" & sheader & "]HeaderFormat: [" & sHeaderFormat & "]")
                    Return -1
                End If
            End If
            If sFooterformat <> "" Then
                If CheckStringFormat(sfooter, sFooterformat, C_FORMATSPLITER) <> 0 Then
                    FileErrorCode.setErrorInfo("5004", "File2DataTable", "sheader: [" & sheader & "]HeaderFormat: [" & sHeaderFormat & "]")
                    Return -1
                End If
            End If

            If FileMac = FileMac.MacAtBeginOfFile Or FileMac = FileMac.MacAtEndOfFile Then
                ' The MAC value is compared with objCom.fcnCreateMAC over strContent as rebuilt
                ' above; this comparison is also skipped when Checkmac is False.
                If Checkmac And smac <> objCom.fcnCreateMAC(strContent) Then
                    FileErrorCode.setErrorInfo("1008", "File2DataTable", "smac: [" & smac & "]")
                    Return -1
                End If
            End If

            ' dtOutput was set to Nothing at the start, so a new table is always built here, and
            ' FileID values "16" and "18" select their own table types in place of the default
            ' one.
            If dtOutput Is Nothing Then
                dtOutput = New CIGatewayDataTable
                If obj2String(dr("FIleID")) = "16" Then
                    dtOutput = New LetterCIGWDataTable
                End If
                If obj2String(dr("FIleID")) = "18" Then
                    dtOutput = New ReplyCIGWDataTable
                End If
            End If

            ' The field map is loaded once per file and used for every record.
            dtMap = fcnGetMAPTable(CStr(dr("FIleID")), objDAL)
            For i = start To iPos
                dr2 = Nothing
                dr2 = dtOutput.NewRow
                ' Line2Datarow fills dr2 from one record. On failure the current FileErrorCode
                ' message and the record text go to the error list, and the row is not added.
                iret = Line2Datarow(dtMap, dr2, arrData(i), TypeCode)
                If iret = 0 Then
                    ' The extra columns are added only once, when the first good record arrives,
                    ' so a file whose records all fail leaves dtOutput without them.
                    If Not dtOutput.Columns.Contains(C_CONTENTFROMFILE) Then
                        TableAddColumn(dtOutput, C_CONTENTFROMFILE, GetType(String), C_CONTENTFROMFILELEN, True, C_CONTENTFROMFILE)
                    End If
                    If Not dtOutput.Columns.Contains(C_LINEPOSITION) Then
                        TableAddColumn(dtOutput, C_LINEPOSITION, GetType(Integer), 0, True, C_LINEPOSITION)
                    End If

                    ' The stored raw text goes through the same row-encoding conversion as the
                    ' field values.
                    sLine = ConvertData2Row(arrData(i), TypeCode)
                    If sLine.Length > 4000 Then sLine = sLine.Substring(0, 4000)
                    dr2(C_CONTENTFROMFILE) = sLine
                    ' 1-based position among the data records: with start 2, the record at i = 2
                    ' gets 1.
                    dr2(C_LINEPOSITION) = i - start + 1
                    dtOutput.Rows.Add(dr2)
                Else
                    ' Error rows carry only the last path segment of the file name.
                    arr = sFileName.Split(s, StringSplitOptions.RemoveEmptyEntries)
                    AddErrorList(dtErrorList, trx_date, arr(arr.Length - 1), arrData(i), FileErrorCode.getErrorMsg(), i - start + 1)
                End If
            Next
        Catch ex As Exception
            FileErrorCode.setErrorInfo("9001", "File2DataTable", ex.Message)
            Return -1
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Adds one rejected record to dtErrorList and creates the table first when it is Nothing. The
    ''' columns are added only if missing, so the method also works with a table built elsewhere. An
    ''' empty error text is stored as a single space. Any failure is thrown again to the caller.
    ''' </summary>
    Public Sub AddErrorList(ByRef dtErrorList As DataTable, ByVal sTrx_date As String, ByVal sFileName As String, ByVal sContent As String, ByVal sError As String, ByVal iLinePosition As Integer)
        Dim dr As DataRow = Nothing
        Try
            If dtErrorList Is Nothing Then
                dtErrorList = New DataTable
            End If
            If Not dtErrorList.Columns.Contains("TRX_DATE") Then
                TableAddColumn(dtErrorList, "TRX_DATE", GetType(String), 8, True, "TRX_DATE")
            End If
            If Not dtErrorList.Columns.Contains("FILE_NAME") Then
                TableAddColumn(dtErrorList, "FILE_NAME", GetType(String), 25, True, "FILE_NAME")
            End If
            If Not dtErrorList.Columns.Contains("MSGCONTENT") Then
                TableAddColumn(dtErrorList, "MSGCONTENT", GetType(String), 4000, True, "MSGCONTENT")
            End If
            If Not dtErrorList.Columns.Contains("ErrorMsg") Then
                TableAddColumn(dtErrorList, "ErrorMsg", GetType(String), 200, True, "ErrorMsg")
            End If
            If Not dtErrorList.Columns.Contains(C_LINEPOSITION) Then
                TableAddColumn(dtErrorList, C_LINEPOSITION, GetType(Integer), 0, True, C_LINEPOSITION)
            End If

            dr = dtErrorList.NewRow
            If sError = "" Then sError = " "
            dr("TRX_DATE") = sTrx_date
            dr("FILE_NAME") = sFileName
            dr("MSGCONTENT") = sContent
            dr("ErrorMsg") = sError
            dr(C_LINEPOSITION) = iLinePosition
            dtErrorList.Rows.Add(dr)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Writes dtInput to sFileName in the layout whose FileNameFormat matches the name. Each row
    ''' becomes a line through Row2Line, with its 1-based row number as iSTT for N tokens in the
    ''' prefix and suffix. Lines are joined with FileSpliter, the header and footer are checked and
    ''' added, and then the MAC goes first or last. Unlike reading, the first row that fails stops
    ''' the whole file. Returns 0, or -1 with FileErrorCode set.
    ''' </summary>
    Public Function DataTable2File(ByVal objDal As DAL, _
    ByVal dtInput As DataTable, _
    ByVal dtFileList As DataTable, _
    ByVal sFileName As String, _
    ByVal sHeader As String, _
    ByVal sFooter As String) As Integer

        Dim dr As DataRow
        Dim dtMap As DataTable
        Dim FileMac As FileMac
        Dim sHeaderFormat As String
        Dim sFooterformat As String
        Dim sSpliter As String
        Dim iret As Integer
        Dim TypeCode As DefineTypeCode
        Dim sMac As String
        Dim i As Integer
        Dim sText As String = ""
        Dim sLine As String = ""
        Try
            If dtInput Is Nothing Then Return -1
            dr = CheckFileNameFormat(dtFileList, sFileName)
            If dr Is Nothing Then
                FileErrorCode.setErrorInfo("1006", "DataTable2File", "sFileName: [" & sFileName & "]")
                Return -1
            End If
            TypeCode = New DefineTypeCode(dr)
            sHeaderFormat = TypeCode.getHeaderFormat
            sFooterformat = TypeCode.getFooterFormat
            FileMac = TypeCode.getFileMac
            sSpliter = TypeCode.getFileSpliter
            dtMap = fcnGetMAPTable(CStr(dr(C_FILEID)), objDal)

            For i = 0 To dtInput.Rows.Count - 1
                ' Pauses about a millisecond for each row, so writing takes at least one
                ' millisecond per row.
                System.Threading.Thread.Sleep(1)
                iret = Row2Line(dtMap, dtInput.Rows(i), sLine, TypeCode, "", i + 1)
                If iret <> 0 Then Return -1
                ' The first line gets no separator before it; every later line is preceded by
                ' FileSpliter.
                If sText <> "" Then
                    sText &= sSpliter & sLine
                Else
                    sText = sLine
                End If
            Next
            ' sHeader must already match the header format, since it is checked here but never
            ' built from the format.
            If sHeaderFormat <> "" Then
                If CheckStringFormat(sHeader, sHeaderFormat, C_FORMATSPLITER) <> 0 Then
                    FileErrorCode.setErrorInfo("1004", "DataTable2File", "sHeader: [" & sHeader & "] HeaderFormat: [" & sHeaderFormat & "]")
                    Return -1
                End If
                sText = sHeader & sSpliter & sText
            End If
            If sFooterformat <> "" Then
                If CheckStringFormat(sFooter, sFooterformat, C_FORMATSPLITER) <> 0 Then
                    FileErrorCode.setErrorInfo("1005", "DataTable2File", "sFooter: [" & sFooter & "] FooterFormat: [" & sFooterformat & "]")
                    Return -1
                End If
                sText = sText & sSpliter & sFooter
            End If
            ' The MAC covers the header, records and footer joined by separators, which is the
            ' same span File2DataTable rebuilds before its comparison.
            If FileMac = FileMac.MacAtBeginOfFile Or FileMac = FileMac.MacAtEndOfFile Then
                sMac = objCom.fcnCreateMAC(sText)
                If FileMac = FileMac.MacAtBeginOfFile Then
                    sText = sMac & sSpliter & sText
                Else
                    sText = sText & sSpliter & sMac
                End If
            End If
            Return String2File(sText, sFileName, TypeCode.getStringValue(C_FILEENCODE))
        Catch ex As Exception
            FileErrorCode.setErrorInfo("1009", "DataTable2File", ex.Message)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Builds one field's text for output. It finds the map row by FieldName, takes the value from
    ''' drInput ("" if the column is absent), applies the ConvertTYpeToFile conversion, pads and
    ''' cuts the value to FieldLength, puts the code in front, and re-encodes with ConvertRow2Data.
    ''' Returns 0 with the result in sFieldContent, or -1 with FileErrorCode set.
    ''' </summary>
    Private Function DataRowField2Field(ByVal dtMap As DataTable, _
    ByVal drInput As DataRow, _
    ByVal sFieldName As String, _
    ByRef sFieldContent As String, _
    ByVal TypeCode As DefineTypeCode) As Integer
        Dim drs() As DataRow
        Dim sValue As String
        Dim sValueWidthLength As String = ""
        Dim sValuePos As String
        Dim sValueLen As String
        Dim sPadString As String
        Dim sPadSide As String
        Dim sFieldLen As String
        Dim TypeReadingMethod As String
        Dim iReadingmethodLength As Integer
        Dim sCode As Integer
        Try
            If drInput Is Nothing Then
                FileErrorCode.setErrorInfo("9001", "DataRowField2Field", "drInput is null")
                Return -1
            End If
            ' The name is placed inside a quoted filter, so a FieldName with an apostrophe makes
            ' Select throw and ends in the 9001 Catch; when several rows share the name, the
            ' lowest fieldid is used.
            drs = dtMap.Select("FieldName = '" & sFieldName & "'", "fieldid")
            If drs Is Nothing Or drs.Length <= 0 Then
                FileErrorCode.setErrorInfo("3031", "DataRowField2Field", "FieldName: [" & sFieldName & "]")
                Return -1
            End If
            TypeReadingMethod = CType(TypeCode.getReadingMethod, Integer)
            iReadingmethodLength = TypeCode.getReadingmethodLength
            sValuePos = obj2String(drs(0)(C_VALUEPOS))
            sValueLen = obj2String(drs(0)(C_VALUELENGTH))
            sPadString = obj2String(drs(0)(C_PADSTRING))
            sPadSide = obj2String(drs(0)(C_PADSIDE))
            sFieldLen = obj2String(drs(0)(C_FIELDLENGTH))
            If sFieldLen = "" Then sFieldLen = "0"
            ' sCode is an Integer, so a FieldCode that is not a number throws here and the field
            ' fails.
            sCode = obj2String(drs(0)(C_FIELDCODE))
            If drInput.Table.Columns.Contains(sFieldName) Then
                sValue = obj2String(drInput(sFieldName))
            Else
                sValue = ""
            End If

            Select Case ConvertTYpeToFile
                Case "01"
                    sValue = ABC2Unicode(sValue)
                Case "02"
                    sValue = Unicode2ABC(sValue)
            End Select
            ' A FieldLength of 0 or empty writes the value at its own length, right after the
            ' code.
            If sFieldLen <> "0" Then
                If sPadString = "" Then sPadString = " "
                If sPadSide = "" Then sPadSide = "L"
                ' Padding never cuts: "ABC" with FieldLength 5, pad "0" and side L becomes
                ' "00ABC", and a longer value stays longer until it is cut below.
                If sPadSide = "L" Then
                    sValue = sValue.PadLeft(Val(sFieldLen), CChar(sPadString))
                Else
                    sValue = sValue.PadRight(Val(sFieldLen), CChar(sPadString))
                End If
                If sValuePos = "" Then sValuePos = "0"
                If sValueLen = "" Then sValueLen = "0"
                ' With no ValuePos and no ValueLength, the value is cut to exactly FieldLength.
                ' Left padding keeps the rightmost characters and right padding keeps the
                ' leftmost. "ABCDE" with FieldLength 3 and side L gives "CDE".
                If sValueLen = "0" And sValuePos = "0" Then
                    If sPadSide = "L" Then
                        ' Code part: the code is cut to its last ReadingmethodLength digits and
                        ' zero-padded, so code 7 with width 2 gives "07" and code 123 gives "23";
                        ' width 0 gives no code at all.
                        sValueWidthLength = Right(CStr(sCode), iReadingmethodLength).PadLeft(iReadingmethodLength, "0"c) & Right(sValue.PadLeft(Val(sFieldLen), CChar(sPadString)), Val(sFieldLen))
                    Else
                        sValueWidthLength = Right(CStr(sCode), iReadingmethodLength).PadLeft(iReadingmethodLength, "0"c) & Left(sValue.PadRight(Val(sFieldLen), CChar(sPadString)), Val(sFieldLen))
                    End If
                Else
                    ' Otherwise a 1-based slice of the padded value is taken: ValuePos defaults to
                    ' 1 and ValueLength defaults to the rest. "00ABC" with position 3 gives "ABC".
                    ' A slice past the end makes Substring throw, and the field fails.
                    If sValuePos = "0" Then sValuePos = "1"
                    If sValueLen = "0" Then sValueLen = CStr(sValue.Length - Val(sValuePos) + 1)
                    sValueWidthLength = Right(CStr(sCode), iReadingmethodLength).PadLeft(iReadingmethodLength, "0"c) & sValue.Substring(Val(sValuePos) - 1, Val(sValueLen))
                End If
            Else
                sValueWidthLength = Right(CStr(sCode), iReadingmethodLength).PadLeft(iReadingmethodLength, "0"c) & sValue
            End If
            ' The row-encoding conversion runs on the finished text, code included.
            sValueWidthLength = ConvertRow2Data(sValueWidthLength, TypeCode)

        Catch ex As Exception
            FileErrorCode.setErrorInfo("9001", "DataRowField2Field", ex.Message)
            subWriteLog("Field2DatarowField Exception", ex.Message)
            DataRowField2Field = -1
            drInput = Nothing
            Exit Function
        End Try
        ' sFieldContent is set only on success, so after a failure it still holds the caller's
        ' previous value.
        sFieldContent = sValueWidthLength
        Return CInt("0")
    End Function

    ''' <summary>
    ''' Stores one field from a record into drOutput. The map row whose FieldCode equals sFieldCode
    ''' as a number is used, so "007" finds 7. A String column is added when missing, and the length
    ''' and CheckNull rules are checked. The slice given by ValuePos and ValueLength is stored after
    ''' ConvertData2Row and the ConvertTYpeFromFile conversion. Returns 0, or -1 with FileErrorCode
    ''' set.
    ''' </summary>
    Private Function Field2DatarowField(ByVal dtMap As DataTable, _
    ByVal drOutput As DataRow, _
    ByVal sFieldCode As String, _
    ByVal sFieldContent As String, _
    ByVal TypeCode As DefineTypeCode) As Integer
        Dim drs() As DataRow
        Dim sValuePos As String
        Dim sValueLen As String
        Try
            ' Both sides are converted to Int32 in the filter, so a non-numeric FieldCode in the
            ' map makes Select throw, and the record fails with 9001.
            drs = dtMap.Select("Convert(FieldCode, 'System.Int32') = Convert('" & sFieldCode & "', 'System.Int32')")
            If drs Is Nothing Or drs.Length <= 0 Then
                FileErrorCode.setErrorInfo("3012", "Field2DatarowField", "sFieldCode: [" & sFieldCode & "]")
                Return -1
            End If

            sValuePos = obj2String(drs(0)(C_VALUEPOS))
            sValueLen = obj2String(drs(0)(C_VALUELENGTH))
            If sValuePos = "" Then sValuePos = "0"
            If sValueLen = "" Then sValueLen = "0"
            ' Fields whose name starts with "OTHER", in any letter case, are accepted without
            ' being stored or checked.
            If obj2String(drs(0)(C_FIELDNAME)).Length >= 5 Then
                If obj2String(drs(0)(C_FIELDNAME)).Substring(0, 5).ToUpper = "OTHER" Then
                    Return CInt("0")
                End If
            End If
            ' A new column gets MaxLength equal to the first value's length plus one, so its size
            ' comes from whichever record reaches it first.
            If Not drOutput.Table.Columns.Contains(CStr(drs(0)(C_FIELDNAME))) Then
                TableAddColumn(drOutput.Table, CStr(drs(0)(C_FIELDNAME)), GetType(String), sFieldContent.Length + 1, True, CStr(drs(0)(C_FIELDNAME)))
            End If
            ' With no ValuePos and no ValueLength, the slice runs from character 1 up to the
            ' column's MaxLength.
            If sValueLen = "0" And sValuePos = "0" Then
                sValueLen = drOutput.Table.Columns.Item(drs(0)(C_FIELDNAME)).MaxLength.ToString
                sValuePos = "1"
            End If
            If obj2String(drs(0)(C_FIELDLENGTH)) <> "" Then
                ' The length from the map text is compared as a number: with FieldLength "10",
                ' content that is 12 characters after trimming is rejected with 3021.
                If sFieldContent.Trim.Length > obj2String(drs(0)(C_FIELDLENGTH)) Then
                    FileErrorCode.setErrorInfo("3021", "Field2DatarowField", "sFieldCode: [" & sFieldCode & "]")
                    Return -1
                End If
            End If
            ' CheckNull "1" rejects content that is empty or only spaces.
            If sFieldContent.Trim = "" And obj2String(drs(0)(C_FIELDCHECKNULL)) = "1" Then
                FileErrorCode.setErrorInfo("3032", "Field2DatarowField", "sFieldCode: [" & sFieldCode & "]")
                Return -1
            End If

            ' The content is trimmed, sliced at ValuePos and ValueLength with Mid, trimmed again,
            ' then converted from the row encoding; position 1 and length 5 on "ABCDEFG" store
            ' "ABCDE".
            drOutput.Item(drs(0)(C_FIELDNAME)) = ConvertData2Row(Mid(sFieldContent.Trim, Val(sValuePos), Val(sValueLen)).Trim, TypeCode)
            Select Case ConvertTYpeFromFile
                Case "01"
                    drOutput.Item(drs(0)(C_FIELDNAME)) = ABC2Unicode(drOutput.Item(drs(0)(C_FIELDNAME)))
                Case "02"
                    drOutput.Item(drs(0)(C_FIELDNAME)) = Unicode2ABC(drOutput.Item(drs(0)(C_FIELDNAME)))
            End Select
        Catch ex As Exception
            drOutput = Nothing
            FileErrorCode.setErrorInfo("9001", "Field2DatarowField", ex.Message)
            subWriteLog("Field2DatarowField Exception", ex.Message)
            Return -1
        End Try
        Return CInt("0")
    End Function

    ''' <summary>
    ''' Builds one output line from a data row. Fields are taken in Fieldid order, and each is
    ''' preceded by LineSpliter. The result is prefix + fields + LineSpliter + suffix, where the
    ''' prefix and suffix come from MakeValueFromFormat with sFreeText, iSTT and oDate. With
    ''' LineSpliter "|", fields "01A" and "02B" and no prefix or suffix the line is "|01A|02B|"; the
    ''' split on reading drops the empty ends. Returns 0, or -1 at the first field that fails.
    ''' </summary>
    Private Function Row2Line(ByVal dtMap As DataTable, _
    ByVal drInput As DataRow, _
    ByRef sLineContent As String, _
    ByVal TypeCode As DefineTypeCode, _
    Optional ByVal sFreeText As String = "", _
    Optional ByVal iSTT As Integer = 0, _
    Optional ByVal oDate As Object = Nothing) As Integer
        Dim drOutput() As DataRow
        Dim sFieldValue As String = ""
        Dim sFieldName As String
        Dim i As Integer
        Dim sLineSpliter As String = ""
        Dim sContent As String = ""
        Try
            drOutput = dtMap.Select("", "Fieldid")
            If drOutput Is Nothing Or drOutput.Length <= 0 Then
                FileErrorCode.setErrorInfo("9001", "Row2Line", "dtMap is null")
                Return -1
            End If
            For i = 0 To drOutput.Length - 1
                sFieldName = obj2String(drOutput(i)(C_FIELDNAME))
                If DataRowField2Field(dtMap, drInput, sFieldName, sFieldValue, TypeCode) <> 0 Then Return -1
                sLineSpliter = TypeCode.getLineSpliter
                sContent = sContent & sLineSpliter & sFieldValue
            Next
            ' The format separator here is the literal "#", the same value as C_FORMATSPLITER.
            sLineContent = MakeValueFromFormat(TypeCode.getStringValue(C_PREFIXFORMAT), "#", sFreeText, iSTT, oDate) & sContent & sLineSpliter & MakeValueFromFormat(TypeCode.getStringValue(C_SURFIXFORMAT), "#", sFreeText, iSTT, oDate)
        Catch ex As Exception
            FileErrorCode.setErrorInfo("9001", "Row2Line", ex.Message)
            subWriteLog("Row2Line Exception", ex.Message)
            Return -1
        End Try
        Return CInt("0")
    End Function

    ''' <summary>
    ''' Parses one record into drOutput. The prefix and suffix widths are cut off, the rest is split
    ''' into field pieces, and the code and value of each non-empty piece go to Field2DatarowField.
    ''' Returns 0, or the first error result, with FileErrorCode set.
    ''' </summary>
    Private Function Line2Datarow(ByVal dtMap As DataTable, _
                                ByVal drOutput As DataRow, _
                                ByVal sLineContent As String, _
                                ByVal TypeCode As DefineTypeCode) As Integer
        Dim sCode As String
        Dim arrInput() As String
        Dim iContentCount As Integer = 0
        Dim i As Integer
        Dim strRemainString As String
        Dim sFieldValueTemp As String
        Dim sSpliter As String
        Dim TypeReadingMethod As ReadingMethod
        Dim iReadingmethodLength As Integer
        Dim iRet As Integer
        Dim sEncodeIn As String
        Dim sHeadFormat As String
        Dim iStartPos As Integer
        Dim sSurfFormat As String
        Dim iEndPos As Integer
        Try

            strRemainString = sLineContent
            If strRemainString.Length = 0 Then
                FileErrorCode.setErrorInfo("2003", "Line2Datarow")
                Return -1
            End If
            iReadingmethodLength = TypeCode.getReadingmethodLength
            sEncodeIn = TypeCode.getRowEncode
            sSpliter = TypeCode.getLineSpliter
            TypeReadingMethod = TypeCode.getReadingMethod

            sHeadFormat = TypeCode.getPrefixFormat
            ' GetRealLength gives -1 for a bad format, and the checks below use only positive
            ' widths, so a bad prefix or suffix format is ignored.
            iStartPos = GetRealLength(sHeadFormat, C_FORMATSPLITER)

            sSurfFormat = TypeCode.getSurfixFormat
            iEndPos = GetRealLength(sSurfFormat, C_FORMATSPLITER)

            If iStartPos > 0 Then
                ' Example: prefix "VH#N3" is 4 wide, so "H001|01A|" becomes "|01A|".
                strRemainString = Right(strRemainString, strRemainString.Length - iStartPos)
            End If
            If iEndPos > 0 Then
                strRemainString = Left(strRemainString, strRemainString.Length - iEndPos)
            End If
            ' FieldPosBase always cuts by map positions, even when a LineSpliter is set; the other
            ' methods use the map only when there is no LineSpliter.
            If sSpliter <> "" And TypeReadingMethod <> ReadingMethod.FieldPosBase Then
                arrInput = SplitString(strRemainString, sSpliter)
            Else
                arrInput = SplitString(dtMap, strRemainString, TypeCode)
            End If
            If Not arrInput Is Nothing Then
                For i = 0 To arrInput.Length - 1
                    If arrInput(i).Length > 0 Then
                        sCode = ""
                        ' The value is the piece after its first ReadingmethodLength characters;
                        ' with width 0 the whole piece is the value.
                        sFieldValueTemp = Mid(arrInput(i), iReadingmethodLength + 1)
                        ' FieldOrderBase: the code comes from the piece's index, so the third
                        ' piece is looked up as code 3 (padded to the width), whatever its prefix
                        ' says.
                        If TypeReadingMethod = ReadingMethod.FieldOrderBase Then
                            sCode = (i + 1).ToString.PadLeft(iReadingmethodLength, "0"c)
                        End If
                        ' FieldPosBase: the code is the running start position of the value, 1 for
                        ' the first and 1 + the lengths so far for the next. With lengths 3 and 5
                        ' the codes are 1 and 4, so map positions must follow on one another from
                        ' 1 for the lookups to match.
                        If TypeReadingMethod = ReadingMethod.FieldPosBase Then
                            sCode = CStr(iContentCount + 1)
                            iContentCount += sFieldValueTemp.Length
                        End If
                        If TypeReadingMethod = ReadingMethod.FieldCodeBase Then
                            ' FieldCodeBase: the code is read from the piece itself; "07ABC" with
                            ' width 2 gives code "07" and value "ABC".
                            sCode = Mid(arrInput(i), 1, iReadingmethodLength)
                        End If

                        ' An empty or non-numeric code stops the record with 1003; with
                        ' FieldCodeBase and width 0 the code is always empty.
                        If Not IsNumeric(sCode) Then
                            FileErrorCode.setErrorInfo("1003", "Line2Datarow", "FIELD_CODE = " & sCode)
                            Return -1
                        Else
                            iRet = Field2DatarowField(dtMap, drOutput, sCode, sFieldValueTemp, TypeCode)
                            If iRet <> 0 Then
                                Return iRet
                            End If
                        End If
                    End If
                Next

            Else
                ' A split that returned Nothing fails the record only when text remained; the
                ' split's own error stays in FileErrorCode, and an empty remainder returns 0 with
                ' nothing stored.
                If strRemainString <> "" Then
                    Return -1
                End If
            End If

        Catch ex As Exception
            FileErrorCode.setErrorInfo("9001", "Line2Datarow", ex.Message)
            subWriteLog("Line2Datarow Exception", ex.Message)
            Return -1
        End Try
        Return CInt("0")
    End Function
End Class
