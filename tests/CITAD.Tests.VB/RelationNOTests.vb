Imports Xunit
Imports BRIVANEX.PREFIX

Public Class RelationNOTests
    <Fact>
    Public Sub MakeValueJoinsLiteralNumberAndDate()
        Dim rel As New clsRelationNO()
        ' Parts split on "#": V adds "AB", N5 pads 42 to "00042", V adds "-", D formats the date
        ' as yyyyMMdd.
        Assert.Equal("AB00042-20261214", rel.MakeValue("VAB#N5#V-#DyyyyMMdd", "42", New Date(2026, 12, 14)))
    End Sub

    <Fact>
    Public Sub MakeValueFromFormatPadsFreeTextToWidth()
        Dim rel As New clsRelationNO()
        ' F3 left-pads "XY" to three characters, giving " XY".
        Assert.Equal("AB00042 XY", rel.MakeValueFromFormat("VAB|N5|F3", "|", "XY", "42"))
    End Sub

    <Fact>
    Public Sub BadNumberFormatRecordsItsCode()
        Dim rel As New clsRelationNO()
        ' N with a non-numeric width yields "" and records code 4010.
        Assert.Equal("", rel.MakeValue("NX", "42"))
        Assert.Equal("4010", rel.FileErrorCode.getErrorCode())
    End Sub
End Class
