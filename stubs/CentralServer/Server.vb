' Stand-in for the central server that the gateway program (006) reaches through the Tuxedo
' client stand-in (stubs/libwscdnet, FolderTransport) and the FTP engine stand-in (stubs/FCE32).
' It works from one folder, the setting CITAD_CENTRAL_DIR (default: the program's folder\central):
'   tuxedo\in, out, conv   the calls that FolderTransport writes and the replies it waits for
'   ftp\<name>             the files waiting for the bank; FCE32 downloads them from here
'   keys\<name>            the key that the lines of a waiting file are encrypted with
'   delivered\<name>       the files that the bank has reported received (status 03)
'   received\<id>_<service>.<call|conv>   every call, kept as the client sent it
' Services:
'   AU_CVA_0000001             session start: the request comes back with the server's time
'                              (23-36, Vietnam time), the FTP account "user/pass" (132-161) and a
'                              session key (from 162), user return code 2000
'   RF_SLA_0201001 / 0201002   the list of waiting files: a 28-character head (system and message
'                              type, sender, result 03, or 25 when there is none, and the count),
'                              then per file the name (25; 255 for 0201002), size (10), key (64)
'   RF_UFA_0102001             file status: status 03 for a file moves it to delivered\
'   RF_SFA_0201001             the download by conversation is not offered (the session always
'                              gives an FTP account): it ends at once with TPEV_SVCFAIL
'   any other service          a transaction service: each message comes back with response code
'                              0000 (accepted) at 66-69

Namespace CentralServer
    Public Class Server
        Public Const FTP_ACCOUNT As String = "citad/citad"
        Private Const TPEV_SVCFAIL As Integer = &H4
        Public ReadOnly Dir As String

        Public Sub New(ByVal sDir As String)
            Dir = sDir
            For Each s As String In New String() {"tuxedo\in", "tuxedo\out", "tuxedo\conv", "ftp", "keys", "delivered", "received"}
                Directory.CreateDirectory(Sub_(s))
            Next
        End Sub

        ''' <summary>The folder named by CITAD_CENTRAL_DIR, else the program's folder\central.</summary>
        Public Shared Function DefaultDir() As String
            Dim d As String = Environment.GetEnvironmentVariable("CITAD_CENTRAL_DIR")
            If String.IsNullOrEmpty(d) Then d = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "central")
            Return d
        End Function

        Private Function Sub_(ByVal sRel As String) As String
            Return Path.Combine(Dir, sRel.Replace("\"c, Path.DirectorySeparatorChar))
        End Function

        ''' <summary>Serves until the handle is set.</summary>
        Public Sub Run(ByVal stopWhen As Threading.WaitHandle)
            Do
                ServePending()
            Loop Until stopWhen.WaitOne(50)
        End Sub

        ''' <summary>Answers every call waiting in tuxedo\in, oldest first; returns how many.</summary>
        Public Function ServePending() As Integer
            Dim calls As New List(Of String)(Directory.GetFiles(Sub_("tuxedo\in"), "*.call"))
            calls.AddRange(Directory.GetFiles(Sub_("tuxedo\in"), "*.conv"))
            calls.Sort(StringComparer.Ordinal)
            For Each sFile As String In calls
                Serve(sFile)
            Next
            Return calls.Count
        End Function

        Private Sub Serve(ByVal sFile As String)
            Dim sId As String = Path.GetFileNameWithoutExtension(sFile)
            Dim sKind As String = Path.GetExtension(sFile).TrimStart("."c)
            Dim lines() As String = File.ReadAllText(sFile, Encoding.UTF8).Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            Dim sService As String = Header(lines, "SERVICE")
            File.Copy(sFile, Path.Combine(Sub_("received"), sId & "_" & sService & "." & sKind), True)
            If sKind = "conv" Then
                Directory.CreateDirectory(Path.Combine(Sub_("tuxedo\conv"), sId))
                WriteAtomic(Path.Combine(Sub_("tuxedo\conv"), sId, "s1"), "EVENT=" & TPEV_SVCFAIL & vbLf & "TYPE=CARRAY" & vbLf & "B " & vbLf)
            Else
                Dim data As List(Of String) = Fields(lines, co_fwfml32.DATA)
                Dim sData As String = If(data.Count > 0, data(0), "")
                Dim reply As List(Of String)
                Select Case sService
                    Case "AU_CVA_0000001" : reply = New List(Of String) From {Session(sData)}
                    Case "RF_SLA_0201001" : reply = New List(Of String) From {FileList(sData, 25)}
                    Case "RF_SLA_0201002" : reply = New List(Of String) From {FileList(sData, 255)}
                    Case "RF_UFA_0102001" : reply = New List(Of String) From {FileStatus(sData)}
                    Case Else : reply = Transactions(data)
                End Select
                Dim sb As New StringBuilder("RESULT=SUCCESS" & vbLf & "URCODE=2000" & vbLf & "TYPE=FML32" & vbLf)
                For Each d As String In reply
                    sb.Append("F " & co_fwfml32.ROUTING_CODE & " " & Escape(First(lines, co_fwfml32.ROUTING_CODE)) & vbLf)
                    sb.Append("F " & co_fwfml32.ERROR_CODE & " " & Escape(First(lines, co_fwfml32.ERROR_CODE)) & vbLf)
                    sb.Append("F " & co_fwfml32.OPTION & " " & Escape(First(lines, co_fwfml32.OPTION)) & vbLf)
                    sb.Append("F " & co_fwfml32.DATA & " " & Escape(d) & vbLf)
                Next
                WriteAtomic(Path.Combine(Sub_("tuxedo\out"), sId & ".reply"), sb.ToString())
            End If
            File.Delete(sFile)
            Console.WriteLine(DateTime.Now.ToString("HH:mm:ss") & " " & sService & " " & sId)
        End Sub

        Private Shared Function Session(ByVal sData As String) As String
            Dim s As String = sData.PadRight(673)
            Return s.Substring(0, 22) & ServerTime().ToString("yyyyMMddHHmmss") & s.Substring(36, 95) &
                   FTP_ACCOUNT.PadRight(30) & Guid.NewGuid().ToString("N").ToUpper().PadRight(512) & s.Substring(673)
        End Function

        ''' <summary>The server's clock: Vietnam time (UTC+7), which the gateway program expects.</summary>
        Public Shared Function ServerTime() As DateTime
            Return DateTime.UtcNow.AddHours(7)
        End Function

        ''' <summary>The waiting files, each with its size and key; iNameLen is the name field.</summary>
        Private Function FileList(ByVal sData As String, ByVal iNameLen As Integer) As String
            Dim files As New List(Of String)(Directory.GetFiles(Sub_("ftp")))
            files.Sort(StringComparer.Ordinal)
            Dim sb As New StringBuilder(sData.PadRight(20).Substring(0, 20))
            sb.Append(If(files.Count > 0, "03", "25").PadRight(4)).Append(files.Count.ToString("D4"))
            For Each f As String In files
                Dim sName As String = Path.GetFileName(f)
                Dim sKey As String = Path.Combine(Sub_("keys"), sName)
                sb.Append(sName.PadRight(iNameLen)).Append(New FileInfo(f).Length.ToString().PadRight(10))
                sb.Append(If(File.Exists(sKey), File.ReadAllText(sKey).Trim(), "").PadRight(64))
            Next
            Return sb.ToString()
        End Function

        ''' <summary>Status 03 (received) at 66-69 for the file named at 111-135 delivers it.</summary>
        Private Function FileStatus(ByVal sData As String) As String
            Dim s As String = sData.PadRight(135)
            Dim sName As String = s.Substring(110, 25).Trim()
            Dim sWaiting As String = Path.Combine(Sub_("ftp"), sName)
            If s.Substring(65, 4).Trim() = "03" AndAlso sName <> "" AndAlso File.Exists(sWaiting) Then
                Dim sDone As String = Path.Combine(Sub_("delivered"), sName)
                If File.Exists(sDone) Then File.Delete(sDone)
                File.Move(sWaiting, sDone)
            End If
            Return sData
        End Function

        Private Shared Function Transactions(ByVal data As List(Of String)) As List(Of String)
            Dim reply As New List(Of String)
            For Each d As String In data
                Dim s As String = d.PadRight(69)
                reply.Add(s.Substring(0, 65) & "0000" & s.Substring(69))
            Next
            Return reply
        End Function

        ''' <summary>
        ''' Puts a file in the waiting list as the server makes them: the header line, each content
        ''' line as "00", an 8-digit sequence number and the line triple-DES encrypted with the
        ''' file's key (ECB, PKCS#7, key = MD5 of the key text, Base64), then the trailer line.
        ''' </summary>
        Public Sub PutFile(ByVal sName As String, ByVal sHeader As String, ByVal lines As IEnumerable(Of String), ByVal sTrailer As String, ByVal sKey As String)
            Dim sb As New StringBuilder(sHeader & vbLf)
            Dim i As Integer = 0
            For Each sLine As String In lines
                i += 1
                sb.Append("00" & i.ToString("D8") & Encrypt(sLine, sKey) & vbLf)
            Next
            sb.Append(sTrailer & vbLf)
            File.WriteAllText(Path.Combine(Sub_("keys"), sName), sKey)
            WriteAtomic(Path.Combine(Sub_("ftp"), sName), sb.ToString())
        End Sub

        Private Shared Function Encrypt(ByVal sPlain As String, ByVal sKey As String) As String
            Using md5 As MD5 = MD5.Create()
                Using tdes As TripleDES = TripleDES.Create()
                    tdes.Key = md5.ComputeHash(Encoding.UTF8.GetBytes(sKey))
                    tdes.Mode = CipherMode.ECB
                    tdes.Padding = PaddingMode.PKCS7
                    Dim b() As Byte = Encoding.UTF8.GetBytes(sPlain)
                    Return Convert.ToBase64String(tdes.CreateEncryptor().TransformFinalBlock(b, 0, b.Length))
                End Using
            End Using
        End Function

        Private Shared Sub WriteAtomic(ByVal sTarget As String, ByVal sText As String)
            File.WriteAllText(sTarget & ".tmp", sText, New UTF8Encoding(False))
            If File.Exists(sTarget) Then File.Delete(sTarget)
            File.Move(sTarget & ".tmp", sTarget)
        End Sub

        Private Shared Function Header(ByVal lines() As String, ByVal sName As String) As String
            For Each l As String In lines
                If l.StartsWith(sName & "=") Then Return l.Substring(sName.Length + 1)
            Next
            Return ""
        End Function

        ''' <summary>The values of one FML32 field, in order.</summary>
        Private Shared Function Fields(ByVal lines() As String, ByVal iField As Integer) As List(Of String)
            Dim values As New List(Of String)
            Dim sPrefix As String = "F " & iField & " "
            For Each l As String In lines
                If l.StartsWith(sPrefix) Then values.Add(Unescape(l.Substring(sPrefix.Length)))
                If l = "F " & iField Then values.Add("")
            Next
            Return values
        End Function

        Private Shared Function First(ByVal lines() As String, ByVal iField As Integer) As String
            Dim values As List(Of String) = Fields(lines, iField)
            Return If(values.Count > 0, values(0), "")
        End Function

        Private Shared Function Escape(ByVal s As String) As String
            Return s.Replace("\", "\\").Replace(vbCr, "\r").Replace(vbLf, "\n")
        End Function

        Private Shared Function Unescape(ByVal s As String) As String
            Dim sb As New StringBuilder()
            Dim i As Integer = 0
            While i < s.Length
                If s(i) = "\"c AndAlso i + 1 < s.Length Then
                    i += 1
                    sb.Append(If(s(i) = "r"c, vbCr, If(s(i) = "n"c, vbLf, s(i).ToString())))
                Else
                    sb.Append(s(i))
                End If
                i += 1
            End While
            Return sb.ToString()
        End Function
    End Class

    ''' <summary>
    ''' CentralServer.exe [folder]                      serves the folder until stopped
    ''' CentralServer.exe put file key [folder]         puts a plain file in the waiting list: its
    '''                                                 first line is the header, the last the
    '''                                                 trailer, the lines between are encrypted
    ''' The folder defaults to the setting CITAD_CENTRAL_DIR.
    ''' </summary>
    Public Module Program
        Public Function Main(ByVal args() As String) As Integer
            If args.Length >= 3 AndAlso args(0) = "put" Then
                Dim srv As New Server(If(args.Length > 3, args(3), Server.DefaultDir()))
                Dim lines As New List(Of String)(File.ReadAllLines(args(1), Encoding.UTF8))
                If lines.Count < 2 Then
                    Console.Error.WriteLine("The file needs a header and a trailer line.")
                    Return 1
                End If
                srv.PutFile(Path.GetFileName(args(1)), lines(0), lines.GetRange(1, lines.Count - 2), lines(lines.Count - 1), args(2))
                Return 0
            End If
            Dim srvMain As New Server(If(args.Length > 0, args(0), Server.DefaultDir()))
            Console.WriteLine("Central server stand-in serving " & Path.GetFullPath(srvMain.Dir))
            srvMain.Run(New Threading.ManualResetEvent(False))
            Return 0
        End Function
    End Module
End Namespace
