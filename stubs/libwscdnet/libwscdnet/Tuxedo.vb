' Stand-in for libwscdnet.dll, the Oracle Tuxedo .NET workstation client (namespaces
' Bea.Tuxedo.ATMI and Bea.Tuxedo.FML), with only the members that Common.mdlIBPS_Tux calls.
' Instead of a workstation listener, the calls travel through AppContext.Transport, which is by
' default a FolderTransport: it exchanges files with a stand-in of the central server under a
' folder named by a setting (see FolderTransport.vb).
Namespace Bea.Tuxedo.ATMI

    ''' <summary>Error numbers (tperrno) used by this stand-in.</summary>
    Public Class TPError
        Public Const TPEBADDESC As Integer = 2
        Public Const TPEINVAL As Integer = 4
        Public Const TPENOENT As Integer = 6
        Public Const TPEPROTO As Integer = 9
        Public Const TPESVCERR As Integer = 10
        Public Const TPESVCFAIL As Integer = 11
        Public Const TPESYSTEM As Integer = 12
        Public Const TPETIME As Integer = 13
        Public Const TPEEVENT As Integer = 22
    End Class

    Public Class TPEVENT
        Public Const TPEV_DISCONIMM As Integer = &H1
        Public Const TPEV_SVCERR As Integer = &H2
        Public Const TPEV_SVCFAIL As Integer = &H4
        Public Const TPEV_SVCSUCC As Integer = &H8
        Public Const TPEV_SENDONLY As Integer = &H20
    End Class

    Public Class TPInitFlags
        Public Const TPMULTICONTEXTS As Long = &H20
    End Class

    Public Class TPException
        Inherits Exception
        <ThreadStatic> Private Shared _urcode As Integer
        Private ReadOnly _errno As Integer

        Public Sub New(ByVal errno As Integer, ByVal message As String)
            MyBase.New(message)
            _errno = errno
        End Sub

        Public ReadOnly Property tperrno() As Integer
            Get
                Return _errno
            End Get
        End Property

        ''' <summary>The user return code of the last reply received by this thread.</summary>
        Public Shared Function tpurcode() As Integer
            Return _urcode
        End Function

        Friend Shared Sub SetUrcode(ByVal code As Integer)
            _urcode = code
        End Sub

        Friend Shared Function Make(ByVal errno As Integer) As TPException
            Select Case errno
                Case TPError.TPEBADDESC : Return New TPException(errno, "TPEBADDESC - bad communication descriptor")
                Case TPError.TPEINVAL : Return New TPException(errno, "TPEINVAL - invalid arguments given")
                Case TPError.TPENOENT : Return New TPException(errno, "TPENOENT - no entry found")
                Case TPError.TPEPROTO : Return New TPException(errno, "TPEPROTO - protocol error")
                Case TPError.TPESVCERR : Return New TPException(errno, "TPESVCERR - server error while handling request")
                Case TPError.TPESVCFAIL : Return New TPException(errno, "TPESVCFAIL - application level service failure")
                Case TPError.TPETIME : Return New TPException(errno, "TPETIME - timeout occured")
                Case Else : Return New TPException(TPError.TPESYSTEM, "TPESYSTEM - internal system error")
            End Select
        End Function
    End Class

    ''' <summary>An event ended or changed a conversation (tperrno TPEEVENT).</summary>
    Public Class TPEEVENTException
        Inherits TPException
        Private ReadOnly _event As Integer

        Public Sub New(ByVal evt As Integer)
            MyBase.New(TPError.TPEEVENT, "TPEEVENT - event occurred")
            _event = evt
        End Sub

        Public ReadOnly Property [Event]() As Integer
            Get
                Return _event
            End Get
        End Property
    End Class

    Public Class Utils
        ''' <summary>Sets a Tuxedo environment variable ("NAME=value") for this process.</summary>
        Public Shared Sub tuxputenv(ByVal s As String)
            Dim i As Integer = s.IndexOf("="c)
            If i <= 0 Then Throw TPException.Make(TPError.TPEINVAL)
            Environment.SetEnvironmentVariable(s.Substring(0, i), s.Substring(i + 1))
        End Sub
    End Class

    Public MustInherit Class TypedBuffer
        Implements IDisposable
        Protected _size As Integer

        Friend MustOverride ReadOnly Property TypeName() As String
        Friend MustOverride Sub WriteBody(ByVal w As TextWriter)
        Friend MustOverride Sub ReadBody(ByVal lines As IList(Of String))
        Friend MustOverride Sub CopyFrom(ByVal other As TypedBuffer)

        ''' <summary>
        ''' Dispose is empty in this stub, so a disposed buffer stays usable; in Tuxedo, Dispose
        ''' frees the native typed buffer.
        ''' </summary>
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class TypedString
        Inherits TypedBuffer
        Private _s As String = ""

        Public Sub New(ByVal size As Integer)
            _size = size
        End Sub

        Public Sub PutString(ByVal index As Integer, ByVal s As String, ByVal len As Integer)
            If s Is Nothing Then s = ""
            If len < s.Length Then s = s.Substring(0, len)
            _s = _s.PadRight(index).Substring(0, index) & s
        End Sub

        Public Function GetString(ByVal index As Integer, ByVal len As Integer) As String
            If index >= _s.Length Then Return ""
            Return _s.Substring(index, Math.Min(len, _s.Length - index))
        End Function

        Friend Overrides ReadOnly Property TypeName() As String
            Get
                Return "STRING"
            End Get
        End Property
        Friend Overrides Sub WriteBody(ByVal w As TextWriter)
            w.WriteLine("S " & Wire.Escape(_s))
        End Sub
        Friend Overrides Sub ReadBody(ByVal lines As IList(Of String))
            _s = ""
            For Each l As String In lines
                If l.StartsWith("S ") Then _s = Wire.Unescape(l.Substring(2))
            Next
        End Sub
        Friend Overrides Sub CopyFrom(ByVal other As TypedBuffer)
            _s = DirectCast(other, TypedString)._s
        End Sub
    End Class

    Public Class TypedCArray
        Inherits TypedBuffer
        Private _b As Byte() = New Byte() {}

        Public Sub New(ByVal size As Integer)
            _size = size
        End Sub

        Public Sub putbytes(ByVal b As Byte())
            _b = CType(b.Clone(), Byte())
        End Sub

        Public Function GetLength() As Integer
            Return _b.Length
        End Function

        Public Sub GetBytes(ByVal b As Byte(), ByVal len As Integer)
            Array.Copy(_b, b, Math.Min(len, Math.Min(_b.Length, b.Length)))
        End Sub

        Friend Overrides ReadOnly Property TypeName() As String
            Get
                Return "CARRAY"
            End Get
        End Property
        Friend Overrides Sub WriteBody(ByVal w As TextWriter)
            w.WriteLine("B " & Convert.ToBase64String(_b))
        End Sub
        Friend Overrides Sub ReadBody(ByVal lines As IList(Of String))
            _b = New Byte() {}
            For Each l As String In lines
                If l.StartsWith("B ") Then _b = Convert.FromBase64String(l.Substring(2))
            Next
        End Sub
        Friend Overrides Sub CopyFrom(ByVal other As TypedBuffer)
            _b = DirectCast(other, TypedCArray)._b
        End Sub
    End Class

    Public Class TypedTPINIT
        Implements IDisposable
        Public cltname As String
        Public passwd As String
        Public usrname As String
        Public grpname As String
        Public flags As Long
        Private _data As Byte() = New Byte() {}

        ''' <summary>
        ''' The size argument is ignored in this stub, and setdata accepts data of any length. In
        ''' Tuxedo, the size sets how much application data the TPINIT buffer can hold.
        ''' </summary>
        Public Sub New(ByVal size As Integer)
        End Sub

        Public Sub setdata(ByVal data As Byte())
            _data = CType(data.Clone(), Byte())
        End Sub

        Public ReadOnly Property Data() As Byte()
            Get
                Return _data
            End Get
        End Property

        ''' <summary>
        ''' This Dispose releases nothing, unlike Tuxedo's, which frees the TPINIT buffer.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ConversationDescriptor
        Friend ReadOnly Id As String
        Friend Sub New(ByVal sId As String)
            Id = sId
        End Sub
    End Class

    Public Class AsyncCallDescriptor
        Friend ReadOnly Id As String
        Friend Sub New(ByVal sId As String)
            Id = sId
        End Sub
    End Class

    ''' <summary>How the client reaches the server. A reply is a buffer with its user return code
    ''' and its outcome: "SUCCESS", "FAIL" (the service failed) or "ERROR" (server error).</summary>
    Public Interface ITransport
        Sub Open(ByVal address As String, ByVal init As TypedTPINIT)
        Sub Close()
        Function Start(ByVal kind As String, ByVal service As String, ByVal data As TypedBuffer, ByVal flags As Long) As String
        Function Reply(ByVal id As String, ByRef urcode As Integer, ByRef outcome As String) As TypedBuffer
        Sub Cancel(ByVal id As String)
        Sub ConvSend(ByVal id As String, ByVal data As TypedBuffer, ByVal flags As Long)
        Function ConvRecv(ByVal id As String, ByRef evt As Integer) As TypedBuffer
        Sub Disconnect(ByVal id As String)
    End Interface

    Public Class AppContext
        ''' <summary>The transport that new contexts use; Nothing means a FolderTransport.</summary>
        Public Shared Transport As ITransport
        Private _t As ITransport

        Public Shared Function tpinit(ByVal tpinfo As TypedTPINIT) As AppContext
            Dim addr As String = Environment.GetEnvironmentVariable("WSNADDR")
            If String.IsNullOrEmpty(addr) Then Throw TPException.Make(TPError.TPESYSTEM)
            Dim ac As New AppContext()
            ac._t = If(Transport, New FolderTransport())
            ac._t.Open(addr, tpinfo)
            Return ac
        End Function

        Public Sub tpterm()
            Check()
            _t.Close()
            _t = Nothing
        End Sub

        Public Sub tpcall(ByVal svc As String, ByVal idata As TypedBuffer, ByRef odata As TypedBuffer, ByVal flags As Long)
            Dim cd As AsyncCallDescriptor = tpacall(svc, idata, flags)
            tpgetrply(cd, odata, flags)
        End Sub

        Public Function tpacall(ByVal svc As String, ByVal idata As TypedBuffer, ByVal flags As Long) As AsyncCallDescriptor
            Check()
            Return New AsyncCallDescriptor(_t.Start("call", svc, idata, flags))
        End Function

        ''' <summary>
        ''' The flags are ignored in this stub, so TPNOBLOCK, TPNOTIME and TPGETANY have no effect.
        ''' A null descriptor always raises TPEBADDESC, whereas in Tuxedo TPGETANY takes any
        ''' outstanding reply without a descriptor.
        ''' </summary>
        Public Sub tpgetrply(ByRef cd As AsyncCallDescriptor, ByRef odata As TypedBuffer, ByVal flags As Long)
            Check()
            If cd Is Nothing Then Throw TPException.Make(TPError.TPEBADDESC)
            Dim urcode As Integer, outcome As String = ""
            Dim rep As TypedBuffer = _t.Reply(cd.Id, urcode, outcome)
            TPException.SetUrcode(urcode)
            If rep IsNot Nothing Then
                If odata Is Nothing OrElse odata.GetType() IsNot rep.GetType() Then odata = rep Else odata.CopyFrom(rep)
            End If
            If outcome = "FAIL" Then Throw TPException.Make(TPError.TPESVCFAIL)
            If outcome <> "SUCCESS" Then Throw TPException.Make(TPError.TPESVCERR)
        End Sub

        Public Sub tpcancel(ByVal cd As AsyncCallDescriptor)
            Check()
            If cd Is Nothing Then Throw TPException.Make(TPError.TPEBADDESC)
            _t.Cancel(cd.Id)
        End Sub

        Public Function tpconnect(ByVal svc As String, ByVal idata As TypedBuffer, ByVal flags As Long) As ConversationDescriptor
            Check()
            Return New ConversationDescriptor(_t.Start("conv", svc, idata, flags))
        End Function

        Public Sub tpsend(ByVal cd As ConversationDescriptor, ByVal idata As TypedBuffer, ByVal flags As Long)
            Check()
            If cd Is Nothing Then Throw TPException.Make(TPError.TPEBADDESC)
            _t.ConvSend(cd.Id, idata, flags)
        End Sub

        ''' <summary>Receives the next message. A message that carries an event fills odata and
        ''' then raises TPEEVENTException with that event.</summary>
        Public Sub tprecv(ByVal cd As ConversationDescriptor, ByRef odata As TypedBuffer, ByVal flags As Long)
            Check()
            If cd Is Nothing Then Throw TPException.Make(TPError.TPEBADDESC)
            Dim evt As Integer = 0
            Dim rep As TypedBuffer = _t.ConvRecv(cd.Id, evt)
            If rep IsNot Nothing Then
                If odata Is Nothing OrElse odata.GetType() IsNot rep.GetType() Then odata = rep Else odata.CopyFrom(rep)
            End If
            If evt <> 0 Then Throw New TPEEVENTException(evt)
        End Sub

        Public Sub tpdiscon(ByVal cd As ConversationDescriptor)
            Check()
            If cd Is Nothing Then Throw TPException.Make(TPError.TPEBADDESC)
            _t.Disconnect(cd.Id)
        End Sub

        Private Sub Check()
            If _t Is Nothing Then Throw TPException.Make(TPError.TPEPROTO)
        End Sub
    End Class

    ''' <summary>Text form of buffers in the exchanged files.</summary>
    Friend Class Wire
        Friend Shared Function Escape(ByVal s As String) As String
            Return s.Replace("\", "\\").Replace(vbCr, "\r").Replace(vbLf, "\n")
        End Function

        Friend Shared Function Unescape(ByVal s As String) As String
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

        Friend Shared Sub Write(ByVal w As TextWriter, ByVal data As TypedBuffer)
            If data Is Nothing Then Return
            w.WriteLine("TYPE=" & data.TypeName)
            data.WriteBody(w)
        End Sub

        ''' <summary>Reads the buffer that the lines hold (Nothing when they hold no TYPE).</summary>
        Friend Shared Function Read(ByVal lines As IList(Of String)) As TypedBuffer
            Dim b As TypedBuffer = Nothing
            Select Case Header(lines, "TYPE")
                Case "FML32" : b = New Bea.Tuxedo.FML.TypedFML32(1024)
                Case "STRING" : b = New TypedString(1024)
                Case "CARRAY" : b = New TypedCArray(1024)
                Case Else : Return Nothing
            End Select
            b.ReadBody(lines)
            Return b
        End Function

        Friend Shared Function Header(ByVal lines As IList(Of String), ByVal name As String) As String
            For Each l As String In lines
                If l.StartsWith(name & "=") Then Return l.Substring(name.Length + 1)
            Next
            Return ""
        End Function
    End Class
