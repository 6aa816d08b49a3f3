''' <summary>
''' Spells a number out in words, in Vietnamese through the one-argument fcnToChar and in English
''' through the two-argument overload. Each entry point reads the value as invariant-culture text,
''' splits it at the first "." and cuts the integer digits into nine-digit groups joined by the word
''' for billion. Each group goes to a nine-digit speller, which splits it into millions, thousands
''' and a remainder and passes each three-digit part to a three-digit speller. Single digits, and in
''' English the tens and teens, come from lookup functions. Every function catches exceptions and
''' returns the exception message as its result, so a failure shows up as text rather than as a
''' thrown error.
''' </summary>
Public Class NumberToChar

    ''' <summary>
    ''' Builds the Vietnamese reading. The first nine-digit group is read without leading zeros and
    ''' later groups are read in full. Up to three fractional digits are added after "phẩy".
    ''' </summary>
    Public Shared Function fcnToChar(ByVal objNum) As String
        Dim Num As String
        Dim strKetQua As String
        Dim strPhay As String
        Dim strLoai As String
        Dim lngGach As Long
        Dim strTuyen As String
        Dim strSoLe As String
        Dim blnFull As Boolean
        Dim Int1 As Long
        Dim Int2 As Long
        Dim Int3 As Long
        Try
            ' Read with the invariant culture, so the decimal separator is "." under every culture.
            Num = Convert.ToString(objNum, Globalization.CultureInfo.InvariantCulture)
            strKetQua = ""
            strSoLe = ""
            strPhay = "."
            blnFull = True
            strTuyen = ""
            ' pos gives the 1-based index of the first "." or 0 when there is none, so the integer
            ' digits are 1 to lngGach-1 and the fraction is everything after the dot.
            lngGach = pos(strPhay, Num)
            If lngGach <> 0 Then 'Co so le
                strSoLe = Mid(Num, lngGach + 1, Num.Length - lngGach)
                Num = Mid(Num, 1, lngGach - 1)
            End If
            ' A value such as ".5" leaves no integer digits, and the empty part is read as zero.
            If Num = "" Then Num = "0"
            Int1 = Num.Length
            If Int1 > 9 Then 'Lon hon ty
                ' Sizes the leading group so the remaining digits are a whole number of nine-digit
                ' groups. For example, 12 digits gives 12 Mod 9 = 3, so "123456789012" reads "123"
                ' as billions and leaves "456789012". When the length is a multiple of 9, Int3
                ' becomes 9.
                Int3 = Int1 Mod 9
                If (Int3 = 0) Then Int3 = 9
                Do While (Int1 <> 9)
                    strLoai = Mid(Num, 1, Int3)
                    Num = Mid(Num, Int3 + 1, Int1 - Int3)
                    ' Implicit String-to-Long conversion. A sign, exponent or other non-digit text
                    ' in a group throws here, and the catch returns that message.
                    Int2 = strLoai
                    If (blnFull = False) Then
                        ' Int1 is still above 9 at every pass, so in effect a zero group after the
                        ' first adds only the bare word "tỉ".
                        If (Int2 = 0) And (Int1 > 9) Then
                            strKetQua = strKetQua & "tỉ"
                        Else
                            strKetQua = strKetQua & fcnDoi9So(Int2, True) & " tỉ "
                        End If
                    Else
                        ' The first group is read with full = False, so a leading group of "5"
                        ' reads "năm tỉ" rather than "không trăm … năm tỉ".
                        strKetQua = strKetQua & fcnDoi9So(Int2, False) & " tỉ "
                        blnFull = False
                    End If
                    Int1 = Int1 - Int3
                    Int3 = 9
                Loop
            End If
            Int2 = Num
            ' Without a billions part, the last nine digits are always spoken, which keeps 0 as
            ' "không". After billions, a zero final group adds nothing.
            If blnFull = True Then
                strKetQua = strKetQua & fcnDoi9So(Int2, False)
            Else
                If (Int2 > 0) Then
                    strKetQua = strKetQua & fcnDoi9So(Int2, False)
                End If
            End If
            If Num <> "" Then
                ' A fraction is spoken only when it has at least three digits, and only the first
                ' three are used. For example, "3.125" gives 125 and reads "ba phẩy một trăm hai
                ' mươi lăm", while "1.05" has only two digits and adds nothing.
                If strSoLe.Length > 2 Then
                    strSoLe = strSoLe.Substring(0, 3)
                    Int2 = strSoLe
                    If Int2 > 0 Then
                        strKetQua = strKetQua & " phẩy "
                        ' A leading zero digit makes fcnDoi3So voice the zero hundreds. For
                        ' example, "050" reads "không trăm năm mươi", so the place value of the
                        ' fraction is kept.
                        If strSoLe.Substring(0, 1) = 0 Then
                            strKetQua = strKetQua & fcnDoi3So(Int2, True)
                        Else
                            strKetQua = strKetQua & fcnDoi3So(Int2, False)
                        End If
                    End If
                End If
            End If
            strKetQua = strKetQua.Trim
            If (strKetQua.Substring(strKetQua.Length - 1, 1) = ",") Then strKetQua = strKetQua.Substring(0, strKetQua.Length)
            ' Each piece carries its own padding spaces, so joined pieces meet with double spaces.
            ' This single pass turns each pair into one space.
            fcnToChar = strKetQua.Replace("  "," ")
        Catch ex As Exception
            fcnToChar = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Scans y from position 1 and returns the first position whose character equals x, or 0 when x
    ''' is absent.
    ''' </summary>
    Private Shared Function pos(ByVal x As Char, ByVal y As String) As Long
        Dim tmp As Integer
        Dim c As Integer
        Try
            tmp = 0
            If (y.Length < 0) Then
                pos = 0
                Exit Function
            Else
                For c = 1 To y.Length
                    If x = Mid(y, c, 1) Then
                        tmp = c
                        Exit For
                    End If
                Next
            End If
            pos = tmp
        Catch ex As Exception
            pos = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Reads 0–999 in Vietnamese by splitting it into hundreds, tens and units with floating
    ''' division and Math.Floor. When full is True, zero hundreds are spoken as "không trăm".
    ''' Example: 105 gives "một trăm linh năm" and 21 gives "hai mươi mốt".
    ''' </summary>
    Private Shared Function fcnDoi3So(ByVal so As Long, ByVal full As Boolean) As String
        Dim Chuc As Long
        Dim Tram As Long
        Dim Hang As Long
        Dim strLoai As String
        Try
            strLoai = ""
            Tram = Math.Floor((so / 100))
            Chuc = Math.Floor((so - Tram * 100) / 10)
            Hang = so Mod 10
            ' With full set, "không trăm" is emitted even for zero hundreds, so an inner group
            ' such as 5 reads "không trăm linh năm".
            If Tram > 0 Or full Then
                strLoai = strLoai & fcnSo2Chu(Tram) & " trăm "
            End If
            If Chuc > 0 Then
                If Chuc = 1 Then
                    strLoai = strLoai & " mười "
                Else : strLoai = strLoai & fcnSo2Chu(Chuc) & " mươi "
                End If
            Else
                ' "linh" bridges a missing tens digit only when a hundreds word precedes it, so 5
                ' alone stays "năm".
                If (Hang > 0) And (Tram > 0 Or full) Then
                    strLoai = strLoai & " linh "
                End If
            End If
            If Hang > 0 Then
                Select Case Hang
                    Case 1
                        ' The unit one becomes "mốt" only after tens of twenty or more. Eleven
                        ' stays "mười một".
                        If Chuc > 1 Then
                            strLoai = strLoai & " mốt "
                        Else
                            strLoai = strLoai & fcnSo2Chu(Hang)
                        End If
                    Case 5
                        ' The unit five becomes "lăm" after any tens digit, including ten, so 15
                        ' reads "mười lăm".
                        If Chuc = 0 Then
                            strLoai = strLoai & fcnSo2Chu(Hang)
                        Else
                            strLoai = strLoai & " lăm "
                        End If
                    Case Else
                        strLoai = strLoai & fcnSo2Chu(Hang)
                End Select
            Else
                ' Zero is voiced as "không" only when the whole value is 0 and full is off. An
                ' inner zero part says nothing here.
                If (Tram = 0) And (Chuc = 0) And (Not full) Then
                    strLoai = strLoai & fcnSo2Chu(Hang)
                End If
            End If
            fcnDoi3So = strLoai
        Catch ex As Exception
            fcnDoi3So = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Reads 0–999,999,999 in Vietnamese as millions, thousands and a remainder, each read by
    ''' fcnDoi3So. A part is read in full when full is set or a higher part exists. Example:
    ''' 1,000,005 gives "một triệu", then "không nghìn", then "không trăm linh năm".
    ''' </summary>
    Private Shared Function fcnDoi9So(ByVal so As Long, ByVal full As Boolean) As String
        Dim Chuc As Long
        Dim Nghin As Long
        Dim strLoai As String
        Dim Trieu As Long
        Try
            strLoai = ""
            Trieu = Math.Floor((so / 1000000))
            Nghin = Math.Floor((so - Trieu * 1000000) / 1000)
            Chuc = so Mod 1000
            If (Trieu > 0) Then
                If (full) Then
                    strLoai = strLoai & fcnDoi3So(Trieu, True) & " triệu "
                Else
                    strLoai = strLoai & fcnDoi3So(Trieu, False) & " triệu "
                End If
            Else
                If (full) Then
                    ' In full mode, zero millions are still voiced as "không triệu", so a later
                    ' billion group keeps every place.
                    strLoai = strLoai & fcnDoi3So(Trieu, False) & " triệu "
                End If
            End If
            If (Nghin > 0) Then
                If (full) Then
                    strLoai = strLoai & fcnDoi3So(Nghin, True) & " nghìn "
                Else
                    If (Trieu > 0) Then
                        strLoai = strLoai & fcnDoi3So(Nghin, True) & " nghìn "
                    Else
                        strLoai = strLoai & fcnDoi3So(Nghin, False) & " nghìn "
                    End If
                End If
            Else
                ' Zero thousands are voiced when full is set, or when millions and a nonzero
                ' remainder surround the gap.
                If (full) Or (Trieu > 0 And Chuc > 0) Then
                    strLoai = strLoai & " không nghìn "
                End If
            End If
            If (Chuc > 0) Then
                If (full) Then
                    strLoai = strLoai & fcnDoi3So(Chuc, True)
                Else
                    If (Trieu > 0) Or (Nghin > 0) Then
                        strLoai = strLoai & fcnDoi3So(Chuc, True)
                    Else
                        strLoai = strLoai & fcnDoi3So(Chuc, False)
                    End If
                End If
            Else
                ' A group that is entirely zero still yields "không" when it is read on its own.
                If (Trieu = 0) And (Nghin = 0) And (Not full) Then
                    strLoai = strLoai & fcnDoi3So(Chuc, False)
                End If
            End If
            fcnDoi9So = strLoai
        Catch ex As Exception
            fcnDoi9So = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Maps 0–9 to Vietnamese digit words. Any other value gives an empty string.
    ''' </summary>
    Private Shared Function fcnSo2Chu(ByVal x As Long) As String
        Dim tmp As String
        Try
            tmp = ""
            Select Case x
                Case 0
                    tmp = "không"
                Case 1
                    tmp = "một"
                Case 2
                    tmp = "hai"
                Case 3
                    tmp = "ba"
                Case 4
                    tmp = "bốn"
                Case 5
                    tmp = "năm"
                Case 6
                    tmp = "sáu"
                Case 7
                    tmp = "bảy"
                Case 8
                    tmp = "tám"
                Case 9
                    tmp = "chín"
            End Select
            fcnSo2Chu = tmp
        Catch ex As Exception
            fcnSo2Chu = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' English counterpart of the Vietnamese method. It uses the same digit grouping, with
    ''' "billion" and " , " in place of "tỉ" and "phẩy". strLanguage does not affect the result.
    ''' </summary>
    Public Shared Function fcnToChar(ByVal objNum As Object, ByVal strLanguage As String) As String
        Dim Num As String
        Dim strKetQua As String
        Dim strPhay As String
        Dim strLoai As String
        Dim lngGach As Long
        Dim strTuyen As String
        Dim strSoLe As String
        Dim blnFull As Boolean
        Dim Int1 As Long
        Dim Int2 As Long
        Dim Int3 As Long
        Try
            Num = Convert.ToString(objNum, Globalization.CultureInfo.InvariantCulture)
            strKetQua = ""
            strSoLe = ""
            strPhay = "."
            blnFull = True
            strTuyen = ""
            lngGach = pos(strPhay, Num)
            If lngGach <> 0 Then 'Co so le
                strSoLe = Mid(Num, lngGach + 1, Num.Length - lngGach)
                Num = Mid(Num, 1, lngGach - 1)
            End If
            If Num = "" Then Num = "0"
            Int1 = Num.Length
            If Int1 > 9 Then 'Lon hon ty
                Int3 = Int1 Mod 9
                If (Int3 = 0) Then Int3 = 9
                Do While (Int1 <> 9)
                    strLoai = Mid(Num, 1, Int3)
                    Num = Mid(Num, Int3 + 1, Int1 - Int3)
                    Int2 = strLoai
                    If (blnFull = False) Then
                        If (Int2 = 0) And (Int1 > 9) Then
                            strKetQua = strKetQua & "billion"
                        Else
                            strKetQua = strKetQua & fcnDoi9So_EN(Int2, True) & " billion "
                        End If
                    Else
                        strKetQua = strKetQua & fcnDoi9So_EN(Int2, False) & " billion "
                        blnFull = False
                    End If
                    Int1 = Int1 - Int3
                    Int3 = 9
                Loop
            End If
            Int2 = Num
            If blnFull = True Then
                strKetQua = strKetQua & fcnDoi9So_EN(Int2, False)
            Else
                If (Int2 > 0) Then
                    strKetQua = strKetQua & fcnDoi9So_EN(Int2, False)
                End If
            End If
            If Num <> "" Then
                ' As in the Vietnamese method, only a fraction of three or more digits is read,
                ' truncated to its first three digits.
                If strSoLe.Length > 2 Then
                    strSoLe = strSoLe.Substring(0, 3)
                    Int2 = strSoLe
                    If Int2 > 0 Then
                        strKetQua = strKetQua & " , "
                        If strSoLe.Substring(1, 1) = 0 Then
                            strKetQua = strKetQua & "" & fcnDoi3So_EN(Int2, False)
                        Else
                            strKetQua = strKetQua & fcnDoi3So_EN(Int2, False)
                        End If
                    End If
                End If
            End If
            strKetQua = strKetQua.Trim
            If strKetQua.Length > 0 AndAlso (strKetQua.Substring(strKetQua.Length - 1, 1) = ",") Then strKetQua = strKetQua.Substring(0, strKetQua.Length)
            fcnToChar = strKetQua.Replace("  ", " ")
        Catch ex As Exception
            fcnToChar = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Reads 0–999 in English. Unlike the Vietnamese version, hundreds are spoken only when
    ''' nonzero. A zero value gives an empty string because fcnSo2Chu_EN maps 0 to "". Example: 342
    ''' gives "three hundred forty two".
    ''' </summary>
    Private Shared Function fcnDoi3So_EN(ByVal so As Long, ByVal full As Boolean) As String
        Dim Chuc As Long
        Dim Tram As Long
        Dim Hang As Long
        Dim strLoai As String
        Try
            strLoai = ""
            Tram = Math.Floor((so / 100))
            Chuc = Math.Floor((so - Tram * 100) / 10)
            Hang = so Mod 10
            If Tram > 0 Then
                strLoai = strLoai & fcnSo2Chu_EN(Tram) & " hundred "
            End If
            If Chuc > 0 Then
                If Chuc = 1 Then
                    ' A tens digit of 1 joins the units into a teen word, such as 15 to "fifteen".
                    ' Hang is cleared so the units are not spoken a second time.
                    strLoai = strLoai & " " & fcnChuc2Chu_EN(10 + Hang) & " "
                    Hang = 0
                Else : strLoai = strLoai & fcnChuc2Chu_EN(Chuc * 10) & " "
                End If
            Else
                If (Hang > 0) And (Tram > 0 Or full) Then
                    strLoai = strLoai & " "
                End If
            End If
            If Hang > 0 Then
                Select Case Hang
                    Case 1
                        ' Both the "one" and "five" special cases produce the same words as the
                        ' plain lookup. They only add padding.
                        If Chuc > 1 Then
                            strLoai = strLoai & " one "
                        Else
                            strLoai = strLoai & fcnSo2Chu_EN(Hang)
                        End If
                    Case 5
                        If Chuc = 0 Then
                            strLoai = strLoai & fcnSo2Chu_EN(Hang)
                        Else
                            strLoai = strLoai & " five "
                        End If
                    Case Else
                        strLoai = strLoai & fcnSo2Chu_EN(Hang)
                End Select
            Else
                If (Tram = 0) And (Chuc = 0) And (Not full) Then
                    strLoai = strLoai & fcnSo2Chu_EN(Hang)
                End If
            End If
            fcnDoi3So_EN = strLoai
        Catch ex As Exception
            fcnDoi3So_EN = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Splits 0–999,999,999 into millions, thousands and a remainder, the same way as fcnDoi9So,
    ''' and reads each part with fcnDoi3So_EN. The flags for reading a part in full follow the
    ''' Vietnamese rules.
    ''' </summary>
    Private Shared Function fcnDoi9So_EN(ByVal so As Long, ByVal full As Boolean) As String
        Dim Chuc As Long
        Dim Nghin As Long
        Dim strLoai As String
        Dim Trieu As Long
        Try
            strLoai = ""
            Trieu = Math.Floor((so / 1000000))
            Nghin = Math.Floor((so - Trieu * 1000000) / 1000)
            Chuc = so Mod 1000
            If (Trieu > 0) Then
                If (full) Then
                    strLoai = strLoai & fcnDoi3So_EN(Trieu, True) & " million "
                Else
                    strLoai = strLoai & fcnDoi3So_EN(Trieu, False) & " million "
                End If
            Else
                If (full) Then
                    strLoai = strLoai & fcnDoi3So_EN(Trieu, False) & " million "
                End If
            End If
            If (Nghin > 0) Then
                If (full) Then
                    strLoai = strLoai & fcnDoi3So_EN(Nghin, True) & " thousand "
                Else
                    If (Trieu > 0) Then
                        strLoai = strLoai & fcnDoi3So_EN(Nghin, True) & " thousand "
                    Else
                        strLoai = strLoai & fcnDoi3So_EN(Nghin, False) & " thousand "
                    End If
                End If
            Else
                If (full) Or (Trieu > 0 And Chuc > 0) Then
                    strLoai = strLoai & " "
                End If
            End If
            If (Chuc > 0) Then
                If (full) Then
                    strLoai = strLoai & fcnDoi3So_EN(Chuc, True)
                Else
                    If (Trieu > 0) Or (Nghin > 0) Then
                        strLoai = strLoai & fcnDoi3So_EN(Chuc, True)
                    Else
                        strLoai = strLoai & fcnDoi3So_EN(Chuc, False)
                    End If
                End If
            Else
                If (Trieu = 0) And (Nghin = 0) And (Not full) Then
                    strLoai = strLoai & fcnDoi3So_EN(Chuc, False)
                End If
            End If
            fcnDoi9So_EN = strLoai
        Catch ex As Exception
            fcnDoi9So_EN = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Maps 1–9 to English words. Both 0 and out-of-range values give "", so an input of 0 is
    ''' spelled as an empty string.
    ''' </summary>
    Private Shared Function fcnSo2Chu_EN(ByVal x As Long) As String
        Dim tmp As String
        Try
            tmp = ""
            Select Case x
                Case 0
                    tmp = ""
                Case 1
                    tmp = "one"
                Case 2
                    tmp = "two"
                Case 3
                    tmp = "three"
                Case 4
                    tmp = "four"
                Case 5
                    tmp = "five"
                Case 6
                    tmp = "six"
                Case 7
                    tmp = "seven"
                Case 8
                    tmp = "eight"
                Case 9
                    tmp = "nine"
            End Select
            fcnSo2Chu_EN = tmp
        Catch ex As Exception
            fcnSo2Chu_EN = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Covers 10–19 and the multiples of ten up to 90. fcnDoi3So_EN only passes values in these
    ''' sets. Anything else returns "".
    ''' </summary>
    Private Shared Function fcnChuc2Chu_EN(ByVal x As Long) As String
        Select Case x
            Case 10 : Return "ten"
            Case 11 : Return "eleven"
            Case 12 : Return "twelve"
            Case 13 : Return "thirteen"
            Case 14 : Return "fourteen"
            Case 15 : Return "fifteen"
            Case 16 : Return "sixteen"
            Case 17 : Return "seventeen"
            Case 18 : Return "eighteen"
            Case 19 : Return "nineteen"
            Case 20 : Return "twenty"
            Case 30 : Return "thirty"
            Case 40 : Return "forty"
            Case 50 : Return "fifty"
            Case 60 : Return "sixty"
            Case 70 : Return "seventy"
            Case 80 : Return "eighty"
            Case 90 : Return "ninety"
        End Select
        Return ""
    End Function

End Class
