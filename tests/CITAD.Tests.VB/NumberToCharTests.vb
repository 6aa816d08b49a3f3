Imports System.Globalization
Imports System.Threading
Imports Xunit

Public Class NumberToCharTests
    ''' <summary>
    ''' Changes the thread culture only around the call and restores the saved one in Finally, so a
    ''' failing call leaves no culture behind for later tests.
    ''' </summary>
    Private Shared Function InCulture(ByVal name As String, ByVal f As Func(Of String)) As String
        Dim saved = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo(name)
        Try
            Return f()
        Finally
            Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Function

    <Theory>
    <InlineData("vi-VN")>
    <InlineData("en-US")>
    Public Sub AmountWithFractionIsSpelledTheSameUnderEveryCulture(ByVal culture As String)
        ' vi-VN uses a comma as decimal separator and en-US a dot; either way the fraction .125
        ' must come out as one whole number after "phẩy".
        Dim vi = InCulture(culture, Function() NumberToChar.NumberToChar.fcnToChar(1234567.125D))
        Assert.Equal("một triệu hai trăm ba mươi bốn nghìn năm trăm sáu mươi bảy phẩy một trăm hai mươi lăm", vi)
        Dim en = InCulture(culture, Function() NumberToChar.NumberToChar.fcnToChar(1234567.125D, "ENGLISH"))
        Assert.StartsWith("one million", en.ToLower())
        ' The English text keeps " , " between the integer and the fraction.
        Assert.Contains(" , ", en)
    End Sub

    <Fact>
    Public Sub EnglishSpellsTensHundredsAndAZeroThousandsGroupAsWords()
        Assert.Equal("one hundred twenty five", NumberToChar.NumberToChar.fcnToChar(125D, "ENGLISH"))
        ' The zero thousands group of 1000025 is left out entirely.
        Assert.Equal("one million twenty five", NumberToChar.NumberToChar.fcnToChar(1000025D, "ENGLISH"))
    End Sub
End Class
