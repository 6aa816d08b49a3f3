' Stands in for Interop.Dialup.dll, the interop assembly of the dial-up modem library LDialup.dll
' (RAS phone-book entries and PPP connections), which can't be had here. A plain stand-in: it keeps
' the phone-book entries and the connections of this process in memory; the one device it offers is
' the stand-in modem itself. Nothing is dialled: a connection stands for the line, with no traffic.
Imports System
Imports System.Collections.Generic

Namespace Dialup

    ''' <summary>
    ''' Phone-book entries and live connections sit in two dictionaries keyed by entry name,
    ''' ignoring case, which every instance shares behind one lock, while hRasConn belongs to each
    ''' instance. An entry must first be added through either create call, which accepts only the
    ''' one device name and, for the extended form, only a phone entry on a modem, and ignores the
    ''' IP, DNS and dialling-rule settings. Dialling an entry gives it a handle from a shared
    ''' counter that rises by one each time (1, 2, ...), or keeps its handle if the entry is already
    ''' connected, and copies that handle into this instance's hRasConn. The overloads that take a
    ''' handle answer only when that handle matches the entry's current connection, and byte counts
    ''' are always 0. Deleting an entry also drops its connection, but disconnecting leaves hRasConn
    ''' unchanged.
    ''' </summary>
    Public Enum RasType
        RASET_Phone = 1
        RASET_Vpn = 2
        RASET_Direct = 3
        RASET_Internet = 4
        RASET_Broadband = 5
    End Enum

    Public Enum VpnStrategy
        VS_Default = 0
        VS_PptpOnly = 1
        VS_PptpFirst = 2
        VS_L2tpOnly = 3
        VS_L2tpFirst = 4
    End Enum

    Public Enum RASDT_TYPE
        RASDT_Modem = 0
        RASDT_Isdn = 1
        RASDT_X25 = 2
        RASDT_Vpn = 3
        RASDT_Pad = 4
        RASDT_Generic = 5
        RASDT_Serial = 6
        RASDT_FrameRelay = 7
        RASDT_Atm = 8
        RASDT_Sonet = 9
        RASDT_SW56 = 10
        RASDT_Irda = 11
        RASDT_Parallel = 12
        RASDT_PPPoE = 13
    End Enum

    Public Interface LDialup
        ReadOnly Property hRasConn() As Integer
        ReadOnly Property fOSName() As String
        Function Is_PPP_Connecting(ByVal sEntryName As String) As Boolean
        Function Dial_PPP(ByVal sEntryName As String, ByVal sUserName As String, ByVal sPassword As String) As Boolean
        Function Disconnect_PPP(ByVal sEntryName As String) As Boolean
        Function Disconnect_PPP_Connection_ALL() As Boolean
        Function Get_PPP_Duration(ByVal sEntryName As String) As Integer
        Function Get_PPP_RXByte(ByVal sEntryName As String) As Integer
        Function Get_PPP_TXByte(ByVal sEntryName As String) As Integer
        Function Get_PPP_Status(ByVal sEntryName As String) As String
        Function Get_PPP_Duration1(ByVal sEntryName As String, ByVal hConn As Integer) As Integer
        Function Get_PPP_RXByte1(ByVal sEntryName As String, ByVal hConn As Integer) As Integer
        Function Get_PPP_TXByte1(ByVal sEntryName As String, ByVal hConn As Integer) As Integer
        Function Get_PPP_Status1(ByVal sEntryName As String, ByVal hConn As Integer) As String
        Function Delete_PPP_Connection(ByVal sEntryName As String) As Boolean
        Function Create_PPP_Connection1(ByVal sEntryName As String, ByVal sPhoneNumber As String, ByVal sUserName As String, ByVal sPassword As String, ByVal sDeviceName As String) As Boolean
        Function Create_PPP_Connection(ByVal sEntryName As String, ByVal dwRasType As RasType, ByVal DialVpnStrategy As VpnStrategy, ByVal sPhoneNumber As String, ByVal sUserName As String, ByVal sPassword As String, ByVal sDeviceName As String, ByVal sDeviceType As RASDT_TYPE, ByVal sUseIP As Long, ByVal sIPAddr As String, ByVal sUseDNS As Long, ByVal sDNS1 As String, ByVal sDNS2 As String, ByVal sUseDialRules As Long, ByVal sCountryID As String, ByVal sAreaCode As String) As Boolean
        Function LGetEntries(ByRef arrEntries As String()) As Integer
        Function LGetDevices(ByRef arrDevices As String()) As Integer
    End Interface

    Public Class LDialupClass
        Implements LDialup

        ''' <summary>The one device of this stand-in.</summary>
        Public Const DEVICE_NAME As String = "Stand-in Modem"

        Private Class Entry
            Public PhoneNumber, UserName, Password, DeviceName As String
        End Class

        Private Class Connection
            Public Handle As Integer
            Public Started As DateTime
        End Class

        ' Phone book and connections are the machine's, so every instance shares them.
        Private Shared ReadOnly _entries As New Dictionary(Of String, Entry)(StringComparer.OrdinalIgnoreCase)
        Private Shared ReadOnly _connections As New Dictionary(Of String, Connection)(StringComparer.OrdinalIgnoreCase)
        Private Shared _lastHandle As Integer = 0
        Private Shared ReadOnly _lock As New Object
        Private _hRasConn As Integer

        Public ReadOnly Property hRasConn() As Integer Implements LDialup.hRasConn
            Get
                Return _hRasConn
            End Get
        End Property

        Public ReadOnly Property fOSName() As String Implements LDialup.fOSName
            Get
                Dim os As OperatingSystem = Environment.OSVersion
                If os.Platform = PlatformID.Win32NT AndAlso os.Version.Major = 5 AndAlso os.Version.Minor >= 1 Then Return "WinXP"
                Return os.Platform.ToString() & " " & os.Version.ToString()
            End Get
        End Property

        Public Function Is_PPP_Connecting(ByVal sEntryName As String) As Boolean Implements LDialup.Is_PPP_Connecting
            SyncLock _lock
                Return sEntryName IsNot Nothing AndAlso _connections.ContainsKey(sEntryName)
            End SyncLock
        End Function

        ''' <summary>Connects an entry of the phone book; an unknown entry does not connect.</summary>
        Public Function Dial_PPP(ByVal sEntryName As String, ByVal sUserName As String, ByVal sPassword As String) As Boolean Implements LDialup.Dial_PPP
            SyncLock _lock
                If sEntryName Is Nothing OrElse Not _entries.ContainsKey(sEntryName) Then Return False
                Dim conn As Connection = Nothing
                If Not _connections.TryGetValue(sEntryName, conn) Then
                    _lastHandle += 1
                    conn = New Connection With {.Handle = _lastHandle, .Started = DateTime.Now}
                    _connections(sEntryName) = conn
                End If
                _hRasConn = conn.Handle
                Return True
            End SyncLock
        End Function

        Public Function Disconnect_PPP(ByVal sEntryName As String) As Boolean Implements LDialup.Disconnect_PPP
            SyncLock _lock
                If sEntryName Is Nothing Then Return False
                Return _connections.Remove(sEntryName)
            End SyncLock
        End Function

        Public Function Disconnect_PPP_Connection_ALL() As Boolean Implements LDialup.Disconnect_PPP_Connection_ALL
            SyncLock _lock
                _connections.Clear()
                Return True
            End SyncLock
        End Function

        ''' <summary>Seconds the entry has been connected, 0 when it is not.</summary>
        Public Function Get_PPP_Duration(ByVal sEntryName As String) As Integer Implements LDialup.Get_PPP_Duration
            SyncLock _lock
                Dim conn As Connection = Nothing
                If sEntryName Is Nothing OrElse Not _connections.TryGetValue(sEntryName, conn) Then Return 0
                Return CInt((DateTime.Now - conn.Started).TotalSeconds)
            End SyncLock
        End Function

        ''' <summary>Nothing goes over the stand-in line.</summary>
        Public Function Get_PPP_RXByte(ByVal sEntryName As String) As Integer Implements LDialup.Get_PPP_RXByte
            Return 0
        End Function

        Public Function Get_PPP_TXByte(ByVal sEntryName As String) As Integer Implements LDialup.Get_PPP_TXByte
            Return 0
        End Function

        Public Function Get_PPP_Status(ByVal sEntryName As String) As String Implements LDialup.Get_PPP_Status
            Return If(Is_PPP_Connecting(sEntryName), "Connected", "Disconnected")
        End Function

        Private Function IsHandle(ByVal sEntryName As String, ByVal hConn As Integer) As Boolean
            SyncLock _lock
                Dim conn As Connection = Nothing
                Return sEntryName IsNot Nothing AndAlso _connections.TryGetValue(sEntryName, conn) AndAlso conn.Handle = hConn
            End SyncLock
        End Function

        Public Function Get_PPP_Duration1(ByVal sEntryName As String, ByVal hConn As Integer) As Integer Implements LDialup.Get_PPP_Duration1
            Return If(IsHandle(sEntryName, hConn), Get_PPP_Duration(sEntryName), 0)
        End Function

        Public Function Get_PPP_RXByte1(ByVal sEntryName As String, ByVal hConn As Integer) As Integer Implements LDialup.Get_PPP_RXByte1
            Return 0
        End Function

        Public Function Get_PPP_TXByte1(ByVal sEntryName As String, ByVal hConn As Integer) As Integer Implements LDialup.Get_PPP_TXByte1
            Return 0
        End Function

        Public Function Get_PPP_Status1(ByVal sEntryName As String, ByVal hConn As Integer) As String Implements LDialup.Get_PPP_Status1
            Return If(IsHandle(sEntryName, hConn), "Connected", "Disconnected")
        End Function

        Public Function Delete_PPP_Connection(ByVal sEntryName As String) As Boolean Implements LDialup.Delete_PPP_Connection
            SyncLock _lock
                If sEntryName Is Nothing Then Return False
                _connections.Remove(sEntryName)
                Return _entries.Remove(sEntryName)
            End SyncLock
        End Function

        ''' <summary>Adds or replaces a phone-book entry on a known device.</summary>
        Public Function Create_PPP_Connection1(ByVal sEntryName As String, ByVal sPhoneNumber As String, ByVal sUserName As String, ByVal sPassword As String, ByVal sDeviceName As String) As Boolean Implements LDialup.Create_PPP_Connection1
            If String.IsNullOrEmpty(sEntryName) OrElse String.IsNullOrEmpty(sPhoneNumber) Then Return False
            If Not String.Equals(sDeviceName, DEVICE_NAME, StringComparison.OrdinalIgnoreCase) Then Return False
            SyncLock _lock
                _entries(sEntryName) = New Entry With {.PhoneNumber = sPhoneNumber, .UserName = sUserName, .Password = sPassword, .DeviceName = DEVICE_NAME}
            End SyncLock
            Return True
        End Function

        ''' <summary>The extended form: only a phone entry on a modem can be had here.</summary>
        Public Function Create_PPP_Connection(ByVal sEntryName As String, ByVal dwRasType As RasType, ByVal DialVpnStrategy As VpnStrategy, ByVal sPhoneNumber As String, ByVal sUserName As String, ByVal sPassword As String, ByVal sDeviceName As String, ByVal sDeviceType As RASDT_TYPE, ByVal sUseIP As Long, ByVal sIPAddr As String, ByVal sUseDNS As Long, ByVal sDNS1 As String, ByVal sDNS2 As String, ByVal sUseDialRules As Long, ByVal sCountryID As String, ByVal sAreaCode As String) As Boolean Implements LDialup.Create_PPP_Connection
            If dwRasType <> RasType.RASET_Phone OrElse sDeviceType <> RASDT_TYPE.RASDT_Modem Then Return False
            Return Create_PPP_Connection1(sEntryName, sPhoneNumber, sUserName, sPassword, sDeviceName)
        End Function

        ''' <summary>Fills the names of the phone-book entries; returns their count.</summary>
        Public Function LGetEntries(ByRef arrEntries As String()) As Integer Implements LDialup.LGetEntries
            SyncLock _lock
                arrEntries = New List(Of String)(_entries.Keys).ToArray()
                Return arrEntries.Length
            End SyncLock
        End Function

        ''' <summary>Fills the names of the devices; returns their count.</summary>
        Public Function LGetDevices(ByRef arrDevices As String()) As Integer Implements LDialup.LGetDevices
            arrDevices = New String() {DEVICE_NAME}
            Return arrDevices.Length
        End Function
    End Class

End Namespace
