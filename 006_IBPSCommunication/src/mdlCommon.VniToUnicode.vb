' Converts text in a two-character legacy Vietnamese layout into single precomposed Unicode
' letters; in that layout a base letter is followed by a separate tone or shape mark stored as a
' Latin-1 letter. One function walks the input once, from left to right. At each position it
' chooses between a two-character pair lookup and a one-character lookup, and appends the result
' to the return value. There is no shared state, and each call works only on its argument.
Partial Module mdlCommon
    ''' <summary>
    ''' Returns Nothing, not an empty string, when vnstr is empty or Nothing: Len gives 0, the loop
    ''' body never runs, and the function-name result is never assigned. Characters that match no
    ''' table entry are copied through unchanged, so plain ASCII text comes back as it went in.
    ''' </summary>
    Public Function VNItoUNICODE(ByVal vnstr As String) As String
        'Convert Vietnamese characters into Unicode characters
        Dim DeChuoi As String, LenTrString As String, ThanhChuoi As String = ""
        ' Ktry records whether the character after the current one is a mark, which means the
        ' current position must be read as a two-character pair.
        Dim Ktry As Boolean
        ' Dem is the 1-based position passed to Mid. It is also advanced by hand inside the loop
        ' to skip a mark that has already been consumed.
        Dim Dem, nBatDau, nKetThuc As Integer

        nBatDau = 1
        ' The upper bound is read once, when the loop starts. The skip at the end of the loop can
        ' push Dem past it, and that simply ends the loop.
        nKetThuc = Len(vnstr)

        ' Example with "vieät": positions 1 and 2 go through the single table unchanged. Position
        ' 3 sees "ä" next, so the pair "eä" becomes "ệ" and position 4 is skipped. Position 5
        ' copies "t", which gives "việt".
        For Dem = nBatDau To nKetThuc
            ' Reset on every pass, so a pair found at the previous position cannot force pair
            ' handling here.
            Ktry = False
            ' The last character has no follower, so it always goes to the single-character table.
            ' This guard also keeps Mid from reading beyond the end of the string.
            If Dem < Len(vnstr) Then
                LenTrString = Mid(vnstr, Dem + 1, 1)
                ' The set holds 17 lowercase and 17 uppercase mark characters. Only the following
                ' character is tested, so the choice of pair handling does not depend on the
                ' current character.
                If LenTrString = "ù" Or LenTrString = "ø" Or LenTrString = "û" Or LenTrString = "õ" Or LenTrString = "ï" Or LenTrString = "ê" Or LenTrString = "é" Or LenTrString = "è" Or _
                            LenTrString = "ú" Or LenTrString = "ü" Or LenTrString = "ë" Or LenTrString = "â" Or LenTrString = "á" Or LenTrString = "à" Or LenTrString = "å" Or LenTrString = "ã" Or LenTrString = "ä" Or _
                            LenTrString = "Ù" Or LenTrString = "Ø" Or LenTrString = "Û" Or LenTrString = "Õ" Or LenTrString = "Ï" Or LenTrString = "Ê" Or LenTrString = "É" Or LenTrString = "È" Or _
                            LenTrString = "Ú" Or LenTrString = "Ü" Or LenTrString = "Ë" Or LenTrString = "Â" Or LenTrString = "Á" Or LenTrString = "À" Or LenTrString = "Å" Or LenTrString = "Ã" Or LenTrString = "Ä" Then
                    Ktry = True
                End If
            End If

            If Ktry = True Then
                ' Takes the base letter together with its mark. If the Select below finds no
                ' entry, these two characters are appended exactly as read and both are still
                ' consumed, so "xù" comes out as "xù".
                DeChuoi = Mid(vnstr, Dem, 2)

                ' Entries are grouped by base letter: a, e and o take tone marks and shape marks,
                ' while ô and ö take only the five tone marks.
                Select Case DeChuoi
                    ' The five plain tone marks ù, ø, û, õ and ï give acute, grave, hook above,
                    ' tilde and dot below, and this order repeats for every base letter.
                    Case "aù"
                        DeChuoi = "á"
                    Case "aø"
                        DeChuoi = "à"
                    Case "aû"
                        DeChuoi = "ả"
                    Case "aõ"
                        DeChuoi = "ã"
                    Case "aï"
                        DeChuoi = "ạ"
                    ' For a, the mark ê gives the breve letter and é, è, ú, ü and ë add a tone to
                    ' it. The mark â gives the circumflex letter and á, à, å, ã and ä add a tone
                    ' to that, which is the same set e and o use.
                    Case "aê"
                        DeChuoi = "ă"
                    Case "aé"
                        DeChuoi = "ắ"
                    Case "aè"
                        DeChuoi = "ằ"
                    Case "aú"
                        DeChuoi = "ẳ"
                    Case "aü"
                        DeChuoi = "ẵ"
                    Case "aë"
                        DeChuoi = "ặ"
                    Case "aâ"
                        DeChuoi = "â"
                    Case "aá"
                        DeChuoi = "ấ"
                    Case "aà"
                        DeChuoi = "ầ"
                    Case "aå"
                        DeChuoi = "ẩ"
                    Case "aã"
                        DeChuoi = "ẫ"
                    Case "aä"
                        DeChuoi = "ậ"
                    Case "eù"
                        DeChuoi = "é"
                    Case "eø"
                        DeChuoi = "è"
                    Case "eû"
                        DeChuoi = "ẻ"
                    Case "eõ"
                        DeChuoi = "ẽ"
                    Case "eï"
                        DeChuoi = "ẹ"
                    Case "eâ"
                        DeChuoi = "ê"
                    Case "eá"
                        DeChuoi = "ế"
                    Case "eà"
                        DeChuoi = "ề"
                    Case "eå"
                        DeChuoi = "ể"
                    Case "eã"
                        DeChuoi = "ễ"
                    Case "eä"
                        DeChuoi = "ệ"
                    Case "où"
                        DeChuoi = "ó"
                    Case "oø"
                        DeChuoi = "ò"
                    Case "oû"
                        DeChuoi = "ỏ"
                    Case "oõ"
                        DeChuoi = "õ"
                    Case "oï"
                        DeChuoi = "ọ"
                    Case "oâ"
                        DeChuoi = "ô"
                    Case "oá"
                        DeChuoi = "ố"
                    Case "oà"
                        DeChuoi = "ồ"
                    Case "oå"
                        DeChuoi = "ổ"
                    Case "oã"
                        DeChuoi = "ỗ"
                    Case "oä"
                        DeChuoi = "ộ"
                    ' Here ô stands for the horned o, since the single table turns a lone ô into
                    ' ơ; a pair with a tone goes straight to the toned horned letter.
                    Case "ôù"
                        DeChuoi = "ớ"
                    Case "ôø"
                        DeChuoi = "ờ"
                    Case "ôû"
                        DeChuoi = "ở"
                    Case "ôõ"
                        DeChuoi = "ỡ"
                    Case "ôï"
                        DeChuoi = "ợ"
                    Case "uù"
                        DeChuoi = "ú"
                    Case "uø"
                        DeChuoi = "ù"
                    Case "uû"
                        DeChuoi = "ủ"
                    Case "uõ"
                        DeChuoi = "ũ"
                    Case "uï"
                        DeChuoi = "ụ"
                    ' In the same way, ö stands for the horned u, matching the lone ö to ư entry
                    ' in the single table.
                    Case "öù"
                        DeChuoi = "ứ"
                    Case "öø"
                        DeChuoi = "ừ"
                    Case "öû"
                        DeChuoi = "ử"
                    Case "öõ"
                        DeChuoi = "ữ"
                    Case "öï"
                        DeChuoi = "ự"
                    ' y takes only four tone marks here; the y with dot below is a single
                    ' character handled in the second table.
                    Case "yù"
                        DeChuoi = "ý"
                    Case "yø"
                        DeChuoi = "ỳ"
                    Case "yû"
                        DeChuoi = "ỷ"
                    Case "yõ"
                        DeChuoi = "ỹ"
                    ' The uppercase pairs mirror the lowercase block entry for entry, using the
                    ' uppercase form of both the base letter and the mark.
                    Case "AÙ"
                        DeChuoi = "Á"
                    Case "AØ"
                        DeChuoi = "À"
                    Case "AÛ"
                        DeChuoi = "Ả"
                    Case "AÕ"
                        DeChuoi = "Ã"
                    Case "AÏ"
                        DeChuoi = "Ạ"
                    Case "AÊ"
                        DeChuoi = "Ă"
                    Case "AÉ"
                        DeChuoi = "Ắ"
                    Case "AÈ"
                        DeChuoi = "Ằ"
                    Case "AÚ"
                        DeChuoi = "Ẳ"
                    Case "AÜ"
                        DeChuoi = "Ẵ"
                    Case "AË"
                        DeChuoi = "Ặ"
                    Case "AÂ"
                        DeChuoi = "Â"
                    Case "AÁ"
                        DeChuoi = "Ấ"
                    Case "AÀ"
                        DeChuoi = "Ầ"
                    Case "AÅ"
                        DeChuoi = "Ẩ"
                    Case "AÃ"
                        DeChuoi = "Ẫ"
                    Case "AÄ"
                        DeChuoi = "Ậ"
                    Case "EÙ"
                        DeChuoi = "É"
                    Case "EØ"
                        DeChuoi = "È"
                    Case "EÛ"
                        DeChuoi = "Ẻ"
                    Case "EÕ"
                        DeChuoi = "Ẽ"
                    Case "EÏ"
                        DeChuoi = "Ẹ"
                    Case "EÂ"
                        DeChuoi = "Ê"
                    Case "EÁ"
                        DeChuoi = "Ế"
                    Case "EÀ"
                        DeChuoi = "Ề"
                    Case "EÅ"
                        DeChuoi = "Ể"
                    Case "EÃ"
                        DeChuoi = "Ễ"
                    Case "EÄ"
                        DeChuoi = "Ệ"
                    Case "OÙ"
                        DeChuoi = "Ó"
                    Case "OØ"
                        DeChuoi = "Ò"
                    Case "OÛ"
                        DeChuoi = "Ỏ"
                    Case "OÕ"
                        DeChuoi = "Õ"
                    Case "OÏ"
                        DeChuoi = "Ọ"
                    Case "OÂ"
                        DeChuoi = "Ô"
                    Case "OÁ"
                        DeChuoi = "Ố"
                    Case "OÀ"
                        DeChuoi = "Ồ"
                    Case "OÅ"
                        DeChuoi = "Ổ"
                    Case "OÃ"
                        DeChuoi = "Ỗ"
                    Case "OÄ"
                        DeChuoi = "Ộ"
                    Case "ÔÙ"
                        DeChuoi = "Ớ"
                    Case "ÔØ"
                        DeChuoi = "Ờ"
                    Case "ÔÛ"
                        DeChuoi = "Ở"
                    Case "ÔÕ"
                        DeChuoi = "Ỡ"
                    Case "ÔÏ"
                        DeChuoi = "Ợ"
                    Case "UÙ"
                        DeChuoi = "Ú"
                    Case "UØ"
                        DeChuoi = "Ù"
                    Case "UÛ"
                        DeChuoi = "Ủ"
                    Case "UÕ"
                        DeChuoi = "Ũ"
                    Case "UÏ"
                        DeChuoi = "Ụ"
                    Case "ÖÙ"
                        DeChuoi = "Ứ"
                    Case "ÖØ"
                        DeChuoi = "Ừ"
                    Case "ÖÛ"
                        DeChuoi = "Ử"
                    Case "ÖÕ"
                        DeChuoi = "Ữ"
                    Case "ÖÏ"
                        DeChuoi = "Ự"
                    Case "YÙ"
                        DeChuoi = "Ý"
                    Case "YØ"
                        DeChuoi = "Ỳ"
                    Case "YÛ"
                        DeChuoi = "Ỷ"
                    Case "YÕ"
                        DeChuoi = "Ỹ"
                End Select
            Else
                ' Reached when no mark follows, which includes the last character. Only this one
                ' character is consumed.
                DeChuoi = Mid(vnstr, Dem, 1)

                ' Handles letters that carry their mark in a single character: the i forms, the y
                ' with dot below, the horned o and u, and the stroked d. Anything else falls
                ' through unchanged.
                Select Case DeChuoi
                    Case "ô"
                        DeChuoi = "ơ"
                    ' Maps the character to itself, so the result is the same as having no entry.
                    Case "í"
                        DeChuoi = "í"
                    Case "ì"
                        DeChuoi = "ì"
                    Case "æ"
                        DeChuoi = "ỉ"
                    Case "ó"
                        DeChuoi = "ĩ"
                    Case "ò"
                        DeChuoi = "ị"
                    Case "ö"
                        DeChuoi = "ư"
                    Case "î"
                        DeChuoi = "ỵ"
                    Case "ñ"
                        DeChuoi = "đ"

                    ' The uppercase block mirrors the lowercase one above, entry for entry.
                    Case "Ô"
                        DeChuoi = "Ơ"
                    Case "Í"
                        DeChuoi = "Í"
                    Case "Ì"
                        DeChuoi = "Ì"
                    Case "Æ"
                        DeChuoi = "Ỉ"
                    Case "Ó"
                        DeChuoi = "Ĩ"
                    Case "Ò"
                        DeChuoi = "Ị"
                    Case "Ö"
                        DeChuoi = "Ư"
                    Case "Î"
                        DeChuoi = "Ỵ"
                    Case "Ñ"
                        DeChuoi = "Đ"
                End Select
            End If
            ' Appends to the function-name result. On the first pass that variable is Nothing,
            ' which string concatenation treats as empty.
            VNItoUNICODE = VNItoUNICODE + DeChuoi
            ' Together with Next, this moves Dem forward by two after a pair, so the mark is never
            ' read again as a character of its own. Changing the counter inside a For loop is
            ' allowed in Visual Basic.
            If Ktry = True Then Dem = Dem + 1
        Next
    End Function

End Module
