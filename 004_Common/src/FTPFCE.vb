' Downloads one file from an FTP server through the fce* calls, and falls back to a second server
' when the first refuses the connection. Connect attaches and connects on channel 0 and records
' success in isConnected. fcnGetFile reuses that connection, calls Connect only when isConnected
' is False, and ends the session on any failed step so the next call reconnects. Results are
' two-character status strings: "01" means connected, "03" means the file was received, and other
' values name the failing step. fcnFtpFile runs the same sequence as one self-contained attach,
' connect, download and close cycle.
Imports System.IO
Public Class ftpFCE
    ''' <summary>
    ''' Holds the status string that Connect returned when the four-argument constructor ran; later
    ''' Connect calls do not update it.
    ''' </summary>
    Public _CodeType As String  'Ma loi dau tien
    ''' <summary>
    ''' Set True only at the end of a successful Connect and cleared by DisConnect; fcnGetFile
    ''' relies on it to skip reconnecting, so any path that closes the session also clears it.
    ''' </summary>
    Public isConnected As Boolean
    Public _FTP_USER As String
    Public _FTP_PASS As String
    Public _IPSERVER1 As String
    Public _IPSERVER2 As String
    Public _SLEEPTIME As Integer = 20
    ''' <summary>
    ''' Last return value of an fce* call; a negative value is treated as failure everywhere in this
    ''' class.
    ''' </summary>
    Private Code As Integer
    ' registration key code of the FCE component
    Private Const FCE_KEY_CODE As Integer = 0

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Stores the credentials and both server addresses, then connects at once; the outcome lands
    ''' in _CodeType and isConnected rather than in an exception.
    ''' </summary>
    Public Sub New(ByVal sIPSERVER1 As String, ByVal sIPSERVER2 As String, ByVal sFTP_USER As String, ByVal sFTP_PASS As String)
        _FTP_USER = sFTP_USER
        _FTP_PASS = sFTP_PASS
        _IPSERVER1 = sIPSERVER1
        _IPSERVER2 = sIPSERVER2
        isConnected = False
        _CodeType = Connect()

    End Sub
    ''' <summary>
    ''' Replaces the connection settings and closes any open session without reconnecting, so the
    ''' new servers are first used by the next Connect, which fcnGetFile triggers because
    ''' isConnected is now False.
    ''' </summary>
    Public Sub SetConnParam(ByVal sIPSERVER1 As String, ByVal sIPSERVER2 As String, ByVal sFTP_USER As String, ByVal sFTP_PASS As String)
        _FTP_USER = sFTP_USER
        _FTP_PASS = sFTP_PASS
        _IPSERVER1 = sIPSERVER1
        _IPSERVER2 = sIPSERVER2
        DisConnect()


    End Sub
    Public Function Connect() As String

        ' An existing session is reused as is and the stored settings are not rechecked, which is
        ' why SetConnParam disconnects.
        If isConnected Then
            Connect = "01"
            Exit Function
        End If
        ' Runs the same close and release pair as DisConnect before attaching; their return codes
        ' are overwritten and never checked.
        Code = fceClose(0)
        Code = fceRelease()
        Code = fceAttach(1, FCE_KEY_CODE)

        If Code < 0 Then


            Connect = "42"
            subWriteLog("Loi Attach file1:  " & Code)
            DisConnect()
            Exit Function
        End If
        ' Credentials are trimmed, so leading or trailing spaces in the user or password are not
        ' sent.
        Code = fceConnect(0, _IPSERVER1, _FTP_USER.Trim(), _FTP_PASS.Trim())


        ' Fallback: the failed first attempt is torn down and the library attached again before
        ' the second server is tried; a second connect failure yields "44", while an attach
        ' failure yields "42".
        If Code < 0 Then
            subWriteLog("Loi ket noi server1: " & _IPSERVER1 & " " & Code)
            DisConnect()
            Code = fceAttach(1, FCE_KEY_CODE)

            If Code < 0 Then


                Connect = "42"
                subWriteLog("Loi Attach file2:  " & Code)
                DisConnect()
                Exit Function
            End If
            Code = fceConnect(0, _IPSERVER2, _FTP_USER.Trim(), _FTP_PASS.Trim())
            If Code < 0 Then
                subWriteLog("Loi ket noi server2: " & _IPSERVER2 & " " & Code)
                Connect = "44"
                DisConnect()
                isConnected = False
                Exit Function
            End If
        End If

        ' Reached after either the first or the second server connects.
        Connect = "01"
        isConnected = True
    End Function
    Public Sub DisConnect()
        Code = fceClose(0)
        Code = fceRelease()
        isConnected = False

    End Sub
    ''' <summary>
    ''' Downloads the file named by sFullFileName into the local folder sPathDownload. It returns
    ''' "03" on success, Connect's code if connecting fails, and otherwise the code of the first
    ''' failing step: "46" server folder, "45" local folder, "47" binary mode, "48" passive mode,
    ''' "49" transfer, "51" local size check, "53" exception.
    ''' </summary>
    Public Function fcnGetFile(ByVal sFullFileName As String, ByVal sPathDownload As String) As String
        Dim FileSize As Long
        fcnGetFile = ""
        Dim sFileName As String = ""
        Dim sPath As String = ""
        Dim isSuccessed As Boolean = False
        ' sPath and sFileName become the server directory and the file name passed to fceGetFile
        ' below.
        subSplitFile(sFullFileName, sPath, sFileName)

        If Not isConnected Then
            fcnGetFile = Connect()
            If Not fcnGetFile = "01" Then
                Exit Function
            End If

        End If

        ' Default result inside the Try; every failure branch below assigns its own code before
        ' leaving.
        fcnGetFile = "44"
        Try
            Code = fceSetServerDir(0, sPath)

            ' Each failure branch ends the session and clears isConnected, so a later call
            ' reconnects through Connect instead of reusing this channel.
            If Code < 0 Then
                subWriteLog(New String() {"Loi sai serverdir: " & sFileName & " " & sPath & " " & Code})
                fcnGetFile = "46"
                DisConnect()
                Exit Function
            End If

            Code = fceSetLocalDir(0, sPathDownload)
            If Code < 0 Then
                subWriteLog("Loi sai localdir: " & sPathDownload & " " & Code)
                fcnGetFile = "45"
                isConnected = False
                DisConnect()
                Exit Function
            End If

            '  'thiet lap che do chuyen giao bang file nhi phan B=66
            Code = fceSetMode(0, Asc("B"))
            If Code < 0 Then
                subWriteLog("Loi thiet lap mode B: " & sFileName & " " & Code)
                fcnGetFile = "47"
                ' The same teardown as DisConnect, written out inline.
                Code = fceClose(0)
                Code = fceRelease()
                isConnected = False
                Exit Function
            End If

            '        'thiet lap che do truyen file mode passive
            Code = fceSetInteger(0, FCE_SET_PASSIVE, 1)
            If Code < 0 Then
                subWriteLog("Loi thiet lap mode Passive : " & sFileName & " " & Code)
                fcnGetFile = "48"
                Code = fceClose(0)
                Code = fceRelease()
                isConnected = False
                Exit Function
            End If
            '        'bat dau down file ve

            Code = fceGetFile(0, sFileName)
            If Code < 0 Then
                subWriteLog("Loi download file: " & sFileName & " " & Code)
                fcnGetFile = "49"
                DisConnect()
                Exit Function
            End If
            '        'kiem tra kich thuoc cua file nhan duoc
            FileSize = fceGetInteger(0, FCE_GET_FILE_BYTES_RCVD)

            ' Success also requires the local size query to return a non-negative value, not only
            ' the transfer itself.
            Code = fceGetLocalFSize(0, sFileName)
            If Code < 0 Then
                subWriteLog("Loi kiem tra size: " & sFileName & " " & Code)
                fcnGetFile = "51"
                DisConnect()
                Exit Function
            End If
            fcnGetFile = "03"
            ' The log path has no folder part, so File.Exists and File.Delete resolve it against
            ' the process's current directory.
            If System.IO.File.Exists(sFileName & ".LOG") Then
                System.IO.File.Delete(sFileName & ".LOG")
            End If

        Catch ex As Exception
            ' An exception leaves isConnected unchanged, so the next call reuses the same session
            ' without reconnecting.
            subWriteLog(New String() {"fcnFTPFile", ex.ToString})
            fcnGetFile = "53"
        End Try

    End Function
    ''' <summary>
    ''' Self-contained variant: attaches, connects with the given credentials to IP_SERVER and then
    ''' to IP2_SERVER, downloads, and closes and releases before returning on every checked path, so
    ''' it neither reads nor changes isConnected. It sets the local folder before the server folder,
    ''' and "43" reports a failure to set the per-file log.
    ''' </summary>
    Private Function fcnFtpFile(ByVal sFullFileName As String, ByVal sUser As String, ByVal sPass As String, ByVal sPathDownload As String, Optional ByVal eBinaryMode As Boolean = True) As String

        fcnFtpFile = ""
        Dim sFileName As String = ""
        Dim sPath As String = ""
        Dim FileSize As Long
        Dim iRet As Integer

        Try
            subSplitFile(sFullFileName, sPath, sFileName)
            iRet = fceClose(0)
            iRet = fceRelease()
            iRet = fceAttach(1, FCE_KEY_CODE)

            If iRet < 0 Then
                fcnFtpFile = "42"
                subWriteLog(New String() {"Loi Attach file: " & sFileName & " " & iRet})
                iRet = fceClose(0)
                iRet = fceRelease()
                Exit Function
            End If
            ' The library log goes to the file name plus ".LOG"; it is deleted only after a fully
            ' successful run, so failed runs keep it.
            iRet = fceSetString(0, FCE_SET_LOG_FILE, sFileName & ".LOG")
            If iRet < 0 Then
                fcnFtpFile = "43"
                subWriteLog(New String() {"Loi thiet lap log file: " & sFileName & " " & iRet})
                iRet = fceClose(0)
                iRet = fceRelease()
                Exit Function
            End If
            iRet = fceConnect(0, IP_SERVER, sUser.Trim(), sPass.Trim())


            If iRet < 0 Then
                subWriteLog(New String() {"Loi ket noi server1: " & sFileName & " " & iRet})
                iRet = fceClose(0)
                iRet = fceRelease()
                iRet = fceAttach(1, FCE_KEY_CODE)

                If iRet < 0 Then
                    fcnFtpFile = "42"
                    subWriteLog(New String() {"Loi Attach file2: " & sFileName & " " & iRet})
                    iRet = fceClose(0)
                    iRet = fceRelease()
                    Exit Function
                End If
                ' The fallback repeats both attach and log setup before it connects to the second
                ' server.
                iRet = fceSetString(0, FCE_SET_LOG_FILE, sFileName & ".LOG")
                If iRet < 0 Then
                    fcnFtpFile = "43"
                    subWriteLog(New String() {"Loi thiet lap log file2: " & sFileName & " " & iRet})
                    iRet = fceClose(0)
                    iRet = fceRelease()
                    Exit Function
                End If

                iRet = fceConnect(0, IP2_SERVER, sUser.Trim(), sPass.Trim())


                If iRet < 0 Then
                    subWriteLog(New String() {"Loi ket noi server2: " & sFileName & " " & iRet})
                    fcnFtpFile = "44"
                    iRet = fceClose(0)
                    iRet = fceRelease()
                    Exit Function
                End If

            End If

            iRet = fceSetLocalDir(0, sPathDownload)
            If iRet < 0 Then
                subWriteLog(New String() {"Loi sai localdir: " & sFileName & " " & sPathDownload & " " & iRet})
                fcnFtpFile = "45"
                iRet = fceClose(0)
                iRet = fceRelease()
                Exit Function
            End If
            'thiet lap thu muc nhan file tren server
            iRet = fceSetServerDir(0, sPath)

            If iRet < 0 Then
                subWriteLog(New String() {"Loi sai serverdir: " & sFileName & " " & sPath & " " & iRet})
                fcnFtpFile = "46"
                iRet = fceClose(0)
                iRet = fceRelease()
                Exit Function
            End If
            'thiet lap che do chuyen giao bang file nhi phan B=66
            iRet = fceSetMode(0, Asc("B"))
            If iRet < 0 Then
                subWriteLog(New String() {"Loi thiet lap mode B: " & sFileName & " " & iRet})
                fcnFtpFile = "47"
                iRet = fceClose(0)
                iRet = fceRelease()
                Exit Function
            End If

            'thiet lap che do truyen file mode passive
            iRet = fceSetInteger(0, FCE_SET_PASSIVE, 1)
            If iRet < 0 Then
                subWriteLog(New String() {"Loi thiet lap mode Passive : " & sFileName & " " & iRet})
                fcnFtpFile = "48"
                iRet = fceClose(0)
                iRet = fceRelease()
                Exit Function
            End If
            'bat dau down file ve

            iRet = fceGetFile(0, sFileName)
            If iRet < 0 Then
                subWriteLog(New String() {"Loi download file: " & sFileName & " " & iRet})
                fcnFtpFile = "49"
                iRet = fceClose(0)
                iRet = fceRelease()
                Exit Function
            End If
            'kiem tra kich thuoc cua file nhan duoc
            FileSize = fceGetInteger(0, FCE_GET_FILE_BYTES_RCVD)

            iRet = fceGetLocalFSize(0, sFileName)
            If iRet < 0 Then
                subWriteLog(New String() {"Loi kiem tra size: " & sFileName & " " & iRet})
                fcnFtpFile = "51"
                iRet = fceClose(0)
                iRet = fceRelease()
                Exit Function
            End If
            'dong ket noi
            iRet = fceClose(0)
            If iRet < 0 Then
                subWriteLog(New String() {"Loi dong ftp: " & sFileName & " " & iRet})
                fcnFtpFile = "52"
                iRet = fceClose(0)
                iRet = fceRelease()
                Exit Function
            End If

            ' The release result is not checked; success is reported regardless.
            iRet = fceRelease()
            fcnFtpFile = "03"
            If System.IO.File.Exists(sFileName & ".LOG") Then
                System.IO.File.Delete(sFileName & ".LOG")
            End If

        Catch ex As Exception
            subWriteLog(New String() {"fcnFTPFile", ex.ToString})
            fcnFtpFile = "53"
        End Try

    End Function
End Class