End Namespace

Namespace Bea.Tuxedo.FML
    Public Structure FLDOCC
        Public ReadOnly Value As Integer
        Public Sub New(ByVal oc As Integer)
            Value = oc
        End Sub
    End Structure

    Public Class FMLException
        Inherits Exception
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>An FML32 buffer: string field occurrences in the order they were added.</summary>
    Public Class TypedFML32
        Inherits Bea.Tuxedo.ATMI.TypedBuffer
        Private _fields As New List(Of KeyValuePair(Of Integer, String))

        Public Sub New(ByVal size As Long)
            _size = CInt(size)
        End Sub

        ''' <summary>Space for numFields fields holding valueSpace bytes of values.</summary>
        Public Shared Function Fneeded(ByVal numFields As Integer, ByVal valueSpace As Long) As Long
            Return 64 + numFields * 16L + valueSpace
        End Function

        Public Function Size() As Integer
            Dim used As Integer = 64
            For Each f As KeyValuePair(Of Integer, String) In _fields
                used += 16 + f.Value.Length
            Next
            Return Math.Max(_size, used)
        End Function

        Public Function Foccur(ByVal fieldid As Integer) As Integer
            Dim n As Integer = 0
            For Each f As KeyValuePair(Of Integer, String) In _fields
                If f.Key = fieldid Then n += 1
            Next
            Return n
        End Function

        ''' <summary>
        ''' This stub stores any field id with the value kept as a string, never checking the type
        ''' bits of the id. Tuxedo's Fadds converts the string to the field's type and rejects an
        ''' invalid field id.
        ''' </summary>
        Public Sub Fadds(ByVal fieldid As Integer, ByVal value As String)
            _fields.Add(New KeyValuePair(Of Integer, String)(fieldid, If(value, "")))
        End Sub

        ''' <summary>
        ''' Here value always receives a String, whatever type the field id carries. Tuxedo's Fget
        ''' returns the value in the field's own type.
        ''' </summary>
        Public Sub Fget(ByVal fieldid As Integer, ByVal oc As FLDOCC, ByRef value As Object)
            Dim n As Integer = 0
            For Each f As KeyValuePair(Of Integer, String) In _fields
                If f.Key = fieldid Then
                    If n = oc.Value Then
                        value = f.Value
                        Return
                    End If
                    n += 1
                End If
            Next
            Throw New FMLException("FNOTPRES - field not present")
        End Sub

        Friend Overrides ReadOnly Property TypeName() As String
            Get
                Return "FML32"
            End Get
        End Property
        Friend Overrides Sub WriteBody(ByVal w As TextWriter)
            For Each f As KeyValuePair(Of Integer, String) In _fields
                w.WriteLine("F " & f.Key & " " & Bea.Tuxedo.ATMI.Wire.Escape(f.Value))
            Next
        End Sub
        Friend Overrides Sub ReadBody(ByVal lines As IList(Of String))
            _fields.Clear()
            For Each l As String In lines
                If l.StartsWith("F ") Then
                    Dim sp As Integer = l.IndexOf(" "c, 2)
                    If sp < 0 Then sp = l.Length
                    Fadds(CInt(l.Substring(2, sp - 2)), Bea.Tuxedo.ATMI.Wire.Unescape(If(sp < l.Length, l.Substring(sp + 1), "")))
                End If
            Next
        End Sub
        Friend Overrides Sub CopyFrom(ByVal other As Bea.Tuxedo.ATMI.TypedBuffer)
            _fields = New List(Of KeyValuePair(Of Integer, String))(DirectCast(other, TypedFML32)._fields)
        End Sub
    End Class
End Namespace
