' Wraps Windows dial-up (PPP/RAS) connection handling behind one object: creating and deleting
' phonebook entries, dialing, hanging up, and querying connection state and statistics. Most work
' goes to a single Dialup.LDialup instance held in dun, while alternative paths shell out to the
' rasdial command or call wininet's InternetDial and InternetHangUp directly. Entry name, user
' name, password and phone number live in shared fields that the dial and create methods overwrite
' before calling Valid, which requires all four to be non-empty. The handle recorded by Dialup in
' hRasConn is what the numbered "1" statistic methods pass on, so Dialup should run before them.
Imports System.Runtime.InteropServices
Imports Dialup
Imports System.Threading

Public Class LDial

#Region " MS DIAL/HANGUP MODULE "

#Region " DECLARE PROPERTIES "

    ''' <summary>
    ''' Connection handle filled in by InternetDial in IDialup and read by IHangup; zero means no
    ''' wininet connection is recorded.
    ''' </summary>
    Private mlConnection As Integer
    Private _sUserName, _sPassword, _sPhoneNum As String
    Private _sEntryName As String
    ''' <summary>
    ''' Number of extra dial attempts Dialup makes after the first one; 0 means a single attempt.
    ''' </summary>
    Private _iRedial As Integer = 0

    ''' <summary>
    ''' Single component instance shared by every dial, hangup, entry and statistics method below.
    ''' </summary>
    Private dun As Dialup.LDialup = New Dialup.LDialupClass
    ''' <summary>
    ''' Connection handle copied from dun after each Dial_PPP call; the Get_*1 methods narrow it
    ''' with CInt before passing it on.
    ''' </summary>
    Private hRasConn As Long

