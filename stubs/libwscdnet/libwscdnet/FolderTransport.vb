' Part of the stand-in for libwscdnet.dll (the Tuxedo .NET workstation client): FolderTransport,
' the default way AppContext reaches the central server. It exchanges text files with a stand-in
' of that server under <central>\tuxedo, where <central> is the setting CITAD_CENTRAL_DIR (an
' environment variable; default: the program's folder\central). Each file is written under a
' .tmp name and then renamed, so a reader never sees half a file.
'   in\<id>.call, in\<id>.conv   a service call, a conversation start: lines SERVICE=<name>,
'                                CLIENT=<usrname>, FLAGS=<n>, then the buffer: TYPE=FML32|STRING|
'                                CARRAY followed by "F <fieldid> <value>" lines (one per field
'                                occurrence, in order), one "S <value>" line or one "B <base64>"
'                                line; values escape \ as \\, CR as \r and LF as \n.
'   out\<id>.reply               the reply to a call: RESULT=SUCCESS|FAIL|ERROR, URCODE=<n>,
'                                then the buffer.
'   conv\<id>\s<n>               server-to-client message n (1, 2, ...): EVENT=<n> (0 for none,
'                                else a TPEVENT value), then the buffer.
'   conv\<id>\c<n>               client-to-server message n: FLAGS=<n>, then the buffer.
'   conv\<id>\disconnect         the client left the conversation.
' The server counts as up while the folder in\ exists. A reply awaited longer than
' CITAD_CENTRAL_TIMEOUT seconds (default 30) fails with TPETIME.
Namespace Bea.Tuxedo.ATMI
    Public Class FolderTransport
        Implements ITransport

        Private _dir As String
        Private _client As String = ""
        Private ReadOnly _sent As New Dictionary(Of String, Integer)
        Private ReadOnly _recv As New Dictionary(Of String, Integer)

        ''' <summary>The folder of the central server stand-in (the setting CITAD_CENTRAL_DIR).</summary>
        Public Shared Function CentralDir() As String
            Dim d As String = Environment.GetEnvironmentVariable("CITAD_CENTRAL_DIR")
            If String.IsNullOrEmpty(d) Then d = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "central")
            Return d
        End Function

        Public Sub Open(ByVal address As String, ByVal init As TypedTPINIT) Implements ITransport.Open
            _dir = Path.Combine(CentralDir(), "tuxedo")
            If Not Directory.Exists(Path.Combine(_dir, "in")) Then Throw TPException.Make(TPError.TPESYSTEM)
            _client = If(init.usrname, "")
        End Sub

        Public Sub Close() Implements ITransport.Close
            _dir = Nothing
        End Sub

        Public Function Start(ByVal kind As String, ByVal service As String, ByVal data As TypedBuffer, ByVal flags As Long) As String Implements ITransport.Start
            Dim id As String = DateTime.Now.ToString("yyyyMMddHHmmssfff") & "_" & Guid.NewGuid().ToString("N")
            If kind = "conv" Then
                Directory.CreateDirectory(Path.Combine(_dir, "conv", id))
                _sent(id) = 0
                _recv(id) = 0
            End If
            WriteFile(Path.Combine(_dir, "in", id & "." & kind), "SERVICE=" & service & vbLf & "CLIENT=" & _client & vbLf & "FLAGS=" & flags, data)
            Return id
        End Function

        Public Function Reply(ByVal id As String, ByRef urcode As Integer, ByRef outcome As String) As TypedBuffer Implements ITransport.Reply
            Dim lines As List(Of String) = TakeFile(Path.Combine(_dir, "out", id & ".reply"))
            outcome = Wire.Header(lines, "RESULT")
            Integer.TryParse(Wire.Header(lines, "URCODE"), urcode)
            Return Wire.Read(lines)
        End Function

        Public Sub Cancel(ByVal id As String) Implements ITransport.Cancel
            Dim f As String = Path.Combine(_dir, "out", id & ".reply")
            If File.Exists(f) Then File.Delete(f)
        End Sub

        Public Sub ConvSend(ByVal id As String, ByVal data As TypedBuffer, ByVal flags As Long) Implements ITransport.ConvSend
            If Not _sent.ContainsKey(id) Then Throw TPException.Make(TPError.TPEBADDESC)
            _sent(id) += 1
            WriteFile(Path.Combine(_dir, "conv", id, "c" & _sent(id)), "FLAGS=" & flags, data)
        End Sub

        Public Function ConvRecv(ByVal id As String, ByRef evt As Integer) As TypedBuffer Implements ITransport.ConvRecv
            If Not _recv.ContainsKey(id) Then Throw TPException.Make(TPError.TPEBADDESC)
            _recv(id) += 1
            Dim lines As List(Of String) = TakeFile(Path.Combine(_dir, "conv", id, "s" & _recv(id)))
            Integer.TryParse(Wire.Header(lines, "EVENT"), evt)
            Return Wire.Read(lines)
        End Function

        Public Sub Disconnect(ByVal id As String) Implements ITransport.Disconnect
            If Not _sent.ContainsKey(id) Then Throw TPException.Make(TPError.TPEBADDESC)
            WriteFile(Path.Combine(_dir, "conv", id, "disconnect"), "", Nothing)
            _sent.Remove(id)
            _recv.Remove(id)
        End Sub

        Private Shared Sub WriteFile(ByVal target As String, ByVal head As String, ByVal data As TypedBuffer)
            Dim tmp As String = target & ".tmp"
            Using w As New StreamWriter(tmp, False, New UTF8Encoding(False))
                w.NewLine = vbLf
                If head <> "" Then w.WriteLine(head)
                Wire.Write(w, data)
            End Using
            File.Move(tmp, target)
        End Sub

        ''' <summary>Waits for the file, reads its lines and deletes it.</summary>
        Private Shared Function TakeFile(ByVal f As String) As List(Of String)
            Dim secs As Integer
            If Not Integer.TryParse(Environment.GetEnvironmentVariable("CITAD_CENTRAL_TIMEOUT"), secs) Then secs = 30
            Dim until As DateTime = DateTime.Now.AddSeconds(secs)
            While Not File.Exists(f)
                If DateTime.Now > until Then Throw TPException.Make(TPError.TPETIME)
                Threading.Thread.Sleep(50)
            End While
            Dim lines As New List(Of String)(File.ReadAllText(f, Encoding.UTF8).Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries))
            File.Delete(f)
            Return lines
        End Function
    End Class
End Namespace
