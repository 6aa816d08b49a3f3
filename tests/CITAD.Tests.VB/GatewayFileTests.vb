Imports System.Data
Imports System.IO
Imports Xunit
Imports IBPSCommunication

''' <summary>
''' FileProcessing: a gateway file is written with header, footer and MAC (DataTable2File) and
''' parsed back (File2DataTable), which checks the name, the header and footer formats and the MAC.
''' </summary>
Public Class GatewayFileTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own folder, made in New and
    ''' deleted recursively in Dispose.
    ''' </summary>
    Private ReadOnly m_strDir As String = Path.Combine(Path.GetTempPath(), "citad006_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' These texts go into DataTable2File and must come back unchanged from File2DataTable.
    ''' </summary>
    Private Const HEADER As String = "HDR2026121400000"
    Private Const FOOTER As String = "END00000"

    Public Sub New()
        Directory.CreateDirectory(m_strDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_strDir, True)
    End Sub

    ''' <summary>One TBLFILES_DEFINE layout: MAC first, then header, lines, footer, one per line.</summary>
    Private Shared Function FileList() As DataTable
        Dim dt As New DataTable
        ' These are the columns of the layout table; the values of the row below follow this
        ' order.
        For Each sCol As String In New String() {"FileID", "FileDirection", "FileNameFormat", "FileType", "MSGLength", "FileSpliter", "LineSpliter", "ReadingMethod", "ReadingmethodLength", "Header", "Footer", "FileEncode", "RowEncode", "LineCount", "Prefix", "Surfix", "FileMAC", "MACFORMAT"}
            dt.Columns.Add(sCol)
        Next
        ' A file named GWTEST followed by eight and three digits is accepted by this row's
        ' FileNameFormat, as the first test shows. A name that fits no row, as in the last test,
        ' gives 1006.
        dt.Rows.Add("1", "1", "VGWTEST#DyyyyMMdd#N3", "0", "0", vbCrLf, "", "0", "0", "VHDR#DyyyyMMdd#N5", "VEND#N5", "5", "", "0", "", "", "1", "F28")
        Return dt
    End Function

    Private Function WriteFile() As String
        ' The file has no extension, and the path is joined with a backslash as given.
        Dim sFile As String = m_strDir & "\GWTEST20261214001"
        Dim fp As New FileProcessing
        ' The data table is empty, so the file carries no data lines, only the parts of the
        ' layout. A result of 0 means success.
        Assert.Equal(0, fp.DataTable2File(Nothing, New DataTable, FileList(), sFile, HEADER, FOOTER))
        Return sFile
    End Function

    Private Shared Function ReadFile(ByVal sFile As String, ByRef fp As FileProcessing, ByRef sHeader As String, ByRef sFooter As String) As Integer
        Dim dtOut As DataTable = Nothing, dtErr As DataTable = Nothing
        Dim sMac As String = "", iLines As Integer
        fp = New FileProcessing
        ' fp is ByRef, so after a failure the caller can read FileErrorCode. The data, error
        ' table, MAC and line count are received but not checked here.
        Return fp.File2DataTable(Nothing, sFile, dtOut, FileList(), sHeader, sFooter, sMac, iLines, True, dtErr)
    End Function

    <Fact>
    Public Sub WrittenFileParsesBackWithItsHeaderAndFooter()
        Dim fp As FileProcessing = Nothing, sHeader As String = "", sFooter As String = ""
        Assert.Equal(0, ReadFile(WriteFile(), fp, sHeader, sFooter))
        Assert.Equal(HEADER, sHeader)
        Assert.Equal(FOOTER, sFooter)
    End Sub

    <Fact>
    Public Sub ChangedFileFailsTheMacCheck()
        Dim sFile As String = WriteFile()
        ' Changing one digit of the header keeps the header format intact, so the read fails with
        ' -1 and code 1008, the MAC failure.
        File.WriteAllText(sFile, File.ReadAllText(sFile).Replace(HEADER, "HDR2026121400001"))
        Dim fp As FileProcessing = Nothing, sHeader As String = "", sFooter As String = ""
        Assert.Equal(-1, ReadFile(sFile, fp, sHeader, sFooter))
        Assert.Equal("1008", fp.FileErrorCode.getErrorCode())
    End Sub

    <Fact>
    Public Sub FileOfNoKnownLayoutIsRefused()
        Dim fp As FileProcessing = Nothing, sHeader As String = "", sFooter As String = ""
        ' This name fits no layout row, so the read fails with -1 and code 1006.
        Assert.Equal(-1, ReadFile(m_strDir & "\OTHER20261214001", fp, sHeader, sFooter))
        Assert.Equal("1006", fp.FileErrorCode.getErrorCode())
    End Sub
End Class
