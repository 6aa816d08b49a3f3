' Connects and disconnects the form's RPC session and keeps the toolbar in step with it. A connect
' first brings up the device link, makes sure the shared "CI" message object exists, fills its
' connection info and calls ibps_init. On failure it builds a message in the language chosen by
' gLang, ends the session and drops the device link. On success it may reset the PC clock from
' gRPC_TRX_DATE_TIME, primes the FTP helper, flips the buttons and sets isConnectRPC and
' isDownLoadFile. subConnectRPC2 repeats this but skips init while isConnectRPC is True, and the
' two disconnect methods undo the same state in different orders.
Imports Common
Imports Common.CommonUsing
Imports System.Threading
Partial Public Class frmCommunication
    Inherits System.Windows.Forms.Form

#Region "Define Variable"

#End Region

#Region "Change tab"


    ''' <summary>
    ''' Full connect sequence: the device link first, then ibps_init, then either failure cleanup or
    ''' clock sync, FTP setup and button changes. Any exception outside the clock block is only
    ''' logged, so the user sees nothing and the buttons keep their previous state.
    ''' </summary>
    Public Sub subConnectRPC()
        Try
            Dim sErrorCode As String = ""
            Dim sERROR_DESCRIPTION As String = ""
            Dim sERROR_PRVINCE As String = ""
            ' A device failure returns before the message object is created or init is attempted,
            ' so there is nothing else to undo.
            If fcnConnectDevice() = -1 Then

                If gLang = "VN" Then
                    sERROR_DESCRIPTION = "Quay số không thành công !"
                Else
                    sERROR_DESCRIPTION = "Dialup connect False !"
                End If
                subWriteLog(LOG_DEFAULT_FILE, LOG_SOURCE_NAME_CLIENT, ClassName, "Dev-tt", "subConnectRPC ", sERROR_DESCRIPTION)
                subShowFormMessage(sERROR_DESCRIPTION)
                Exit Sub
            End If
            ' Adds a fixed one-second gap between the device connect and session init.
            System.Threading.Thread.Sleep(1000)
            ' The message object is created once and reused on later connects; subSetConnectInfo
            ' refreshes its settings on each call before init.
            If (clsMess_Con Is Nothing) Then
                clsMess_Con = New objMESSAGE("CI")
            End If

            subSetConnectInfo()
            ' objMESSAGE is tested with Is Nothing, so it is a reference type, and gMess_Con and
            ' clsMess_Con now name the same instance.
            gMess_Con = clsMess_Con

            ' Every init failure terminates the session before the message is shown.
            If ibps_init(clsMess_Con) = -1 Then
                ' When isValidIkey is False, the server response code lookup is skipped and only
                ' the iKey text is shown.
                If clsMess_Con.isValidIkey = False Then
                    If gLang = "VN" Then
                        sERROR_DESCRIPTION = "Kiểm tra kết nối iKey"
                    Else
                        sERROR_DESCRIPTION = "iKey invalid"

                    End If
                    subWriteLog(LOG_DEFAULT_FILE, LOG_SOURCE_NAME_CLIENT, ClassName, "Dev-tt", "subConnectRPC", sERROR_DESCRIPTION)
                    ibps_term()
                Else
                    ' The Vietnamese text includes IP_SERVER and PORT and the English text does
                    ' not. Both end with ERROR_CODE and whatever the lookup left in
                    ' sERROR_DESCRIPTION, so the lookup must run before this concatenation.
                    Call subGetResCodeDescription(clsMess_Con.CI_URCODE, sERROR_DESCRIPTION, sERROR_PRVINCE)
                    If gLang = "VN" Then
                        sERROR_DESCRIPTION = "Kết nối với Trung tâm không thành công !" & vbNewLine & " IP:" & IP_SERVER & " PORT:" & PORT & vbNewLine & clsMess_Con.ERROR_CODE & ":" & sERROR_DESCRIPTION
                    Else
                        sERROR_DESCRIPTION = "Connect to Province False !" & vbNewLine & clsMess_Con.ERROR_CODE & ":" & sERROR_DESCRIPTION
                    End If
                    ' The network hint is added only for the literal code "1XXX", and only when
                    ' fcnTestConnectDB("0") returns True.
                    If clsMess_Con.ERROR_CODE = "1XXX" Then

                        If fcnTestConnectDB("0") = True Then
                            If gLang = "VN" Then
                                sERROR_DESCRIPTION = sERROR_DESCRIPTION & vbNewLine & ("Kiểm tra lại mạng kết nối!")
                            Else
                                sERROR_DESCRIPTION = sERROR_DESCRIPTION & vbNewLine & ("Check network connection!")
                            End If
                        End If
                    End If
                    ibps_term()
                End If

                ' Newlines are replaced with "-" in the logged copy so that the entry stays on one
                ' line.
                subShowFormMessage(sERROR_DESCRIPTION)
                subWriteLog(LOG_DEFAULT_FILE, LOG_SOURCE_NAME_CLIENT, ClassName, "subConnectRPC", sERROR_DESCRIPTION.Replace(vbNewLine, "-"))
                ' Every init failure path ends here by dropping the device link that was opened at
                ' the start.
                fcnDisconnectDevice()
            Else
                Try
                    Dim yyyy As Object
                    Dim mm As Object
                    Dim dd As Object
                    Dim hh As Object
                    Dim nn As Object
                    Dim ss As Object
                    Dim ms As Object
                    Dim sysTime As New SYSTEMTIME()

                    ' gRPC_TRX_DATE_TIME is read as fixed-width yyyyMMddHHmmss. A short or
                    ' non-numeric value makes a conversion below throw, and the inner Catch logs
                    ' it and shows it while the connect still goes on.
                    yyyy = Mid(gRPC_TRX_DATE_TIME, 1, 4)
                    mm = Mid(gRPC_TRX_DATE_TIME, 5, 2)
                    dd = Mid(gRPC_TRX_DATE_TIME, 7, 2)
                    hh = Mid(gRPC_TRX_DATE_TIME, 9, 2)
                    nn = Mid(gRPC_TRX_DATE_TIME, 11, 2)
                    ss = Mid(gRPC_TRX_DATE_TIME, 13, 2)
                    ms = "1"

                    sysTime.wYear = CShort(yyyy)
                    sysTime.wMonth = CShort(mm)
                    sysTime.wDay = CShort(dd)
                    Dim dtSystem As DateTime = New DateTime(yyyy, mm, dd, hh, nn, ss)
                    ' Int floors before Abs, so the threshold is not symmetric. If the local clock
                    ' is 9.5 minutes behind, Int(-9.5) = -10 and the clock is reset. If it is 9.5
                    ' minutes ahead, Int(9.5) = 9 and the clock is left alone.
                    Dim ts As TimeSpan = Now - dtSystem
                    Dim mins As Object = Math.Abs(Int(ts.TotalMinutes))
                    If mins >= 10 Then
                        sysTime.wDayOfWeek = dtSystem.DayOfWeek
                        ' The server hour is shifted back 7 and wrapped into 0..23. For example,
                        ' hh = 03 gives (3 - 7 + 24) Mod 24 = 20. wYear, wMonth and wDay keep the
                        ' server's date and are not moved back a day.
                        sysTime.wHour = CShort(((hh - 7 + 24) Mod 24))
                        sysTime.wMinute = nn
                        sysTime.wSecond = ss
                        sysTime.wMilliseconds = ms
                        ' The return value b is not checked, so the message box and log that
                        ' follow appear whether or not the clock was changed.
                        Dim b As Short = SetSystemTime(sysTime)
                        ' For server hours 00 to 06 the hour wrapped past midnight, so the date is
                        ' also written through the Today property, using the server's calendar
                        ' date.
                        If hh < 7 Then
                            Dim dtToday As New DateTime(yyyy, mm, dd)
                            Today = dtToday
                        End If
                        MessageBox.Show("CurrentTimeZone: " & TimeZoneInfo.CurrentTimeZone.DisplayName + " DateTime: " + Now.ToString("yyyy/MM/dd HH:mm:ss"))
                        If bWRITE_LOG Then
                            subWriteLog(LOG_DEFAULT_FILE, LOG_SOURCE_NAME_CLIENT, ClassName, "subConnectRPC SetSystemTime CurrentTimeZone", TimeZoneInfo.CurrentTimeZone.DisplayName + " DateTime: " + Now.ToString("yyyy/MM/dd HH:mm:ss"))
                        End If
                    End If
                Catch ex As Exception
                    subWriteLog(LOG_DEFAULT_FILE, LOG_SOURCE_NAME_CLIENT, ClassName, "subConnectRPC SetSystemTime Exception", ex.Message)
                    MessageBox.Show(ex.Message)
                End Try

                ' The FTP helper is set up only when an FTP user is configured. An existing
                ' instance is reused, and only its connection parameters are replaced.
                If Not gUser_FTP = "" Then

                    If gFTP_FCE Is Nothing Then
                        gFTP_FCE = New ftpFCE
                    End If
                    gFTP_FCE.SetConnParam(IP_SERVER, IP2_SERVER, gUser_FTP, gPass_FTP)
                End If

                ' Once connected, configuration and connect are locked, while disconnect, send and
                ' receive are enabled.
                subSetEnabledButtonCallback(tsbConfig, False)
                subSetEnabledButtonCallback(tsbConnect, False)
                subSetEnabledButtonCallback(tsbDisConnect, True)
                subSetEnabledButtonCallback(tsbSend, True)
                subSetEnabledButtonCallback(btnReceive, True)
                isConnectRPC = True
                isDownLoadFile = True
                ' Response code 2340 keeps the session connected but turns send back off, moves
                ' the auto mode down, and shows the version-invalid message.
                If clsMess_Con.CI_URCODE = 2340 Then
                    subSetEnabledButtonCallback(tsbSend, False)
                    ' "01" becomes "00" and "03" becomes "02". "00", "02" and any other value pass
                    ' through unchanged to subViewAuto.
                    Select Case sAUTO_TYPE
                        Case "00"
                        Case "01"
                            sAUTO_TYPE = "00"
                        Case "02"
                        Case "03"
                            sAUTO_TYPE = "02"
                    End Select
                    subViewAuto(sAUTO_TYPE)

                    subControlConnect()
                    If gLang = "VN" Then
                        sERROR_DESCRIPTION = "Phiên bản hiện tại không được phép sử dụng!"
                        subWriteLog(LOG_DEFAULT_FILE, LOG_SOURCE_NAME_CLIENT, ClassName, "subConnectRPC", sERROR_DESCRIPTION)

                    Else
                        sERROR_DESCRIPTION = "Version is invalid!"
                        subWriteLog(LOG_DEFAULT_FILE, LOG_SOURCE_NAME_CLIENT, ClassName, "subConnectRPC", sERROR_DESCRIPTION)

                    End If
                    subShowFormMessage(sERROR_DESCRIPTION)
                End If
                ' Runs on every successful init, including the 2340 case, so the receive tab and
                ' file queue are refreshed even when sending is blocked.
                tclReceiveData.Select()
                subRefreshFileQueue()

            End If
        Catch ex As Exception
            ' The full exception text, including the stack, is logged, and the user gets no
            ' message.
            subWriteLog(LOG_DEFAULT_FILE, LOG_SOURCE_NAME_CLIENT, ClassName, "subConnectRPC Exception", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as subConnectRPC, with these differences: no outer Try, no one-second pause, and
    ''' init is skipped when isConnectRPC is already True. After a skipped init, the device connect
    ''' and subSetConnectInfo still run, but nothing is shown and no buttons change.
    ''' </summary>
    Public Sub subConnectRPC2()
        Dim sErrorCode As String = ""
        Dim sERROR_DESCRIPTION As String = ""
        Dim sERROR_PRVINCE As String = ""

        If fcnConnectDevice() = -1 Then

            If gLang = "VN" Then
                sERROR_DESCRIPTION = "Quay số không thành công !"
            Else
                sERROR_DESCRIPTION = "Dialup connect False !"
            End If
            subWriteLog(LOG_DEFAULT_FILE, LOG_SOURCE_NAME_CLIENT, ClassName, "subConnectRPC2", sERROR_DESCRIPTION)
            subShowFormMessage(sERROR_DESCRIPTION)
            Exit Sub
        End If

        If (clsMess_Con Is Nothing) Then
            clsMess_Con = New objMESSAGE("CI")
        End If

        subSetConnectInfo()
        gMess_Con = clsMess_Con
        If isConnectRPC = False Then
            If ibps_init(clsMess_Con) = -1 Then
                ' Unlike subConnectRPC, this branch does not call ibps_term. Instead it moves auto
                ' mode "01" down to "00" and "03" down to "02", and refreshes the view only when
                ' it changes something.
                If clsMess_Con.isValidIkey = False Then
                    If gLang = "VN" Then
                        sERROR_DESCRIPTION = "Kiểm tra kết nối iKey"
                    Else
                        sERROR_DESCRIPTION = "iKey invalid"

                    End If
                    subWriteLog(LOG_DEFAULT_FILE, LOG_SOURCE_NAME_CLIENT, ClassName, "subConnectRPC2", sERROR_DESCRIPTION)
                    Select Case sAUTO_TYPE
                        Case "01"
                            sAUTO_TYPE = "00"
                            subViewAuto(sAUTO_TYPE)
                        Case "03"
                            sAUTO_TYPE = "02"
                            subViewAuto(sAUTO_TYPE)
                    End Select
                Else
                    Call subGetResCodeDescription(clsMess_Con.CI_URCODE, sERROR_DESCRIPTION, sERROR_PRVINCE)
                    If gLang = "VN" Then
                        ' Here the English text shows sERROR_PRVINCE, while the Vietnamese text
                        ' shows the looked-up description. Neither includes ERROR_CODE; it is
                        ' logged separately below for codes other than "1XXX".
                        sERROR_DESCRIPTION = "Kết nối với Trung tâm không thành công !" & vbNewLine & " IP/PORT: " & IP_SERVER & ":" & PORT & vbNewLine & sERROR_DESCRIPTION
                    Else
                        sERROR_DESCRIPTION = "Connect to Province False !" & vbNewLine & sERROR_PRVINCE
                    End If

                    If clsMess_Con.ERROR_CODE = "1XXX" Then
                        If fcnTestConnectDB("0") = True Then
                            If gLang = "VN" Then
                                sERROR_DESCRIPTION = sERROR_DESCRIPTION & vbNewLine & ("Kiểm tra lại mạng kết nối!")
                            Else
                                sERROR_DESCRIPTION = sERROR_DESCRIPTION & vbNewLine & ("Check network connection!")
                            End If
                        End If
                    Else
                        subWriteLog(LOG_DEFAULT_FILE, LOG_SOURCE_NAME_CLIENT, ClassName, "subConnectRPC2 ERROR_CODE", clsMess_Con.ERROR_CODE)
                    End If
                    ibps_term()
                End If

                subShowFormMessage(sERROR_DESCRIPTION)
                subWriteLog(LOG_DEFAULT_FILE, LOG_SOURCE_NAME_CLIENT, ClassName, "subConnectRPC2", sERROR_DESCRIPTION.Replace(vbNewLine, "-"))
                fcnDisconnectDevice()
            Else
                Try
                    Dim yyyy As Object
                    Dim mm As Object
                    Dim dd As Object
                    Dim hh As Object
                    Dim nn As Object
                    Dim ss As Object
                    Dim ms As Object
                    Dim sysTime As New SYSTEMTIME()

                    yyyy = Mid(gRPC_TRX_DATE_TIME, 1, 4)
                    mm = Mid(gRPC_TRX_DATE_TIME, 5, 2)
                    dd = Mid(gRPC_TRX_DATE_TIME, 7, 2)
                    hh = Mid(gRPC_TRX_DATE_TIME, 9, 2)
                    nn = Mid(gRPC_TRX_DATE_TIME, 11, 2)
                    ss = Mid(gRPC_TRX_DATE_TIME, 13, 2)
                    ms = "1"

                    sysTime.wYear = CShort(yyyy)
                    sysTime.wMonth = CShort(mm)
                    sysTime.wDay = CShort(dd)
                    Dim dtSystem As DateTime = New DateTime(yyyy, mm, dd, hh, nn, ss)
                    Dim ts As TimeSpan = Now - dtSystem
                    Dim mins As Object = Math.Abs(Int(ts.TotalMinutes))
                    ' Same clock rule as in subConnectRPC: a floored difference of 10 minutes or
                    ' more sets the clock, with the hour moved back 7 and wrapped.
                    If mins >= 10 Then
                        sysTime.wDayOfWeek = dtSystem.DayOfWeek
                        sysTime.wHour = CShort(((hh - 7 + 24) Mod 24))
                        sysTime.wMinute = nn
                        sysTime.wSecond = ss
                        sysTime.wMilliseconds = ms
                        Dim b As Short = SetSystemTime(sysTime)
                        If hh < 7 Then
                            Dim dtToday As New DateTime(yyyy, mm, dd)
                            Today = dtToday
                        End If
                        MessageBox.Show("CurrentTimeZone: " & TimeZoneInfo.CurrentTimeZone.DisplayName + " DateTime: " + Now.ToString("yyyy/MM/dd HH:mm:ss"))
                        If bWRITE_LOG Then
                            subWriteLog(LOG_DEFAULT_FILE, LOG_SOURCE_NAME_CLIENT, ClassName, "subConnectRPC2 SetSystemTime CurrentTimeZone", TimeZoneInfo.CurrentTimeZone.DisplayName + " DateTime: " + Now.ToString("yyyy/MM/dd HH:mm:ss"))
                        End If
                    End If
                Catch ex As Exception
                    subWriteLog(LOG_DEFAULT_FILE, LOG_SOURCE_NAME_CLIENT, ClassName, "subConnectRPC2 SetSystemTime Exception", ex.Message)
                    MessageBox.Show(ex.Message)
                End Try
                ' Same FTP priming as in subConnectRPC: it runs only for a non-empty gUser_FTP and
                ' reuses an existing ftpFCE.
                If Not gUser_FTP = "" Then
                    If gFTP_FCE Is Nothing Then
                        gFTP_FCE = New ftpFCE
                    End If
                    gFTP_FCE.SetConnParam(IP_SERVER, IP2_SERVER, gUser_FTP, gPass_FTP)
                End If

                subSetEnabledButtonCallback(tsbConfig, False)
                subSetEnabledButtonCallback(tsbConnect, False)
                subSetEnabledButtonCallback(tsbDisConnect, True)
                subSetEnabledButtonCallback(tsbSend, True)
                subSetEnabledButtonCallback(btnReceive, True)
                isConnectRPC = True
                isDownLoadFile = True

                ' The 2340 handling matches subConnectRPC, but here the message is logged once
                ' after the language choice instead of in each branch.
                If clsMess_Con.CI_URCODE = 2340 Then
                    subSetEnabledButtonCallback(tsbSend, False)
                    Select Case sAUTO_TYPE
                        Case "00"
                        Case "01"
                            sAUTO_TYPE = "00"
                        Case "02"
                        Case "03"
                            sAUTO_TYPE = "02"
                    End Select
                    subViewAuto(sAUTO_TYPE)

                    subControlConnect()
                    If gLang = "VN" Then
                        sERROR_DESCRIPTION = "Phiên bản hiện tại không được phép sử dụng!"

                    Else
                        sERROR_DESCRIPTION = "Version is invalid!"

                    End If
                    subWriteLog(LOG_DEFAULT_FILE, LOG_SOURCE_NAME_CLIENT, ClassName, "subConnectRPC2", sERROR_DESCRIPTION)
                    subShowFormMessage(sERROR_DESCRIPTION)
                End If
                tclReceiveData.Select()
                subRefreshFileQueue()

            End If

        End If
    End Sub

    ''' <summary>
    ''' Clears isConnectRPC before ibps_term, so a later subConnectRPC2 will attempt init again. The
    ''' buttons are reset before the FTP link and the device link are dropped.
    ''' </summary>
    Public Sub subDisConnectRPC()

        isConnectRPC = False
        ibps_term()

        subSetEnabledButtonCallback(tsbDisConnect, False)
        ' After disconnect, configuration is enabled only when gUserName is exactly "ADMIN".
        subSetEnabledButtonCallback(tsbConfig, gUserName = "ADMIN")
        subSetEnabledButtonCallback(tsbConnect, True)

        subSetEnabledButtonCallback(tsbSend, False)
        ' The queue grid and its total label are cleared together so that the count matches the
        ' empty list.
        dgvFileQueue.Rows.Clear()
        subSetText(lblFileQueueTotal, "0")
        subSetEnabledButtonCallback(btnReceive, False)
        ' The FTP helper is disconnected but kept, so a later connect reuses it through
        ' SetConnParam.
        If Not gFTP_FCE Is Nothing Then

            gFTP_FCE.DisConnect()
        End If
        fcnDisconnectDevice()

    End Sub

    ''' <summary>
    ''' Same teardown as subDisConnectRPC, but the FTP and device links are dropped before the
    ''' controls are reset. Everything runs inside Try, so a failure skips the remaining control
    ''' updates and is only logged.
    ''' </summary>
    Public Sub subDisConnectRPC2()
        Try
            isConnectRPC = False
            ibps_term()
            If Not gFTP_FCE Is Nothing Then
                gFTP_FCE.DisConnect()
            End If
            fcnDisconnectDevice()
            subSetEnabledButtonCallback(tsbDisConnect, False)
            subSetEnabledButtonCallback(tsbConfig, gUserName = "ADMIN")
            subSetEnabledButtonCallback(tsbConnect, True)

            subSetEnabledButtonCallback(tsbSend, False)
            subSetText(lblFileQueueTotal, "0")
            subSetEnabledButtonCallback(btnReceive, False)
            dgvFileQueue.Rows.Clear()
        Catch ex As Exception
            subWriteLog(LOG_DEFAULT_FILE, LOG_SOURCE_NAME_CLIENT, ClassName, "subDisConnectRPC2", ex.ToString)
        End Try


    End Sub

#End Region

#Region "Send Data and Update Queue Response"

#End Region


#Region "Receive Data"


#End Region

End Class
