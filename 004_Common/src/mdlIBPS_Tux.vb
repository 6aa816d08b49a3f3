' Wraps the Tuxedo ATMI client for a bus connection and translates between the program's objUIData
' records and FML32 buffers. All calls share one module-level AppContext `ac`: ibps_init opens it
' and runs a session-start service, ibps_term closes it, and every call, conversation and async
' helper checks it or uses it directly. Outgoing data goes objUIData → ibps_validate_DataFML →
' ibps_fchg (fixed-length slices via ibps_Get_msg_i) → tpcall/tpacall/tpconnect. Replies come back
' through ibps_fget, which concatenates DATA occurrences. ibps_call32 can tear down and reopen the
' context on a system error, and inReconnect stops that from recursing through ibps_init.
Imports Bea.Tuxedo.ATMI
Imports Bea.Tuxedo.FML
Imports Bea.Tuxedo.Autogen
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.IO.MemoryStream
Imports System.Text


Public Module mdlIBPS_Tux
    ''' <summary>
    ''' Holds the single Tuxedo context for the whole process; ibps_init sets it and ibps_term and
    ''' the reconnect path clear it, so every helper depends on it.
    ''' </summary>
    Private ac As AppContext
    Private cd As ConversationDescriptor
    Dim USR_NAME As String = "123"
    Dim PASS_WD As String = "123"
    Dim CLT_NAME As String
    Dim GRP_NAME As String

    ''' <summary>
    ''' Cached signer reused across ibps_Sign_Message calls while the caller's isConnect flag stays
    ''' True.
    ''' </summary>
    Dim cEsign As Encryption.cEsign
    ''' <summary>
    ''' Set to -1 only when ibps_term fails; the next ibps_init then requests TPMULTICONTEXTS.
    ''' </summary>
    Dim initFlag As Integer = 0
    ''' <summary>
    ''' True only while ibps_call32 runs its reconnect, so the session-start call made by ibps_init
    ''' cannot trigger a second, nested reconnect.
    ''' </summary>
    Dim inReconnect As Boolean = False
    Public SESSION_KEY As String
    ''' <summary>
    ''' The primary and secondary host/port pairs are joined into the WSNADDR environment value
    ''' before tpinit.
    ''' </summary>
    Public IP_SERVER As String, PORT As String
    Public IP2_SERVER As String, PORT2 As String
    ''' <summary>
    ''' Filled by ibps_init from characters 23–36 of the session-start reply, and only when that
    ''' call itself returned 0 with user code 2000.
    ''' </summary>
    Public gRPC_TRX_DATE_TIME As String

    ''' <summary>
    ''' Signs with "1" as the second argument, then appends a 14-digit local timestamp and the
    ''' trimmed, upper-cased serial. For example, a signature "ABC" and serial " k1 " give "ABC" +
    ''' timestamp + "K1". The suffix is still added when signing returns nothing, so an empty
    ''' signature gives 14 + serial-length characters.
    ''' </summary>
    Public Function ibps_Sign_Message(ByVal strMessage As String, ByVal sIKEY_SERIAL As String, ByRef isConnect As Boolean) As String
        Dim strResult As String = ""
        ' Builds a new signer when none is cached or the caller says the previous one is not
        ' connected, so a failed signing forces a fresh instance on the next call.
        If cEsign Is Nothing Or Not isConnect Then
            cEsign = New Encryption.cEsign(sIKEY_SERIAL)
        End If

        strResult = cEsign.fSign(strMessage, "1").Trim()

        ' An empty signature drops the cached signer and reports disconnected back through the
        ' ByRef flag.
        If strResult = "" Then
            cEsign = Nothing
            isConnect = False
        Else
            isConnect = True
        End If
        strResult = strResult & Now.ToString("yyyyMMddHHmmss") & sIKEY_SERIAL.Trim().ToUpper
        Return strResult
    End Function

#Region "Ham lien quan den Bus"

#Region "Open Session, Close Session"
    ' ***** khoi tao ket noi cho BUS *****
    Public Function ibps_init(Optional ByVal obj As objMESSAGE = Nothing) As Integer

        ' Starts at -1; only the user-code 2000/2340 paths and a TPEV_SVCSUCC event set 0.
        Dim ret As Integer = -1
        Dim pus As TypedTPINIT = Nothing
        Try
            ' Fills the TPINIT block with client, password, user (from the message's CI_CODE when
            ' given) and group names.
            pus = New TypedTPINIT(1024)
            pus.cltname = CLT_NAME
            pus.passwd = PASS_WD
            If obj IsNot Nothing Then pus.usrname = obj.CI_CODE
            pus.grpname = GRP_NAME
            subWriteLog("ibps_init")
            ' Multi-context mode is requested only after an earlier ibps_term failure left
            ' initFlag at -1.
            If initFlag = -1 Then
                pus.flags = TPInitFlags.TPMULTICONTEXTS
            End If

            ' khoi tao connection cho BUS
            If (obj IsNot Nothing) Then
                ' The connect message is loaded into the TPINIT data before the key check; an
                ' invalid key then discards the block and returns -1 without contacting the bus.
                pus.setdata(System.Text.ASCIIEncoding.Default.GetBytes(obj.getMessage_Connect()))
                If (Not obj.isValidIkey) Then
                    pus.Dispose()
                    pus = Nothing
                    Return -1
                End If
            End If
            ' Both workstation listener addresses go into WSNADDR as "//ip:port,//ip2:port2", so
            ' the client library can try the second when the first is unreachable.
            Utils.tuxputenv("WSNADDR=//" & IP_SERVER & ":" & PORT & ",//" & IP2_SERVER & ":" & PORT2)
            ac = Nothing
            ' `ac` is cleared first, so when tpinit throws, the module is left with no context and
            ' the catch blocks below decide the result.
            ac = AppContext.tpinit(pus)

            If (Not ac Is Nothing) Then
                ' Without a message object the context stays open, but control reaches the Else
                ' below and the function still returns -1.
                If (obj IsNot Nothing) Then
                    obj.CI_URCODE = TPException.tpurcode()
                    Dim objRet As New objUIData
                    ' Zero-filled header fields pass ibps_validate_DataFML, which rejects empty
                    ' ROUTING_CODE, OPTION_CODE or ERROR_CODE values.
                    With objRet
                        .ROUTING_CODE = "00000000000000"
                        .OPTION_CODE = "00000000"
                        .ERROR_CODE = "0000"
                    End With
                    obj.OPTION_CODE = ""
                    obj.TR_TYPE = "404004"
                    obj.MSG_TYPE = "4004"
                    objRet.DATA = obj.getMessageStartSession
                    ' Runs the session-start service with objRet as both request and reply.
                    ' Because this goes through ibps_call32, a system error there can itself
                    ' trigger the reconnect path unless inReconnect is already set.
                    If (ibps_call32("AU_CVA_0000001", objRet, objRet, IBPS_FLAGS.TPFlags.IBPS_NOFLAGS) = 0) Then
                        obj.CI_URCODE = TPException.tpurcode()
                        ' The outcome rests on the service's user return code, not on the call's
                        ' own result. Codes 2340 and 2000 both give 0; every other code goes to
                        ' the last Case and gives -1.
                        Select Case True
                            Case obj.CI_URCODE = 2340 'Xac thuc hang nay can bao bang tay khong tu gui giao dich
                                Dim words() As String
                                ' Characters 132–161 of the trimmed reply carry a "user/password"
                                ' pair; only the parts before and after the first slash are used,
                                ' and without a slash both globals are emptied.
                                If (Mid(objRet.DATA.Trim, 132, 30).Contains("/")) Then
                                    words = Mid(objRet.DATA.Trim, 132, 30).Split("/")
                                    gUser_FTP = words(0)
                                    gPass_FTP = words(1)
                                Else
                                    gUser_FTP = ""
                                    gPass_FTP = ""
                                End If
                                pus.Dispose()
                                pus = Nothing
                                ret = 0
                            Case obj.CI_URCODE = 2000 'Giao dịch thành công
                                Dim words() As String
                                pus.Dispose()
                                pus = Nothing
                                ret = 0
                                ' The 512-character session key starts right after that
                                ' 30-character field, at position 162 of the untrimmed reply.
                                obj.SESSION_KEY = Mid(objRet.DATA, 132 + 30, 512)
                                If (Mid(objRet.DATA.Trim, 132, 30).Contains("/")) Then
                                    words = Mid(objRet.DATA.Trim, 132, 30).Split("/")
                                    gUser_FTP = words(0)
                                    gPass_FTP = words(1)
                                Else
                                    gUser_FTP = ""
                                    gPass_FTP = ""
                                End If
                                ' Reply characters 23–36 are kept as the server's transaction
                                ' date-time stamp; the failure branch below does not set it.
                                gRPC_TRX_DATE_TIME = Mid(objRet.DATA, 23, 14)
                                subWriteLog("TelvoTix: GetRPCDateTime ", gRPC_TRX_DATE_TIME)
                            Case obj.CI_URCODE <> 2000 Or obj.CI_URCODE = 2340
                                pus.Dispose()
                                pus = Nothing
                                ret = -1
                        End Select
                    Else
                        ' Same decoding as above for when ibps_call32 returned -1, so a reply
                        ' carrying user code 2000 or 2340 still yields success here.
                        obj.CI_URCODE = TPException.tpurcode()
                        Select Case True
                            Case obj.CI_URCODE = 2340 'Xac thuc hang nay can bao bang tay khong tu gui giao dich
                                Dim words() As String
                                If (Mid(objRet.DATA.Trim, 132, 30).Contains("/")) Then
                                    words = Mid(objRet.DATA.Trim, 132, 30).Split("/")
                                    gUser_FTP = words(0)
                                    gPass_FTP = words(1)
                                Else
                                    gUser_FTP = ""
                                    gPass_FTP = ""
                                End If
                                pus.Dispose()
                                pus = Nothing
                                ret = 0
                            Case obj.CI_URCODE = 2000 'Giao dịch thành công
                                Dim words() As String
                                pus.Dispose()
                                pus = Nothing
                                ret = 0
                                obj.SESSION_KEY = Mid(objRet.DATA, 132 + 30, 512)
                                If (Mid(objRet.DATA.Trim, 132, 30).Contains("/")) Then
                                    words = Mid(objRet.DATA.Trim, 132, 30).Split("/")
                                    gUser_FTP = words(0)
                                    gPass_FTP = words(1)
                                Else
                                    gUser_FTP = ""
                                    gPass_FTP = ""
                                End If
                            Case obj.CI_URCODE <> 2000 Or obj.CI_URCODE = 2340
                                pus.Dispose()
                                pus = Nothing
                                ret = -1
                        End Select
                    End If
                Else
                    ' Reached when tpinit gave no context or no message object was passed.
                    pus.Dispose()
                    pus = Nothing
                    ret = -1
                End If
            End If
        Catch ex As TPEEVENTException
            ' A TPEV_SVCSUCC event raised as an exception counts as a successful connection.
            If obj IsNot Nothing Then obj.CI_URCODE = TPException.tpurcode()
            If (ex.Event = TPEVENT.TPEV_SVCSUCC) Then
                ret = 0  'Ket noi thanh cong
            Else
                ' These two error texts mark a transport-level failure; ERROR_CODE "1XXX" is how
                ' callers learn of it.
                If ex.Message.ToString = "TPESYSTEM - internal system error" Or ex.Message = "TPEPROTO - protocol error" Then
                    If obj IsNot Nothing Then obj.ERROR_CODE = "1XXX"
                End If
                subWriteLog("ibps_init", ex.Message)
                ret = -1
            End If
        Catch ex As Exception
            If ex.Message = "TPESYSTEM - internal system error" Or ex.Message = "TPEPROTO - protocol error" Then
                If obj IsNot Nothing Then obj.ERROR_CODE = "1XXX"
            End If
            If obj IsNot Nothing Then obj.CI_URCODE = TPException.tpurcode()
            subWriteLog("ibps_init", ex.Message)
            ret = -1
        Finally
            ' Disposes the TPINIT block on any path that has not already done so, including
            ' exceptions.
            If pus IsNot Nothing Then
                pus.Dispose()
                pus = Nothing
            End If
            GC.Collect()
        End Try
        Return ret
    End Function

    ' ***** dong connection *****
    Public Function ibps_term() As Integer
        ' Returns -1 when no context is open, so calling it twice reports failure the second time.
        Dim ret As Integer = -1
        Try
            If (Not ac Is Nothing) Then
                ac.tpterm()
                ac = Nothing
                ret = 0
            End If
        Catch ex As TPEEVENTException
            If ex.Event = TPEVENT.TPEV_SVCSUCC Then
                ret = 0
            Else
                subWriteLog("ibps_term", "TPEEVENTException", ex.Message)
                ret = -1
                ' A failed tpterm drops the context reference anyway and sets initFlag so the
                ' following ibps_init asks for TPMULTICONTEXTS.
                initFlag = -1
                If (Not ac Is Nothing) Then
                    ac = Nothing
                End If
            End If
        Catch ex As Exception
            subWriteLog("ibps_term", "Exception", ex.Message)
            ret = -1
            If (Not ac Is Nothing) Then
                ac = Nothing
            End If
            initFlag = -1
        Finally
            GC.Collect()
        End Try
        Return ret
    End Function
#End Region

#Region "Build Input/Output message of BUS"
    ' ***** lay thong tin ket qua gui tu he thong (BUS) *****
    Public Function ibps_fget(ByVal rcv_fml32 As TypedFML32, ByRef objOutputBuffFML32 As objUIData)
        Dim vl_msg As Object = Nothing
        Try

            Dim j As Integer, count As Integer

            ' Output fields are cleared first, so a reply with no DATA occurrence returns 0 with
            ' empty strings and leaves the MSG_* counters untouched.
            With objOutputBuffFML32
                .ROUTING_CODE = ""
                .ERROR_CODE = ""
                .OPTION_CODE = ""
                .DATA = ""
            End With

            ' The number of DATA occurrences drives the loop; the header fields are read only from
            ' occurrence 0.
            count = rcv_fml32.Foccur(co_fwfml32.DATA)
            j = -1

            If (count > 0) Then

                For j = 0 To count - 1
                    Dim ot As New FLDOCC(j)
                    If j = 0 Then
                        Try
                            rcv_fml32.Fget(co_fwfml32.ROUTING_CODE, ot, vl_msg)
                            objOutputBuffFML32.ROUTING_CODE = vl_msg.ToString()
                        Catch ex As Exception
                            subWriteLog("ibps_fget", "ROUTING_CODE", ex.Message)
                            Return -1
                        End Try
                        Try
                            rcv_fml32.Fget(co_fwfml32.ERROR_CODE, ot, vl_msg)
                            objOutputBuffFML32.ERROR_CODE = vl_msg.ToString()
                        Catch ex As Exception
                            subWriteLog("ibps_fget", "ERROR_CODE", ex.Message)
                            Return -1
                        End Try
                        Try
                            rcv_fml32.Fget(co_fwfml32.OPTION, ot, vl_msg)
                            objOutputBuffFML32.OPTION_CODE = vl_msg.ToString()
                        Catch ex As Exception
                            subWriteLog("ibps_fget", "OPTION", ex.Message)
                            Return -1
                        End Try
                    End If
                    Try
                        rcv_fml32.Fget(co_fwfml32.DATA, ot, vl_msg)
                        ' Each DATA occurrence is appended in order, rebuilding the single string
                        ' that ibps_fchg split into fixed-length slices.
                        objOutputBuffFML32.DATA = objOutputBuffFML32.DATA + vl_msg.ToString()
                    Catch ex As Exception
                        subWriteLog("ibps_fget", "DATA", ex.Message)
                        Return -1
                    End Try

                Next
                ' MSG_LEN takes the length of the last occurrence read, which equals every slice
                ' only for fixed-length records. For example, three 10-character occurrences give
                ' MSG_COUNT 3, MSG_LEN 10 and MSG_TOTAL_LEN 30.
                objOutputBuffFML32.MSG_COUNT = count
                objOutputBuffFML32.MSG_LEN = vl_msg.ToString().Length
                objOutputBuffFML32.MSG_TOTAL_LEN = objOutputBuffFML32.DATA.Length

            End If

            Return 0

        Catch ex As Exception

            subWriteLog("ibps_fget", ex.Message)

            Return -1

        Finally
            GC.Collect()
        End Try
    End Function
    ' ***** build message gui di cho he thong (BUS) *****
    Public Function ibps_fchg(ByVal objInput As objUIData, ByRef Fml32_Send As TypedFML32) As Integer
        Dim i As Integer
        Dim count As Integer
        Dim Requestdata As String = ""
        Dim result As Integer = -1
        Try
            ' Any empty header or DATA field stops the build before allocation.
            If (ibps_validate_DataFML(objInput) = result) Then
                Return result
            End If
            With objInput
                ' The size estimate is one message's header lengths plus MSG_LEN, passed to
                ' Fneeded for four fields and multiplied by the message count. For example, 14+4+8
                ' header characters with MSG_LEN 100 and MSG_COUNT 3 give Fneeded(4, 126) × 3.
                Dim LenArray As Long = .ROUTING_CODE.Length + .ERROR_CODE.Length + .OPTION_CODE.Length + .MSG_LEN
                LenArray = TypedFML32.Fneeded(4, LenArray) * .MSG_COUNT
                Fml32_Send = New TypedFML32(LenArray)
                count = .MSG_COUNT
            End With
            ' A zero or negative MSG_COUNT is rejected after the buffer is created, so the caller
            ' still receives that empty buffer.
            If (count <= 0) Then
                subWriteLog("ibps_fchg", "icount<0")
                Return result
            End If
            Dim fldOccTmp As FLDOCC
            Try
                ' The same header values are repeated for each occurrence; only DATA changes from
                ' one index to the next.
                For i = 0 To count - 1
                    Try
                        Fml32_Send.Fadds(co_fwfml32.ROUTING_CODE, objInput.ROUTING_CODE)
                    Catch ex As Exception
                        subWriteLog("ibps_fchg", "ROUTING_CODE", ex.Message)
                        Return result
                    End Try
                    Try
                        Fml32_Send.Fadds(co_fwfml32.ERROR_CODE, objInput.ERROR_CODE)
                    Catch ex As Exception
                        subWriteLog("ibps_fchg", "ERROR_CODE", ex.Message)
                        Return result
                    End Try
                    Try
                        Fml32_Send.Fadds(co_fwfml32.OPTION, objInput.OPTION_CODE)
                    Catch ex As Exception
                        subWriteLog("ibps_fchg", "OPTION", ex.Message)
                        Return result
                    End Try
                    Try
                        ' Takes the i-th MSG_LEN-sized slice of DATA; it fails unless DATA's
                        ' length is an exact multiple of MSG_LEN.
                        If (ibps_Get_msg_i(objInput.DATA, objInput.MSG_LEN, i, Requestdata) <> 0) Then
                            subWriteLog("ibps_fchg", "DATA", "ibps_Get_msg_i")
                            Return result
                        End If
                        Fml32_Send.Fadds(co_fwfml32.DATA, Requestdata)
                    Catch ex As Exception
                        subWriteLog("ibps_fchg", "DATA", ex.Message)
                        Return result
                    End Try
                Next
                Return 0
            Catch ex As Exception
                subWriteLog("ibps_fchg", ex.Message)
                Fml32_Send.Dispose()
                Return result
            Finally
                fldOccTmp = Nothing
            End Try
            Return result
        Catch ex As Exception
            subWriteLog("ibps_fchg", ex.Message)
            Return -1
        Finally
            GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Returns -1 for blank data, a non-positive length, a negative index, or data whose length is
    ''' not a multiple of msg_len. The slice is 1-based: data of 30 characters, msg_len 10 and i_ord
    ''' 2 gives sta 21 and characters 21–30. An index past the end yields an empty slice with result
    ''' 0.
    ''' </summary>
    Private Function ibps_Get_msg_i(ByVal data As String, ByVal msg_len As Integer, ByVal i_ord As Integer, ByRef msgi As String) As Integer
        Dim sta As Integer
        Dim result As Integer = -1

        If (data.Trim() = "" Or msg_len <= 0 Or i_ord < 0) Then
            Return result
        End If

        If (data.Length Mod msg_len <> 0) Then
            Return result
        End If

        sta = msg_len * i_ord + 1
        msgi = Mid(data, sta, msg_len)
        result = 0

        Return result

    End Function
#End Region

#Region "Call BUS"
    ' ***************************************************
    ' ***** call GDNH trong truong hop khong co file pelroro nghia khuon dang *****
    ' ***************************************************
    Public Function ibps_call(ByVal sServiceName As String, ByVal sInput As String, ByRef sOutput As String, Optional ByVal Flags As IBPS_FLAGS.TPFlags = IBPS_FLAGS.TPFlags.IBPS_NOFLAGS) As Integer
        ' Sends a plain string buffer and reads the reply into a buffer sized from the request.
        Dim ObjInput As TypedString = Nothing
        Dim objOutput As TypedString = Nothing
        Dim result As Integer = -1
        Try
            If (Not ac Is Nothing) Then
                ObjInput = New TypedString(sInput.Length + 1)
                objOutput = New TypedString(sInput.Length + 1)
                ObjInput.PutString(0, sInput, sInput.Length)
                ac.tpcall(sServiceName, ObjInput, objOutput, Flags)
                ' Only as many reply characters as the request's length are read back.
                sOutput = objOutput.GetString(0, sInput.Length)
                ObjInput.Dispose()
                objOutput.Dispose()
                ObjInput = Nothing
                objOutput = Nothing
                result = 0
            End If
        Catch ex As TPEEVENTException
            ' A TPEV_SVCSUCC event raised as an exception is treated as success, but sOutput is
            ' left unset in that case.
            If ex.Event = TPEVENT.TPEV_SVCSUCC Then
                result = 0
            Else
                subWriteLog("ibps_call", sServiceName, ex.Message)
                result = -1
            End If
        Catch ex As Exception
            subWriteLog("ibps_call", sServiceName, ex.Message)
            result = -1
        Finally
            If ObjInput IsNot Nothing Then ObjInput.Dispose()
            If objOutput IsNot Nothing Then objOutput.Dispose()
            GC.Collect()
        End Try
        Return result
    End Function
    ' ***************************************************
    ' ***** call BUS trong truong hop co file pelroro nghia khuon dang *****
    ' ***************************************************
    Public Function ibps_call32(ByVal sServiceName As String, ByVal objInput As objUIData, ByRef objOutput As objUIData, Optional ByVal Flags As IBPS_FLAGS.TPFlags = IBPS_FLAGS.TPFlags.IBPS_NOFLAGS) As Integer
        ' Stays -1 when no context is open or the request cannot be built, in which case nothing
        ' is sent.
        Dim result As Integer = -1
        Dim Fml32Inout_recv As TypedFML32
        Dim Fml32Inout_send As TypedFML32 = Nothing
        Try
            If (ac IsNot Nothing) Then
                Fml32Inout_recv = Nothing
                ' Despite its name, Fml32Inout_recv holds the request built by ibps_fchg, and
                ' Fml32Inout_send receives the reply.
                If (ibps_fchg(objInput, Fml32Inout_recv) = 0) Then
                    Fml32Inout_send = Nothing
                    ' The reply buffer starts at the request's size.
                    Fml32Inout_send = New TypedFML32(Fml32Inout_recv.Size())
                    ac.tpcall(sServiceName, Fml32Inout_recv, Fml32Inout_send, Flags)
                    result = CInt(ibps_fget(Fml32Inout_send, objOutput))
                End If
            End If
        Catch ex As TPEEVENTException
            ' On a system error the context is closed and reopened with gMess_Con after
            ' subSetMsgConn runs. The original call is not retried; the caller only sees
            ' ERROR_CODE "1XXX" and a -1 result.
            If (ex.Message = "TPESYSTEM - internal system error") AndAlso Not inReconnect Then
                ibps_term()
                subSetMsgConn()
                ' Set around ibps_init because its session-start step calls back into this
                ' function.
                inReconnect = True
                ibps_init(gMess_Con)
                inReconnect = False
                objOutput.ERROR_CODE = "1XXX"
            End If
            If ex.Event = TPEVENT.TPEV_SVCSUCC Then
                result = 0
            Else
                subWriteLog("ibps_call32", "TUX-ERR", sServiceName, ex.Message)
                result = -1
            End If
        Catch ex As Exception
            ' Unlike the branch above, a protocol error also triggers the reconnect here.
            If (ex.Message = "TPESYSTEM - internal system error" Or ex.Message = "TPEPROTO - protocol error") AndAlso Not inReconnect Then
                ibps_term()
                subSetMsgConn()
                inReconnect = True
                ibps_init(gMess_Con)
                inReconnect = False
                objOutput.ERROR_CODE = "1XXX"
            End If
            subWriteLog("ibps_call32", "APP-ERR", sServiceName, ex.Message)
            result = -1
        Finally
            ' Both FML32 buffers are disposed whatever the outcome.
            If Not Fml32Inout_recv Is Nothing Then
                Fml32Inout_recv.Dispose()
                Fml32Inout_recv = Nothing
            End If
            If Not Fml32Inout_send Is Nothing Then
                Fml32Inout_send.Dispose()
                Fml32Inout_send = Nothing
            End If
            GC.Collect()
        End Try
        Return result
    End Function
    ' ***************************************************
    ' ***** call ket noi he thong lien ngan hang trong truong hop connection *****
    ' ***************************************************
    Public Function ibps_connect32(ByVal sServiceName As String, ByVal objInput As objUIData, Optional ByVal Flags As IBPS_FLAGS.TPFlags = IBPS_FLAGS.TPFlags.IBPS_NOFLAGS) As Object
        Dim Fml32Inout_send As TypedFML32 = Nothing
        Dim objReturn As Object
        Dim objConversation As Object = Nothing
        Try
            If (Not ac Is Nothing) Then
                ' The build result is not checked; the request buffer is passed to tpconnect as
                ' ibps_fchg left it.
                ibps_fchg(objInput, Fml32Inout_send)
                objConversation = ac.tpconnect(sServiceName, Fml32Inout_send, Flags)
                Fml32Inout_send.Dispose()
                Fml32Inout_send = Nothing
                objReturn = objConversation
            End If
        Catch ex As TPEEVENTException
            If ex.Event = TPEVENT.TPEV_SVCSUCC Then
                objReturn = Nothing
            Else
                subWriteLog("ibps_connect32", sServiceName, ex.Message)
                objReturn = Nothing
            End If
        Catch ex As Exception
            subWriteLog("ibps_connect32", sServiceName, ex.Message)
            objReturn = Nothing
        Finally
            If Fml32Inout_send IsNot Nothing Then Fml32Inout_send.Dispose()
            GC.Collect()
        End Try
        Return objReturn
    End Function
    ' ***************************************************
    ' ***** dong ket noi khi dung tpconnect *****
    ' ***************************************************
    Public Function ibps_discon32(ByRef objConversation As Object) As Integer
        Dim ret As Integer = -1
        Try
            If (Not ac Is Nothing) Then
                ac.tpdiscon(objConversation)
                ret = 0
            End If
        Catch ex As TPEEVENTException
            If ex.Event = TPEVENT.TPEV_SVCSUCC Then
                ret = 0
            Else
                subWriteLog("ibps_discon32", ex.Message)
                ret = -1
            End If
        Catch ex As Exception
            subWriteLog("ibps_discon32", ex.Message)
            ret = -1
        Finally
            GC.Collect()
        End Try
        Return ret
    End Function
    ' ***************************************************
    ' ***** gui giao dich khi dung tpsend *****
    ' ***************************************************
    Public Function ibps_send(ByVal objConversation As Object, ByVal sInput As String, Optional ByVal Flags As IBPS_FLAGS.TPFlags = IBPS_FLAGS.TPFlags.IBPS_NOFLAGS) As Integer
        ' The request string goes out as a raw character array encoded with the system default
        ' code page.
        Dim BuffInput As TypedCArray = Nothing
        Dim objConversation_tmp As ConversationDescriptor
        Dim vRes As Integer = -1

        Try
            ' The buffer is sized to the string's character count.
            BuffInput = New TypedCArray(sInput.Length)
            BuffInput.putbytes(System.Text.ASCIIEncoding.Default.GetBytes(sInput))
            If (Not ac Is Nothing) Then
                objConversation_tmp = CType(objConversation, ConversationDescriptor)
                ac.tpsend(objConversation_tmp, BuffInput, Flags)
                BuffInput.Dispose()
                BuffInput = Nothing
                vRes = 0
            End If
        Catch ex As TPEEVENTException
            If ex.Event = TPEVENT.TPEV_SVCSUCC Then
                vRes = 0
            Else
                subWriteLog("ibps_send", ex.Message)
                vRes = -1
            End If
        Catch ex As Exception
            subWriteLog("ibps_send", ex.Message)
            vRes = -1
        Finally
            If BuffInput IsNot Nothing Then BuffInput.Dispose()
            GC.Collect()
        End Try
        ibps_send = vRes

    End Function
    ' ***************************************************
    ' ***** nhan giao dich khi dung tprecv. Loai ket noi cua tprecv - TPNoFlags *****
    ' ***************************************************
    Public Function ibps_recv(ByVal objConversation As Object, ByRef sOutput As String, Optional ByVal Flags As IBPS_FLAGS.TPFlags = IBPS_FLAGS.TPFlags.IBPS_NOFLAGS) As Integer
        ' Receives one conversation message as raw bytes and decodes them with the system default
        ' code page.
        Dim BuffOutput As TypedCArray = Nothing
        Dim ByteArray() As Byte
        Dim vRes As Integer = -1

        Try
            If (Not ac Is Nothing) Then
                ' Starts from a one-byte array buffer, and the received length is read back from
                ' the buffer after tprecv.
                BuffOutput = New TypedCArray(1)
                ac.tprecv(CType(objConversation, ConversationDescriptor), BuffOutput, Flags)
                ReDim ByteArray(BuffOutput.GetLength - 1)
                BuffOutput.GetBytes(ByteArray, BuffOutput.GetLength)
                sOutput = System.Text.Encoding.Default.GetString(ByteArray) 'give me your array of bytes
                vRes = 0
                BuffOutput.Dispose()
                BuffOutput = Nothing
            End If
        Catch ex As TPEEVENTException
            ' Only a TPEV_SVCSUCC event counts as success here; every other conversation event
            ' gives -1, and sOutput keeps its previous value.
            If ex.Event <> TPEVENT.TPEV_SVCSUCC Then
                subWriteLog("ibps_recv", ex.Message)
                vRes = -1
            Else
                vRes = 0
            End If
        Catch ex As Exception
            subWriteLog("ibps_recv", ex.Message)
            vRes = -1
        Finally
            If BuffOutput IsNot Nothing Then BuffOutput.Dispose()
            GC.Collect()
        End Try
        Return vRes
    End Function
    ' ***************************************************
    ' ***** nhan giao dich khi dung tprecv. Loai ket noi cua tprecv - TPRowFlags *****
    ' ***************************************************
    Public Function ibps_recv(ByVal objConversation As Object, ByRef sOutput As String, ByRef Flags_Ret As IBPS_FLAGS.TPEVENT, Optional ByVal Flags As IBPS_FLAGS.TPFlags = IBPS_FLAGS.TPFlags.IBPS_NOFLAGS) As Integer
        Dim BuffOutput As TypedCArray = Nothing
        Dim ConDes As ConversationDescriptor
        Dim ByteArray() As Byte
        Dim vRes As Integer = -1

        Try
            If (Not ac Is Nothing) Then
                BuffOutput = New TypedCArray(1)
                ConDes = CType(objConversation, ConversationDescriptor)
                ac.tprecv(ConDes, BuffOutput, Flags)
                ReDim ByteArray(BuffOutput.GetLength - 1)
                BuffOutput.GetBytes(ByteArray, BuffOutput.GetLength)
                sOutput = System.Text.Encoding.Default.GetString(ByteArray)

                ' A normal receive with no event reports IBPS_EV_NULL.
                Flags_Ret = IBPS_FLAGS.TPEVENT.IBPS_EV_NULL
                vRes = 0

                BuffOutput.Dispose()
                BuffOutput = Nothing
            End If
        Catch ex As TPEEVENTException
            ' TPEV_SENDONLY and TPEV_SVCSUCC return 0, while SVCFAIL, SVCERR and DISCONIMM return
            ' -1. Any other event leaves Flags_Ret unchanged and the result at -1, without
            ' logging.
            If (ex.Event = TPEVENT.TPEV_SENDONLY) Then
                Flags_Ret = IBPS_FLAGS.TPEVENT.IBPS_EV_SENDONLY
                vRes = 0
            ElseIf (ex.Event = TPEVENT.TPEV_SVCSUCC) Then
                Flags_Ret = IBPS_FLAGS.TPEVENT.IBPS_EV_SVCSUCC
                vRes = 0
            ElseIf (ex.Event = TPEVENT.TPEV_SVCFAIL) Then
                Flags_Ret = IBPS_FLAGS.TPEVENT.IBPS_EV_SVCFAIL
                vRes = -1
                subWriteLog("ibps_recv", ex.Message)
            ElseIf (ex.Event = TPEVENT.TPEV_SVCERR) Then
                Flags_Ret = IBPS_FLAGS.TPEVENT.IBPS_EV_SVCERR
                vRes = -1
                subWriteLog("ibps_recv", ex.Message)
            ElseIf (ex.Event = TPEVENT.TPEV_DISCONIMM) Then
                Flags_Ret = IBPS_FLAGS.TPEVENT.IBPS_EV_DISCONIMM
                vRes = -1
                subWriteLog("ibps_recv", ex.Message)
            End If
        Catch ex As Exception
            subWriteLog("ibps_recv", ex.Message)
            vRes = -1
        Finally
            If BuffOutput IsNot Nothing Then BuffOutput.Dispose()
            GC.Collect()
        End Try
        Return vRes
    End Function

    ''' <summary>
    ''' Starts an asynchronous call and returns its AsyncCallDescriptor as an Object for
    ''' ibps_getreply32 or ibps_cancel32. Nothing comes back when no context is open, the request
    ''' cannot be built, or the call throws anything but TPEV_SVCSUCC.
    ''' </summary>
    Public Function ibps_acall32(ByVal sServiceName As String, ByVal objInput As objUIData, Optional ByVal Flags As IBPS_FLAGS.TPFlags = IBPS_FLAGS.TPFlags.IBPS_NOFLAGS) As Object
        Dim result As Integer = -1
        Dim Fml32Inout_send As TypedFML32 = Nothing
        Dim obj_tmp As Object = Nothing
        Dim oReturn As Object
        Try
            If (Not ac Is Nothing) Then
                If (ibps_fchg(objInput, Fml32Inout_send) = 0) Then
                    obj_tmp = ac.tpacall(sServiceName, Fml32Inout_send, Flags)
                    Fml32Inout_send.Dispose()
                    Fml32Inout_send = Nothing
                    oReturn = obj_tmp
                    Return oReturn
                End If
            End If
        Catch ex As TPEEVENTException
            ' obj_tmp is still Nothing if tpacall itself threw, so this branch also returns
            ' Nothing.
            If ex.Event = TPEVENT.TPEV_SVCSUCC Then
                oReturn = obj_tmp
            Else
                subWriteLog("ibps_acall32", sServiceName, ex.Message)
                oReturn = Nothing
            End If
            Return oReturn
        Catch ex As Exception
            subWriteLog("ibps_acall32", sServiceName, ex.Message)
            oReturn = Nothing
            Return oReturn
        Finally
            If Fml32Inout_send IsNot Nothing Then
                Fml32Inout_send.Dispose()
                Fml32Inout_send = Nothing
            End If
            GC.Collect()
        End Try
        Return obj_tmp
    End Function

    ''' <summary>
    ''' Waits for the reply to an ibps_acall32 handle and decodes it with ibps_fget into the same
    ''' objUIData.
    ''' </summary>
    Public Function ibps_getreply32(ByVal objAcdHandle As Object, ByRef objOutPut As objUIData, Optional ByVal Flags As IBPS_FLAGS.TPFlags = IBPS_FLAGS.TPFlags.IBPS_NOFLAGS) As Integer
        Dim aCall_tmp As AsyncCallDescriptor
        Dim FML32Inout_recv As TypedFML32 = Nothing
        Dim result As Integer = -1

        Try
            ' The reply buffer is sized from the caller's MSG_TOTAL_LEN, so that value must be set
            ' before the call. This method does not check `ac`; without a context the call fails
            ' and the catch returns -1.
            FML32Inout_recv = New TypedFML32(objOutPut.MSG_TOTAL_LEN)
            aCall_tmp = CType(objAcdHandle, AsyncCallDescriptor)
            ac.tpgetrply(aCall_tmp, FML32Inout_recv, Flags)
            result = CInt(ibps_fget(FML32Inout_recv, objOutPut))
            FML32Inout_recv.Dispose()
            FML32Inout_recv = Nothing
        Catch ex As TPException
            ' A stale or already-used handle raises this descriptor error; both branches return -1
            ' and log it.
            If ex.Message = "TPEBADDESC - bad communication descriptor" Then
                subWriteLog("ibps_getreply32", ex.Message)
                aCall_tmp = Nothing
                result = -1
            Else
                subWriteLog("ibps_getreply32", ex.Message)
                result = -1
            End If
        Catch ex As Exception
            subWriteLog("ibps_getreply32", ex.Message)
            result = -1
        Finally
            If FML32Inout_recv IsNot Nothing Then FML32Inout_recv.Dispose()
            GC.Collect()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Cancels an outstanding asynchronous call; a Nothing handle returns -1 without touching the
    ''' context.
    ''' </summary>
    Public Function ibps_cancel32(ByVal objAcdHandle As Object) As Integer
        Dim aCall_tmp As AsyncCallDescriptor
        Dim result As Integer = -1
        Try
            If (objAcdHandle IsNot Nothing) Then
                aCall_tmp = CType(objAcdHandle, AsyncCallDescriptor)
                ac.tpcancel(aCall_tmp)
                result = 0
            End If
        Catch ex As TPException
            ' A bad-descriptor error returns -1 without logging, unlike other Tuxedo errors.
            If ex.Message = "TPEBADDESC - bad communication descriptor" Then
                aCall_tmp = Nothing
                result = -1
            Else
                subWriteLog("ibps_cancel32", ex.Message)
                result = -1
            End If
        Catch ex As Exception
            subWriteLog("ibps_Cancel32", ex.Message)
            result = -1
        Finally
            GC.Collect()
        End Try
        Return result
    End Function
