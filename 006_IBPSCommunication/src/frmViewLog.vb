' Shows the .log files of a log folder as a year, month and day tree and displays a chosen file
' with its last line first. On load, subForm_Load reads the folder, makes year and month nodes
' from the first six characters of each file name, and keeps one row per file in dtResult.
' Selecting a month node fills in its day nodes from dtResult. Selecting a day node passes the
' file path to subViewLog. loadTreeView builds year and month nodes from dtResult in a similar
' way. Errors during selection and in loadTreeView are written with subWriteLog instead of being
' raised.
Imports System.IO
Imports Common.CommonUsing

Public Class frmViewLog
    Dim strFileName As String = ""
    ''' <summary>
    ''' Filled by subForm_Load and read on selection; rows need Year, Month and FileName columns.
    ''' </summary>
    Dim dtResult As New DataTable
    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
    End Sub
    ''' <summary>
    ''' This must run before any node is selected, because AfterSelect reads dtResult and txtPath.
    ''' </summary>
    Public Sub subForm_Load()
        ' The log folder as CommonUsing.subWriteLog writes it: LOG under the program's folder.
        Dim dir As New DirectoryInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LOG"))
        ' AfterSelect joins this text with a day node's file name to get the full path.
        txtPath.Text = dir.FullName
        Dim dtTemp As New DataTable
        Dim dcTemp As DataColumn
        dcTemp = New DataColumn("Year", GetType(System.String))
        dtTemp.Columns.Add(dcTemp)
        dcTemp = New DataColumn("Month", GetType(System.String))
        dtTemp.Columns.Add(dcTemp)
        dcTemp = New DataColumn("FileName", GetType(System.String))
        dtTemp.Columns.Add(dcTemp)
        Dim alYear As New ArrayList
        Dim alMonth As New ArrayList
        ' Years, months and days in order, whatever order the file system lists the files in.
        TreeView1.Sorted = True
        ' The LOG folder has to exist: GetFiles throws DirectoryNotFoundException if it doesn't,
        ' and nothing in this method catches it.
        For Each F As FileInfo In dir.GetFiles("*.log")
            ' Mid counts from 1 and returns a shorter string rather than failing, so a short name
            ' such as "x.log" gives Year "x.lo" and Month "g".
            Dim fYear As String = Mid(F.Name, 1, 4)
            Dim fMonth As String = Mid(F.Name, 5, 2)
            Dim nRow1 As DataRow = dtTemp.NewRow
            nRow1.Item(0) = fYear
            nRow1.Item(1) = fMonth
            nRow1.Item(2) = F.Name
            dtTemp.Rows.Add(nRow1)
            ' There is one root node per distinct four-character prefix.
            If Not alYear.Contains(fYear) Then
                alYear.Add(fYear)
                Dim nod As New TreeNode
                nod.Text = fYear
                nod.Tag = fYear
                nod.Name = fYear
                TreeView1.Nodes.Add(nod)
            End If
            ' Under its year, one node per month; selecting it lists that month's days.
            If Not alMonth.Contains(fYear & fMonth) Then
                alMonth.Add(fYear & fMonth)
                ' Nodes(fYear) finds the year node by the Name set above; a month node has only
                ' Text, and that Text is what AfterSelect reads.
                TreeView1.Nodes(fYear).Nodes.Add(fMonth)
            End If
        Next
        ' Any rows from an earlier call are replaced by this assignment.
        dtResult = dtTemp
    End Sub
    ''' <summary>
    ''' The whole file is read before anything is shown, and it is then appended from the last line
    ''' to the first. A missing file adds nothing and raises no error, and the caller is the one
    ''' that clears the box.
    ''' </summary>
    Public Sub subViewLog(ByVal sFile As String)
        Dim alData As New ArrayList
        If File.Exists(sFile) Then
            Dim sr As New IO.StreamReader(sFile)
            While sr.EndOfStream = False
                Dim strline As String = sr.ReadLine
                alData.Add(strline)
            End While
            sr.Close()
            sr.Dispose()
            For i As Long = alData.Count - 1 To 0 Step -1
                Dim strline As String = alData.Item(CInt(i)).ToString & vbCrLf
                RichTextBox1.AppendText(strline)
            Next
        End If
    End Sub
    Private Sub frmViewLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        subForm_Load()
    End Sub

    Private Sub tsbQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbQuery.Click

    End Sub

    Private Sub tsbClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Year nodes are at level 0, month nodes at level 1 and day nodes at level 2, so in this tree
    ''' the ElseIf branch only handles month nodes.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Try
            Dim strYear As String = ""
            Dim strMonth As String = ""
            ' A day node (under a month) shows that day's log; a month node lists its days;
            ' selecting a year node does nothing.
            If e.Node.Level = 2 Then
                RichTextBox1.Clear()
                subViewLog(Path.Combine(txtPath.Text, e.Node.Text))
                ' The view starts at the newest lines, which come first (Mono's AppendText leaves it
                ' at the end).
                RichTextBox1.Select(0, 0)
                RichTextBox1.ScrollToCaret()
            ElseIf e.Node.Parent IsNot Nothing Then
                ' The old day nodes are removed first so that selecting the same month again does
                ' not add them twice.
                e.Node.Nodes.Clear()
                strYear = Microsoft.VisualBasic.Right(e.Node.Parent.Text, 4)
                strMonth = Microsoft.VisualBasic.Right(e.Node.Text, 2)
                For i As Integer = 0 To dtResult.Rows.Count - 1
                    If dtResult.Rows(i)("Year").ToString = strYear Then
                        If dtResult.Rows(i)("Month").ToString = strMonth Then
                            e.Node.Nodes.Add(dtResult.Rows(i)("FileName").ToString, dtResult.Rows(i)("FileName").ToString, 0)
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            ' The message goes only to the log, and the tree is left as it was when the error
            ' happened.
            subWriteLog(New String() {"[ViewLog.TreeView1_AfterSelect]: " & ex.Message})
        End Try
    End Sub
    ''' <summary>
    ''' New rows are added to dtResult without clearing it. Substring throws on a name shorter than
    ''' six characters, and that is caught below.
    ''' </summary>
    Private Sub loadTreeView()
        Try
            Dim dir As New DirectoryInfo(txtPath.Text)
            If dir.Exists Then
                ' dtResult has no columns until subForm_Load has filled it.
                If dtResult.Columns.Count = 0 Then dtResult.Columns.AddRange(New DataColumn() {New DataColumn("Year"), New DataColumn("Month"), New DataColumn("FileName")})
                For Each F As FileInfo In dir.GetFiles("*.log")
                    Dim nRow As DataRow = dtResult.NewRow
                    nRow("FileName") = F.Name
                    nRow("Year") = F.Name.Substring(0, 4)
                    nRow("Month") = F.Name.Substring(4, 2)
                    dtResult.Rows.Add(nRow)
                Next
                Dim strTemp As String = ""
                Dim arlYear As New ArrayList
                Dim arlMonth As New ArrayList
                For i As Integer = 0 To dtResult.Rows.Count - 1
                    If arlYear.Contains(dtResult.Rows(i)("Year").ToString) = False Then
                        ' This reads as (Year = "") = False, so rows with an empty Year get no
                        ' node.
                        If dtResult.Rows(i)("Year").ToString = "" = False Then
                            arlYear.Add(dtResult.Rows(i)("Year").ToString)
                            Dim rootNode As New TreeNode
                            If gLang = "VN" Then
                                rootNode.Text = dtResult.Rows(i)("Year").ToString
                            Else
                                rootNode.Text = dtResult.Rows(i)("Year").ToString
                            End If
                            rootNode.Name = dtResult.Rows(i)("Year").ToString
                            TreeView1.Nodes.Add(rootNode)
                        End If
                    End If
                Next

                ' Month nodes are attached by position, so TreeView1.Nodes(i) has to be the year
                ' node for arlYear(i).
                For i As Integer = 0 To arlYear.Count - 1
                    ' The list is reset for each year, so a month that appears under several years
                    ' gets a node under each one.
                    arlMonth.Clear()
                    For j As Integer = 0 To dtResult.Rows.Count - 1
                        If arlMonth.Contains(dtResult.Rows(j)("Month").ToString) = False Then
                            If dtResult.Rows(j)("Year").ToString = arlYear(i).ToString Then
                                arlMonth.Add(dtResult.Rows(j)("Month").ToString)
                                If gLang = "VN" Then
                                    TreeView1.Nodes(i).Nodes.Add(dtResult.Rows(j)("Month").ToString)
                                Else
                                    TreeView1.Nodes(i).Nodes.Add(dtResult.Rows(j)("Month").ToString)
                                End If
                            End If
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            subWriteLog(New String() {"[ViewLog.loadTreeView]: " & ex.Message})
        End Try
    End Sub
End Class