#End Region

    ''' <summary>
    ''' Declared here but not called from this class.
    ''' </summary>
    <DllImport("wininet.dll", SetLastError:=True, CharSet:=CharSet.Ansi)> _
    Private Shared Function InternetGetConnectedState(ByRef  _
    lpSFlags As Long, ByVal dwReserved As Integer) As Boolean
    End Function
    ''' <summary>
    ''' VBByRefStr marshals the entry name as a by-reference ANSI string, and the connection handle
    ''' comes back through lpdwConnection.
    ''' </summary>
    <DllImport("wininet.dll", SetLastError:=True, CharSet:=CharSet.Ansi)> _
       Private Shared Function InternetDial(ByVal hwndParent As IntPtr, _
             <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpszConnectoid As String, _
             ByVal dwFlags As Integer, _
             ByRef lpdwConnection As Integer, _
             ByVal dwReserved As Integer) As Integer
    End Function

    <DllImport("wininet.dll", SetLastError:=True, CharSet:=CharSet.Ansi)> _
    Private Shared Function InternetHangUp( _
        ByVal lpdwConnection As Integer, _
         ByVal dwReserved As Integer) As Integer
    End Function
    Private Enum Flags
        INTERNET_CONNECTION_LAN = &H2
        INTERNET_CONNECTION_MODEM = 1
        INTERNET_CONNECTION_PROXY = &H4
        INTERNET_RAS_INSTALLED = &H10
    End Enum
    ''' <summary>
    ''' Values passed as dwFlags to InternetDial; IDialup defaults to the unattended option.
    ''' </summary>
    Public Enum DialUpOptions
        INTERNET_DIAL_UNATTENDED = &H8000
        INTERNET_DIAL_SHOW_OFFLINE = &H4000
        INTERNET_DIAL_FORCE_PROMPT = &H2000
    End Enum
    ''' <summary>
    ''' Gives the entry name a default value before any create or dial call overwrites it.
    ''' </summary>
    Sub New()
        _sEntryName = "IBPS2_dialup"
    End Sub
    'Cấu hình dial up
#Region " COMMUNICATION MODULE - CORE "
    Public Property sUserName() As String
        Get
            Return _sUserName
        End Get
        Set(ByVal Value As String)
            _sUserName = Value
        End Set
    End Property
    Public Property sPassword() As String
        Get
            Return _sPassword
        End Get
        Set(ByVal Value As String)
            _sPassword = Value
        End Set
    End Property
    Public Property sPhoneNum() As String
        Get
            Return _sPhoneNum
        End Get
        Set(ByVal Value As String)
            _sPhoneNum = Value
        End Set
    End Property
    Public Property sEntryName() As String
        Get
            Return _sEntryName
        End Get
        Set(ByVal Value As String)
            _sEntryName = Value
        End Set
    End Property

    ''' <summary>
    ''' Takes the entry name as an argument rather than reading _sEntryName, so it can query any
    ''' entry.
    ''' </summary>
    Public ReadOnly Property isConnect(ByVal sEntryName As String) As Boolean
        Get
            Return dun.Is_PPP_Connecting(sEntryName)
        End Get
    End Property
    Public Property iRedial() As Integer
        Get
            Return _iRedial
        End Get
        Set(ByVal value As Integer)
            _iRedial = value
        End Set
    End Property
    Public Function Dialup(ByVal sEntryName As String) As Boolean
        Return Dialup(sEntryName, _sUserName, _sPassword)
    End Function
    ''' <summary>
    ''' Stores the arguments into the shared fields before validating, so a failed call still leaves
    ''' them changed. Valid also checks _sPhoneNum, which this method does not set, so a phone
    ''' number must already have been assigned through sPhoneNum or one of the create methods.
    ''' </summary>
    Public Function Dialup(ByVal sEntryName As String, ByVal sUserName As String, ByVal sPassword As String) As Boolean
        Dim bOK, bIsConnect As Boolean
        Try
            _sEntryName = sEntryName
            _sUserName = sUserName
            _sPassword = sPassword
            If Not Valid() Then Exit Function
            bIsConnect = False
            ' Runs _iRedial + 1 attempts; for example _iRedial = 2 gives attempts 0, 1 and 2,
            ' stopping early at the first confirmed connection.
            For i As Integer = 0 To _iRedial
                bIsConnect = dun.Dial_PPP(_sEntryName, _sUserName, _sPassword)
                Me.hRasConn = dun.hRasConn
                Thread.Sleep(5)
                ' An attempt counts as connected only when Dial_PPP succeeds and the entry also
                ' reports as connecting.
                bIsConnect = bIsConnect And Me.isConnect(_sEntryName)
                If bIsConnect Then Exit For
                ' Hangs up after each failed attempt so the next attempt starts from a
                ' disconnected entry.
                Me.Hangup(_sEntryName)
            Next
            bOK = bIsConnect
            Return bOK
        Catch ex As Exception
            bOK = False
        End Try
    End Function
    Public Function Dialup1(ByVal sEntryName As String) As Boolean
        Dim bOK As Boolean
        Dim i As Integer = 0
        Dim iProcessID As Integer
        ' Runs rasdial hidden and waits up to 1000 ms for it; QuoteArg drops empty arguments, so
        ' missing credentials leave rasdial with only the entry name.
        iProcessID = Shell("rasdial " & QuoteArg(sEntryName) & " " & QuoteArg(_sUserName) & " " & QuoteArg(_sPassword), AppWinStyle.Hide, True, 1000)
        'Delay 10 seconds
        Do Until bOK
            i = i + 1
            bOK = Me.isConnect(sEntryName)
            ' Polls up to 101 times with 100 ms pauses, so the wait after rasdial is bounded at
            ' roughly ten seconds.
            If bOK Or (i > 100) Then Exit Do
            System.Threading.Thread.Sleep(100)
        Loop
        Return bOK
    End Function
    Public Function Hangup(ByVal sEntryName As String) As Boolean
        ' Succeeds only when the disconnect call reports success and the entry no longer reports
        ' as connected afterwards.
        Return dun.Disconnect_PPP(sEntryName) And Not Me.isConnect(sEntryName)
    End Function
    Public Function Hangup1(ByVal sEntryName As String) As Boolean
        ' Starts rasdial without waiting, so the loop below polls isConnect for up to about ten
        ' seconds (101 checks, 100 ms apart) until the entry drops.
        Dim iProcessID As Integer = Shell("rasdial " & QuoteArg(sEntryName) & " /DISCONNECT", AppWinStyle.Hide)
        Dim bOK As Boolean = True
        Dim i As Integer = 0
        Do While bOK
            i = i + 1
            bOK = Me.isConnect(sEntryName)
            'Delay 10 seconds 
            If (Not bOK) Or (i > 100) Then Exit Do
            Thread.Sleep(100)
        Loop
        Return bOK
    End Function
    Private Shared Function QuoteArg(ByVal sValue As String) As String
        ' Empty values yield an empty string instead of a pair of quotes.
        If sValue = "" Then Return ""
        ' Embedded quotes are removed rather than escaped, then the value is wrapped; for example
        ' ab"c becomes "abc".
        Return """" & sValue.Replace("""", "") & """"
    End Function
    ''' <summary>
    ''' Any exception from the component is swallowed and the method returns False.
    ''' </summary>
    Public Function HangupAll() As Boolean
        Dim bOK As Boolean
        Try
            bOK = dun.Disconnect_PPP_Connection_ALL()
            Return bOK
        Catch ex As Exception
            bOK = False
        End Try

    End Function
    Public Function GetDuration(ByVal sEntryName As String) As Boolean
        dun.Get_PPP_Duration(sEntryName)
        Dim bOK As Boolean
        Return bOK
    End Function
    Public Function GetRXByte(ByVal sEntryName As String) As Boolean
        dun.Get_PPP_RXByte(sEntryName)
        Dim bOK As Boolean
        Return bOK
    End Function
    Public Function GetTXByte(ByVal sEntryName As String) As Boolean
        dun.Get_PPP_TXByte(sEntryName)
        Dim bOK As Boolean
        Return bOK
    End Function
    Public Function Get_Status(ByVal sEntryName As String) As Boolean
        dun.Get_PPP_Status(sEntryName)
        Dim bOK As Boolean
        Return bOK
    End Function
    ''' <summary>
    ''' These variants pass the handle saved by the last Dialup call along with the entry name.
    ''' </summary>
    Public Function GetDuration1(ByVal sEntryName As String) As Boolean
        dun.Get_PPP_Duration1(sEntryName, CInt(hRasConn))
        Dim bOK As Boolean
        Return bOK
    End Function
    Public Function GetRXByte1(ByVal sEntryName As String) As Boolean
        dun.Get_PPP_RXByte1(sEntryName, CInt(hRasConn))
        Dim bOK As Boolean
        Return bOK
    End Function
    Public Function GetTXByte1(ByVal sEntryName As String) As Boolean
        dun.Get_PPP_TXByte1(sEntryName, CInt(hRasConn))
        Dim bOK As Boolean
        Return bOK
    End Function
    Public Function Get_Status1(ByVal sEntryName As String) As Boolean
        dun.Get_PPP_Status1(sEntryName, CInt(hRasConn))
        Dim bOK As Boolean
        Return bOK
    End Function
    Public Function IDialup(ByVal sEntryName As String, Optional ByVal DialUpOption As DialUpOptions = DialUpOptions.INTERNET_DIAL_UNATTENDED) As Boolean
        Dim Ok As Integer
        Dim bOK As Boolean
        Ok = InternetDial(Nothing, sEntryName, DialUpOption, mlConnection, 0)
        Return bOK
    End Function

    ''' <summary>
    ''' VB treats a non-zero mlConnection as True, so nothing is hung up when no InternetDial handle
    ''' was recorded.
    ''' </summary>
    Public Function IHangup() As Boolean
        If mlConnection Then 'is connection active? 
            Dim ok As Integer
            ok = InternetHangUp(mlConnection, 0)
            If ok = 0 Then mlConnection = 0 ' InternetHangUp returns 0 (ERROR_SUCCESS) on success
            Return ok <> 0
        End If
    End Function
    ''' <summary>
    ''' Exceptions are swallowed and leave bOK at False.
    ''' </summary>
    Public Function DelEntryName(ByVal sEntryName As String) As Boolean
        Dim bOK As Boolean
        Try
            bOK = dun.Delete_PPP_Connection(sEntryName)
        Catch ex As Exception

        End Try
        Return bOK
    End Function
    ''' <summary>
    ''' hàm tạo bản ghi Dialup
    ''' </summary>
    ''' <param name="sEntryName">Entry name</param>
    ''' <param name="sPhoneNumber">Số đt</param>
    ''' <param name="sUsername">UserName</param>
    ''' <param name="sPassword">Mật khẩu</param>
    ''' <param name="sDevice">Thiết bị</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateEntryName_new(ByVal sEntryName As String, ByVal sPhoneNumber As String, ByVal sUsername As String, ByVal sPassword As String, ByVal sDevice As String) As Boolean
        Dim bOK As Boolean
        'lưu lại danh sách cấu hình
        Dim strOSName As String

        ' A validation failure or a blank device exits the Try with the default False; a null
        ' sDevice throws instead and reaches the Catch.
        Try
            _sUserName = sUsername
            _sPassword = sPassword
            _sPhoneNum = sPhoneNumber
            _sEntryName = sEntryName
            If Not Valid() Then Exit Function
            If sDevice.Trim.Length <= 0 Then Exit Function
            'kiểm tra phiên bản window đang sử dụng
            strOSName = dun.fOSName
            ' Compares case-insensitively against "WinXP"; any other OS name takes the
            ' Create_PPP_Connection1 path.
            If strOSName.ToLower = "WinXP".ToLower Then
                'phiên xản window XP thì có thể sử dụng thông số tham số kiểu cũ, cũng có thể sử dụng thêm thông số mở rộng 
                bOK = CreateEntryName(sEntryName, sPhoneNum, sUsername, sPassword, 1, 1, sDevice, 0, 0, "", 0, "", "", 0, "", "")
            Else
                'nếu dùng window 7
                bOK = dun.Create_PPP_Connection1(sEntryName, sPhoneNum, sUsername, sPassword, sDevice)
            End If

        Catch ex As Exception
            ' Any exception in the Try, including one from fOSName or the XP path, retries
            ' creation through Create_PPP_Connection1 rather than returning False.
            bOK = dun.Create_PPP_Connection1(sEntryName, sPhoneNum, sUsername, sPassword, sDevice)
        End Try
        Return bOK
    End Function

    ''' <summary>
    ''' Sets the shared fields and validates them before passing every option unchanged to
    ''' Create_PPP_Connection; exceptions are swallowed and give False.
    ''' </summary>
    Public Function CreateEntryName(ByVal sEntryName As String, ByVal sPhoneNumber As String, ByVal sUsername As String, ByVal sPassword As String, Optional ByVal dwRasType As Dialup.RasType = RasType.RASET_Phone, Optional ByVal DialVpnStrategy As Dialup.VpnStrategy = VpnStrategy.VS_Default, Optional ByVal sDeviceName As String = "Standard Modem", Optional ByVal sDeviceType As Dialup.RASDT_TYPE = RASDT_TYPE.RASDT_Modem, Optional ByVal sUseIP As Long = 0, Optional ByVal sIPAddr As String = "", Optional ByVal sUseDNS As Long = 0, Optional ByVal sDNS1 As String = "", Optional ByVal sDNS2 As String = "", Optional ByVal sUseDialRules As Long = 0, Optional ByVal sCountryID As String = "", Optional ByVal sAreaCode As String = "") As Boolean
        Dim bOK As Boolean
        'lưu lại danh sách cấu hình

        Try
            _sUserName = sUsername
            _sPassword = sPassword
            _sPhoneNum = sPhoneNumber
            _sEntryName = sEntryName
            If Not Valid() Then Exit Function
            bOK = dun.Create_PPP_Connection(sEntryName, dwRasType, DialVpnStrategy, sPhoneNum, sUsername, sPassword, sDeviceName, sDeviceType, sUseIP, sIPAddr, sUseDNS, sDNS1, sDNS2, sUseDialRules, sCountryID, sAreaCode)
        Catch ex As Exception

        End Try
        Return bOK
    End Function
    ''' <summary>
    ''' Same field setup as CreateEntryName, but requires a non-blank device name and uses the
    ''' shorter Create_PPP_Connection1 call.
    ''' </summary>
    Public Function CreateEntryName1(ByVal sEntryName As String, ByVal sPhoneNumber As String, ByVal sUsername As String, ByVal sPassword As String, ByVal sDevice As String) As Boolean
        Dim bOK As Boolean
        'lưu lại danh sách cấu hình

        Try
            _sUserName = sUsername
            _sPassword = sPassword
            _sPhoneNum = sPhoneNumber
            _sEntryName = sEntryName
            If Not Valid() Then Exit Function
            If sDevice.Trim.Length <= 0 Then Exit Function
            bOK = dun.Create_PPP_Connection1(sEntryName, sPhoneNum, sUsername, sPassword, sDevice)
        Catch ex As Exception
            bOK = False
        End Try
        Return bOK
    End Function
    'Check Valid information of DialUp and connection information
    Public Function Valid() As Boolean
        ' Checks run in a fixed order and stop at the first empty field, showing a modal message
        ' box that asks the user to re-enter that one field, so every create and dial method that
        ' calls this can pop up UI.
        If _sEntryName = "" Then
            MsgBox("Hãy nhập mới thông tin EntryName")
            Return False
        End If
        If _sPassword = "" Then
            MsgBox("Hãy nhập mới thông tin Password")
            Return False
        End If
        If _sUserName = "" Then
            MsgBox("Hãy nhập mới thông tin UserName")
            Return False
        End If
        If _sPhoneNum = "" Then
            MsgBox("Hãy nhập mới thông tin PhoneNumber")
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' lấy danh sách kết nối đã tạo
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListEntry() As String()
        'lưu lại danh sách cấu hình
        Dim arrLstEntries As String() = Nothing
        ' Any return of 0 or more counts as success and hands back the array filled by
        ' LGetEntries; a negative result gives Nothing.
        If dun.LGetEntries(arrLstEntries) > -1 Then
            Return arrLstEntries
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' lấy danh sách thiết bị vật lý
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListDevice() As String()
        Dim arrLstDevice As String() = Nothing
        ' Same convention as GetListEntry: a non-negative result means success, otherwise Nothing.
        If dun.LGetDevices(arrLstDevice) > -1 Then
            Return arrLstDevice
        End If
        Return Nothing
    End Function
#End Region

#End Region


End Class
