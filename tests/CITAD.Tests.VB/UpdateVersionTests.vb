Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>The updater (UpdateVersion.mdlCommon): the SQL scripts of a version package.</summary>
Public Class UpdateVersionTests
    <Fact>
    Public Sub ScriptFilesAreSplitIntoStatements()
        Dim sDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "citad_script_" & Guid.NewGuid().ToString("N"))).FullName
        File.WriteAllText(Path.Combine(sDir, "01.sql"), "UPDATE tblENV_CONTROL SET VALUE='1'" & vbCrLf & " WHERE TYPE='X';" & vbCrLf & "INSERT INTO T VALUES (1);" & vbCrLf)
        Dim mdl As Type = GetType(UpdateVersion.BackgroundWorker).Assembly.GetType("UpdateVersion.mdlCommon")
        Dim arrSQL() As String = CType(mdl.GetMethod("fcnGetScript").Invoke(Nothing, New Object() {sDir}), String())
        ' Line breaks are dropped, so a statement may span lines; each ";" ends one.
        Assert.Equal(New String() {"UPDATE tblENV_CONTROL SET VALUE='1' WHERE TYPE='X'", "INSERT INTO T VALUES (1)"}, arrSQL)
        Directory.Delete(sDir, True)
    End Sub
End Class
