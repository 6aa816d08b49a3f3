''' <summary>
''' A time zone the program can make current for itself: frmCommunication_Load puts the bank's
''' zone in force whatever the machine is set to. Ids are the Windows names the program uses; a
''' machine that names its zones otherwise (IANA) is looked up through the matching name.
''' </summary>
Public Class TimeZoneInfo
    ' Windows zone name -> IANA name (CLDR windowsZones), for the zones the program names.
    Private Shared ReadOnly _ianaNames As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"SE Asia Standard Time", "Asia/Bangkok"}}
    Private Shared _current As TimeZoneInfo
    Private ReadOnly _id As String
    Private ReadOnly _zone As System.TimeZoneInfo

    ''' <summary>Throws TimeZoneNotFoundException when the machine knows no such zone.</summary>
    Public Sub New(ByVal sId As String)
        _id = sId
        Try
            _zone = System.TimeZoneInfo.FindSystemTimeZoneById(sId)
        Catch ex As TimeZoneNotFoundException
            If Not _ianaNames.ContainsKey(sId) Then Throw
            _zone = System.TimeZoneInfo.FindSystemTimeZoneById(_ianaNames(sId))
        End Try
    End Sub

    Private Sub New(ByVal zone As System.TimeZoneInfo)
        _id = zone.Id
        _zone = zone
    End Sub

    Public ReadOnly Property Id() As String
        Get
            Return _id
        End Get
    End Property

    Public ReadOnly Property DisplayName() As String
        Get
            Return _zone.DisplayName
        End Get
    End Property

    ''' <summary>
    ''' The zone local times (Now) of this program are in. Setting it puts the zone in force for
    ''' the process (through TZ where the runtime reads it).
    ''' </summary>
    Public Shared Property CurrentTimeZone() As TimeZoneInfo
        Get
            If _current Is Nothing Then Return New TimeZoneInfo(System.TimeZoneInfo.Local)
            Return _current
        End Get
        Set(ByVal value As TimeZoneInfo)
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                Environment.SetEnvironmentVariable("TZ", value._zone.Id)
            End If
            System.TimeZoneInfo.ClearCachedData()
            _current = value
        End Set
    End Property
End Class
