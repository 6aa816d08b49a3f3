''' <summary>
''' Builds a string from a template of tokens and records the last failure in a shared error object.
''' The template is split on a separator, and each token's first letter picks the action: V copies
''' literal text, N zero-pads a value, D formats a date, and F fits free text to a width.
''' clsRelationNO creates one FileProcessingError. When a builder method fails, it writes the error
''' through setErrorInfo and returns an empty string, so callers test for "" and then read
''' getErrorMsg. A later successful call does not clear a recorded error, so old error data can
''' remain.
''' </summary>
Public Class FileProcessingError
    Private ErrorCode As String
    Private FunctionName As String
    Private ErrorMsg As String
    Private ErrorContent As String
    ''' <summary>
    ''' Maps four-digit code strings to fixed Vietnamese messages, filled once in the constructor
    ''' and used only by getErrorMsg.
    ''' </summary>
    Private hErrorTable As Hashtable

    Public Sub New()
        hErrorTable = New Hashtable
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
    End Sub

    Public Function getErrorCode() As String
        Return Me.ErrorCode
    End Function
    Public Function getFunctionName() As String
        Return Me.FunctionName
    End Function

    Public Function getErrorMsg() As String
        ' The Hashtable indexer returns Nothing for a code missing from the table, such as "5009"
        ' from SplitString, so the middle part is empty, giving for example "5009--<exception
        ' text>".
        Return ErrorCode & "-" & hErrorTable.Item(ErrorCode) & "-" & ErrorContent
    End Function
    ''' <summary>
    ''' All three fields are overwritten on each call, so an omitted optional argument blanks out
    ''' the function name or content from an earlier error.
    ''' </summary>
    Public Sub setErrorInfo(ByVal sErrorCode As String, Optional ByVal sFunctionName As String = "", Optional ByVal sErrorContent As String = "")
        Me.ErrorCode = sErrorCode
        Me.FunctionName = sFunctionName
        Me.ErrorContent = sErrorContent
    End Sub
End Class
Public Class clsRelationNO
    ''' <summary>
    ''' Public so callers can read the most recent failure after a builder returns an empty string.
    ''' </summary>
    Public FileErrorCode As FileProcessingError
    Public Sub New()
        FileErrorCode = New FileProcessingError
    End Sub
    ''' <summary>
    ''' Checks a custom date pattern by applying it to the current time. DateTime.ToString throws
    ''' FormatException for an unusable pattern, and that becomes False here.
    ''' </summary>
    Private Function CheckValidDateTimeFormat(ByVal sDateTimeFormat As String) As Boolean
        Try
            Dim sCurrentDateTimeStr As String
            sCurrentDateTimeStr = DateTime.Now.ToString(sDateTimeFormat)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#Region "Common Function - utility"
    ''' <summary>
    ''' The separator is wrapped in a one-element array to use the String-array Split overload, so
    ''' separators longer than one character work. RemoveEmptyEntries drops the empty pieces made by
    ''' doubled or trailing separators. Any exception records "5009" and returns Nothing, which the
    ''' callers treat as an empty template.
    ''' </summary>
    Private Function SplitString(ByVal sInputString As String, ByVal sSpliter As String) As String()
        Dim sSpliterTempArray(0) As String
        Try
            sSpliterTempArray(0) = sSpliter
            Return sInputString.Split(sSpliterTempArray, StringSplitOptions.RemoveEmptyEntries)
        Catch ex As Exception
            FileErrorCode.setErrorInfo("5009", "SplitString", ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Example with separator "#", template "VAB#N5#F4", iSTT "42" and sFreeText "XY": V gives
    ''' "AB", N5 gives "00042", and F4 gives "  XY", so the result is "AB00042  XY".
    ''' </summary>
    Public Function MakeValueFromFormat(ByVal sFormat As String, ByVal sSpliter As String _
                        , Optional ByVal sFreeText As String = "" _
                        , Optional ByVal iSTT As String = "" _
                        , Optional ByVal oDate As Object = Nothing) As String
        Dim iIndex As Integer = 1
        Dim oMyDate As Date
        Dim iLoopVar As Integer
        Dim sOutput As String = ""
        Dim sTargetFormatArray As String()
        Dim sTargetFormat As String
        Try
            sTargetFormatArray = SplitString(sFormat, sSpliter)
            If sTargetFormatArray Is Nothing OrElse sTargetFormatArray.Length = 0 Then
                Return ""
            End If
            ' Nothing means the current time. Any other value goes through CDate, and a value that
            ' can't convert throws, which ends in the catch with code "4009".
            If oDate Is Nothing Then
                oMyDate = DateTime.Now
            Else
                oMyDate = CDate(oDate)
            End If
            For iLoopVar = 0 To sTargetFormatArray.Length - 1
                ' The first character is matched case-insensitively and the rest of the token is
                ' its argument. A token starting with any other letter is skipped without an
                ' error.
                Select Case Mid(sTargetFormatArray(iLoopVar), 1, 1).ToUpper
                    Case "V"
                        sTargetFormat = Right(sTargetFormatArray(iLoopVar), sTargetFormatArray(iLoopVar).Length - 1)
                        sOutput &= sTargetFormat
                    Case "N"
                        sTargetFormat = Right(sTargetFormatArray(iLoopVar), sTargetFormatArray(iLoopVar).Length - 1)
                        If Not IsNumeric(sTargetFormat) Then
                            FileErrorCode.setErrorInfo("4010", "MakeValueFromFormat", "Format: [" & sTargetFormatArray(iLoopVar) & "]")
                            Return ""
                        End If
                        ' PadLeft only widens the value and never cuts it: "42" with N5 becomes
                        ' "00042", but "123456" with N3 stays "123456".
                        sOutput &= iSTT.PadLeft(Val(sTargetFormat), "0")
                    Case "D"
                        sTargetFormat = Right(sTargetFormatArray(iLoopVar), sTargetFormatArray(iLoopVar).Length - 1)
                        ' The pattern is tested before use so that a bad pattern is reported as
                        ' "4040" rather than falling into the general catch.
                        If Not CheckValidDateTimeFormat(sTargetFormat) Then
                            FileErrorCode.setErrorInfo("4040", "MakeValueFromFormat", "Format: [" & sTargetFormatArray(iLoopVar) & "]")
                            Return ""
                        End If
                        sOutput &= oMyDate.ToString(sTargetFormat)
                    Case "F"
                        sTargetFormat = Right(sTargetFormatArray(iLoopVar), sTargetFormatArray(iLoopVar).Length - 1)
                        If Not IsNumeric(sTargetFormat) Then
                            FileErrorCode.setErrorInfo("4030", "MakeValueFromFormat", "Format: [" & sTargetFormatArray(iLoopVar) & "]")
                            Return ""
                        End If
                        ' F always gives exactly the width: Mid cuts longer text and PadLeft adds
                        ' leading spaces, so "ABCDEF" with F4 becomes "ABCD" and "XY" becomes "
                        ' XY".
                        sOutput &= Mid(sFreeText, 1, Val(sTargetFormat)).PadLeft(Val(sTargetFormat), " ")
                End Select
            Next
        Catch ex As Exception
            FileErrorCode.setErrorInfo("4009", "CheckStringFormat", ex.Message)
            Return ""
        End Try
        Return sOutput
    End Function

    ''' <summary>
    ''' Uses the same token rules with the separator fixed to "#". One value feeds both N and F
    ''' tokens, so "VNO#N3#F2" with "7" gives "NO" + "007" + " 7" = "NO007 7".
    ''' </summary>
    Public Function MakeValue(ByVal i_strFormat As String, ByVal i_strValue As String _
                        , Optional ByVal i_dteDateTime As Object = Nothing) As String
        Dim iIndex As Integer = 1
        Dim oMyDate As Date
        Dim iLoopVar As Integer
        Dim sOutput As String = ""
        Dim sarrFormatItems As String()
        Dim sFormatItem As String
        Try
            sarrFormatItems = SplitString(i_strFormat, "#")
            If sarrFormatItems Is Nothing OrElse sarrFormatItems.Length = 0 Then
                Return ""
            End If
            If i_dteDateTime Is Nothing Then
                oMyDate = DateTime.Now
            Else
                oMyDate = CDate(i_dteDateTime)
            End If
            For iLoopVar = 0 To sarrFormatItems.Length - 1
                Select Case Mid(sarrFormatItems(iLoopVar), 1, 1).ToUpper
                    Case "V"
                        sFormatItem = Right(sarrFormatItems(iLoopVar), sarrFormatItems(iLoopVar).Length - 1)
                        sOutput &= sFormatItem
                    Case "N"
                        sFormatItem = Right(sarrFormatItems(iLoopVar), sarrFormatItems(iLoopVar).Length - 1)
                        If Not IsNumeric(sFormatItem) Then
                            FileErrorCode.setErrorInfo("4010", "MakeValueFromFormat", "Format: [" & sarrFormatItems(iLoopVar) & "]")
                            Return ""
                        End If
                        sOutput &= i_strValue.PadLeft(Val(sFormatItem), "0")
                    Case "D"
                        sFormatItem = Right(sarrFormatItems(iLoopVar), sarrFormatItems(iLoopVar).Length - 1)
                        If Not CheckValidDateTimeFormat(sFormatItem) Then
                            FileErrorCode.setErrorInfo("4040", "MakeValueFromFormat", "Format: [" & sarrFormatItems(iLoopVar) & "]")
                            Return ""
                        End If
                        sOutput &= oMyDate.ToString(sFormatItem)
                    Case "F"
                        sFormatItem = Right(sarrFormatItems(iLoopVar), sarrFormatItems(iLoopVar).Length - 1)
                        If Not IsNumeric(sFormatItem) Then
                            FileErrorCode.setErrorInfo("4030", "MakeValueFromFormat", "Format: [" & sarrFormatItems(iLoopVar) & "]")
                            Return ""
                        End If
                        ' Gives a fixed width as in the F case above, but it cuts and pads the
                        ' same i_strValue that the N tokens use.
                        sOutput &= Mid(i_strValue, 1, Val(sFormatItem)).PadLeft(Val(sFormatItem), " ")
                End Select
            Next
        Catch ex As Exception
            FileErrorCode.setErrorInfo("4009", "CheckStringFormat", ex.Message)
            Return ""
        End Try
        Return sOutput
    End Function
#End Region
End Class
