Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports Common
Imports IBPSCommunication

''' <summary>
''' The gateway program (006) in its working folder as scripts/start-ibps.sh makes it
''' (scripts/gateway-ini.sh, here over a temporary folder): its windows after log-in, its folder
''' dialogs, and a file imported by the gateway job followed by a version run of the updater (005).
''' </summary>
Public Class GatewayWorkingFolderTests
    Inherits GatewayWorkingFolder

    ''' <summary>A control of a window, as its Friend field.</summary>
    Private Shared Function Ctl(Of T)(ByVal frm As Form, ByVal sName As String) As T
        Return CType(frm.GetType().GetProperty(sName, ANY).GetValue(frm), T)
    End Function

    <Fact>
    Public Sub ViewLogShowsTheLinesOfTheDay()
        Dim sMark As String = Guid.NewGuid().ToString("N")
        CommonUsing.subWriteLog("GatewayWorkingFolderTests", sMark)
        Using frm As New frmViewLog
            frm.Show()
            Dim tv As TreeView = Ctl(Of TreeView)(frm, "TreeView1")
            Dim month As TreeNode = tv.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = Now.ToString("yyyy")).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = Now.ToString("MM"))
            tv.SelectedNode = month
            tv.SelectedNode = month.Nodes(Now.ToString("yyyyMMdd") & ".log")
            Assert.Contains("GatewayWorkingFolderTests | " & sMark, Ctl(Of RichTextBox)(frm, "RichTextBox1").Text)
        End Using
    End Sub

    <Fact>
    Public Sub DateBoxShowsTheWorkingDateAfterLogIn()
        CommonUsing.gIsLoginSucceed = 0
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentUICulture
        Try
            m_frm.subForm_Load()
        Finally
            Threading.Thread.CurrentThread.CurrentUICulture = culture
            CommonUsing.gIsLoginSucceed = -1
        End Try
        Dim box As ToolStripTextBox = Ctl(Of ToolStripTextBox)(m_frm, "txtTRX_DATE")
        Assert.Equal(CommonUsing.fcnGetDate(CStr(Sql(m_db, "SELECT VALUE FROM TBLENV_CONTROL WHERE TYPE = :p0", "GLOBAL_DATE"))).ToString("dd/MM/yyyy"), box.Text)
        ' The box that shows it is wide enough for it.
        Assert.True(box.TextBox.Width >= TextRenderer.MeasureText(box.Text, box.Font).Width)
    End Sub

    <Fact>
    Public Sub FolderDialogsAcceptTheSeededFolders()
        ' The folders that each dialog checks before it saves are there (a missing one would show
        ' a message box), and the dialog's own check passes.
        Using frm As New frmGWConfig
            frm.subForm_Load()
            For Each s As String In {"txtImportDir", "txtExport_dir", "txtLetterImp", "txtLetterExport"}
                Assert.True(Directory.Exists(Ctl(Of TextBox)(frm, s).Text), s)
            Next
            Assert.True(frm.fcnCheckExistDir())
        End Using
        Using frm As New frmBackup
            frm.Show()
            Assert.True(Directory.Exists(Ctl(Of TextBox)(frm, "txtFolderBackup").Text))
            Assert.True(frm.fcnCheckExistDir())
        End Using
        ' The version folders: each program folder holds its program. A second start of the script
        ' holds, and points the link to the updater's folder again where it pointed nowhere.
        Dim sUpdater As String = Path.Combine(m_sDir, "UPDATER")
        File.Delete(sUpdater)
        Process.Start("ln", "-s " & Path.Combine(m_sDir, "nowhere") & " " & sUpdater).WaitForExit()
        Assert.Equal(0, Script("scripts/gateway-ini.sh"))
        Assert.True(Directory.Exists(sUpdater))
        File.WriteAllText(Path.Combine(m_sDir, "CITAD", "CITAD.Master"), "")
        File.WriteAllText(Path.Combine(m_sDir, "COMMUNICATION", "IBPSCommunication.exe"), "")
        Using frm As New FrmVersionConfig
            frm.Show()
            Assert.True(frm.fcnCheckExistDir())
        End Using
    End Sub

    <Fact>
    Public Sub VersionRunAfterTheGatewayImportedAFile()
        ' The gateway job takes a core-system order file from GTW/OUTGOING and keeps it in
        ' GTW/OUTGOING/BACKUP/<date>.
        Dim sDate As String = CStr(Field("gTRX_DATE"))
        Dim sRel As String = "GW" & Now.ToString("HHmmssfff")
        Dim sName As String = "CIOCS" & sDate & Now.ToString("mmss")
        DropCoreFile(sName, sDate, sRel)
        ' A release of the site and the gateway program (here a script that writes down the folder
        ' it is started in).
        Dim sRelease As String = Path.Combine(m_sDir, "VERSION", "CIVERS202601019.9.9")
        For Each s As String In {"CIWEB", "COM", Path.Combine("SCRIPT", "CI_SCRIPT", "ORA"), Path.Combine("SCRIPT", "GW_SCRIPT", "ORA")}
            Directory.CreateDirectory(Path.Combine(sRelease, s))
        Next
        File.WriteAllText(Path.Combine(m_sDir, "CITAD", "Default.aspx"), "old")
        File.WriteAllText(Path.Combine(sRelease, "CIWEB", "Default.aspx"), "new")
        File.WriteAllText(Path.Combine(m_sDir, "COMMUNICATION", "IBPSCommunication.exe"), "old")
        Dim sGateway As String = Path.Combine(sRelease, "COM", "IBPSCommunication.exe")
        File.WriteAllText(sGateway, "#!/bin/sh" & vbLf & "pwd > ""$(dirname ""$0"")/restarted.txt""" & vbLf)
        Process.Start("chmod", "+x " & sGateway).WaitForExit()
        Dim saved As Object() = {Sql(m_db, "SELECT VALUE FROM TBLENV_CONTROL WHERE TYPE = :p0", "NEW_VERSION"), Sql(m_db, "SELECT DESCRIPTION FROM TBLENV_CONTROL WHERE TYPE = :p0", "NEW_VERSION"),
                                 Sql(m_db, "SELECT VALUE FROM TBLENV_CONTROL WHERE TYPE = :p0", "VERSION_UPDATE_INFO")}
        Try
            m_frm.subCore2CI()
            Assert.True(File.Exists(Path.Combine(m_sDir, "GTW", "OUTGOING", "BACKUP", sDate, sName)))
            Sql(m_db, "UPDATE TBLENV_CONTROL SET VALUE = :p0, DESCRIPTION = :p1 WHERE TYPE = :p2", "9.9.9", "20260101", "NEW_VERSION")
            Sql(m_db, "UPDATE TBLENV_CONTROL SET VALUE = :p0 WHERE TYPE = :p1", "1#0#0#0#0", "VERSION_UPDATE_INFO")

            Assert.Equal(0, Script("scripts/start-updateversion.sh --no-build"))

            Assert.Equal("1#1#1#1#1", Sql(m_db, "SELECT VALUE FROM TBLENV_CONTROL WHERE TYPE = :p0", "VERSION_UPDATE_INFO"))
            Assert.Equal("new", File.ReadAllText(Path.Combine(m_sDir, "CITAD", "Default.aspx")))
            ' What it replaced is in the backup of the current version, beside the release.
            Assert.Contains(Directory.GetFiles(Path.Combine(m_sDir, "VERSION"), "IBPSCommunication.exe", SearchOption.AllDirectories), Function(f) File.ReadAllText(f) = "old")
            ' The gateway program is started again in the same working folder, where its files stay.
            Dim sMark As String = Path.Combine(m_sDir, "COMMUNICATION", "restarted.txt")
            Dim until As DateTime = Now.AddSeconds(10)
            Do Until File.Exists(sMark) OrElse Now > until
                Threading.Thread.Sleep(200)
            Loop
            Assert.Equal(m_sDir, File.ReadAllText(sMark).Trim())
            Assert.True(File.Exists(Path.Combine(m_sDir, "GTW", "OUTGOING", "BACKUP", sDate, sName)))
        Finally
            Sql(m_db, "UPDATE TBLENV_CONTROL SET VALUE = :p0, DESCRIPTION = :p1 WHERE TYPE = :p2", saved(0), saved(1), "NEW_VERSION")
            Sql(m_db, "UPDATE TBLENV_CONTROL SET VALUE = :p0 WHERE TYPE = :p1", saved(2), "VERSION_UPDATE_INFO")
            DeleteCoreOrder(sName, sRel)
        End Try
    End Sub
End Class
