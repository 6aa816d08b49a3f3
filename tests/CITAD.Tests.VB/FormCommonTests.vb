Imports System.Diagnostics
Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>Starts a virtual display (Xvfb) for the forms when the run has none.</summary>
Public Class DisplayFixture
    Implements IDisposable
    ''' <summary>
    ''' This is set only when the fixture started Xvfb. It stays Nothing when a display was already
    ''' given, which Dispose checks.
    ''' </summary>
    Private ReadOnly _xvfb As Process

    Public Sub New()
        ' A DISPLAY already set is used as it is.
        If Not String.IsNullOrEmpty(Environment.GetEnvironmentVariable("DISPLAY")) Then Return
        ' Starts at display 90 and moves up while the socket or the lock file of that number
        ' exists. For example, with :90 taken it tries :91.
        Dim n As Integer = 90
        While File.Exists("/tmp/.X11-unix/X" & n) OrElse File.Exists("/tmp/.X" & n & "-lock")
            n += 1
        End While
        _xvfb = Process.Start(New ProcessStartInfo("Xvfb", ":" & n & " -nolisten tcp") With {.UseShellExecute = False})
        ' Polls every 100 ms, for up to 15 seconds, for the socket of the new server. On timeout
        ' it still sets DISPLAY.
        Dim until As DateTime = Now.AddSeconds(15)
        While Not File.Exists("/tmp/.X11-unix/X" & n) AndAlso Now < until
            Threading.Thread.Sleep(100)
        End While
        ' This is set for the whole process, so the forms created later in these tests open on the
        ' new display.
        Environment.SetEnvironmentVariable("DISPLAY", ":" & n)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _xvfb Is Nothing Then Return
        ' WaitForExit after Kill makes sure the server has ended before Dispose returns.
        _xvfb.Kill()
        _xvfb.WaitForExit()
    End Sub
End Class

''' <summary>The shared dialogs of FormCommon: database settings and the timed message.</summary>
Public Class FormCommonTests
    Implements IClassFixture(Of DisplayFixture)

    <Fact>
    Public Sub DatabaseDialogSavesWhatTheProgramReadsBack()
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "citad_" & Guid.NewGuid().ToString("N") & ".ini")
        Using frm As New FormCommon.FrmDBConfig
            frm.FileName = sFile
            ' The type is given in lower case; the saved file must hold "ORA".
            frm.DatabaseType = "ora"
            frm.DBServer = "db-host"
            frm.DBName = "127.0.0.1:3307/CITAD"
            frm.DBUser = "citad"
            frm.DBPass = "old"
            ' Show runs the form's load, so the control states can be checked without a modal
            ' loop.
            frm.Show()
            ' Loading picks Oracle (its server box is then off) and never shows the password.
            Assert.False(frm.Controls("txtDBServer").Enabled)
            Assert.Equal("", frm.Controls("txtDBPass").Text)
            ' The password box starts empty, so the read-back shows the typed "citad", not the
            ' "old" set through DBPass.
            frm.Controls("txtDBPass").Text = "citad"
            ' subSave writes the file and sets DialogResult to OK without ShowDialog.
            frm.subSave()
            Assert.Equal(DialogResult.OK, frm.DialogResult)
        End Using
        Dim sType As String = "", sServer As String = "", sDb As String = "", sUser As String = "", sPass As String = ""
        Global.Common.CommonUsing.subReadConfigDB(sFile, sType, sServer, sDb, sUser, sPass)
        Assert.Equal(New String() {"ORA", "db-host", "127.0.0.1:3307/CITAD", "citad", "citad"}, New String() {sType, sServer, sDb, sUser, sPass})
        File.Delete(sFile)
    End Sub

    <Fact>
    Public Sub MessageClosesItselfAfterItsInterval()
        Using frm As New FormCommon.FrmMessage
            Global.Common.CommonUsing.subSetText(frm.lblMessage, "Cập nhật phiên bản thành công")
            ' ShowDialog blocks until the form closes itself. With a 1000 ms interval, the elapsed
            ' time must lie between 800 ms and 10 s.
            frm.setInterval(1000)
            Dim sw As Stopwatch = Stopwatch.StartNew()
            frm.ShowDialog()
            Assert.InRange(sw.ElapsedMilliseconds, 800, 10000)
            ' The label still holds the text set through subSetText after the form has closed.
            Assert.Equal("Cập nhật phiên bản thành công", frm.lblMessage.Text)
        End Using
    End Sub
End Class
