' Validates the XML content of an imported tax-payment transaction and reports the first rule it
' breaks through sErrorMsg and the log. The content is loaded into a DataSet. The first table is
' read as one header record, and the second table as one to five budget detail lines. Header
' fields are checked for presence and length, and several codes are looked up in catalogue tables
' through fcnIsExistValue on _objDALCore2Ci. Whether the bank appears in TBLVST_PHT, found while
' checking the header, decides which detail-line codes are mandatory, and the detail amounts must
' add up exactly to the transaction amount.
Imports System.Xml
Imports Common.Common
Imports System.IO
Imports Common.CommonConstants
Imports Common.CommonUsing
Imports CommonUtils
Imports DBTools
Imports InterOpWSCDNet
Imports Common.CommonProgress
Imports CICompress

Partial Public Class clsGWCITAD

    ''' <summary>
    ''' Returns True only when every header and detail check passes; on the first failure it fills
    ''' sErrorMsg, writes a log entry with the raw content, and returns False without running the
    ''' remaining checks. strTrxDate is the upper bound for the payment date, and strAMOUNT is the
    ''' total the detail lines must match.
    ''' </summary>
    Private Function fncValidateImpTrxVST(ByVal strContent_EX As String, _
                                          ByVal strTrxDate As String, _
                                          ByVal strAMOUNT As String, _
                                          ByRef sErrorMsg As String) As Boolean
        Dim strSTC As String = "" 'Số tham chiếu        22 C   c40    Số tham chiếu do NHTM đồng thời là số tham chiếu của VSTV gửi cho CTV. 
        Dim strSCT As String = "" 'Số chứng từ          20 C   c18    Là số tự tăng giá trị duy nhất, được sử dụng cho từng đơn vị phát hành giấy nộp tiền và không được sử dụng lại. 
        Dim strKCT As String = "" 'Ký hiệu chứng từ    23 C   c6     Do NHTM đặt 
        Dim strTNT As String = "" 'Tên người nộp thuế   27α    c200   Là tên người nộp thuế đăng ký lần đầu vào ngân sách Nhà nước và thông báo với cơ quan thuế. 
        Dim strMST As String = "" 'Mã số thuế           28α    c14    Là số đăng ký thuế đơn vị đăng ký ban đầu với cơ quan thuế. 
        Dim strDNT As String = "" 'Địa chỉ người nộp thuế     30α    c200 
        Dim strCQT As String = "" 'Mã cơ quan quản lý thu     31α    c7   Là mã cơ quan thuế nơi cơ quan/người nộp thuế đăng ký mở tài khoản nộp thuế. 
        Dim strTCQ As String = "" 'Tên cơ quan quản lý thu     32α    c200 
        Dim strKBC As String = "" 'Mã kho bạc nhà nước         33α    c7   Là mã Kho bạc Nhà nước nơi TK N của Cơ quan thu mở tài khoản. 
        Dim strTKC As String = "" 'Tên kho bạc nhà nước        38α    c200  (Sở giao dịch Ngân hàng nhà nước (NHNN)). 
        Dim strNNT As String = "" 'Nội dung nộp thuế          47,13,42.1 C   c12      Là ngày lập chứng từ nộp thuế Format: “YYYYMMDD” 
        Dim strSNT As String = "" 'Số tiền nộp thuế           37A (FX) N   n18,0   Trường thông tin bắt buộc, dương, bằng số, và bằng tổng số tiền trong bốn (04) trường số tiền thành phần (số tiền từ 64A đến 64 D) 
        Dim strTKN As String = "" 'Tài khoản nộp thuế         26E(:ND)
        Dim strSNH As String = "" 'Tên tài khoản là tên chủ tài khoản N            c200   Ngân hàng sẽ phối hợp với cơ quan Thuế để tìm ra tên của mỗi tài khoản N tương ứng trong dữ liệu yêu cầu của VSTV và đưa vào thông điệp chuyển tiền. 
        Dim strKLN As String = "" 'Kết luận nộp             40E O   c2   O, có thể bỏ qua. 
        Dim strLTH As String = "" 'Loại thuế               :48A (FX) N     n2
        Dim strNDP As String = "" 'Nội dung các khoản phải nộp NSNN :45D (FX) O c100
        Dim strSTK As String = "" 'Số tờ khai                       O c30 
        Dim strNTK As String = "" 'Ngày tờ khai nộp lần đầu         N O   an10,0 "dd/mm/yyyy," 
        Dim strSTN As String 'Số tiền nộp vào NSNN             56D (FX) n18,0 
        Dim strMND As String = "" 'Mã NDKT                          No c4  Đối với trường hợp thuộc loại hình PHT, các Ngân hàng Thương mại điền Mã “NDKT” 
        Dim strMCH As String = "" 'Mã Chương                        No c4  Đối với thuộc loại hình PHT, các Ngân hàng Thương mại điền Mã Chương 
        Dim strSTR2Analyze As String = ""

        ' Administrative area code; it must be present and, unless it is the all-zero code, listed
        ' as in use in TBLVST_XNK.
        Dim strMDB As String = "" 'Mã địa bàn hành chính Format: “MDB00”

        ' Set while the header is checked and read later inside the detail loop, so the header
        ' checks must run first.
        Dim isPHT As Boolean = False
        Dim i As Integer

        ' Running total of the detail-line amounts, compared with strAMOUNT after the loop.
        Dim dAmount_MLNS As Double = 0
        ' vstype, colname and filter are reused for each catalogue lookup, so each lookup sets all
        ' three before calling fcnIsExistValue.
        Dim vstype As String = ""
        Dim colname As String = ""
        Dim filter As String = ""

        Dim strNDKT As String = ""

        Try
            'Check định dạng XML
            Dim dsCheck As DataSet = New DataSet
            ' ReadXml infers tables from the element nesting. Any parse failure lands in the outer
            ' Catch, which reports a generic XML format error.
            dsCheck.ReadXml(New StringReader(strContent_EX))
            ' An input with no tables skips every check and fails with the same XML format
            ' message.
            If dsCheck.Tables.Count > 0 Then
                Try
                    ' The header is always Rows(0) of the first table. A missing row or a missing
                    ' column throws, and the inner Catch turns that into the MLNS format message
                    ' instead of a field-specific one.
                    strSTC = obj2String(dsCheck.Tables(0).Rows(0)("STC")).Trim
                    ' An empty reference number is accepted here; only its length, at most 50
                    ' characters, is enforced.
                    If strSTC.Length > 50 Then
                        sErrorMsg = "Sai độ dài Số tham chiếu:" & strSTC
                        subWriteLog("Validate Số tham chiếu: " & sErrorMsg, strContent_EX)
                        Return False
                    End If
                    ' Document number is mandatory, 1 to 40 characters after trimming.
                    strSCT = obj2String(dsCheck.Tables(0).Rows(0)("SCT")).Trim
                    If strSCT.Length > 0 Then
                        If strSCT.Length > 40 Then
                            sErrorMsg = "Sai độ dài Số chứng từ:" & strSCT
                            subWriteLog("Validate Số chứng từ: " & sErrorMsg, strContent_EX)
                            Return False
                        End If
                    Else
                        sErrorMsg = "Không tồn tại Số chứng từ:" & strSCT
                        subWriteLog("Validate Số chứng từ: " & sErrorMsg, strContent_EX)
                        Return False
                    End If
                    ' Document symbol is mandatory, 1 to 10 characters.
                    strKCT = obj2String(dsCheck.Tables(0).Rows(0)("KCT")).Trim
                    If strKCT.Length > 0 Then
                        If strKCT.Length > 10 Then
                            sErrorMsg = "Sai độ dài Ký hiệu chứng từ:" & strKCT
                            subWriteLog("Validate Ký hiệu chứng từ: " & sErrorMsg, strContent_EX)
                            Return False
                        End If
                    Else
                        sErrorMsg = "Không tồn tại Ký hiệu chứng từ:" & strKCT
                        subWriteLog("Validate Ký hiệu chứng từ: " & sErrorMsg, strContent_EX)
                        Return False
                    End If
                    strMST = obj2String(dsCheck.Tables(0).Rows(0)("MST")).Trim
                    If strMST.Length > 0 Then
                        ' A tax code passes only with 10 to 14 characters; for example, a
                        ' 9-character code fails here, and so does a 15-character one.
                        If strMST.Length < 10 Or strMST.Length > 14 Then
                            sErrorMsg = "Sai độ dài Mã số thuế:" & strMST
                            subWriteLog("Validate Mã số thuế: " & sErrorMsg, strContent_EX)
                            Return False
                        End If
                    Else
                        sErrorMsg = "Không tồn tại Mã số thuế:" & strMST
                        subWriteLog("Validate Mã số thuế: " & sErrorMsg, strContent_EX)
                        Return False
                    End If

                    ' Payer name and payer address, checked next, are both mandatory and capped at
                    ' 200 characters.
                    strTNT = obj2String(dsCheck.Tables(0).Rows(0)("TNT")).Trim
                    If strTNT.Length > 0 Then
                        If strTNT.Length > 200 Then
                            sErrorMsg = "Sai độ dài Tên người nộp thuế:" & strTNT
                            subWriteLog("Validate Tên người nộp thuế: " & sErrorMsg, strContent_EX)
                            Return False
                        End If
                    Else
                        sErrorMsg = "Không tồn tại Tên người nộp thuế:" & strTNT
                        subWriteLog("Validate Tên người nộp thuế: " & sErrorMsg, strContent_EX)
                        Return False
                    End If

                    strDNT = obj2String(dsCheck.Tables(0).Rows(0)("DNT")).Trim
                    If strDNT.Length > 0 Then
                        If strDNT.Length > 200 Then
                            sErrorMsg = "Sai độ dài Địa chỉ người nộp thuế:" & strDNT
                            subWriteLog("Validate Địa chỉ người nộp thuế: " & sErrorMsg, strContent_EX)
                            Return False
                        End If
                    Else
                        sErrorMsg = "Không tồn tại Địa chỉ người nộp thuế:" & strDNT
                        subWriteLog("Validate Địa chỉ người nộp thuế: " & sErrorMsg, strContent_EX)
                        Return False
                    End If

                    strMDB = obj2String(dsCheck.Tables(0).Rows(0)("MDB")).Trim
                    If strMDB.Length <= 0 Then
                        sErrorMsg = "Không tồn Mã địa bàn hành chính"
                        subWriteLog("Validate Mã địa bàn hành chính: " & sErrorMsg, strContent_EX)
                        Return False
                    End If

                    vstype = "TBLVST_XNK"
                    colname = "MA_LH"
                    ' Single quotes are doubled so the code can sit inside the quoted literal of
                    ' the filter string passed to the lookup.
                    filter = " MA_LH='" & strMDB.Replace("'", "''") & "' and USED='U'"
                    ' The all-zero area code skips the catalogue lookup and is accepted as is.
                    If (strMDB <> "00000") Then
                        If Not fcnIsExistValue(vstype, colname, filter, _objDALCore2Ci) Then
                            sErrorMsg = "Không tồn tại Mã địa bàn hành chính:" & strMDB
                            subWriteLog("Validate Mã địa bàn hành chính: " & sErrorMsg, strContent_EX)
                            Return False
                        End If
                    End If

                    ' The payment account value must be 1 or 2 characters long.
                    strTKN = obj2String(dsCheck.Tables(0).Rows(0)("TKN")).Trim
                    If strTKN.Length > 0 Then
                        If strTKN.Length > 2 Then
                            sErrorMsg = "Sai độ dài Tài khoản nộp vào:" & strTKN
                            subWriteLog("Validate Tài khoản nộp vào: " & sErrorMsg, strContent_EX)
                            Return False
                        End If
                    Else
                        sErrorMsg = "Không tồn tại Tài khoản nộp vào:" & strTKN
                        subWriteLog("Validate Tài khoản nộp vào: " & sErrorMsg, strContent_EX)
                        Return False
                    End If

                    ' Conclusion field is optional; only a length above 2 is rejected.
                    strKLN = obj2String(dsCheck.Tables(0).Rows(0)("KLN")).Trim
                    If strKLN.Length > 2 Then
                        sErrorMsg = "Sai độ dài Kết luận nộp của cơ quan có thẩm quyền:" & strKLN
                        subWriteLog("Validate Kết luận nộp của cơ quan có thẩm quyền: " & sErrorMsg, strContent_EX)
                        Return False
                    End If

                    ' Tax type is required here because it also drives the detail checks: "02"
                    ' picks the date label, and "04" makes the declaration number mandatory.
                    strLTH = obj2String(dsCheck.Tables(0).Rows(0)("LTH")).Trim
                    If strLTH.Length <= 0 Then
                        sErrorMsg = "Không tồn tại Loại thuế"
                        subWriteLog("Validate Loại thuế: " & sErrorMsg, strContent_EX)
                        Return False
                    End If

                    vstype = "TBLVST_TAX"
                    colname = "CODE"
                    ' Only codes whose USED column is 'U' count as existing.
                    filter = " CODE='" & strLTH.Replace("'", "''") & "' and USED='U'"
                    If Not fcnIsExistValue(vstype, colname, filter, _objDALCore2Ci) Then
                        sErrorMsg = "Không tồn tại Loại thuế:" & strLTH
                        subWriteLog("Validate Loại thuế: " & sErrorMsg, strContent_EX)
                        Return False
                    End If
                    strNNT = obj2String(dsCheck.Tables(0).Rows(0)("NNT")).Trim
                    ' The payment date must parse with C_DATEFORMAT before the range check below.
                    If Not (isDateTime(strNNT, C_DATEFORMAT)) Then
                        sErrorMsg = "Sai kiểu dữ liệu Ngày nộp thuế:" & strNNT
                        subWriteLog("Validate Ngày nộp thuế: " & sErrorMsg, strContent_EX)
                        Return False
                    End If
                    ' This is a plain string comparison, so it orders dates as expected only when
                    ' strTrxDate uses the same fixed-width layout as strNNT.
                    If strNNT > strTrxDate Then
                        sErrorMsg = "Ngày nộp thuế:" & strNNT & " > Ngày giao dịch:" & strTrxDate
                        subWriteLog("Validate Ngày nộp thuế: " & sErrorMsg, strContent_EX)
                        Return False
                    End If

                    vstype = "TBLVST_PHT"
                    colname = "CI_SYSTEM_ID"
                    ' Takes three characters starting at index 2 of the bank code; for a code
                    ' 01234567 the filter uses 234. A code shorter than five characters throws,
                    ' and the inner Catch reports it.
                    filter = " CI_SYSTEM_ID='" & gBANK_CODE.Substring(2, 3) & "' and USED='U'"
                    If Not fcnIsExistValue(vstype, colname, filter, _objDALCore2Ci) Then
                        ' A failed lookup is not an error here; it only means the detail lines
                        ' need not carry MND and MCH codes.
                        isPHT = False
                    Else
                        isPHT = True
                    End If

                    ' Collection agency code is required and, unless it is the all-zero code, must
                    ' be listed as in use in TBLVST_CQT.
                    strCQT = obj2String(dsCheck.Tables(0).Rows(0)("CQT")).Trim
                    If strCQT.Length <= 0 Then
                        sErrorMsg = "Không tồn tại Mã cơ quan quản lý thu"
                        subWriteLog("Validate Mã cơ quan quản lý thu: " & sErrorMsg, strContent_EX)
                        Return False
                    End If

                    vstype = "TBLVST_CQT"
                    colname = "MA_CQTHU"
                    filter = " MA_CQTHU='" & strCQT.Replace("'", "''") & "' and USED='U'"
                    If (strCQT <> "0000000") Then
                        If Not fcnIsExistValue(vstype, colname, filter, _objDALCore2Ci) Then
                            sErrorMsg = "Mã cơ quan quản lý thu không có trong danh mục:" & strCQT
                            subWriteLog("Validate Mã cơ quan quản lý thu: " & sErrorMsg, strContent_EX)
                            Return False
                        End If
                    End If


                    ' Agency name is mandatory and at most 200 characters; emptiness is reported
                    ' before length.
                    strTCQ = obj2String(dsCheck.Tables(0).Rows(0)("TCQ")).Trim
                    If strTCQ.Length <= 0 Then
                        sErrorMsg = "Không tồn tại Tên cơ quan quản lý thu"
                        subWriteLog("Validate Tên cơ quan quản lý thu: " & sErrorMsg, strContent_EX)
                        Return False
                    End If
                    If strTCQ.Length > 200 Then
                        sErrorMsg = "Sai độ dài Tên cơ quan quản lý thu:" & strTCQ
                        subWriteLog("Validate Tên cơ quan quản lý thu: " & sErrorMsg, strContent_EX)
                        Return False
                    End If

                Catch ex As Exception
                    ' Any exception while reading header fields, including a missing column or a
                    ' failed lookup call, ends here with one generic message, and the exception
                    ' text goes to the log.
                    sErrorMsg = "Sai định dạng MLNS:"
                    subWriteLog("fncValidateImpTrxVST: Exception 1 :", strContent_EX, ex.Message)
                    Return False
                End Try
                Try
                    ' The second table must hold 1 to 5 detail rows. If the XML has no second
                    ' table, Tables(1) throws and the second Catch reports a detail-format error.
                    If dsCheck.Tables(1).Rows.Count > 0 And dsCheck.Tables(1).Rows.Count <= 5 Then
                        Dim strNTKey As String = ""
                        ' The declaration-date label is chosen once from the tax type and used
                        ' only in the messages: "02" gives one wording, and every other type gives
                        ' the other.
                        If strLTH = "02" Then
                            strNTKey = "Ngày hồ sơ"
                        Else
                            strNTKey = "Ngày thông báo"
                        End If
                        ' Each row is checked in full before the next one, so the error message
                        ' names the first failing field of the first failing row.
                        For i = 0 To dsCheck.Tables(1).Rows.Count - 1
                            strSTK = obj2String(dsCheck.Tables(1).Rows(i)("STK")).Trim
                            strNTK = obj2String(dsCheck.Tables(1).Rows(i)("NTK")).Trim

                            ' Declaration number may be empty unless the tax type is "04", but it
                            ' is never longer than 30 characters.
                            If strSTK.Length > 30 Then
                                sErrorMsg = "Sai độ dài Số tờ khai:" & strSTK
                                subWriteLog("Validate Số tờ khai: " & sErrorMsg, strContent_EX)
                                Return False
                            End If

                            If strLTH = "04" Then
                                If String.IsNullOrEmpty(strSTK) Then
                                    sErrorMsg = "Loại thuế 04: Số tờ khai không được để trống" & strSTK
                                    subWriteLog("Validate Số tờ khai: " & sErrorMsg, strContent_EX)
                                    Return False
                                End If
                            End If

                            ' The declaration date is required and must be exactly 10 characters
                            ' before any format test, so the Substring calls below cannot go out
                            ' of range.
                            If strNTK.Length <= 0 Then
                                sErrorMsg = "Không tồn tại " & strNTKey
                                subWriteLog("Validate " & strNTKey & ": " & sErrorMsg, strContent_EX)
                                Return False
                            End If
                            If strNTK.Length <> 10 Then
                                sErrorMsg = "Sai độ dài " & strNTKey & " " & strNTK
                                subWriteLog("Validate " & strNTKey & ": " & sErrorMsg, strContent_EX)
                                Return False
                            End If
                            ' A value that does not parse as dd/MM/yyyy gets a second chance: its
                            ' first six characters must satisfy isFormatNTK and its last four must
                            ' be numeric, as in a ten-character value ending in four digits.
                            If Not (isDateTime(strNTK, "dd/MM/yyyy")) Then
                                If Not isFormatNTK(strNTK.Substring(0, 6)) Then
                                    sErrorMsg = strNTKey & " Sai định dạng " & strNTK
                                    subWriteLog("Validate " & strNTKey & ": " & sErrorMsg, strContent_EX)
                                    Return False
                                End If
                                If Not IsNumeric(strNTK.Substring(6, 4)) Then
                                    sErrorMsg = strNTKey & " Sai định dạng " & strNTK
                                    subWriteLog("Validate " & strNTKey & ": " & sErrorMsg, strContent_EX)
                                    Return False
                                End If
                            End If
                            ' The NDN column is read into strNDKT; it is mandatory and at most 100
                            ' characters.
                            strNDKT = obj2String(dsCheck.Tables(1).Rows(i)("NDN")).Trim
                            If strNDKT.Length <= 0 Then
                                sErrorMsg = "Không tồn tại Nội dung các khoản nộp NSNN"
                                subWriteLog("Validate Nội dung các khoản nộp NSNN: " & sErrorMsg, strContent_EX)
                                Return False
                            End If
                            If strNDKT.Length > 100 Then
                                sErrorMsg = "Sai độ dài Nội dung các khoản nộp NSNN:" & strNDKT
                                subWriteLog("Validate Nội dung các khoản nộp NSNN: " & sErrorMsg, strContent_EX)
                                Return False
                            End If

                            ' MND is read for every row but checked only for PHT banks, where it
                            ' must be 1 to 4 characters and exist in TBLVST_NDK. fcnIsExistCode
                            ' takes the raw code rather than a prebuilt filter.
                            strMND = obj2String(dsCheck.Tables(1).Rows(i)("MND")).Trim
                            If isPHT Then
                                If String.IsNullOrEmpty(strMND.Trim()) Then
                                    sErrorMsg = "Đây là đơn vị PHT đó mã TM không được để trống:" & strMND
                                    subWriteLog("Validate Mã TM: " & sErrorMsg, strContent_EX)
                                    Return False
                                End If
                                If strMND.Length > 4 Then
                                    sErrorMsg = "Sai độ dài Mã TM:" & strMND
                                    subWriteLog("Validate Mã TM: " & sErrorMsg, strContent_EX)
                                    Return False
                                End If
                                vstype = "TBLVST_NDK"
                                colname = "MA_NDKT"
                                If Not fcnIsExistCode(vstype, colname, strMND, _objDALCore2Ci) Then
                                    sErrorMsg = "Không tồn tại Mã TM:" & strMND
                                    subWriteLog("Validate Mã TM: " & sErrorMsg, strContent_EX)
                                    Return False
                                End If
                            End If

                            ' For PHT banks, MCH must be 1 to 3 characters and exist in
                            ' TBLVST_MCH; other banks skip all three checks.
                            strMCH = obj2String(dsCheck.Tables(1).Rows(i)("MCH")).Trim
                            If isPHT Then
                                If String.IsNullOrEmpty(strMCH.Trim()) Then
                                    sErrorMsg = "Đây là đơn vị PHT đó mã Chương không được để trống:" & strMCH
                                    subWriteLog("Validate Mã Chương: " & sErrorMsg, strContent_EX)
                                    Return False
                                End If
                                If strMCH.Length > 3 Then
                                    sErrorMsg = "Sai độ dài Mã Chương:" & strMCH
                                    subWriteLog("Validate Mã Chương: " & sErrorMsg, strContent_EX)
                                    Return False
                                End If
                                vstype = "TBLVST_MCH"
                                colname = "MA_CHUONG"
                                If Not fcnIsExistCode(vstype, colname, strMCH, _objDALCore2Ci) Then
                                    sErrorMsg = "Không tồn tại Mã Chương:" & strMCH
                                    subWriteLog("Validate Mã Chương: " & sErrorMsg, strContent_EX)
                                    Return False
                                End If
                            End If

                            ' The amount must be numeric and greater than zero. Because Or
                            ' evaluates both sides, Val also runs on non-numeric text, where it
                            ' yields 0 and the check fails the same way.
                            strSTN = obj2String(dsCheck.Tables(1).Rows(i)("STN")).Trim
                            If Not IsNumeric(strSTN) Or Val(strSTN) <= 0 Then
                                sErrorMsg = "Sai kiểu dữ liệu Số tiền:" & strSTN
                                subWriteLog("Validate Số tiền: " & sErrorMsg, strContent_EX)
                                Return False
                            End If
                            ' Amounts are summed as Double. For example, rows of 100000 and 50000
                            ' give 150000, which must equal strAMOUNT exactly.
                            dAmount_MLNS = dAmount_MLNS + Convert.ToDouble(strSTN)
                        Next i
                        ' This is an exact equality test with no tolerance. A non-numeric
                        ' strAMOUNT throws here, and the detail Catch reports it.
                        If (Convert.ToDouble(strAMOUNT) = dAmount_MLNS) Then

                        Else
                            sErrorMsg = " Tổng Số tiền MLNS=" & dAmount_MLNS & " # số tiền của GD=" & strAMOUNT
                            subWriteLog("Validate Tổng Số tiền: ", sErrorMsg, strContent_EX)
                            Return False
                        End If
                    Else
                        ' Reaching this branch means the row count is outside 1 to 5. The two
                        ' messages separate too many rows from none at all.
                        If dsCheck.Tables(1).Rows.Count > 5 Then
                            sErrorMsg = " Sai định dạng XML chi tiết các dòng MLNS. Số lượng dòng MLNS > 5"
                            subWriteLog("Validate định dạng XML chi tiết các dòng MLNS: ", sErrorMsg, strContent_EX)
                            Return False
                        Else
                            sErrorMsg = " Sai định dạng XML chi tiết các dòng MLNS. Số lượng dòng MLNS=0"
                            subWriteLog("Validate định dạng XML chi tiết các dòng MLNS: ", sErrorMsg, strContent_EX)
                            Return False
                        End If

                    End If
                Catch ex As Exception
                    ' Any exception in the detail section, including a missing column or a missing
                    ' second table, is reported with this single message.
                    sErrorMsg = "Sai định dạng các dòng chi tiết MLNS"
                    subWriteLog("Validate định dạng các dòng chi tiết MLNS: Exception 2 ", strContent_EX, ex.Message)
                    Return False
                End Try

            Else
                ' ReadXml succeeded but produced no tables, so there is nothing to validate.
                sErrorMsg = " Sai định dạng XML"
                subWriteLog("fncValidateImpTrxVST: Exception 2: ", sErrorMsg, strContent_EX)
                Return False
            End If
        Catch ex As Exception
            ' Catches parse errors from ReadXml, since both inner blocks handle their own
            ' exceptions.
            sErrorMsg = " Sai định dạng XML"
            subWriteLog("fncValidateImpTrxVST: Exception 3: ", ex.Message, strContent_EX)
            Return False
        End Try
        ' Reached only when the header and every detail row pass and the amounts match.
        Return True
    End Function

End Class
