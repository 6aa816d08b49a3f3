Imports System.Data.OracleClient
Imports System.IO
Imports Xunit

''' <summary>
''' The updater (005) run end to end by scripts/start-updateversion.sh against the database stand-in:
''' a small release folder made here, the site, the gateway program and both databases' scripts
''' updated, the flags in TBLENV_CONTROL written back and the gateway program started again.
''' </summary>
Public Class UpdateRunTests
    ' The settings the run reads, kept here and put back after it.
    Private Shared ReadOnly arrTypes() As String = {"CITAD_DIR", "COMMUNICATION_DIR", "VERSION_DIR", "NEW_VERSION", "VERSION_UPDATE_INFO", "USE_GATEWAY"}

    <Fact>
    Public Sub UpdateRunCopiesTheReleaseRunsItsScriptsAndWritesTheFlagsBack()
        ' Walks up from the test assembly's folder until the folder holding
        ' scripts/start-updateversion.sh is found; the scripts run from there.
        Dim root As String = Path.GetDirectoryName(GetType(UpdateRunTests).Assembly.Location)
        Do Until File.Exists(Path.Combine(root, "scripts", "start-updateversion.sh"))
            root = Path.GetDirectoryName(root)
        Loop
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "citad_update_" & Guid.NewGuid().ToString("N"))
        ' The release folder name carries the same date and version that NEW_VERSION is set to
        ' further down.
        Dim sRelease As String = Path.Combine(sDir, "VERSION", "CIVERS202601019.9.9")
        For Each s As String In {Path.Combine(sDir, "CITAD"), Path.Combine(sDir, "COMMUNICATION"), Path.Combine(sRelease, "CIWEB", "bin"),
                                 Path.Combine(sRelease, "COM"), Path.Combine(sRelease, "SCRIPT", "CI_SCRIPT", "ORA"), Path.Combine(sRelease, "SCRIPT", "GW_SCRIPT", "ORA")}
            Directory.CreateDirectory(s)
        Next
        ' Old and new contents differ so the test can tell which copy ended up in CITAD and which
        ' in the backup.
        File.WriteAllText(Path.Combine(sDir, "CITAD", "Default.aspx"), "old")
        File.WriteAllText(Path.Combine(sRelease, "CIWEB", "Default.aspx"), "new")
        File.WriteAllText(Path.Combine(sRelease, "CIWEB", "bin", "CITAD.Web.dll"), "dll")
        ' The gateway program that the run starts again: here a script that leaves a mark.
        Dim sGateway As String = Path.Combine(sRelease, "COM", "IBPSCommunication.exe")
        ' The script writes its mark beside wherever it sits, so once copied into COMMUNICATION
        ' the mark appears there.
        File.WriteAllText(sGateway, "#!/bin/sh" & vbLf & "echo restarted > ""$(dirname ""$0"")/restarted.txt""" & vbLf)
        Process.Start("chmod", "+x " & sGateway).WaitForExit()
        ' This statement spans two lines with CRLF endings, so the run has to read a statement up
        ' to its semicolon, not line by line.
        File.WriteAllText(Path.Combine(sRelease, "SCRIPT", "CI_SCRIPT", "ORA", "01.sql"), "UPDATE TBLENV_CONTROL SET VALUE='ci'" & vbCrLf & " WHERE TYPE='UPDATE_TEST';" & vbCrLf)
        ' This file sits directly in CI_SCRIPT, outside ORA; the expected DESCRIPTION 'version'
        ' shows it is run as well.
        File.WriteAllText(Path.Combine(sRelease, "SCRIPT", "CI_SCRIPT", "02.sql"), "UPDATE TBLENV_CONTROL SET DESCRIPTION='version' WHERE TYPE='UPDATE_TEST';")
        File.WriteAllText(Path.Combine(sRelease, "SCRIPT", "GW_SCRIPT", "ORA", "01.sql"), "INSERT INTO STATUS_LIST (STATUS_TYPE, STATUS_CODE) VALUES ('UPDATE_TEST', '1');")

        ' Starts the database server both connections below use, from the repository root.
        Using p As Process = Process.Start(New ProcessStartInfo("bash", "scripts/db.sh start") With {.WorkingDirectory = root, .UseShellExecute = False})
            p.WaitForExit()
        End Using
        Using db As New OracleConnection("Data Source=127.0.0.1:3307/CITAD;User Id=citad;Password=citad"), dbGW As New OracleConnection("Data Source=127.0.0.1:3307/CITADGW;User Id=citad;Password=citad")
            db.Open()
            dbGW.Open()
            ' Each entry is saved as {VALUE, DESCRIPTION, TYPE}, the same order as the :p0, :p1,
            ' :p2 of the restoring UPDATE in Finally.
            Dim saved As New List(Of Object())
            For Each sType As String In arrTypes
                saved.Add(New Object() {Sql(db, "SELECT VALUE FROM TBLENV_CONTROL WHERE TYPE = :p0", sType), Sql(db, "SELECT DESCRIPTION FROM TBLENV_CONTROL WHERE TYPE = :p0", sType), sType})
            Next
            Try
                ' Rows left by an earlier failed run are removed first, so the insert and the
                ' count of 1 below stay valid.
                Sql(db, "DELETE FROM TBLENV_CONTROL WHERE TYPE = :p0", "UPDATE_TEST")
                Sql(dbGW, "DELETE FROM STATUS_LIST WHERE STATUS_TYPE = :p0", "UPDATE_TEST")
                Sql(db, "INSERT INTO TBLENV_CONTROL (TYPE, VALUE, DESCRIPTION) VALUES (:p0, :p1, :p2)", "UPDATE_TEST", "", "")
                ' Points the run at the temporary folders; VERSION_UPDATE_INFO starts as five
                ' #-separated flags with only the first set.
                For Each setting As String() In {New String() {"CITAD_DIR", Path.Combine(sDir, "CITAD")}, New String() {"COMMUNICATION_DIR", Path.Combine(sDir, "COMMUNICATION")},
                                                 New String() {"VERSION_DIR", Path.Combine(sDir, "VERSION")}, New String() {"VERSION_UPDATE_INFO", "1#0#0#0#0"}, New String() {"USE_GATEWAY", "1"}}
                    Sql(db, "UPDATE TBLENV_CONTROL SET VALUE = :p0 WHERE TYPE = :p1", setting(1), setting(0))
                Next
                Sql(db, "UPDATE TBLENV_CONTROL SET VALUE = :p0, DESCRIPTION = :p1 WHERE TYPE = :p2", "9.9.9", "20260101", "NEW_VERSION")

                ' Waits at most 180000 ms (three minutes); WaitForExit returns False on timeout,
                ' which fails the test instead of hanging it.
                Using p As Process = Process.Start(New ProcessStartInfo("bash", "scripts/start-updateversion.sh --no-build") With {.WorkingDirectory = root, .UseShellExecute = False})
                    Assert.True(p.WaitForExit(180000))
                    Assert.Equal(0, p.ExitCode)
                End Using

                ' All five flags are expected set after the run.
                Assert.Equal("1#1#1#1#1", Sql(db, "SELECT VALUE FROM TBLENV_CONTROL WHERE TYPE = :p0", "VERSION_UPDATE_INFO"))
                Assert.Equal("ci", Sql(db, "SELECT VALUE FROM TBLENV_CONTROL WHERE TYPE = :p0", "UPDATE_TEST"))
                Assert.Equal("version", Sql(db, "SELECT DESCRIPTION FROM TBLENV_CONTROL WHERE TYPE = :p0", "UPDATE_TEST"))
                Assert.Equal(1L, Convert.ToInt64(Sql(dbGW, "SELECT COUNT(*) FROM STATUS_LIST WHERE STATUS_TYPE = :p0", "UPDATE_TEST")))
                Assert.Equal("new", File.ReadAllText(Path.Combine(sDir, "CITAD", "Default.aspx")))
                ' The replaced Default.aspx must survive somewhere under VERSION with its old
                ' content.
                Assert.Contains(Directory.GetFiles(Path.Combine(sDir, "VERSION"), "Default.aspx", SearchOption.AllDirectories), Function(f) File.ReadAllText(f) = "old")
                Assert.True(File.Exists(Path.Combine(sDir, "CITAD", "bin", "CITAD.Web.dll")))
                Assert.True(File.Exists(Path.Combine(sDir, "COMMUNICATION", "IBPSCommunication.exe")))
                ' The gateway program is started without being waited for, so its mark is polled
                ' every 200 ms for up to 10 seconds.
                Dim sMark As String = Path.Combine(sDir, "COMMUNICATION", "restarted.txt")
                Dim until As DateTime = Now.AddSeconds(10)
                Do Until File.Exists(sMark) OrElse Now > until
                    Threading.Thread.Sleep(200)
                Loop
                Assert.True(File.Exists(sMark))
            Finally
                ' Settings are restored before the test rows are deleted and the folder removed,
                ' even when an assertion failed.
                For Each s As Object() In saved
                    Sql(db, "UPDATE TBLENV_CONTROL SET VALUE = :p0, DESCRIPTION = :p1 WHERE TYPE = :p2", s)
                Next
                Sql(db, "DELETE FROM TBLENV_CONTROL WHERE TYPE = :p0", "UPDATE_TEST")
                Sql(dbGW, "DELETE FROM STATUS_LIST WHERE STATUS_TYPE = :p0", "UPDATE_TEST")
                Directory.Delete(sDir, True)
            End Try
        End Using
    End Sub

    ''' <summary>Runs SQL with :p0, :p1 ... bound to the values; returns the first value read.</summary>
    Private Shared Function Sql(ByVal db As OracleConnection, ByVal sText As String, ByVal ParamArray values() As Object) As Object
        ' Parameters are bound by the names :p0, :p1 … in the order of values; a Nothing value is
        ' sent as DBNull.
        Using cmd As New OracleCommand(sText, db)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.Add(New OracleParameter(":p" & i, If(values(i), DBNull.Value)))
            Next
            ' Only text starting with upper-case "SELECT" returns the first column of the first
            ' row; anything else returns the count of rows affected.
            If sText.StartsWith("SELECT") Then Return cmd.ExecuteScalar()
            Return cmd.ExecuteNonQuery()
        End Using
    End Function
End Class
