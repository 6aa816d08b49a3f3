Imports Xunit
Imports IBPSCommunication

''' <summary>
''' MapTable: the two-way column map the gateway copies rows through (gateway table A, CITAD table B).
''' </summary>
Public Class MapTableTests

    ''' <summary>
    ''' The A name is registered lower case with a trailing space, yet the lookup by "O_CI_CODE"
    ''' finds it and the reverse lookup returns "O_CI_CODE", so names are expected trimmed and
    ''' upper-cased.
    ''' </summary>
    <Fact>
    Public Sub MapsColumnNamesBothWays()
        Dim map As New MapTable
        map.RegisterMap("o_ci_code ", "O_CI_ID", GetType(String), 12, "")
        Dim sName As String = "", tType As Type = Nothing, iLen As Integer, oDefault As Object = Nothing
        Assert.True(map.getMap(MapTable.MapType.A, "O_CI_CODE", sName, tType, iLen, oDefault))
        Assert.Equal("O_CI_ID", sName)
        Assert.Equal(12, iLen)
        Assert.True(map.getMap(MapTable.MapType.B, "O_CI_ID", sName, tType, iLen, oDefault))
        Assert.Equal("O_CI_CODE", sName)
    End Sub

    <Fact>
    Public Sub ColumnsWithoutCounterpartAreNoMatch()
        Dim map As New MapTable
        map.RegisterMap("CHECK_CODE", "1", GetType(String), 2, "05")
        map.RegisterMap("FILE_NAME", "1", GetType(String), 25, "")
        map.RegisterMap("1", "MSG_KEY", GetType(String), 12, "")
        ' The outputs start non-empty so a failed lookup is seen to clear them: CHECK_CODE maps to
        ' "1", which counts as no counterpart, and leaves "" and 0.
        Dim sName As String = "x", tType As Type = Nothing, iLen As Integer = 9, oDefault As Object = Nothing
        Assert.False(map.getMap(MapTable.MapType.A, "CHECK_CODE", sName, tType, iLen, oDefault))
        Assert.Equal("", sName)
        Assert.Equal(0, iLen)
        Assert.False(map.getMap(MapTable.MapType.A, "UNKNOWN", sName, tType, iLen, oDefault))
        ' Two registrations have "1" as their B name, matching the expected count of 2.
        Assert.Equal(2, map.getOtherCount(MapTable.MapType.B))
    End Sub
End Class