#End Region

#End Region

    ''' <summary>
    ''' Appends the named field of every row to objOutput.DATA without clearing it first, then sets
    ''' the counters. Three 10-character rows give MSG_COUNT 3, MSG_LEN 10 and MSG_TOTAL_LEN 30.
    ''' Counters use the first row's length, so they match DATA only when every row has that length.
    ''' An empty table returns -1 and leaves objOutput unchanged.
    ''' </summary>
    Public Function ibps_putDataTable2UIData(ByVal dtMessage As DataTable, ByVal sMessageField As String, ByRef objOutput As objUIData) As Integer
        Dim i As Integer = -1
        Dim result As Integer = -1
        Try
            If (dtMessage.Rows.Count < 1) Then
                Return result
            End If
            For i = 0 To dtMessage.Rows.Count - 1
                objOutput.DATA += dtMessage.Rows(i).Item(sMessageField)
            Next
            objOutput.MSG_COUNT = dtMessage.Rows.Count
            objOutput.MSG_LEN = dtMessage.Rows(0).Item(sMessageField).ToString().Length
            objOutput.MSG_TOTAL_LEN = objOutput.MSG_LEN * objOutput.MSG_COUNT
            result = 0
        Catch ex As Exception
            subWriteLog("ibps_putDataTable2UIData", ex.Message)
            result = -1
        Finally
            GC.Collect()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Rebuilds a table with one row per message. The header values are set as column defaults, so
    ''' every new row carries them without being assigned per row.
    ''' </summary>
    Public Function ibps_getDataTableFromUIData(ByVal objOutput As objUIData, ByRef dtFML As DataTable, Optional ByVal sTableName As String = "FMLdata") As Integer
        Dim i As Integer
        Dim result As Integer = -1
        Dim colTmp As DataColumn
        Try
            dtFML = New DataTable(sTableName)
            With objOutput
                colTmp = New DataColumn("ROUTING_CODE")
                colTmp.DataType = GetType(String)
                colTmp.DefaultValue = .ROUTING_CODE
                dtFML.Columns.Add(colTmp)
                colTmp.Dispose()

                colTmp = New DataColumn("ERROR_CODE")
                colTmp.DataType = GetType(String)
                colTmp.DefaultValue = .ERROR_CODE
                dtFML.Columns.Add(colTmp)
                colTmp.Dispose()

                colTmp = New DataColumn("OPTION_CODE")
                colTmp.DataType = GetType(String)
                colTmp.DefaultValue = .OPTION_CODE
                dtFML.Columns.Add(colTmp)
                colTmp.Dispose()

                colTmp = New DataColumn("DATA")
                colTmp.DataType = GetType(String)
                colTmp.DefaultValue = ""
                dtFML.Columns.Add(colTmp)
                colTmp.Dispose()

            End With
            Dim rowTmp As DataRow
            ' MSG_LEN is recomputed as DATA length divided by MSG_COUNT; 30 characters over 3
            ' messages give 10. Any exception, including one from a zero count, is caught below
            ' and returns -1.
            objOutput.MSG_LEN = objOutput.DATA.Length / objOutput.MSG_COUNT
            For i = 0 To objOutput.MSG_COUNT - 1
                rowTmp = dtFML.NewRow()
                ' Row i takes the 1-based slice starting at i × MSG_LEN + 1, so with MSG_LEN 10
                ' the rows hold characters 1–10, 11–20 and 21–30.
                rowTmp("DATA") = Mid(objOutput.DATA, i * objOutput.MSG_LEN + 1, objOutput.MSG_LEN)
                dtFML.Rows.Add(rowTmp)
            Next
            result = 0
        Catch ex As Exception
            subWriteLog("ibps_getUIDataFromDataTable", ex.Message)
            result = -1
        Finally
            GC.Collect()
        End Try
        Return result
    End Function

