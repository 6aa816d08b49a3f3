Imports System.IO
Imports System.Text
Imports System.Threading
Imports Xunit
Imports Common
Imports Bea.Tuxedo.Autogen

''' <summary>
''' Common's client of the central server: the session start (mdlIBPS_Tux.ibps_init over the
''' Tuxedo client stand-in), the file download (ftpFCE over the FCE32 stand-in) and the flags that
''' the gateway program compares. The central server is the folder that CITAD_CENTRAL_DIR names.
''' </summary>
Public Class GatewayClientTests
    Private Shared Function NewCentral() As String
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "citad_central_" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("CITAD_CENTRAL_DIR", sDir)
        Return sDir
    End Function

    <Fact>
    Public Sub FileIsDownloadedFromTheServerFolder()
        Dim sCentral As String = NewCentral()
        Directory.CreateDirectory(Path.Combine(sCentral, "ftp", "OUT", "01202001"))
        File.WriteAllText(Path.Combine(sCentral, "ftp", "OUT", "01202001", "IBPS0120261214.dat"), "file content")
        Dim sLocal As String = Directory.CreateDirectory(Path.Combine(sCentral, "download")).FullName
        Dim ftp As New ftpFCE()
        ftp.SetConnParam("127.0.0.1", "127.0.0.1", "ftpuser", "ftppass")
        Assert.Equal("03", ftp.fcnGetFile("OUT/01202001/IBPS0120261214.dat", sLocal))
        Assert.Equal("file content", File.ReadAllText(Path.Combine(sLocal, "IBPS0120261214.dat")))
        ' A file the server lacks fails at the download step.
        Assert.Equal("49", ftp.fcnGetFile("OUT/01202001/MISSING.dat", sLocal))
        ftp.DisConnect()
        Directory.Delete(sCentral, True)
    End Sub

    <Fact>
    Public Sub SessionStartReadsTheFtpAccountAndServerTime()
        Dim sCentral As String = NewCentral()
        Directory.CreateDirectory(Path.Combine(sCentral, "tuxedo", "in"))
        Directory.CreateDirectory(Path.Combine(sCentral, "tuxedo", "out"))
        ' The server's reply: the server time at 23-36, "user/pass" at 132-161 and the session key
        ' from 162, with user return code 2000.
        Dim sReply As String = New String("0"c, 22) & "20261214093000" & New String(" "c, 95) & "ftpuser/ftppass".PadRight(30) & "SESSIONKEY".PadRight(512)
        Dim sRequest As String = Nothing
        Dim server As New Thread(Sub() sRequest = ServeOneCall(sCentral, "AU_CVA_0000001", sReply, 2000))
        server.Start()

        Dim msg As New objMESSAGE("CI")
        msg.setValue("IBPS", "4001", "404001", "", "20261214", "20261214093000", sCI_ID:="01202001", sCI_CODE:="01202001", sTAD_ID:="00001", sTAD_NAME:="PC1", sTAD_IP:="127.0.0.1", sTAD_MAC:="00-11-22-33-44-55", sCI_VERSION:="1.0", sUSER_ID:="00001")
        msg.Ikey_Serial = "A1B2"
        IP_SERVER = "127.0.0.1" : PORT = "7000" : IP2_SERVER = "127.0.0.1" : PORT2 = "7001"
        Assert.Equal(0, ibps_init(msg))
        server.Join()
        Assert.Equal("ftpuser", CommonUsing.gUser_FTP)
        Assert.Equal("ftppass", CommonUsing.gPass_FTP.Trim())
        Assert.Equal("20261214093000", gRPC_TRX_DATE_TIME)
        Assert.Equal("SESSIONKEY", msg.SESSION_KEY.Trim())
        ' The start-session request went out as message 4004 with all-zero routing codes.
        Assert.Contains("F " & co_fwfml32.ROUTING_CODE & " 00000000000000", sRequest)
        Assert.Contains("F " & co_fwfml32.DATA & " IBPS4004404004", sRequest)
        ibps_term()
        Directory.Delete(sCentral, True)
    End Sub

    <Fact>
    Public Sub SessionStartWithoutAMessageFailsWithoutThrowing()
        ' The central server's folder is missing, so the session cannot be opened.
        NewCentral()
        IP_SERVER = "127.0.0.1" : PORT = "7000" : IP2_SERVER = "127.0.0.1" : PORT2 = "7001"
        Assert.Equal(-1, ibps_init())
    End Sub

    <Fact>
    Public Sub SystemErrorAtSessionStartOpensTheSessionAgainOnce()
        Dim server As New FailingServer()
        Bea.Tuxedo.ATMI.AppContext.Transport = server
        Try
            Dim msg As New objMESSAGE("CI")
            msg.setValue("IBPS", "4001", "404001", "", "20261214", "20261214093000", sCI_ID:="01202001", sCI_CODE:="01202001", sTAD_ID:="00001", sTAD_NAME:="PC1", sTAD_IP:="127.0.0.1", sTAD_MAC:="00-11-22-33-44-55", sCI_VERSION:="1.0", sUSER_ID:="00001")
            msg.Ikey_Serial = "A1B2"
            CommonUsing.gMess_Con = msg
            IP_SERVER = "127.0.0.1" : PORT = "7000" : IP2_SERVER = "127.0.0.1" : PORT2 = "7001"
            ibps_init(msg)
            ' The failed start-session call and the one of the session opened again.
            Assert.Equal(2, server.Calls)
        Finally
            Bea.Tuxedo.ATMI.AppContext.Transport = Nothing
            CommonUsing.gMess_Con = Nothing
            ibps_term()
        End Try
    End Sub

    ''' <summary>A server that answers every call with an internal system error (from the sixth
    ''' call on with a service failure, so that a client that keeps reconnecting still stops).</summary>
    Private Class FailingServer
        Implements Bea.Tuxedo.ATMI.ITransport
        Public Calls As Integer

        Public Sub Open(ByVal address As String, ByVal init As Bea.Tuxedo.ATMI.TypedTPINIT) Implements Bea.Tuxedo.ATMI.ITransport.Open
        End Sub
        Public Sub Close() Implements Bea.Tuxedo.ATMI.ITransport.Close
        End Sub
        Public Function Start(ByVal kind As String, ByVal service As String, ByVal data As Bea.Tuxedo.ATMI.TypedBuffer, ByVal flags As Long) As String Implements Bea.Tuxedo.ATMI.ITransport.Start
            Calls += 1
            If Calls > 5 Then Throw New Bea.Tuxedo.ATMI.TPException(Bea.Tuxedo.ATMI.TPError.TPESVCFAIL, "TPESVCFAIL - application level service failure")
            Throw New Bea.Tuxedo.ATMI.TPException(Bea.Tuxedo.ATMI.TPError.TPESYSTEM, "TPESYSTEM - internal system error")
        End Function
        Public Function Reply(ByVal id As String, ByRef urcode As Integer, ByRef outcome As String) As Bea.Tuxedo.ATMI.TypedBuffer Implements Bea.Tuxedo.ATMI.ITransport.Reply
            Return Nothing
        End Function
        Public Sub Cancel(ByVal id As String) Implements Bea.Tuxedo.ATMI.ITransport.Cancel
        End Sub
        Public Sub ConvSend(ByVal id As String, ByVal data As Bea.Tuxedo.ATMI.TypedBuffer, ByVal flags As Long) Implements Bea.Tuxedo.ATMI.ITransport.ConvSend
        End Sub
        Public Function ConvRecv(ByVal id As String, ByRef evt As Integer) As Bea.Tuxedo.ATMI.TypedBuffer Implements Bea.Tuxedo.ATMI.ITransport.ConvRecv
            Return Nothing
        End Function
        Public Sub Disconnect(ByVal id As String) Implements Bea.Tuxedo.ATMI.ITransport.Disconnect
        End Sub
    End Class

    ''' <summary>Answers the first call of the service with DATA and the user return code; returns
    ''' the request file's text.</summary>
    Private Shared Function ServeOneCall(ByVal sCentral As String, ByVal sService As String, ByVal sData As String, ByVal iUrcode As Integer) As String
        Dim until As DateTime = Now.AddSeconds(20)
        While Now < until
            For Each sCall As String In Directory.GetFiles(Path.Combine(sCentral, "tuxedo", "in"), "*.call")
                Dim sText As String = File.ReadAllText(sCall)
                If Not sText.Contains("SERVICE=" & sService & vbLf) Then Continue For
                Dim sId As String = Path.GetFileNameWithoutExtension(sCall)
                Dim sOut As String = Path.Combine(sCentral, "tuxedo", "out", sId & ".reply")
                File.WriteAllText(sOut & ".tmp", "RESULT=SUCCESS" & vbLf & "URCODE=" & iUrcode & vbLf & "TYPE=FML32" & vbLf &
                                  "F " & co_fwfml32.ROUTING_CODE & " 00000000000000" & vbLf & "F " & co_fwfml32.ERROR_CODE & " 0000" & vbLf &
                                  "F " & co_fwfml32.OPTION & " 00000000" & vbLf & "F " & co_fwfml32.DATA & " " & sData & vbLf, New UTF8Encoding(False))
                File.Move(sOut & ".tmp", sOut)
                File.Delete(sCall)
                Return sText
            Next
            Thread.Sleep(20)
        End While
        Return Nothing
    End Function

    <Fact>
    Public Sub ConversationEventNamesOfBothVersionsAgree()
        ' ibps_recv reports events under the IBPS_ names; the gateway program tests the TPEV_ names.
        Assert.Equal(IBPS_FLAGS.TPEVENT.IBPS_EV_SENDONLY, IBPS_FLAGS.TPEVENT.TPEV_SENDONLY)
        Assert.Equal(IBPS_FLAGS.TPEVENT.IBPS_EV_NULL, IBPS_FLAGS.TPEVENT.TPEV_NONE)
        Assert.Equal(CInt(IBPS_FLAGS.TPEVENT.TPEV_SVCSUCC), Bea.Tuxedo.ATMI.TPEVENT.TPEV_SVCSUCC)
        Assert.Equal(IBPS_FLAGS.TPFlags.IBPS_RECVONLY, IBPS_FLAGS.TPFlags.TPRECVONLY)
    End Sub
End Class
