''' <summary>
''' Holds the fields of one protocol message and serializes them into fixed-width text. Each builder
''' appends fields in a fixed order and pads each one to its own width. It then signs the leading
''' part through ibps_Sign_Message and appends the signature padded to 200 characters. Fields are
''' set through the properties or with setValue, which resets most of them at once; Ikey_Serial and
''' isValidIkey are outside setValue and are set through properties before signing. The connection
''' type passed to the constructor selects the layout that getMessage_Connect uses. PadRight never
''' truncates, so an over-long value shifts every later field.
''' </summary>
Public Class objMESSAGE
#Region "Declare"
    ''' <summary>
    ''' String fields without an initializer start as Nothing. A builder that calls PadRight on one
    ''' throws NullReferenceException, which getMessage_Connect lets escape and the other builders
    ''' turn into an empty result.
    ''' </summary>
    Private Dim _SYS_TYPE As String
    Private Dim _MSG_TYPE As String
    Private Dim _TR_TYPE As String
    Private Dim _STATUS_CODE As String
    Private Dim _TR_DATE As String
    Private Dim _SEND_TIME As String
    Private Dim _O_CI_CODE As String
    Private Dim _O_CI_ID As String
    Private Dim _O_RPC_ID As String
    Private Dim _MSG_NO As String
    Private Dim _TR_CRT_TIME As String
    Private Dim _FILE_NAME As String
    Private Dim _CI_ID As String
    Private Dim _CI_CODE As String
    Private Dim _TAD_ID As String
    Private Dim _TAD_NAME As String
    Private Dim _TAD_IP As String
    Private Dim _TAD_MAC As String
    ''' <summary>
    ''' Overwritten by each builder that signs; only the OP, SCC and default connect layouts send
    ''' whatever value it already holds.
    ''' </summary>
    Private Dim _E_SIGN As String
    Private Dim _USER_ID As String
    Private Dim _USER_PWD As String
    ''' <summary>
    ''' The only numeric field; getMessageStartSession right-aligns it in six characters instead of
    ''' left-aligning it.
    ''' </summary>
    Private Dim _CI_URCODE As Long
    Private Dim _CI_VERSION As String
    ''' <summary>
    ''' Starts as an empty string, so padding it works even before setValue or the property assigns
    ''' it.
    ''' </summary>
    Private Dim _SESSION_KEY As String = ""
    Private Dim _RES_CODE As String = ""
    Private Dim _RESPONSE_TIME As String
    Private Dim _OPTION_CODE As String
    Private Dim _CONNECT_TYPE As String
    ''' <summary>
    ''' Passed to ibps_Sign_Message together with _isValidIkey each time a builder signs; setValue
    ''' changes neither.
    ''' </summary>
    Private Dim _Ikey_Serial As String
    Private Dim _isValidIkey As Boolean
    ''' <summary>
    ''' Not part of any serialized layout and not reset by setValue.
    ''' </summary>
    Private Dim _ERROR_CODE As String

    Public Property ERROR_CODE() As String
        Get
            ERROR_CODE = _ERROR_CODE
        End Get
        Set(ByVal Value As String)
            _ERROR_CODE = Value
        End Set
    End Property
    Public Property CONNECT_TYPE() As String
        Get
            CONNECT_TYPE = _CONNECT_TYPE
        End Get
        Set(ByVal Value As String)
            _CONNECT_TYPE = Value
        End Set
    End Property

    Public Property SYS_TYPE() As String
        Get
            SYS_TYPE = _SYS_TYPE
        End Get
        Set(ByVal Value As String)
            _SYS_TYPE = Value
        End Set
    End Property

    Public Property MSG_TYPE() As String
        Get
            MSG_TYPE = _MSG_TYPE
        End Get
        Set(ByVal Value As String)
            _MSG_TYPE = Value
        End Set
    End Property

    Public Property TR_TYPE() As String
        Get
            TR_TYPE = _TR_TYPE
        End Get
        Set(ByVal Value As String)
            _TR_TYPE = Value
        End Set
    End Property
    Public Property STATUS_CODE() As String
        Get
            STATUS_CODE = _STATUS_CODE
        End Get
        Set(ByVal Value As String)
            _STATUS_CODE = Value
        End Set
    End Property

    Public Property TR_DATE() As String
        Get
            TR_DATE = _TR_DATE
        End Get
        Set(ByVal Value As String)
            _TR_DATE = Value
        End Set
    End Property

    Public Property SEND_TIME() As String
        Get
            SEND_TIME = _SEND_TIME
        End Get
        Set(ByVal Value As String)
            _SEND_TIME = Value
        End Set
    End Property

    Public Property O_CI_CODE() As String
        Get
            O_CI_CODE = _O_CI_CODE
        End Get
        Set(ByVal Value As String)
            _O_CI_CODE = Value
        End Set
    End Property

    Public Property O_CI_ID() As String
        Get
            O_CI_ID = _O_CI_ID
        End Get
        Set(ByVal Value As String)
            _O_CI_ID = Value
        End Set
    End Property

    Public Property O_RPC_ID() As String
        Get
            O_RPC_ID = _O_RPC_ID
        End Get
        Set(ByVal Value As String)
            _O_RPC_ID = Value
        End Set
    End Property

    Public Property MSG_NO() As String
        Get
            MSG_NO = _MSG_NO
        End Get
        Set(ByVal Value As String)
            _MSG_NO = Value
        End Set
    End Property

    Public Property TR_CRT_TIME() As String
        Get
            TR_CRT_TIME = _TR_CRT_TIME
        End Get
        Set(ByVal Value As String)
            _TR_CRT_TIME = Value
        End Set
    End Property

    Public Property CI_ID() As String
        Get
            CI_ID = _CI_ID
        End Get
        Set(ByVal Value As String)
            _CI_ID = Value
        End Set
    End Property

    Public Property CI_CODE() As String
        Get
            CI_CODE = _CI_CODE
        End Get
        Set(ByVal Value As String)
            _CI_CODE = Value
        End Set
    End Property

    Public Property TAD_ID() As String
        Get
            TAD_ID = _TAD_ID
        End Get
        Set(ByVal Value As String)
            _TAD_ID = Value
        End Set
    End Property

    Public Property TAD_NAME() As String
        Get
            TAD_NAME = _TAD_NAME
        End Get
        Set(ByVal Value As String)
            _TAD_NAME = Value
        End Set
    End Property

    Public Property TAD_IP() As String
        Get
            TAD_IP = _TAD_IP
        End Get
        Set(ByVal Value As String)
            _TAD_IP = Value
        End Set
    End Property

    Public Property TAD_MAC() As String
        Get
            TAD_MAC = _TAD_MAC
        End Get
        Set(ByVal Value As String)
            _TAD_MAC = Value
        End Set
    End Property

    Public Property E_SIGN() As String
        Get
            E_SIGN = _E_SIGN
        End Get
        Set(ByVal Value As String)
            _E_SIGN = Value
        End Set
    End Property

    Public Property USER_ID() As String
        Get
            USER_ID = _USER_ID
        End Get
        Set(ByVal Value As String)
            _USER_ID = Value
        End Set
    End Property

    Public Property USER_PWD() As String
        Get
            USER_PWD = _USER_PWD
        End Get
        Set(ByVal Value As String)
            _USER_PWD = Value
        End Set
    End Property

    Public Property CI_URCODE() As Long
        Get
            CI_URCODE = _CI_URCODE
        End Get
        Set(ByVal Value As Long)
            _CI_URCODE = Value
        End Set
    End Property

    Public Property CI_VERSION() As String
        Get
            CI_VERSION = _CI_VERSION
        End Get
        Set(ByVal Value As String)
            _CI_VERSION = Value
        End Set
    End Property

    Public Property SESSION_KEY() As String
        Get
            SESSION_KEY = _SESSION_KEY
        End Get
        Set(ByVal Value As String)
            _SESSION_KEY = Value
        End Set
    End Property

    Public Property RES_CODE() As String
        Get
            RES_CODE = _RES_CODE
        End Get
        Set(ByVal Value As String)
            _RES_CODE = Value
        End Set
    End Property

    Public Property RESPONSE_TIME() As String
        Get
            RESPONSE_TIME = _RESPONSE_TIME
        End Get
        Set(ByVal Value As String)
            _RESPONSE_TIME = Value
        End Set
    End Property

    Public Property OPTION_CODE() As String
        Get
            OPTION_CODE = _OPTION_CODE
        End Get
        Set(ByVal Value As String)
            _OPTION_CODE = Value
        End Set
    End Property
    Public Property Ikey_Serial() As String
        Get
            Ikey_Serial = _Ikey_Serial
        End Get
        Set(ByVal Value As String)
            _Ikey_Serial = Value
        End Set
    End Property
    Public Property FILE_NAME() As String
        Get
            FILE_NAME = _FILE_NAME
        End Get
        Set(ByVal Value As String)
            _FILE_NAME = Value
        End Set
    End Property
    ''' <summary>
    ''' Forced True by the OP, SCC and default connect layouts, which do not sign.
    ''' </summary>
    Public Property isValidIkey() As Boolean
        Get
            isValidIkey = _isValidIkey
        End Get
        Set(ByVal Value As Boolean)
            _isValidIkey = Value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' The connection type can be changed later through CONNECT_TYPE; getMessage_Connect calls
    ''' ToUpper on it, so a Nothing value makes that call throw.
    ''' </summary>
    Public Sub New(ByVal sConnect_Type As String)
        _CONNECT_TYPE = sConnect_Type
    End Sub
    ''' <summary>
    ''' Assigns every listed field in one call, so an omitted argument resets its field to "" (or 0
    ''' for CI_URCODE) instead of keeping the earlier value; named arguments such as sMSG_TYPE:=
    ''' pick the fields to fill. CONNECT_TYPE, Ikey_Serial, isValidIkey and ERROR_CODE stay
    ''' untouched.
    ''' </summary>
    Public Sub setValue(Optional ByVal sSYS_TYPE As String = "" _
    , Optional ByVal sMSG_TYPE As String = "" _
    , Optional ByVal sTR_TYPE As String = "" _
    , Optional ByVal sSTATUS_CODE As String = "" _
    , Optional ByVal sTR_DATE As String = "" _
    , Optional ByVal sSEND_TIME As String = "" _
    , Optional ByVal sO_CI_CODE As String = "" _
    , Optional ByVal sO_CI_ID As String = "" _
    , Optional ByVal sO_RPC_ID As String = "" _
    , Optional ByVal sMSG_NO As String = "" _
    , Optional ByVal sTR_CRT_TIME As String = "" _
    , Optional ByVal sCI_ID As String = "" _
    , Optional ByVal sCI_CODE As String = "" _
    , Optional ByVal sTAD_ID As String = "" _
    , Optional ByVal sTAD_NAME As String = "" _
    , Optional ByVal sTAD_IP As String = "" _
    , Optional ByVal sTAD_MAC As String = "" _
    , Optional ByVal sE_SIGN As String = "" _
    , Optional ByVal sUSER_ID As String = "" _
    , Optional ByVal sUSER_PWD As String = "" _
    , Optional ByVal lngCI_URCODE As Long = 0 _
    , Optional ByVal sCI_VERSION As String = "" _
    , Optional ByVal sSESSION_KEY As String = "" _
    , Optional ByVal sRES_CODE As String = "" _
    , Optional ByVal sRESPONSE_TIME As String = "" _
    , Optional ByVal sFILE_NAME As String = "" _
    , Optional ByVal sOPTION_CODE As String = "")
        _SYS_TYPE = sSYS_TYPE
        _MSG_TYPE = sMSG_TYPE
        _TR_TYPE = sTR_TYPE
        _STATUS_CODE = sSTATUS_CODE
        _TR_DATE = sTR_DATE
        _SEND_TIME = sSEND_TIME
        _O_CI_CODE = sO_CI_CODE
        _O_CI_ID = sO_CI_ID
        _O_RPC_ID = sO_RPC_ID
        _FILE_NAME = sFILE_NAME
        _TR_CRT_TIME = sTR_CRT_TIME
        _MSG_NO = sMSG_NO
        _CI_ID = sCI_ID
        _CI_CODE = sCI_CODE
        _TAD_ID = sTAD_ID
        _TAD_NAME = sTAD_NAME
        _TAD_IP = sTAD_IP
        _TAD_MAC = sTAD_MAC
        _E_SIGN = sE_SIGN
        _USER_ID = sUSER_ID
        _USER_PWD = sUSER_PWD
        _CI_URCODE = lngCI_URCODE
        _CI_VERSION = sCI_VERSION
        _SESSION_KEY = sSESSION_KEY
        _RES_CODE = sRES_CODE
        _RESPONSE_TIME = sRESPONSE_TIME
        _OPTION_CODE = sOPTION_CODE
    End Sub
    ''' <summary>
    ''' Builds the connect message for the constructor's connection type, matched case-insensitively
    ''' through ToUpper. CI signs 146 characters of identification and terminal fields, 346 in all.
    ''' OP, SCC and any other type share one 181-character layout with user credentials and send the
    ''' current _E_SIGN unsigned, 381 in all. This builder has no exception handling.
    ''' </summary>
    Public Function getMessage_Connect() As String
        getMessage_Connect = ""
        Select Case _CONNECT_TYPE.ToUpper
            Case "CI"
                getMessage_Connect &= _SYS_TYPE.PadRight(4, " ")
                getMessage_Connect &= _MSG_TYPE.PadRight(4, " ")
                getMessage_Connect &= _TR_TYPE.PadRight(6, " ")

                getMessage_Connect &= _TR_DATE.PadRight(8, " ")
                getMessage_Connect &= _SEND_TIME.PadRight(14, " ")

                getMessage_Connect &= _CI_ID.PadRight(8, " ")
                getMessage_Connect &= _CI_CODE.PadRight(12, " ")
                getMessage_Connect &= _TAD_ID.PadRight(5, " ")
                getMessage_Connect &= _TAD_NAME.PadRight(50, " ")
                getMessage_Connect &= _TAD_IP.PadRight(15, " ")
                getMessage_Connect &= _TAD_MAC.PadRight(20, " ")
                ' The signature covers exactly the 146 characters built so far, so reordering or
                ' resizing any field above changes what is signed.
                _E_SIGN = ibps_Sign_Message(getMessage_Connect, _Ikey_Serial, _isValidIkey)
                getMessage_Connect &= _E_SIGN.PadRight(200, " ")
            Case "OP"
                getMessage_Connect &= _SYS_TYPE.PadRight(4, " ")
                getMessage_Connect &= _MSG_TYPE.PadRight(4, " ")
                getMessage_Connect &= _TR_TYPE.PadRight(6, " ")
                getMessage_Connect &= _TR_DATE.PadRight(8, " ")
                getMessage_Connect &= _SEND_TIME.PadRight(14, " ")
                getMessage_Connect &= _USER_ID.PadRight(30, " ")
                getMessage_Connect &= _USER_PWD.PadRight(30, " ")
                getMessage_Connect &= _TAD_NAME.PadRight(50, " ")
                getMessage_Connect &= _TAD_IP.PadRight(15, " ")
                getMessage_Connect &= _TAD_MAC.PadRight(20, " ")
                getMessage_Connect &= _E_SIGN.PadRight(200, " ")
                ' No signing happens on this path, and the flag is set True regardless of
                ' Ikey_Serial.
                _isValidIkey = True
            ' Same layout and handling as OP; Case Else repeats it for every other type, including
            ' an empty one.
            Case "SCC"
                getMessage_Connect &= _SYS_TYPE.PadRight(4, " ")
                getMessage_Connect &= _MSG_TYPE.PadRight(4, " ")
                getMessage_Connect &= _TR_TYPE.PadRight(6, " ")
                getMessage_Connect &= _TR_DATE.PadRight(8, " ")
                getMessage_Connect &= _SEND_TIME.PadRight(14, " ")
                getMessage_Connect &= _USER_ID.PadRight(30, " ")
                getMessage_Connect &= _USER_PWD.PadRight(30, " ")
                getMessage_Connect &= _TAD_NAME.PadRight(50, " ")
                getMessage_Connect &= _TAD_IP.PadRight(15, " ")
                getMessage_Connect &= _TAD_MAC.PadRight(20, " ")
                getMessage_Connect &= _E_SIGN.PadRight(200, " ")
                _isValidIkey = True
            Case Else
                getMessage_Connect &= _SYS_TYPE.PadRight(4, " ")
                getMessage_Connect &= _MSG_TYPE.PadRight(4, " ")
                getMessage_Connect &= _TR_TYPE.PadRight(6, " ")
                getMessage_Connect &= _TR_DATE.PadRight(8, " ")
                getMessage_Connect &= _SEND_TIME.PadRight(14, " ")
                getMessage_Connect &= _USER_ID.PadRight(30, " ")
                getMessage_Connect &= _USER_PWD.PadRight(30, " ")
                getMessage_Connect &= _TAD_NAME.PadRight(50, " ")
                getMessage_Connect &= _TAD_IP.PadRight(15, " ")
                getMessage_Connect &= _TAD_MAC.PadRight(20, " ")
                getMessage_Connect &= _E_SIGN.PadRight(200, " ")
                _isValidIkey = True
        End Select

    End Function
    ''' <summary>
    ''' The signed part is 161 characters. Then come SESSION_KEY (512), RES_CODE (4), OPTION_CODE
    ''' (8) and the signature (200), 885 in all. If an exception occurs, an empty string is
    ''' returned after a message box and a log entry.
    ''' </summary>
    Public Function getMessageStartSession() As String
        getMessageStartSession = ""
        Try
            getMessageStartSession &= _SYS_TYPE.PadRight(4, " ")
            getMessageStartSession &= _MSG_TYPE.PadRight(4, " ")
            getMessageStartSession &= _TR_TYPE.PadRight(6, " ")

            getMessageStartSession &= _TR_DATE.PadRight(8, " ")
            getMessageStartSession &= _SEND_TIME.PadRight(14, " ")

            getMessageStartSession &= _CI_ID.PadRight(8, " ")
            getMessageStartSession &= _CI_CODE.PadRight(12, " ")
            ' Uses PadLeft, unlike every other field: 42 becomes "    42", and the default 0
            ' becomes "     0".
            getMessageStartSession &= _CI_URCODE.ToString.PadLeft(6, " ")
            getMessageStartSession &= _TAD_ID.PadRight(5, " ")
            getMessageStartSession &= _CI_VERSION.PadRight(64, " ")
            getMessageStartSession &= _USER_ID.PadRight(30, " ")
            ' Signing happens before the trailing fields are appended, so later values of
            ' SESSION_KEY, RES_CODE or OPTION_CODE do not change the signature.
            _E_SIGN = ibps_Sign_Message(getMessageStartSession, _Ikey_Serial, _isValidIkey)
            getMessageStartSession &= _SESSION_KEY.PadRight(512, " ")
            getMessageStartSession &= _RES_CODE.PadRight(4, " ")
            getMessageStartSession &= _OPTION_CODE.PadRight(8, " ")
            getMessageStartSession &= _E_SIGN.PadRight(200, " ")
        Catch ex As Exception
            ' The message box is modal, so the error is logged only after the user dismisses it.
            MsgBox(ex.ToString)
            subWriteLog(New String() {"dev-user", "getMessageStartSession", ex.ToString})
            getMessageStartSession = ""
        End Try

    End Function
    ''' <summary>
    ''' Builds the receive-file message: 110 characters of fields, plus 25 for FILE_NAME when it is
    ''' non-empty, all signed, then the 200-character signature, for 310 or 335 in all. Unlike the
    ''' other builders, it places CI_CODE before CI_ID and pads several fields with "0" or "Z"
    ''' instead of spaces. On an exception it shows a message box, logs the error and returns "".
    ''' </summary>
    Public Function getMessageReceiveFile() As String
        getMessageReceiveFile = ""
        Try
            getMessageReceiveFile &= _SYS_TYPE.PadRight(4, " ")
            getMessageReceiveFile &= _MSG_TYPE.PadRight(4, " ")
            getMessageReceiveFile &= _TR_TYPE.PadRight(6, " ")
            ' Pads on the right with zeros, so "1" becomes "1000".
            getMessageReceiveFile &= _STATUS_CODE.PadRight(4, "0")
            getMessageReceiveFile &= _TR_DATE.PadRight(8, " ")

            getMessageReceiveFile &= _SEND_TIME.PadRight(14, "0")

            getMessageReceiveFile &= _CI_CODE.PadRight(12, " ")
            getMessageReceiveFile &= _CI_ID.PadRight(8, " ")
            ' The only truncated field: it is padded and then cut to exactly 5 characters, so "AB"
            ' gives "AB   " and "1234567" gives "12345".
            getMessageReceiveFile &= _O_RPC_ID.PadRight(5, " ").Substring(0, 5)
            ' An empty response code becomes "ZZZZ".
            getMessageReceiveFile &= _RES_CODE.PadRight(4, "Z")
            getMessageReceiveFile &= _RESPONSE_TIME.PadRight(14, " ")
            getMessageReceiveFile &= _MSG_NO.PadRight(8, " ")
            getMessageReceiveFile &= _TR_CRT_TIME.PadRight(14, "0")
            getMessageReceiveFile &= _TAD_ID.PadRight(5, " ")
            ' VB compares Nothing as equal to "" here, so an unset FILE_NAME also omits the
            ' 25-character field and shortens the message.
            If _FILE_NAME <> "" Then getMessageReceiveFile &= _FILE_NAME.PadRight(25, " ")
            ' Signs everything built so far, including FILE_NAME when it is present.
            _E_SIGN = ibps_Sign_Message(getMessageReceiveFile, _Ikey_Serial, _isValidIkey)
            getMessageReceiveFile &= _E_SIGN.PadRight(200, " ")

        Catch ex As Exception
            MsgBox(ex.ToString)
            subWriteLog(New String() {"dev-user", "getMessageReceiveFile", ex.ToString})
            getMessageReceiveFile = ""
        End Try
    End Function

End Class