#Region "cac ham phu"

    ' ***** kiem tra du lieu truong tin phai khac rong truoc khi goi luong giao dich *****
    Private Function ibps_validate_DataFML(ByVal objInput As objUIData) As Integer
        ' Returns -1 for the first empty field, checked in the order ROUTING_CODE, OPTION_CODE,
        ' ERROR_CODE, DATA, and logs only that one; otherwise returns 0. A Nothing field throws,
        ' and the caller's catch handles it.
        Dim result As Integer = 0
        Dim bool_tmp As Boolean = True
        ' bool_tmp is always True, so each test reduces to "length is zero".
        If (bool_tmp = (objInput.ROUTING_CODE.Length = 0)) Then
            subWriteLog("ibps_validate_DataFML", "ROUTING_CODE.Length=0")
            result = -1
        ElseIf (bool_tmp = (objInput.OPTION_CODE.Length = 0)) Then
            subWriteLog("ibps_validate_DataFML", "OPTION_CODE.Length=0")
            result = -1
        ElseIf (bool_tmp = (objInput.ERROR_CODE.Length = 0)) Then
            subWriteLog("ibps_validate_DataFML", "ERROR_CODE.Length=0")
            result = -1
        ElseIf (bool_tmp = (objInput.DATA.Length = 0)) Then
            subWriteLog("ibps_validate_DataFML", "DATA.Length=0")
            result = -1
        End If
        Return result
    End Function
    ' ***** kiem tra xem chuoi co phai la ANS hay khong *****
    Public Function ibps_isANS(ByVal str As String) As Boolean
        Dim i As Integer
        Dim rtn As Boolean = False

        Try
            For i = 1 To str.Length
                If (AscW(Mid(str, i, 1)) < 32) Then       'Neu ky tu nay la ANS
                    Return rtn
                End If
            Next

            '-- Phai duyet het chuoi thi moi dung.
            rtn = True
        Catch ex As Exception
            subWriteLog("ibps_isANS", ex.Message)
            rtn = False
        Finally
            GC.Collect()
        End Try
        Return rtn
    End Function
    ' ***** kiem tra chuoi *****
    Public Function ibps_isIP_Address(ByVal str As String) As Boolean
        Dim i As Integer
        Dim result As Integer = 0
        Dim arrIC As New ArrayList()
        Try
            arrIC.Add(Asc("."))
            For i = Asc("0") To Asc("9")
                arrIC.Add(i)
            Next
            For i = Asc("A") To Asc("Z")
                arrIC.Add(i)
            Next
            For i = Asc("a") To Asc("z")
                arrIC.Add(i)
            Next
            For i = 1 To str.Length
                If (arrIC.Contains(Asc(Mid(str, i, 1))) = False) Then
                    Return result
                End If
            Next
            result = -1
        Catch ex As Exception
            subWriteLog("ibps_validateString", ex.Message)
            result = 0
        Finally
            GC.Collect()
        End Try
        Return result
    End Function
    ' ***** kiem tra chuoi *****
    Public Function ibps_validateString(ByVal str As String, ByVal arrChar As String) As Integer
        Dim i As Integer
        Dim result As Integer = -1
        Dim arrIC2 As ArrayList
        Try
            arrIC2 = New ArrayList()
            For i = 1 To arrChar.Length
                arrIC2.Add(Mid(arrChar, i, 1))
            Next
            For i = 1 To str.Length
                If (arrIC2.Contains(Mid(str, i, 1)) = False) Then
                    Return result
                End If
            Next
            result = 0
            arrIC2 = Nothing
        Catch ex As Exception
            subWriteLog("ibps_validateString", ex.Message)
            result = -1
        Finally
            GC.Collect()
        End Try
        Return result
    End Function

    ' ***** doi mot chuoi tu UTF8 ve chuoi char
    Public Function ibps_UTF8ToString(ByVal str As String) As String
        ' Encodes the text as UTF-8 bytes and decodes those bytes with the system default code
        ' page, so non-ASCII characters become their multi-byte UTF-8 sequences read as
        ' single-byte characters.
        Dim buffer() As Byte = System.Text.Encoding.UTF8.GetBytes(str)
        Return System.Text.Encoding.Default.GetString(buffer)
    End Function

    ' ***** doi mot chuoi tu char ve chuoi UTF8
    Public Function ibps_StringToUTF8(ByVal str As String) As String
        ' Reverses ibps_UTF8ToString by re-encoding with the default code page and decoding as
        ' UTF-8; text that did not come from that conversion may not survive it intact.
        Dim buffer() As Byte = System.Text.Encoding.Default.GetBytes(str)
        Return System.Text.Encoding.UTF8.GetString(buffer)
    End Function
#End Region

End Module
