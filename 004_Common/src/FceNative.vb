''' <summary>
''' Gathers the integer codes and the 33 native entry points of FCE32.DLL so the rest of the program
''' can call them as module-level functions without qualifying them. The codes are plain Integer
''' constants, and nothing in the module ties a code to a function, so each caller must pick the
''' right group for each call. Every Declare returns a 32-bit Integer, which matches the int return
''' types listed in the header table, and every string is passed ByVal. Most entry points take a
''' channel number first, while a handful take only the buffers passed to them.
''' </summary>
Module FceNative
	'
	' File Control Extension 32 Bit Named Constants
	' API version 3.3 for Visual Basic
	'
	Public Const FCE_SET_CONNECT_WAIT As Integer = 1
	''' <summary>
	''' The set codes form one consecutive run from 1 to 32 with no gaps. The get codes below
	''' restart at 1, so the same number names a different setting in each group. Because every code
	''' is a plain Integer, passing a set code where a get code is expected compiles without
	''' complaint.
	''' </summary>
	Public Const FCE_SET_MIN_RESPONSE_WAIT As Integer = 2
	Public Const FCE_SET_MAX_RESPONSE_WAIT As Integer = 3
	Public Const FCE_SET_MIN_LINE_WAIT As Integer = 4
	Public Const FCE_SET_MAX_LINE_WAIT As Integer = 5
	Public Const FCE_SET_AUTO__DRIVER As Integer = 6
	Public Const FCE_SET_MAX_FTP_WAIT As Integer = 7
	Public Const FCE_SET_SLEEP_TIME As Integer = 8
	Public Const FCE_SET_FTP_PORT As Integer = 9
	Public Const FCE_SET_CLOSE_LINGER As Integer = 10
	Public Const FCE_SET_WRITE_BUFSIZE As Integer = 11
	Public Const FCE_SET_PASSIVE As Integer = 12
	Public Const FCE_SET_MAX_LISTEN_WAIT As Integer = 13
	Public Const FCE_SET_MASTER_INDEX As Integer = 14
	Public Const FCE_SET_APPEND_MODE As Integer = 15
	Public Const FCE_SET_DATA_PORT As Integer = 16
	Public Const FCE_SET_RENAME_DELIMITER As Integer = 17
	Public Const FCE_SET_SERVER_OFFSET As Integer = 18
	Public Const FCE_SET_CLIENT_OFFSET As Integer = 19
	Public Const FCE_SET_LOG_FILE As Integer = 20
	Public Const FCE_WRITE_TO_LOG As Integer = 21
	Public Const FCE_SET_MAX_COMPLETE_WAIT As Integer = 22
	Public Const FCE_SET_BLOCKING_MODE As Integer = 23
	Public Const FCE_AUTO_LOG_CLOSE As Integer = 24
	Public Const FCE_CLOSE_LOG_FILE As Integer = 25
	Public Const FCE_SET_FIRST_DATA_PORT As Integer = 26
	Public Const FCE_SET_LAST_DATA_PORT As Integer = 27
	Public Const FCE_HIDE_PASSWORD As Integer = 28
	Public Const FCE_STATUS_BEFORE_WRITE As Integer = 29
	Public Const FCE_BIND_TO_LOCAL_IP As Integer = 30
	Public Const FCE_LOCAL_DIR_IS_CDROM As Integer = 31
	Public Const FCE_DISABLE_SKEY As Integer = 32
	'
	Public Const FCE_GET_ERROR_TEXT As Integer = 1
	''' <summary>
	''' The get codes start over at 1 and skip 5 through 9 and 17, so no constant here has those
	''' values. FCE_SKEY_WAS_SEEN, at 29, is the highest.
	''' </summary>
	Public Const FCE_GET_COUNTER As Integer = 2
	Public Const FCE_GET_RESPONSE As Integer = 3
	Public Const FCE_GET_SOCK_ERROR As Integer = 4
	Public Const FCE_GET_FILE_BYTES_RCVD As Integer = 10
	Public Const FCE_GET_TOTAL_BYTES_RCVD As Integer = 11
	Public Const FCE_GET_FILE_BYTES_SENT As Integer = 12
	Public Const FCE_GET_TOTAL_BYTES_SENT As Integer = 13
	Public Const FCE_GET_SOCKET As Integer = 14
	Public Const FCE_GET_CONNECT_STATUS As Integer = 15
	Public Const FCE_GET_REGISTRATION As Integer = 16
	Public Const FCE_GET_LAST_RESPONSE As Integer = 18
	Public Const FCE_GET_SERVER_IP As Integer = 19
	Public Const FCE_GET_VERSION As Integer = 20
	Public Const FCE_GET_BUILD As Integer = 21
	Public Const FCE_GET_LINE_COUNT As Integer = 22
	Public Const FCE_GET_LOCAL_IP As Integer = 23
	Public Const FCE_GET_ERROR_LINE As Integer = 24
	Public Const FCE_GET_QUEUE_ZERO As Integer = 25
	Public Const FCE_GET_DATA_PORT As Integer = 26
	Public Const FCE_GET_DAYS_LEFT As Integer = 27
	Public Const FCE_GET_FULL_RESPONSE As Integer = 28
	Public Const FCE_SKEY_WAS_SEEN As Integer = 29
	'
	Public Const FCE_FULL_LIST As Integer = 0
	''' <summary>
	''' The list codes run from 0 to 3 and form a third independent numbering, so their values 1 to
	''' 3 collide with codes in both groups above.
	''' </summary>
	Public Const FCE_NAME_LIST As Integer = 1
	Public Const FCE_FULL_LIST_FILE As Integer = 2
	Public Const FCE_NAME_LIST_FILE As Integer = 3
	'
	'
	' File Control Extension 32 Bit Function Declarations
	' API version 3.3 for Visual Basic
	'
	' Function Name          Return Type     Num Arguments
	' --------------------   -------------   -------------
	' fceAbort               int                1
	' fceAttach              int                2
	' fceByteToShort         int                1
	' fceClose               int                1
	' fceCommand             int                2
	' fceConnect             int                4
	' fceDebug               int                4
	' fceDelFile             int                2
	' fceDelServerDir        int                2
	' fceDriver              int                1
	' fceErrorText           int                4
	' fceExtract             int                5
	' fceFileLength          int                3
	' fceGetFile             int                2
	' fceGetInteger          int                2
	' fceGetList             int                4
	' fceGetLocalDir         int                3
	' fceGetLocalFList       int                3
	' fceGetLocalFSize       int                2
	' fceGetServerDir        int                3
	' fceGetString           int                4
	' fceGetTicks            int                0
	' fceHello               int                1
	' fceMakeServerDir       int                2
	' fceMatchFile           int                6
	' fcePutFile             int                2
	' fceRelease             int                0
	' fceSetInteger          int                3
	' fceSetLocalDir         int                2
	' fceSetMode             int                2
	' fceSetServerDir        int                2
	' fceSetString           int                3
	' fceShortToByte         int                1
	'
	' Total Functions: 33



	Declare Function fceAbort Lib "FCE32.DLL" Alias _
		"fceAbort" (ByVal fceChan As Integer) As Integer
	''' <summary>
	''' These Declare statements carry no Ansi, Unicode or Auto modifier, so Visual Basic uses the
	''' Ansi default and converts each String argument to a single-byte character string for the
	''' call. fceAttach is the only declaration that takes a count of channels rather than one
	''' channel number.
	''' </summary>
	Declare Function fceAttach Lib "FCE32.DLL" Alias _
		"fceAttach" (ByVal fceNbrChans As Integer, _
		ByVal fceKeyCode As Integer) As Integer
	''' <summary>
	''' fceByteToShort, and fceShortToByte at the end, take a single string and no channel argument,
	''' unlike most functions here.
	''' </summary>
	Declare Function fceByteToShort Lib "FCE32.DLL" Alias _
		"fceByteToShort" (ByVal fceBuffer As String) As Integer
	Declare Function fceClose Lib "FCE32.DLL" Alias _
		"fceClose" (ByVal fceChan As Integer) As Integer
	Declare Function fceCommand Lib "FCE32.DLL" Alias _
		"fceCommand" (ByVal fceChan As Integer, _
		ByVal fceCmd As String) As Integer
	''' <summary>
	''' fceConnect passes server, user and password as three separate ByVal strings after the
	''' channel. Under the Ansi default, any character outside the current code page cannot cross
	''' the call unchanged.
	''' </summary>
	Declare Function fceConnect Lib "FCE32.DLL" Alias _
		"fceConnect" (ByVal fceChan As Integer, _
		ByVal fceServer As String, _
		ByVal fceUser As String, _
		ByVal fcePass As String) As Integer
	''' <summary>
	''' fceDebug has the same shape as fceGetString and fceErrorText: a channel, an integer
	''' selector, a string buffer and that buffer's length.
	''' </summary>
	Declare Function fceDebug Lib "FCE32.DLL" Alias _
		"fceDebug" (ByVal fceChan As Integer, _
		ByVal fceValue As Integer, _
		ByVal fceBuffer As String, _
		ByVal fceBufLen As Integer) As Integer
	Declare Function fceDelFile Lib "FCE32.DLL" Alias _
		"fceDelFile" (ByVal fceChan As Integer, _
		ByVal fceFileName As String) As Integer
	Declare Function fceDelServerDir Lib "FCE32.DLL" Alias _
		"fceDelServerDir" (ByVal fceChan As Integer, _
		ByVal fceServerName As String) As Integer
	Declare Function fceDriver Lib "FCE32.DLL" Alias _
		"fceDriver" (ByVal fceChan As Integer) As Integer
	''' <summary>
	''' The output buffer travels with an explicit length, a pattern shared by fceDebug, fceExtract,
	''' fceGetList, fceGetLocalDir, fceGetLocalFList, fceGetServerDir and fceGetString. The length
	''' is a separate Integer, so keeping it consistent with the string actually passed is left to
	''' the caller.
	''' </summary>
	Declare Function fceErrorText Lib "FCE32.DLL" Alias _
		"fceErrorText" (ByVal fceChan As Integer, _
		ByVal Code As Integer, _
		ByVal fceBuffer As String, _
		ByVal fceBufLen As Integer) As Integer
	''' <summary>
	''' fceExtract takes no channel: only a source buffer, a line number, a field number, and a
	''' second buffer with its length.
	''' </summary>
	Declare Function fceExtract Lib "FCE32.DLL" Alias _
		"fceExtract" (ByVal fceBuffer As String, _
		ByVal fceLineNbr As Integer, _
		ByVal FieldNbr As Integer, _
		ByVal fceBufPtr As String, _
		ByVal fceBufLen As Integer) As Integer
	Declare Function fceFileLength Lib "FCE32.DLL" Alias _
		"fceFileLength" (ByVal fceNameBuf As String, _
		ByVal fceFieldBeg As Integer, _
		ByVal fceFieldEnd As Integer) As Integer
	Declare Function fceGetFile Lib "FCE32.DLL" Alias _
		"fceGetFile" (ByVal fceChan As Integer, _
		ByVal fceFileName As String) As Integer
	''' <summary>
	''' fceGetInteger, like fceSetInteger and fceGetString, takes its parameter as an Integer, so a
	''' constant from any group above is accepted without a type check.
	''' </summary>
	Declare Function fceGetInteger Lib "FCE32.DLL" Alias _
		"fceGetInteger" (ByVal fceChan As Integer, _
		ByVal fceParamName As Integer) As Integer
	Declare Function fceGetList Lib "FCE32.DLL" Alias _
		"fceGetList" (ByVal fceChan As Integer, _
		ByVal fceListType As Integer, _
		ByVal fceBuffer As String, _
		ByVal fceBufLen As Integer) As Integer
	Declare Function fceGetLocalDir Lib "FCE32.DLL" Alias _
		"fceGetLocalDir" (ByVal fceChan As Integer, _
		ByVal fceBuffer As String, _
		ByVal fceBufLen As Integer) As Integer
	Declare Function fceGetLocalFList Lib "FCE32.DLL" Alias _
		"fceGetLocalFList" (ByVal fceChan As Integer, _
		ByVal fceBufPtr As String, _
		ByVal fceBufLen As Integer) As Integer
	Declare Function fceGetLocalFSize Lib "FCE32.DLL" Alias _
		"fceGetLocalFSize" (ByVal fceChan As Integer, _
		ByVal fceNamePtr As String) As Integer
	Declare Function fceGetServerDir Lib "FCE32.DLL" Alias _
		"fceGetServerDir" (ByVal fceChan As Integer, _
		ByVal fceBuffer As String, _
		ByVal fceBufLen As Integer) As Integer
	Declare Function fceGetString Lib "FCE32.DLL" Alias _
		"fceGetString" (ByVal fceChan As Integer, _
		ByVal fceParamName As Integer, _
		ByVal fceBuffer As String, _
		ByVal fceBufLen As Integer) As Integer
	''' <summary>
	''' fceGetTicks and fceRelease are the only entry points declared with empty argument lists.
	''' </summary>
	Declare Function fceGetTicks Lib "FCE32.DLL" Alias _
		"fceGetTicks" () As Integer
	Declare Function fceHello Lib "FCE32.DLL" Alias _
		"fceHello" (ByVal fceChan As Integer) As Integer
	Declare Function fceMakeServerDir Lib "FCE32.DLL" Alias _
		"fceMakeServerDir" (ByVal fceChan As Integer, _
		ByVal fceServerDir As String) As Integer
	''' <summary>
	''' With six arguments, fceMatchFile has the longest signature in the module. Like
	''' fceFileLength, it takes no channel: a list buffer, a start position, a name buffer with its
	''' length, a pattern, and a case flag.
	''' </summary>
	Declare Function fceMatchFile Lib "FCE32.DLL" Alias _
		"fceMatchFile" (ByVal fceListBuf As String, _
		ByVal fceStart As Integer, _
		ByVal fceNameBuf As String, _
		ByVal fceNameLen As Integer, _
		ByVal fcePattern As String, _
		ByVal fceCaseFlag As Integer) As Integer
	Declare Function fcePutFile Lib "FCE32.DLL" Alias _
		"fcePutFile" (ByVal fceChan As Integer, _
		ByVal fceFileName As String) As Integer
	Declare Function fceRelease Lib "FCE32.DLL" Alias _
		"fceRelease" () As Integer
	Declare Function fceSetInteger Lib "FCE32.DLL" Alias _
		"fceSetInteger" (ByVal fceChan As Integer, _
		ByVal fceParamName As Integer, _
		ByVal fceParamValue As Integer) As Integer
	Declare Function fceSetLocalDir Lib "FCE32.DLL" Alias _
		"fceSetLocalDir" (ByVal fceChan As Integer, _
		ByVal fceDirName As String) As Integer
	Declare Function fceSetMode Lib "FCE32.DLL" Alias _
		"fceSetMode" (ByVal fceChan As Integer, _
		ByVal fceXferMode As Integer) As Integer
	Declare Function fceSetServerDir Lib "FCE32.DLL" Alias _
		"fceSetServerDir" (ByVal fceChan As Integer, _
	ByVal fceDirName As String) As Integer
	''' <summary>
	''' fceSetString passes its value as a ByVal string with no length, whereas each string getter
	''' passes a buffer together with its length.
	''' </summary>
	Declare Function fceSetString Lib "FCE32.DLL" Alias _
		"fceSetString" (ByVal fceChan As Integer, _
		ByVal fceParamName As Integer, _
		ByVal fceParamString As String) As Integer
	''' <summary>
	''' This is the last of the 33 declarations, which matches the total given in the header table.
	''' </summary>
	Declare Function fceShortToByte Lib "FCE32.DLL" Alias _
		"fceShortToByte" (ByVal fceBuffer As String) As Integer
End Module
