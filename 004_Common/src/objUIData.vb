''' <summary>
''' Carries one data payload together with routing, error and option codes and some length and count
''' bookkeeping. Setting DATA also records its length in MSG_LEN. MSG_COUNT starts at 1, and
''' MSG_TOTAL_LEN keeps only what is assigned to it; it is never derived from the other fields.
''' </summary>
Public Class objUIData
#Region "Declared"
    Private Dim _ROUTING_CODE As String = ""
    Public Property ROUTING_CODE() As String
        Get
            ROUTING_CODE = _ROUTING_CODE
        End Get
        Set(ByVal Value As String)
            _ROUTING_CODE = Value
        End Set
    End Property
    Private Dim _ERROR_CODE As String = ""

    Public Property ERROR_CODE() As String
        Get
            ERROR_CODE = _ERROR_CODE
        End Get
        Set(ByVal Value As String)
            _ERROR_CODE = Value
        End Set
    End Property

    Private Dim _OPTION_CODE As String = ""

    Public Property OPTION_CODE() As String
        Get
            OPTION_CODE = _OPTION_CODE
        End Get
        Set(ByVal Value As String)
            _OPTION_CODE = Value
        End Set
    End Property
    Private Dim _DATA As String = ""
    Public Property DATA() As String
        Get
            DATA = _DATA
        End Get
        Set(ByVal Value As String)
            ' Keeps MSG_LEN in step with the payload, so "ABC" gives 3; a Nothing value is stored
            ' first and then throws on Length.
            _DATA = Value
            _MSG_LEN = Value.Length
        End Set
    End Property
    Private _MSG_LEN As Integer

    ''' <summary>
    ''' Can be set on its own, after which it no longer matches DATA's length until DATA is set
    ''' again.
    ''' </summary>
    Public Property MSG_LEN() As Integer
        Get
            MSG_LEN = _MSG_LEN
        End Get
        Set(ByVal Value As Integer)
            _MSG_LEN = Value
        End Set
    End Property
    Private _MSG_COUNT As Integer = 1

    Public Property MSG_COUNT() As Integer
        Get
            MSG_COUNT = _MSG_COUNT
        End Get
        Set(ByVal Value As Integer)
            _MSG_COUNT = Value
        End Set
    End Property
    ''' <summary>
    ''' Not computed here; it holds only the value callers assign.
    ''' </summary>
    Private _MSG_TOTAL_LEN As Integer

    Public Property MSG_TOTAL_LEN() As Integer
        Get
            MSG_TOTAL_LEN = _MSG_TOTAL_LEN
        End Get
        Set(ByVal Value As Integer)
            _MSG_TOTAL_LEN = Value
        End Set
    End Property
#End Region

End Class
