' Validates an interbank-market transaction before import by checking its transaction type, a
' fixed-position reference string, its currency and valuable-paper codes against lookup tables,
' and its customer code. The main function stops at the first failed check, sets a result code and
' message through its ByRef parameters and returns False. The helper functions check whether a
' table holds a non-empty match for a code or a WHERE clause, connecting the shared DAL first if
' needed, and whether strings fit date formats. Each helper logs any exception and reports it as
' False.
Imports System.Data.SqlClient
Imports lbwscd
Imports DBTools
Imports System.Transactions
Imports Common.CommonUsing
Imports System.Security.Cryptography

Partial Public Class clsGWCITAD
    ''' <summary>
    ''' Returns True only when every check passes, and on success it leaves sRescode and sErrorMsg
    ''' unchanged.
    ''' </summary>
    Private Function fncValidateImpTrxInterbankMarket(ByVal objDALValidate As DAL, ByVal sReference As String, _
                       ByVal sTRX_TYPE As String, ByVal sTrxTypeTrxInterbankMarket As String, ByVal sMaKH As String, _
                                ByRef sRescode As String, ByRef sErrorMsg As String) As Boolean
        Dim sNgayGDTTLNH As String
        Dim sLaiXuat As String
        Dim sKyHan, sLoaiTien, sMatCurrency, sValuablePapers As String
        Dim sValuablePapersIMP As String
        sMatCurrency = "tblcurrency"
        sValuablePapers = "tblvaluable_papers"
        ' The reference is read by position: characters 1-8 hold the date, 9-13 the rate, 14-17
        ' the term, 18-19 the currency and 20-23 the valuable-paper code. Mid returns an empty
        ' string for a start past the end, so a short reference yields empty fields that then fail
        ' the length checks.
        sNgayGDTTLNH = Mid(sReference, 1, 8)
        sLaiXuat = Mid(sReference, 9, 5)
        sKyHan = Mid(sReference, 14, 4)
        sLoaiTien = Mid(sReference, 18, 2)
        sValuablePapersIMP = Mid(sReference, 20, 4)
        ' The trimmed type must equal "201001". The length test comes first only so that shorter
        ' values get their own message.
        If sTRX_TYPE.Trim.Length < 6 Then
            sRescode = "TRX_TYPE"
            sErrorMsg = "GD thị trường LNH. Sai độ dài Loại giao dịch [" & sTRX_TYPE & "]"
            Return False
        ElseIf sTRX_TYPE.Trim <> "201001" Then
            sRescode = "TRX_TYPE"
            sErrorMsg = "GD thị trường LNH. Sai Loại giao dịch [" & sTRX_TYPE & "]"
            Return False
        ElseIf sNgayGDTTLNH.Trim.Length < 8 Then
            sRescode = "Reference "
            sErrorMsg = "GD thị trường LNH. Sai độ dài Ngày GD TTLNH [" & sNgayGDTTLNH & "]"
            Return False
        ElseIf fcnValidDate(sNgayGDTTLNH) = False Then
            sRescode = "Reference "
            sErrorMsg = "GD thị trường LNH. Sai kiểu dữ liệu Ngày GD TTLNH [" & sNgayGDTTLNH & "]"
            Return False
        ElseIf sLaiXuat.Trim.Length <> 5 Then
            sRescode = "Reference "
            sErrorMsg = "GD thị trường LNH. Sai độ dài Lãi xuất [" & sLaiXuat & "]"
            Return False
        ElseIf Not IsNumeric(Mid(sLaiXuat, 1, 2)) Or Not IsNumeric(Mid(sLaiXuat, 4, 2)) Or Mid(sLaiXuat, 3, 1) <> "," Then
            sRescode = "Reference "
            sErrorMsg = "GD thị trường LNH. Sai kiểu dữ liệu Lãi xuất [" & sLaiXuat & "]"
            Return False
        ElseIf sKyHan.Trim.Length <> 4 Then
            sRescode = "Reference "
            sErrorMsg = "GD thị trường LNH. Sai độ dài kỳ hạn [" & sKyHan & "]"
            Return False
        ElseIf sKyHan.Trim.Length = 4 Then
            If IsNumeric(sKyHan) = False Then
                sRescode = "Reference "
                sErrorMsg = "GD thị trường LNH. Sai kiểu dữ liệu Kỳ hạn [" & sKyHan & "]"
                Return False
            End If
        End If
        ' The currency ID is matched in the currency table with its single quotes doubled, so the
        ' value stays inside the SQL literal. A count of zero or less rejects it.
        If subCountdata(sMatCurrency, Nothing, Nothing, objDALValidate, "ID='" & Replace(sLoaiTien, "'", "''") & "'") <= 0 Then
            sRescode = "CURRENCY "
            sErrorMsg = "GD thị trường LNH. Sai loại tiền tệ [" & sLoaiTien & "]"
            Return False
        End If

        Dim arrLoaiGDGTCG As String() = Nothing
        Dim ValuablePapersType As String
        ValuablePapersType = "902"

        ReDim arrLoaiGDGTCG(0)
        arrLoaiGDGTCG(0) = ValuablePapersType
        ' Only interbank type "902" may carry a valuable-paper code, and for that type the code
        ' must exist in the valuable-papers table. For any other type, characters 20-23 must be
        ' blank.
        If Array.IndexOf(arrLoaiGDGTCG, sTrxTypeTrxInterbankMarket) < 0 Then
            If sValuablePapersIMP.Trim.Length > 0 Then
                sRescode = "ValuablePapers "
                sErrorMsg = "GD thị trường LNH. Không phải loại giao dịch giấy tờ có giá [" & sValuablePapersIMP & "]"
                Return False
            End If
        ElseIf subCountdata(sValuablePapers, Nothing, Nothing, objDALValidate, "ID='" & Replace(sValuablePapersIMP, "'", "''") & "'") <= 0 Then
            sRescode = "ValuablePapers "
            sErrorMsg = "GD thị trường LNH. Không tồn tại loại giấy tờ có giá [" & sValuablePapersIMP & "]"
            Return False
        End If

        ' The customer code must be numeric with a trimmed length of 8, such as "12345678".
        If IsNumeric(sMaKH) = True Then
            If sMaKH.Trim.Length <> 8 Then
                sRescode = "RV_CODE "
                sErrorMsg = "GD thị trường LNH. Sai độ dài mã khách hàng [" & sMaKH & "]"
                Return False
            End If
        Else
            sRescode = "RV_CODE "
            sErrorMsg = "GD thị trường LNH. Sai kiểu dữ liệu mã khách hàng [" & sMaKH & "]"
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Table and field names are inserted into the query as given, and only the value has its
    ''' quotes doubled. The result is True when the first row's first column is neither DBNull nor
    ''' empty text.
    ''' </summary>
    Private Function fcnIsExistCode(ByVal sTable_Name As String, ByVal sFieldCode As String, ByVal sValue As String, ByVal objDAL As DAL) As Boolean
        Dim _sQuery As String
        Dim _dt As DataTable
        Try
            _sQuery = "SELECT " & sFieldCode & " FROM " & sTable_Name & " WHERE  " & sFieldCode & " = '" & Replace(sValue, "'", "''") & "'"
            If objDAL.isConnected = False Then
                objDAL.Connect()
            End If
            _dt = objDAL.ExecQuery(_sQuery, "tbl")
            If _dt Is Nothing Then Return False
            If _dt.Rows.Count = 0 Then Return False
            If _dt.Rows(0)(0) IsNot DBNull.Value AndAlso obj2String(_dt.Rows(0)(0)) <> "" Then Return True
            Return False
        Catch ex As Exception
            subWriteLog("fcnIsExistCode Exception", ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Works like fcnIsExistCode, except that the caller supplies the whole WHERE clause as raw
    ''' text.
    ''' </summary>
    Private Function fcnIsExistValue(ByVal sTable_Name As String, ByVal sFieldCode As String, ByVal sWhere As String, ByVal objDAL As DAL) As Boolean
        Dim _sQuery As String
        Dim _dt As DataTable
        Try
            _sQuery = "SELECT " & sFieldCode & " FROM " & sTable_Name & " WHERE  " & sWhere
            If objDAL.isConnected = False Then
                objDAL.Connect()
            End If
            _dt = objDAL.ExecQuery(_sQuery, "tbl")
            If _dt Is Nothing Then Return False
            If _dt.Rows.Count = 0 Then Return False
            If _dt.Rows(0)(0) IsNot DBNull.Value AndAlso obj2String(_dt.Rows(0)(0)) <> "" Then Return True
            Return False
        Catch ex As Exception
            subWriteLog("fcnIsExistCode Exception", ex.Message)
            Return False
        End Try
    End Function
    Private Function isFormatNTK(ByVal sInputDateTimeString As String) As Boolean
        Try
            ' Accepts the exact strings "00/CN/" and "00/QT/", then "00/Q" or "00/K" followed by a
            ' digit from 1 to 9, then any string whose 4th and 5th characters compare as text
            ' between "01" and "12", such as "xx/07/".
            If sInputDateTimeString = "00/CN/" Or sInputDateTimeString = "00/QT/" Then Return True
            If (sInputDateTimeString.Substring(0, 4) = "00/Q" Or sInputDateTimeString.Substring(0, 4) = "00/K") And (sInputDateTimeString.Substring(4, 1) >= "1" And sInputDateTimeString.Substring(4, 1) <= "9") Then Return True
            If sInputDateTimeString.Substring(3, 2) >= "01" And sInputDateTimeString.Substring(3, 2) <= "12" Then Return True
            Return False
        Catch ex As Exception
            subWriteLog("Validate DateTime Exception: ", ex.ToString)
            Return False
        End Try
    End Function
    Private Function isDateTime(ByVal sInputDateTimeString As String, ByVal sDateTimeFormat As String) As Boolean
        Try
            ' Turning "hh" into "HH" lets hours up to 23 parse, so "17:30" is accepted by the
            ' format "hh:mm".
            sDateTimeFormat = sDateTimeFormat.Replace("hh", "HH") ' hh: 12-hour clock, HH: 24-hour clock.
            ' The parsed value is discarded, and a Nothing provider makes the parse follow the
            ' current culture.
            Dim _dt As DateTime = DateTime.ParseExact(sInputDateTimeString, sDateTimeFormat, Nothing)
            Return True
        Catch ex As Exception
            subWriteLog("Validate DateTime Exception: ", ex.ToString)
            Return False
        End Try
    End Function

End Class
