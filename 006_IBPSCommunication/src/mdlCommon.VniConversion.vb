Option Strict Off
Option Explicit On

Imports DBTools
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic

Partial Module mdlCommon

#Region "Convert function"

    ''' <summary>
    ''' Example: "Vieät" gives "Việt". The "e" is followed by "ä", so "eä" becomes "ệ" and the "ä"
    ''' is skipped. Every other character matches no case and is copied through. For an empty input
    ''' the loop never runs, and the function returns Nothing rather than "".
    ''' </summary>
    Function UNICODE2VNI(ByVal unistr As String) As String

        Dim c As String, Code As String
        ' kt is True when the current character and the next one are to be treated as one unit. It
        ' also tells the loop to step over the second character.
        Dim i As Integer, kt As Boolean
        Code = ""
        ' The loop index is changed inside the body to consume pairs. Each pass therefore handles
        ' one or two input characters.
        For i = 1 To Len(unistr)
            kt = False
            ' The last character has no follower, so it always goes through the single-character
            ' table.
            If i < Len(unistr) Then
                c = Mid(unistr, i + 1, 1)
                ' These are the 34 trailing mark characters, 17 lower-case and 17 upper-case. Any
                ' base letter followed by one of them is taken as a pair, even if the pair has no
                ' case below.
                If (c = "ù") Or (c = "ø") Or (c = "û") Or (c = "õ") Or (c = "ï") Or (c = "ê") Or (c = "é") Or (c = "è") Or (c = "ú") Or (c = "ü") Or (c = "ë") Or (c = "â") Or (c = "á") Or (c = "à") Or (c = "å") Or (c = "ã") Or (c = "ä") Or (c = "Ù") Or (c = "Ø") Or (c = "Û") Or (c = "Õ") Or (c = "Ï") Or (c = "Ê") Or (c = "É") Or (c = "È") Or (c = "Ú") Or (c = "Ü") Or (c = "Ë") Or (c = "Â") Or (c = "Á") Or (c = "À") Or (c = "Å") Or (c = "Ã") Or (c = "Ä") Then
                    kt = True
                End If
            End If
            If kt Then
                ' Takes the base letter and its mark together so that one Select Case can map them
                ' to a single letter.
                c = Mid(unistr, i, 2)

                ' Case is matched as written, so mixed-case pairs such as "aÙ" hit no case. A pair
                ' with no case, for example "bù", is appended unchanged as two characters. Its
                ' mark is consumed with it and is never looked up in the single-character table.
                Select Case c
                    Case "aù" : c = "á"
                    Case "aø" : c = "à"
                    Case "aû" : c = "ả"
                    Case "aõ" : c = "ã"
                    Case "aï" : c = "ạ"
                    Case "aê" : c = "ă"
                    Case "aé" : c = "ắ"
                    Case "aè" : c = "ằ"
                    Case "aú" : c = "ẳ"
                    Case "aü" : c = "ẵ"
                    Case "aë" : c = "ặ"
                    Case "aâ" : c = "â"
                    Case "aá" : c = "ấ"
                    Case "aà" : c = "ầ"
                    Case "aå" : c = "ẩ"
                    Case "aã" : c = "ẫ"
                    Case "aä" : c = "ậ"
                    Case "eù" : c = "é"
                    Case "eø" : c = "è"
                    Case "eû" : c = "ẻ"
                    Case "eõ" : c = "ẽ"
                    Case "eï" : c = "ẹ"
                    Case "eâ" : c = "ê"
                    Case "eá" : c = "ế"
                    Case "eà" : c = "ề"
                    Case "eå" : c = "ể"
                    Case "eã" : c = "ễ"
                    Case "eä" : c = "ệ"
                    Case "où" : c = "ó"
                    Case "oø" : c = "ò"
                    Case "oû" : c = "ỏ"
                    Case "oõ" : c = "õ"
                    Case "oï" : c = "ọ"
                    Case "oâ" : c = "ô"
                    Case "oá" : c = "ố"
                    Case "oà" : c = "ồ"
                    Case "oå" : c = "ổ"
                    Case "oã" : c = "ỗ"
                    Case "oä" : c = "ộ"
                    ' The "ô" here is a base letter taking a mark. On its own it becomes "ơ"
                    ' below, but in a pair such as "ôù" it yields "ớ", because the pair is tested
                    ' first.
                    Case "ôù" : c = "ớ"
                    Case "ôø" : c = "ờ"
                    Case "ôû" : c = "ở"
                    Case "ôõ" : c = "ỡ"
                    Case "ôï" : c = "ợ"
                    Case "uù" : c = "ú"
                    Case "uø" : c = "ù"
                    Case "uû" : c = "ủ"
                    Case "uõ" : c = "ũ"
                    Case "uï" : c = "ụ"
                    Case "öù" : c = "ứ"
                    Case "öø" : c = "ừ"
                    Case "öû" : c = "ử"
                    Case "öõ" : c = "ữ"
                    Case "öï" : c = "ự"
                    Case "yù" : c = "ý"
                    Case "yø" : c = "ỳ"
                    Case "yû" : c = "ỷ"
                    Case "yõ" : c = "ỹ"
                    Case "AÙ" : c = "Á"
                    Case "AØ" : c = "À"
                    Case "AÛ" : c = "Ả"
                    Case "AÕ" : c = "Ã"
                    Case "AÏ" : c = "Ạ"
                    Case "AÊ" : c = "Ă"
                    Case "AÉ" : c = "Ắ"
                    Case "AÈ" : c = "Ằ"
                    Case "AÚ" : c = "Ẳ"
                    Case "AÜ" : c = "Ẵ"
                    Case "AË" : c = "Ặ"
                    Case "AÂ" : c = "Â"
                    Case "AÁ" : c = "Ấ"
                    Case "AÀ" : c = "Ầ"
                    Case "AÅ" : c = "Ẩ"
                    Case "AÃ" : c = "Ẫ"
                    Case "AÄ" : c = "Ậ"
                    Case "EÙ" : c = "É"
                    Case "EØ" : c = "È"
                    Case "EÛ" : c = "Ẻ"
                    Case "EÕ" : c = "Ẽ"
                    Case "EÏ" : c = "Ẹ"
                    Case "EÂ" : c = "Ê"
                    Case "EÁ" : c = "Ế"
                    Case "EÀ" : c = "Ề"
                    Case "EÅ" : c = "Ể"
                    Case "EÃ" : c = "Ễ"
                    Case "EÄ" : c = "Ệ"
                    Case "OÙ" : c = "Ó"
                    Case "OØ" : c = "Ò"
                    Case "OÛ" : c = "Ỏ"
                    Case "OÕ" : c = "Õ"
                    Case "OÏ" : c = "Ọ"
                    Case "OÂ" : c = "Ô"
                    Case "OÁ" : c = "Ố"
                    Case "OÀ" : c = "Ồ"
                    Case "OÅ" : c = "Ổ"
                    Case "OÃ" : c = "Ỗ"
                    Case "OÄ" : c = "Ộ"
                    Case "ÔÙ" : c = "Ớ"
                    Case "ÔØ" : c = "Ờ"
                    Case "ÔÛ" : c = "Ở"
                    Case "ÔÕ" : c = "Ỡ"
                    Case "ÔÏ" : c = "Ợ"
                    Case "UÙ" : c = "Ú"
                    Case "UØ" : c = "Ù"
                    Case "UÛ" : c = "Ủ"
                    Case "UÕ" : c = "Ũ"
                    Case "UÏ" : c = "Ụ"
                    Case "ÖÙ" : c = "Ứ"
                    Case "ÖØ" : c = "Ừ"
                    Case "ÖÛ" : c = "Ử"
                    Case "ÖÕ" : c = "Ữ"
                    Case "ÖÏ" : c = "Ự"
                    Case "YÙ" : c = "Ý"
                    Case "YØ" : c = "Ỳ"
                    Case "YÛ" : c = "Ỷ"
                    Case "YÕ" : c = "Ỹ"
                End Select
            Else
                c = Mid(unistr, i, 1)
                ' These cases convert characters that need no following mark, such as "ñ" to "đ"
                ' and "ö" to "ư". The "í", "ì", "Í" and "Ì" cases give back the same character.
                ' Anything unmatched passes through unchanged.
                Select Case c
                    Case "ô" : c = "ơ"
                    Case "í" : c = "í"
                    Case "ì" : c = "ì"
                    Case "æ" : c = "ỉ"
                    Case "ó" : c = "ĩ"
                    Case "ò" : c = "ị"
                    Case "ö" : c = "ư"
                    Case "î" : c = "ỵ"
                    Case "ñ" : c = "đ"
                    Case "Ô" : c = "Ơ"
                    Case "Í" : c = "Í"
                    Case "Ì" : c = "Ì"
                    Case "Æ" : c = "Ỉ"
                    Case "Ó" : c = "Ĩ"
                    Case "Ò" : c = "Ị"
                    Case "Ö" : c = "Ư"
                    Case "Î" : c = "Ỵ"
                    Case "Ñ" : c = "Đ"
                End Select
            End If
            ' The result is built up in the function's own return variable. Appending to Nothing
            ' on the first pass acts like appending to an empty string.
            UNICODE2VNI = UNICODE2VNI & c
            ' Skips the mark character that was already consumed with its base letter, so it is
            ' not processed a second time as its own character.
            If kt Then
                i = i + 1
            End If

        Next
    End Function

#End Region

End Module
