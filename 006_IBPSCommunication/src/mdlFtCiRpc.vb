' Downloads files from a remote service into a local folder, either through a Tuxedo ATMI
' conversation or, when Common.CommonUsing.gUser_FTP is set, through the shared gFTP_FCE client.
' fcnReceiveFileList pads its inputs into one fixed-width request, calls a list service and has
' fcnUIDataToDataTable turn the reply into rows with FILE_NAME, FILE_SIZE, FILE_KEY and FILE_DIR
' columns; fcnReceiveFile then fetches one file at a time into a TEMP subfolder and moves it into
' place. fcnReceiveFile runs its steps in a fixed order: validate, build the request with
' fcnCreate_ObjUIData, connect, stream the content with fcnReceiveDataFile, record it in
' tblFILE_LIST, acknowledge, then copy. State shared between calls sits in module fields such as
' MAXCAR and messagelog and in global settings such as clsMess_Con, gTRX_DATE and the g* codes.
Option Strict Off
Option Explicit On
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text
Imports System.Data
Imports Common


Module mdlFtCiRpc

    ''' <summary>
    ''' Supplies the text for every log line written here. Each method joins one of its members with
    ''' exception text or context before calling subWriteLog, so editing a member changes the
    ''' wording on every path that uses it.
    ''' </summary>
    Public messagelog As New cls_Ft_Defines_Log_Err


#Region " Declare Const and Variable "


    Private MAXLEN As Short = 2048
    ''' <summary>
    ''' Module-level, so every call in the process shares it. fcnReceiveFile sets it to 0 and then
    ''' fills it through fcnGet_Block_Size_Max on each Tuxedo transfer.
    ''' </summary>
    Private MAXCAR As Long = 0
    ''' <summary>
    ''' Used as the prefix of the log source in most catch blocks, giving sources like
    ''' mdlFtCiRpc.fcnAddSpace. Several early-exit paths log with FncName alone.
    ''' </summary>
    Private MdlName As String = "mdlFtCiRpc"
    Dim oDS As DataSet
    Public UpdateSizeFile As Long
#End Region

    ''' <summary>
    ''' Right-pads strInput with copies of strAdd so that it reaches intCount + 1 characters.
    ''' Callers pass a field length minus one so the result is exactly that field's width. An input
    ''' already longer than intCount comes back unchanged, and is never cut. On an exception the
    ''' partly built string is returned after logging.
    ''' </summary>
    Public Function fcnAddSpace(ByVal strInput As String, ByVal intCount As Integer, ByVal strAdd As String) As String


        Dim FncName As String = "fcnAddSpace"
        Dim strAlert As String = ""
        fcnAddSpace = ""
        Try
            fcnAddSpace = strInput
            ' The loop runs intCount - Len(strInput) + 1 times. For "AB" with intCount 4 it runs
            ' for i = 2, 3 and 4, adding three spaces to give "AB   " of length 5. An input of
            ' length intCount + 1 gives zero passes.
            For i = Len(strInput) To intCount
                fcnAddSpace = fcnAddSpace & strAdd
            Next
            Exit Function
        Catch exp As Exception
            strAlert = messagelog.ADD_SPACE_ERR_LOG & exp.Message
            Common.CommonUsing.subWriteLog(MdlName & "." & FncName, strAlert)
        End Try

    End Function

    ''' <summary>
    ''' Checks only an upper bound: after trimming, any length from 0 up to intLengthCorect passes,
    ''' so an empty string is accepted. Callers use this for fields that are padded later, and check
    ''' exact-width fields themselves.
    ''' </summary>
    Public Function fcnValidationDataInput(ByVal strInput As String, ByVal intLengthCorect As Integer) As Boolean
        Dim FncName As String = "fcnValidationDataInput"
        Dim strAlert As String = ""
        Try
            ' The trim changes only the ByVal copy, so the caller's value keeps its spaces. Only
            ' the trimmed length is compared.
            strInput = Trim(strInput)
            If (strInput.Length > intLengthCorect) Then
                fcnValidationDataInput = False
                Exit Function
            End If
        Catch exp As Exception
            strAlert = messagelog.VALIDATION_DATA_INPUT_ERR_LOG & exp.Message
            Common.CommonUsing.subWriteLog(MdlName & "." & FncName, strAlert)
            fcnValidationDataInput = False
            Exit Function
        End Try
        fcnValidationDataInput = True
    End Function
    ''' <summary>
    ''' Inserts strInsert in front of the 1-based position intIndex and returns the result. It is
    ''' declared without a return type, so under Option Strict Off it returns Object. On an
    ''' exception it returns the empty string set at the start.
    ''' </summary>
    Public Function fcnSetData(ByVal strInput As String, ByVal intIndex As Integer, ByVal strInsert As String)
        Dim FncName As String = ""
        Dim intLoop As Integer
        fcnSetData = ""
        intLoop = 0
        Try
            ' Example: "ABCD" with intIndex 3 and "x" takes Mid(1, 2) = "AB", adds "x", then
            ' Mid(3, 4 - 3 + 1 = 2) = "CD", giving "ABxCD".
            fcnSetData = Mid(strInput, 1, intIndex - 1)
            fcnSetData = fcnSetData & strInsert & Mid(strInput, intIndex, strInput.Length - intIndex + 1)
        Catch exp As Exception
            Common.CommonUsing.subWriteLog(MdlName & "." & FncName, exp.Message)
        End Try
    End Function


    ''' <summary>
    ''' Maps a value from 0 to 15 to its upper-case hexadecimal digit. fcnByteToHexa calls it once
    ''' per nibble.
    ''' </summary>
    Public Function fcnDecToHex(ByVal i16Dec As Short) As Char

        Dim FncName As String = "fcnDecToHex"

        Try
            ' A value outside 0 to 15 matches no case, so control reaches the end of the function
            ' and the default Char value is returned.
            Select Case i16Dec
                Case 0
                    Return "0"
                Case 1
                    Return "1"
                Case 2
                    Return "2"
                Case 3
                    Return "3"
                Case 4
                    Return "4"
                Case 5
                    Return "5"
                Case 6
                    Return "6"
                Case 7
                    Return "7"
                Case 8
                    Return "8"
                Case 9
                    Return "9"
                Case 10
                    Return "A"
                Case 11
                    Return "B"
                Case 12
                    Return "C"
                Case 13
                    Return "D"
                Case 14
                    Return "E"
                Case 15
                    Return "F"
            End Select
        Catch exp As Exception
            Common.CommonUsing.subWriteLog(MdlName & "." & FncName, exp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the drive holding strDriver has at least intSizeFile bytes free. A drive
    ''' lookup that throws, for example on a bad path, is logged and treated as not enough space.
    ''' </summary>
    Public Function fcnTestSpaceDisk(ByVal strDriver As String, ByVal intSizeFile As Long) As Boolean
        Dim FncName As Object = "fcnTestSpaceFolder"
        Dim Info As System.IO.DriveInfo

        Dim total, free As Long
        Try
            Info = My.Computer.FileSystem.GetDriveInfo(strDriver)
            total = Info.TotalSize
            free = Info.TotalFreeSpace
            ' The test is strictly less-than, so free space equal to the requested size passes.
            If (free < intSizeFile) Then
                Common.CommonUsing.subWriteLog(FncName, messagelog.SAPCE_DISK_ERR_LOG)
                fcnTestSpaceDisk = False
                Exit Function
            End If
        Catch exp As Exception
            Common.CommonUsing.subWriteLog(MdlName & "." & FncName, exp.Message)
            fcnTestSpaceDisk = False
            Exit Function
        End Try
        fcnTestSpaceDisk = True
    End Function
    ''' <summary>
    ''' Formats one byte as exactly two upper-case hex characters, high nibble first.
    ''' </summary>
    Public Function fcnByteToHexa(ByVal bytGt As Byte) As String
        Dim FncName As String = "fcnByteToHexa"
        Dim intGT As Short = 0
        Dim strHexaString As String = ""
        intGT = 0
        Try
            ' Example: 175 / 16 = 10.9375, which truncates to 10 and gives "A"; 175 - 10 * 16 = 15
            ' gives "F"; the result is "AF".
            intGT = Math.Truncate(bytGt / 16)
            strHexaString = strHexaString & fcnDecToHex(intGT)
            intGT = bytGt - (Math.Truncate(bytGt / 16) * 16)
            strHexaString = strHexaString & fcnDecToHex(intGT)
        Catch exp As Exception
            Common.CommonUsing.subWriteLog(MdlName & "." & FncName, exp.Message)
        End Try
        Return strHexaString
    End Function

    ''' <summary>
    ''' Hashes a file's whole content with SHA-1 and returns the 20-byte digest as a 40-character
    ''' upper-case hex string built by fcnByteToHexa.
    ''' </summary>
    Public Function fcnComputeHashValue(ByVal strFullPath As String) As String
        Dim FncName As String = "fcnComputeHashValue"
        Dim i16Loop As Short
        Dim crtHashValue As String = ""
        Dim strAlert As String = ""
        Dim bytHashValue(20) As Byte
        Try

            ' FileMode.OpenOrCreate means a path that does not exist is created as an empty file,
            ' and the hash of empty content is returned.
            Dim fs As New FileStream(strFullPath, FileMode.OpenOrCreate)
            Dim sha1Obj As System.Security.Cryptography.SHA1 = System.Security.Cryptography.SHA1.Create()

            bytHashValue = sha1Obj.ComputeHash(fs)

            ' SHA-1 always produces 20 bytes, so indexes 0 to 19 cover the whole digest. The
            ' earlier 21-element declaration is replaced by the array ComputeHash returns.
            For i16Loop = 0 To 19

                crtHashValue = crtHashValue & fcnByteToHexa(bytHashValue(i16Loop))
            Next i16Loop
            fs.Close()
            fs.Dispose()

        Catch exp As Exception
            strAlert = messagelog.HASH_FILE_ERR_LOG & exp.Message
            Common.CommonUsing.subWriteLog(MdlName & "." & FncName, strAlert)
        End Try
        ' If opening or hashing throws, the error is logged and whatever hex text was built so far
        ' is returned, which is usually empty.
        Return crtHashValue

    End Function

    ''' <summary>
    ''' Parses a list reply made of one header of COMM_LIST_LEN characters followed by fixed
    ''' CTR_LIST_LEN records. It adds one row per record, with name, size and key in columns 0, 1
    ''' and 2. Log entries from this method carry the text held in FncName rather than the method's
    ''' own name.
    ''' </summary>
    Public Function fcnUIDataToDataTable2(ByVal objUIDataInput As Common.objUIData, ByVal dtOutput As DataTable) As Boolean

        Dim FncName As String = "mdlFtCiRpc.fcnFML32ToDataTable"
        Dim dtRowResult As DataRow
        Dim i16Loop As Integer, i16TotalTimeGetMessage As Integer

        Dim strDataInputGetFromCi As String = ""
        Dim strAlert As String
        Dim strMsgOneRecord As String = ""
        Dim fcnResCode As String = ""

        Dim clsFT_Defines As clsFt_Defines
        strAlert = ""
        Dim clsFT_MSG_LIST As cls_Ft_Message_List = Nothing

        Try

            clsFT_Defines = New clsFt_Defines
            clsFT_MSG_LIST = New cls_Ft_Message_List
            strDataInputGetFromCi = ""
            strDataInputGetFromCi = objUIDataInput.DATA

            ' A reply that is exactly one header long holds no records and counts as success with
            ' no rows added.
            If (strDataInputGetFromCi.Equals(Nothing) Or (strDataInputGetFromCi.Length - clsFT_MSG_LIST.COMM_LIST_LEN) = 0) Then
                fcnUIDataToDataTable2 = True
                Exit Function
            End If

            fcnResCode = ""
            strMsgOneRecord = Mid(strDataInputGetFromCi, 1, clsFT_MSG_LIST.COMM_LIST_LEN)
            ' The LIST_*_POS constants are used as 0-based offsets, so each Mid start adds 1 to
            ' match Mid's 1-based indexing.
            fcnResCode = Mid(strMsgOneRecord, clsFT_MSG_LIST.LIST_RES_CODE_POS + 1, clsFT_MSG_LIST.RES_CODE_LEN)
            fcnResCode = Trim(fcnResCode)
            ' A no-file status is logged but still returns True, so callers see an empty list
            ' rather than a failure. Any other status that is not success returns False.
            If (fcnResCode.Equals(clsFT_Defines.SR_STATUS_NO_FILE)) Then
                Common.CommonUsing.subWriteLog(FncName, messagelog.RPC_NO_FILE_ERR_LOG)
                fcnUIDataToDataTable2 = True
                Exit Function
            ElseIf (Not fcnResCode.Equals(clsFT_Defines.SR_STATUS_SUCCESS)) Then
                Common.CommonUsing.subWriteLog(FncName, messagelog.RECEIVE_FILE_LIST_ERR_LOG)
                fcnUIDataToDataTable2 = False
                Exit Function
            End If

            ' Removes the header so that the rest of the string holds only records.
            strDataInputGetFromCi = Mid(strDataInputGetFromCi, clsFT_MSG_LIST.COMM_LIST_LEN + 1, strDataInputGetFromCi.Length - clsFT_MSG_LIST.COMM_LIST_LEN)
            ' The rest must be a whole multiple of the record length. For example, with a record
            ' length of 100, 300 characters give three records, while 250 characters are logged
            ' and rejected with False.
            If (((Math.Truncate(strDataInputGetFromCi.Length / clsFT_MSG_LIST.CTR_LIST_LEN)) * clsFT_MSG_LIST.CTR_LIST_LEN) = strDataInputGetFromCi.Length) Then

                i16TotalTimeGetMessage = 1

                For i16Loop = 0 To ((strDataInputGetFromCi.Length / clsFT_MSG_LIST.CTR_LIST_LEN) - 1)

                    ' i16TotalTimeGetMessage is a 1-based cursor that moves forward by one record
                    ' length each pass, so records start at 1, 1 + CTR_LIST_LEN, 1 + 2 *
                    ' CTR_LIST_LEN and so on.
                    strMsgOneRecord = Mid(strDataInputGetFromCi, _
                                          i16TotalTimeGetMessage, clsFT_MSG_LIST.CTR_LIST_LEN)
                    i16TotalTimeGetMessage = i16TotalTimeGetMessage + clsFT_MSG_LIST.CTR_LIST_LEN
                    dtRowResult = dtOutput.NewRow()
                    fcnResCode = ""
                    fcnResCode = Mid(strMsgOneRecord, (clsFT_MSG_LIST.LIST_FILE_NAME_POS + 1), clsFT_MSG_LIST.FILE_NAME_LEN)
                    fcnResCode = Trim(fcnResCode)
                    ' Columns are written by index, so dtOutput must already have at least three
                    ' columns in the order name, size, key.
                    dtRowResult(0) = fcnResCode
                    fcnResCode = ""
                    fcnResCode = Mid(strMsgOneRecord, (clsFT_MSG_LIST.LIST_FILE_SIZE_POS + 1), clsFT_MSG_LIST.FILE_SIZE_LEN)
                    fcnResCode = Trim(fcnResCode)
                    dtRowResult(1) = fcnResCode
                    fcnResCode = ""
                    fcnResCode = Mid(strMsgOneRecord, (clsFT_MSG_LIST.LIST_FILE_KEY_POS + 1), clsFT_MSG_LIST.FILE_KEY_LEN)
                    fcnResCode = Trim(fcnResCode)
                    dtRowResult(2) = fcnResCode
                    dtOutput.Rows.Add(dtRowResult)
                    ' AcceptChanges after each Add leaves every row marked Unchanged, so the table
                    ' reports no pending changes to later code.
                    dtOutput.AcceptChanges()
                Next i16Loop
            Else
                Common.CommonUsing.subWriteLog(FncName, messagelog.DATA_RECEIVE_LENGTH_NO_MULTI_MESSAGE_LENGTH_ERR_LOG)
                fcnUIDataToDataTable2 = False
                Exit Function
            End If

        Catch exp As Exception
            strAlert = messagelog.OBJUIDARA_INTO_DATATABLE_NOT_SUCCESS_ERR_LOG & exp.Message
            Common.CommonUsing.subWriteLog(MdlName & "." & FncName, strAlert)
            fcnUIDataToDataTable2 = False
            Exit Function
        End Try
        fcnUIDataToDataTable2 = True
    End Function
    ''' <summary>
    ''' Parses a list reply into rows using fixed widths written into the method itself, not class
    ''' constants. isTuxUsing chooses between two record layouts, and when it is False a leading
    ''' path field is split into FILE_DIR and FILE_NAME. dtOutput must already have the columns
    ''' FILE_NAME, FILE_SIZE, FILE_KEY and FILE_DIR, as fcnReceiveFileList creates them.
    ''' </summary>
    Public Function fcnUIDataToDataTable(ByVal objUIDataInput As Common.objUIData, ByVal dtOutput As DataTable, Optional ByVal isTuxUsing As Boolean = True) As Boolean

        Dim FncName As String = "mdlFtCiRpc.fcnFML32ToDataTable2"
        Dim dtRowResult As DataRow
        Dim i16Loop As Integer

        Dim strDataInputGetFromCi As String = ""
        Dim strAlert As String
        Dim strMsgOneRecord As String = ""
        Dim fcnResCode As String = ""
        Dim fcnResData As String = ""
        Dim strPath As String = ""
        Dim strFileName As String = ""
        Dim strSize As String = ""
        Dim strKey As String = ""

        strAlert = ""

        Try
            strDataInputGetFromCi = ""
            strDataInputGetFromCi = objUIDataInput.DATA
            ' Drops the first 28 characters before records are counted. A reply of 28 characters
            ' or fewer leaves an empty string, which gives zero records.
            strDataInputGetFromCi = Mid(strDataInputGetFromCi, 29)
            Dim i16CTR_List_Len As Integer = 230
            Dim LenRecord As Integer = 99
            Dim LenFileName As Integer = 25
            Dim LenFileSize As Integer = 10
            Dim LenKey As Integer = 64
            ' Tux layout: 99-character records made of name 25, size 10 and key 64. Other layout:
            ' 99 + 230 = 329-character records whose first 230 + 25 = 255 characters hold a path.
            If (isTuxUsing = False) Then
                LenRecord = LenRecord + i16CTR_List_Len
            Else
                i16CTR_List_Len = 0
            End If

            ' Integer division, so a trailing partial record is silently ignored. For example, 250
            ' characters in Tux mode give 2 records and drop the last 52 characters.
            Dim Loop_Count As Integer = strDataInputGetFromCi.Length \ LenRecord

            If Loop_Count > 0 Then

                Dim sFileDir As String = ""
                ' Offsets per record i in Tux mode, with i16CTR_List_Len equal to 0: for i = 2 the
                ' name starts at 199 (25 characters), the size at 224 (10 characters) and the key
                ' at 234 (64 characters).
                For i16Loop = 0 To Loop_Count - 1

                    'Mỗi dòng data có Length =  i16CTR_List_Len = 230 |LenRecord  = 99
                    strFileName = Mid(strDataInputGetFromCi, i16Loop * LenRecord + 1, i16CTR_List_Len + LenFileName)
                    strSize = Mid(strDataInputGetFromCi, i16Loop * LenRecord + i16CTR_List_Len + LenFileName + 1, LenFileSize)
                    strKey = Mid(strDataInputGetFromCi, i16Loop * LenRecord + i16CTR_List_Len + LenFileName + LenFileSize + 1, LenKey)

                    dtRowResult = dtOutput.NewRow()
                    ' Only the non-Tux layout carries a directory: subSplitFile splits the
                    ' 255-character path field into sFileDir and strFileName. In Tux mode FILE_DIR
                    ' is set to an empty string.
                    If (isTuxUsing = False) Then
                        strPath = strFileName
                        Common.CommonUsing.subSplitFile(strPath, sFileDir, strFileName)
                        dtRowResult("FILE_DIR") = sFileDir.Trim()
                    Else
                        dtRowResult("FILE_DIR") = ""
                    End If
                    dtRowResult("FILE_NAME") = strFileName.Trim
                    dtRowResult("FILE_SIZE") = strSize.Trim
                    dtRowResult("FILE_KEY") = strKey.Trim
                    dtOutput.Rows.Add(dtRowResult)
                Next i16Loop
            Else
                ' Unlike fcnUIDataToDataTable2, a reply with no complete record counts as failure
                ' here.
                fcnUIDataToDataTable = False
                Exit Function
            End If


        Catch exp As Exception
            strAlert = messagelog.OBJUIDARA_INTO_DATATABLE_NOT_SUCCESS_ERR_LOG & exp.Message
            Common.CommonUsing.subWriteLog(MdlName & "." & FncName, strAlert)
            fcnUIDataToDataTable = False
            Exit Function
        End Try
        fcnUIDataToDataTable = True
    End Function

    ''' <summary>
    ''' Requests the remote file list and fills dtFileList. It validates and pads the caller's
    ''' fields, pads the request to MESSAGE_LEN, calls one of two services chosen by whether
    ''' clsMess_Con.USER_ID is set, and parses the reply with the matching layout. It returns False,
    ''' after logging, on any validation, call or parse failure.
    ''' </summary>
    Public Function fcnReceiveFileList(ByVal strRoutingCode As String, ByVal strErrorCode As String, _
                            ByVal strOptionReceiveFileList As String, ByVal strSysType As String, _
                            ByVal strMsgType As String, ByVal strBankId As String, _
                            ByVal dtFileList As DataTable) As Boolean

        Dim clsFT_Message As clsFt_Message
        Dim strDataOutputInsertTux As String
        Dim i16Loop, i16SysLen As Integer
        Dim strAlert As String
        Dim FncName As String = "mdlFtCiRpc.fcnReceiveFileList"
        Dim strService As String = ""
        Dim objUIData_Input As Common.objUIData = Nothing
        Dim objUIData_Output As Common.objUIData = Nothing
        Dim colName As System.Data.DataColumn

        Try
            objUIData_Input = New Common.objUIData
            objUIData_Output = New Common.objUIData

            strRoutingCode = Trim(strRoutingCode)
            strErrorCode = Trim(strErrorCode)
            strOptionReceiveFileList = Trim(strOptionReceiveFileList)
            strSysType = Trim(strSysType)
            strMsgType = Trim(strMsgType)
            strBankId = Trim(strBankId)
            ' The four columns are added to the caller's table here, so the table must not already
            ' contain them. A duplicate column name throws, and the catch block turns that into a
            ' False result.
            colName = dtFileList.Columns.Add("FILE_NAME", Type.GetType("System.String"))
            colName.AllowDBNull = False  '"Bạn không được bỏ trống tên tập tin"
            dtFileList.Columns.Add("FILE_SIZE", Type.GetType("System.String"))
            dtFileList.Columns.Add("FILE_KEY", Type.GetType("System.String"))
            dtFileList.Columns.Add("FILE_DIR", Type.GetType("System.String"))
            clsFT_Message = New clsFt_Message
            ' Routing code, error code and option must match their lengths exactly after trimming.
            ' Shorter or longer values are both rejected.
            If (strRoutingCode.Length > clsFT_Message.ROUTING_CODE_LEN Or strRoutingCode.Length < clsFT_Message.ROUTING_CODE_LEN) Then
                Common.CommonUsing.subWriteLog(FncName, messagelog.ROUTINGCODE_LENGTH_ERR_LOG)
                fcnReceiveFileList = False
                Exit Function
            ElseIf (strErrorCode.Length > clsFT_Message.ERROR_CODE_LEN Or strErrorCode.Length < clsFT_Message.ERROR_CODE_LEN) Then
                Common.CommonUsing.subWriteLog(FncName, messagelog.ERRORCODE_LENGTH_ERR_LOG)
                fcnReceiveFileList = False
                Exit Function
            ElseIf (strOptionReceiveFileList.Length > clsFT_Message.OPTION_LEN Or strOptionReceiveFileList.Length < clsFT_Message.OPTION_LEN) Then
                Common.CommonUsing.subWriteLog(FncName, messagelog.OPTIONRECEIVEFILELIST_LENGTH_ERR_LOG)
                fcnReceiveFileList = False
                Exit Function
            ElseIf (Not fcnValidationDataInput(strSysType, clsFT_Message.SYS_TYPE_LEN)) Then
                Common.CommonUsing.subWriteLog(FncName, messagelog.SYSTYPE_LENGTH_GREATE_PERMIT_LENGTH_LOG)
                fcnReceiveFileList = False
                Exit Function
            ElseIf (Not fcnValidationDataInput(strMsgType, clsFT_Message.MSG_TYPE_LEN)) Then
                Common.CommonUsing.subWriteLog(FncName, messagelog.MSGSTSTYPE_LENGTH_GREATE_PERMIT_LENGTH_LOG)
                fcnReceiveFileList = False
                Exit Function
            ElseIf (Not fcnValidationDataInput(strBankId, clsFT_Message.SENDER_LEN)) Then
                Common.CommonUsing.subWriteLog(FncName, messagelog.BANKID_LENGTH_GREATE_PERMIT_LENGTH_LOG)
                fcnReceiveFileList = False
                Exit Function

            End If

            ' Each call pads to the named length, because fcnAddSpace is given the length minus
            ' one. The bank ID is padded to BANK_CODE_LEN.
            strSysType = fcnAddSpace(strSysType, clsFT_Message.SYS_TYPE_LEN - 1, " ")
            strMsgType = fcnAddSpace(strMsgType, clsFT_Message.MSG_TYPE_LEN - 1, " ")
            strBankId = fcnAddSpace(strBankId, clsFT_Message.BANK_CODE_LEN - 1, " ")
            strDataOutputInsertTux = strSysType & strMsgType & strBankId
            i16SysLen = strDataOutputInsertTux.Length

            ' Fills the request with spaces up to MESSAGE_LEN. If the padded fields already reach
            ' or pass MESSAGE_LEN, the loop does not run.
            For i16Loop = 1 To (clsFT_Message.MESSAGE_LEN - i16SysLen)
                strDataOutputInsertTux = strDataOutputInsertTux & " "
            Next i16Loop

            objUIData_Input.ROUTING_CODE = strRoutingCode
            objUIData_Input.ERROR_CODE = strErrorCode
            objUIData_Input.OPTION_CODE = strOptionReceiveFileList
            objUIData_Input.DATA = strDataOutputInsertTux
            ' A single message, so MSG_LEN and MSG_TOTAL_LEN are both MESSAGE_LEN and MSG_COUNT is
            ' 1.
            objUIData_Input.MSG_LEN = CType(clsFT_Message.MESSAGE_LEN, Integer)
            objUIData_Input.MSG_COUNT = 1
            objUIData_Input.MSG_TOTAL_LEN = CType(clsFT_Message.MESSAGE_LEN, Integer)
            strRoutingCode = ""
            ' A non-empty USER_ID on the shared clsMess_Con selects RF_SLA_0201002; otherwise
            ' RF_SLA_0201001 is called. This choice also sets the reply layout used below.
            If (mdlCommon.clsMess_Con.USER_ID <> "") Then
                strService = "RF_SLA_0201002"
            Else
                strService = "RF_SLA_0201001"
            End If
            ' Only a return value of -1 counts as call failure here; objUIData_Output is then
            ' parsed as the reply.
            If (ibps_call32(strService, objUIData_Input, objUIData_Output, IBPS_FLAGS.TPFlags.TPSIGRSTRT) = -1) Then
                strAlert = messagelog.FUNCTION_CALL_SERVICE_RF_SLA_0201001_NOT_SUCESS_LOG
                Common.CommonUsing.subWriteLog(FncName, strAlert)
                fcnReceiveFileList = False
                Exit Function
            End If
            ' The third argument is True only for RF_SLA_0201001, so that reply is parsed in the
            ' Tux layout and the other in the path-carrying layout.
            If (Not fcnUIDataToDataTable(objUIData_Output, dtFileList, (strService = "RF_SLA_0201001"))) Then
                fcnReceiveFileList = False
                Exit Function
            End If
        Catch exp As Exception
            strAlert = messagelog.GET_DATA_FILE_LIST_ERR_LOG & exp.ToString
            Common.CommonUsing.subWriteLog(MdlName & "." & FncName, strAlert)
            fcnReceiveFileList = False
            Exit Function
        End Try
        clsFT_Message = Nothing
        objUIData_Input = Nothing
        objUIData_Output = Nothing
        fcnReceiveFileList = True
    End Function

    ''' <summary>
    ''' Sets lBlockSizeMax to the largest of the three connection-speed constants. It starts from 0,
    ''' so a constant of 0 or below never wins. Returns False only if creating clsFt_Defines or
    ''' comparing throws.
    ''' </summary>
    Public Function fcnGet_Block_Size_Max(ByRef lBlockSizeMax As Long) As Boolean

        Dim clsFT_Defines As clsFt_Defines = Nothing

        Dim FncName As Object = "mdlFtCiRpc.fcnGet_Block_Size_Max"
        Dim strAlert As Object = ""
        Try
            lBlockSizeMax = 0

            clsFT_Defines = New clsFt_Defines

            ' Example: if the constants were ADSL 4096, dialup 1024 and LAN 8192, the result moves
            ' from 0 to 4096, stays at 4096, then becomes 8192.
            If (clsFT_Defines.CONNECTION_SPEED_ADSL > lBlockSizeMax) Then
                lBlockSizeMax = clsFT_Defines.CONNECTION_SPEED_ADSL
            End If

            If (clsFT_Defines.CONNECTION_SPEED_DIALUP > lBlockSizeMax) Then
                lBlockSizeMax = clsFT_Defines.CONNECTION_SPEED_DIALUP

            End If

            If (clsFT_Defines.CONNECTION_SPEED_LAN > lBlockSizeMax) Then
                lBlockSizeMax = clsFT_Defines.CONNECTION_SPEED_LAN
            End If
            fcnGet_Block_Size_Max = True
        Catch exp As Exception
            fcnGet_Block_Size_Max = False
        End Try
    End Function

    ''' <summary>
    ''' Checks that the target folder exists, then trims every argument in place and applies the
    ''' field-length rules. Because all parameters are ByRef, the caller's variables come back
    ''' trimmed even when validation fails part way.
    ''' </summary>
    Public Function fcnValidate_Data_Input(ByRef strRoutingCode As String, ByRef strErrorCode As String, _
                        ByRef strOptionReceiveFile As String, ByRef strSender As String, _
                        ByRef strFileName As String, ByRef strFilePath As String, _
                        ByRef strBlockSize As String, ByRef strSysType As String, _
                        ByRef strMsgType As String, ByRef strFileSize As String) As Boolean

        Dim clsFT_Message As clsFt_Message
        Dim FncName As String = "fcnValidate_Data_Input"
        Dim dirLoc As System.IO.DirectoryInfo
        Try
            ' The folder test trims the path for the check only; strFilePath itself is trimmed
            ' further down, and a missing folder returns False before any other argument is
            ' trimmed.
            dirLoc = New System.IO.DirectoryInfo(Trim(strFilePath))
            If dirLoc.Exists = False Then
                Common.CommonUsing.subWriteLog(FncName, messagelog.FILE_PATH_NOT_EXIT)
                dirLoc = Nothing
                fcnValidate_Data_Input = False
                Exit Function
            End If

            clsFT_Message = New clsFt_Message
            strRoutingCode = Trim(strRoutingCode)
            strErrorCode = Trim(strErrorCode)
            strOptionReceiveFile = Trim(strOptionReceiveFile)
            strSysType = Trim(strSysType)
            strMsgType = Trim(strMsgType)
            strSender = Trim(strSender)
            strFileName = Trim(strFileName)
            strFilePath = Trim(strFilePath)
            strBlockSize = Trim(strBlockSize)
            strFileSize = Trim(strFileSize)

            ' Routing code, error code and receive option must be exactly their defined lengths.
            If (strRoutingCode.Length > clsFT_Message.ROUTING_CODE_LEN Or strRoutingCode.Length < clsFT_Message.ROUTING_CODE_LEN) Then
                Common.CommonUsing.subWriteLog(FncName, messagelog.ROUTINGCODE_LENGTH_ERR_LOG)
                fcnValidate_Data_Input = False
                Exit Function

            ElseIf (strErrorCode.Length > clsFT_Message.ERROR_CODE_LEN Or strErrorCode.Length < clsFT_Message.ERROR_CODE_LEN) Then
                Common.CommonUsing.subWriteLog(FncName, messagelog.ERRORCODE_LENGTH_ERR_LOG)
                fcnValidate_Data_Input = False
                Exit Function

            ElseIf (strOptionReceiveFile.Length > clsFT_Message.OPTION_LEN Or strOptionReceiveFile.Length < clsFT_Message.OPTION_LEN) Then
                Common.CommonUsing.subWriteLog(FncName, messagelog.OPTIONRECEIVEFILE_LENGTH_ERR_LOG)
                fcnValidate_Data_Input = False
                Exit Function
            ElseIf (Not fcnValidationDataInput(strSysType, clsFT_Message.SYS_TYPE_LEN)) Then
                Common.CommonUsing.subWriteLog(FncName, messagelog.SYSTYPE_LENGTH_GREATE_PERMIT_LENGTH_LOG)
                fcnValidate_Data_Input = False
                Exit Function

            ElseIf (Not fcnValidationDataInput(strMsgType, clsFT_Message.MSG_TYPE_LEN)) Then
                Common.CommonUsing.subWriteLog(FncName, messagelog.MSGSTSTYPE_LENGTH_GREATE_PERMIT_LENGTH_LOG)
                fcnValidate_Data_Input = False
                Exit Function

            ElseIf (Not fcnValidationDataInput(strSender, clsFT_Message.SENDER_LEN)) Then
                Common.CommonUsing.subWriteLog(FncName, messagelog.SENDER_LENGTH_GREATE_PERMIT_LENGTH_LOG)
                fcnValidate_Data_Input = False
                Exit Function

            ElseIf (Not fcnValidationDataInput(strFileName, clsFT_Message.FILE_NAME_LEN)) Then
                Common.CommonUsing.subWriteLog(FncName, messagelog.FILENAME_LENGTH_GREATE_PERMIT_LENGTH_LOG)
                fcnValidate_Data_Input = False
                Exit Function

            ElseIf (Not fcnValidationDataInput(strBlockSize, clsFT_Message.BLOCK_SIZE_LEN)) Then
                Common.CommonUsing.subWriteLog(FncName, messagelog.BLOCKSIZE_GREATE_PERMIT_LENGTH_LOG)
                fcnValidate_Data_Input = False
                Exit Function

            End If

            clsFT_Message = Nothing
            dirLoc = Nothing
        Catch exp As Exception
            ' An exception returns False without writing a log entry, unlike the other failures in
            ' this method.
            fcnValidate_Data_Input = False
            Exit Function
        End Try

        fcnValidate_Data_Input = True
    End Function

    ''' <summary>
    ''' Streams file content from an open conversation into strFull_Path, creating the file or
    ''' overwriting it. Each received message is written as bytes until a FINISH message arrives or
    ''' an error event ends the loop. It returns False, with bolDelete_File set to True, whenever
    ''' the data should be discarded; the caller owns deleting the file and disconnecting.
    ''' </summary>
    Public Function fcnReceiveDataFile(ByVal cd As Bea.Tuxedo.ATMI.ConversationDescriptor, _
                                        ByVal bytebuff() As Byte, _
                                        ByVal strFull_Path As String, _
                                        ByRef bolDelete_File As Boolean) As Boolean
        Dim message As String = "", FncName As Object = "fcnReceiveDataFile"

        Dim intLen, intStatus As Integer
        Dim strTmp As String = ""
        Dim ACK As String = "ACK", iEvent As IBPS_FLAGS.TPEVENT

        Try

            ' FileMode.Create truncates any existing file, so an earlier partial download is
            ' overwritten rather than appended to.
            Dim fs As New FileStream(strFull_Path, FileMode.Create)
            Dim bw As BinaryWriter
            ' Encoding.Default is also used below to turn each received string back into bytes, so
            ' both sides of the conversion use the same code page.
            bw = New BinaryWriter(fs, System.Text.Encoding.Default)

            iEvent = IBPS_FLAGS.TPEVENT.TPEV_NONE
            bolDelete_File = False
            Do While True
                intStatus = -1
                message = ""
                intStatus = ibps_recv(cd, message, iEvent, IBPS_FLAGS.TPFlags.TPSIGRSTRT)

                ' A message that starts with FINISH after trimming ends the transfer. Its own text
                ' is not written to the file, and one more receive must succeed before the loop
                ' exits cleanly.
                If (message.Trim().Length >= 6) Then
                    If (message.Trim().Substring(0, 6) = "FINISH") Then
                        ' A non-zero status from this final receive marks the file for deletion. A
                        ' zero status exits with the file kept.
                        intStatus = ibps_recv(cd, message, iEvent, IBPS_FLAGS.TPFlags.TPSIGRSTRT)
                        If (intStatus <> 0) Then
                            Common.CommonUsing.subWriteLog(FncName, messagelog.RECEIVE_NOT_SUCESS_LOG)
                            bolDelete_File = True
                            Exit Do
                        Else
                            Exit Do
                        End If

                    End If
                End If

                ' On success the data is written below. If the event says the sender has handed
                ' over control, "ACK" is sent back with TPRECVONLY so that control returns to the
                ' sender and receiving can go on.
                If intStatus = 0 Then
                    If (iEvent = IBPS_FLAGS.TPEVENT.TPEV_SENDONLY) Then
                        If (ibps_send(cd, ACK, IBPS_FLAGS.TPFlags.TPRECVONLY) = -1) Then
                            Common.CommonUsing.subWriteLog(FncName, messagelog.SENT_FEDD_BACK_FROM_CI_ERR_LOG)
                            bolDelete_File = True
                            Exit Do
                        End If
                    End If
                ElseIf iEvent = IBPS_FLAGS.TPEVENT.TPEV_SVCFAIL Then
                    ' Each failure event logs its own text and ends the loop with the file marked
                    ' for deletion. Any other non-zero status falls to the generic branch below.
                    strTmp = messagelog.CONVERSATION_ERR_TPEV_SVCFAIL_LOG
                    Common.CommonUsing.subWriteLog(FncName, strTmp)
                    bolDelete_File = True
                    Exit Do
                ElseIf iEvent = IBPS_FLAGS.TPEVENT.TPEV_SVCERR Then
                    strTmp = messagelog.CONVERSATION_ERR_TPEV_SVCERR_LOG
                    Common.CommonUsing.subWriteLog(FncName, strTmp)
                    bolDelete_File = True
                    Exit Do
                ElseIf iEvent = IBPS_FLAGS.TPEVENT.TPEV_DISCONIMM Then
                    strTmp = messagelog.CONVERSATION_ERR_TPEV_DISCONIMM_LOG
                    Common.CommonUsing.subWriteLog(FncName, strTmp)
                    bolDelete_File = True
                    Exit Do
                Else
                    strTmp = messagelog.PROGRAM_ERR_RECEIVE_DATA_LOG
                    Common.CommonUsing.subWriteLog(FncName, strTmp)
                    bolDelete_File = True
                    Exit Do
                End If
                ' A write failure marks the file for deletion but does not leave the loop, so the
                ' conversation is still drained to its end.
                Try
                    intLen = message.Length
                    ' The ByVal buffer is replaced by the encoded bytes of each message, so the
                    ' size the caller gave it does not limit how much is written.
                    bytebuff = System.Text.Encoding.Default.GetBytes(message)
                    If (intLen > 0) Then
                        bw.Write(bytebuff, 0, bytebuff.Length)
                    End If
                Catch exp2 As Exception
                    Common.CommonUsing.subWriteLog(FncName, messagelog.WRITE_FILE_ERR_LOG)
                    bolDelete_File = True
                End Try

            Loop
            ' The file is closed only when the loop ends normally; the outer catch sets both
            ' failure results.
            fs.Close()
            bw = Nothing
            fs.Dispose()
            ' The Boolean result follows the deletion flag: any path that set it returns False.
            If (bolDelete_File) Then

                fcnReceiveDataFile = False
                Exit Function
            End If
        Catch exp As Exception
            bolDelete_File = True
            fcnReceiveDataFile = False
            Exit Function
        End Try
        fcnReceiveDataFile = True
    End Function

    ''' <summary>
    ''' Fills objDataInput with a single fixed-width receive request of MESSAGE_LEN characters. In
    ''' order, the data holds system type, message type and sender; padding to the end of the
    ''' receiver field; the file name; a run of spaces in place of the full path; padding to the end
    ''' of the application-name field; and the block size.
    ''' </summary>
    Public Function fcnCreate_ObjUIData(ByRef strRoutingCode As String, _
                                     ByRef strErrorCode As String, _
                                     ByRef strOptionReceiveFile As String, _
                                     ByRef strSender As String, _
                                     ByRef strFileName As String, _
                                     ByRef strFilePath As String, _
                                     ByRef strBlockSize As String, _
                                     ByRef strSysType As String, _
                                     ByRef strMsgType As String, _
                                     ByRef strFileSize As String, _
                                     ByRef objDataInput As Common.objUIData) As Boolean
        Dim FncName As String = "fcnCreate_ObjUIData"
        Dim clsFT_Message As clsFt_Message = Nothing
        Dim strDataInputBagFTM As String = ""
        Dim i16Loop As Integer
        Dim strLen As Integer

        Try

            clsFT_Message = New clsFt_Message

            objDataInput.ROUTING_CODE = strRoutingCode
            objDataInput.ERROR_CODE = strErrorCode
            objDataInput.OPTION_CODE = strOptionReceiveFile
            objDataInput.MSG_LEN = clsFT_Message.MESSAGE_LEN
            objDataInput.MSG_COUNT = 1
            objDataInput.MSG_TOTAL_LEN = clsFT_Message.MESSAGE_LEN
            ' These parameters are ByRef, so the caller's variables come back padded.
            ' fcnReceiveFile depends on this and trims TempFolder and strFileName again before its
            ' final copy.
            strSysType = fcnAddSpace(strSysType, clsFT_Message.SYS_TYPE_LEN - 1, " ")
            strMsgType = fcnAddSpace(strMsgType, clsFT_Message.MSG_TYPE_LEN - 1, " ")
            strSender = fcnAddSpace(strSender, clsFT_Message.SENDER_LEN - 1, " ")
            strFileName = fcnAddSpace(strFileName, clsFT_Message.FILE_NAME_LEN - 1, " ")
            strFilePath = fcnAddSpace(strFilePath, clsFT_Message.FULL_FILE_NAME_LEN - 1, " ")
            strBlockSize = fcnAddSpace(strBlockSize, clsFT_Message.BLOCK_SIZE_LEN - 1, " ")
            strDataInputBagFTM = ""
            strDataInputBagFTM = strSysType & strMsgType
            strDataInputBagFTM = strDataInputBagFTM & strSender
            ' Pads to CTR_RECEIVER_POS + RECEIVER_LEN characters. For example, if that sum were
            ' 40, the call with 39 makes the string 40 long, so the file name begins at position
            ' 41.
            strDataInputBagFTM = fcnAddSpace(strDataInputBagFTM, clsFT_Message.CTR_RECEIVER_POS + clsFT_Message.RECEIVER_LEN - 1, " ")
            strDataInputBagFTM = strDataInputBagFTM & strFileName
            ' A loop from 0 to FULL_FILE_NAME_LEN runs FULL_FILE_NAME_LEN + 1 times. The padded
            ' strFilePath is not placed in the data; only spaces are.
            For i16Loop = 0 To clsFT_Message.FULL_FILE_NAME_LEN
                strDataInputBagFTM = strDataInputBagFTM & " "
            Next i16Loop

            ' Brings the string to the end of the application-name field, so the block size starts
            ' right after it.
            strDataInputBagFTM = fcnAddSpace(strDataInputBagFTM, clsFT_Message.CTR_APPL_NAME_POS + clsFT_Message.APPL_NAME_LEN - 1, " ")
            strDataInputBagFTM = strDataInputBagFTM & strBlockSize

            strLen = strDataInputBagFTM.Length

            ' Final padding to MESSAGE_LEN. If the string is already that long or longer, the loop
            ' does not run.
            For i16Loop = 1 To (clsFT_Message.MESSAGE_LEN - strLen)
                strDataInputBagFTM = strDataInputBagFTM & " "
            Next i16Loop

            objDataInput.DATA = strDataInputBagFTM

            clsFT_Message = Nothing

            Return True
        Catch exp As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Deletes a local file and reports whether a file was actually removed. A missing file is
    ''' logged and returns False, and an exception returns False without logging.
    ''' </summary>
    Public Function fcnDelete_File(ByVal strFull_Path As String) As Boolean
        Dim FncName As String = "fcnDelete_File"
        Dim strAlert As String = ""
        Try
            ' Logged on every call, before the existence check, so the log line appears even when
            ' no file is found.
            Common.CommonUsing.subWriteLog(FncName, messagelog.DELETE_FILE_INTEGRITY_ERR_LOG)

            If (System.IO.File.Exists(strFull_Path)) Then
                System.IO.File.Delete(strFull_Path)
                Return True
            Else
                strAlert = messagelog.FILE_WITH_PATH_LOG & strFull_Path & messagelog.FILE_NOT_EXIST_ERR_LOG
                Common.CommonUsing.subWriteLog(FncName, strAlert)
                Return False
            End If

        Catch exp As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Fetches one file into strFilePath\TEMP and then moves it to strFilePath. When gUser_FTP is
    ''' empty it runs the Tuxedo conversation, records the file in tblFILE_LIST through objDAL and
    ''' acknowledges the server. Otherwise it downloads over FTP and reports the status. strRescode
    ''' carries a status code back on most failure paths.
    ''' </summary>
    Public Function fcnReceiveFile(ByVal strRoutingCode As String, ByVal strErrorCode As String, _
                           ByVal strOptionReceiveFile As String, ByVal strSender As String, _
                           ByVal strFileName As String, ByVal strFilePath As String, _
                           ByVal strBlockSize As String, ByVal strSysType As String, _
                           ByVal strMsgType As String, ByVal strFileSize As String, _
                           ByRef strRescode As String, ByVal sFILE_KEY As String, _
                          ByVal objDAL As DBTools.DAL, Optional ByVal strFile_Dir As String = "") As Boolean
        Dim clsFT_Defines As clsFt_Defines = Nothing
        Dim clsFT_Message As clsFt_Message = Nothing
        Dim objUIData_Input As Common.objUIData = Nothing
        Dim FncName As Object = "mdlFtCiRpc.fcnReceiveFile"
        Dim retval As Object = Nothing
        Dim strMessageSendDataInput As String = ""
        Dim strMessageReceiveFromCI As String = ""
        Dim strMessage As String = ""
        Dim strMsg As String = ""
        Dim strHash_Value As String = ""
        Dim lBlockSize As Long = 0
        Dim strRecvMsgType As String = ""
        Dim bolDelete_File As Boolean = False
        Dim dataBuff() As Byte
        Dim iEvent As IBPS_FLAGS.TPEVENT = IBPS_FLAGS.TPEVENT.TPEV_NONE
        ' The TEMP subfolder is created before any validation, so it exists even when the call
        ' fails early.
        Dim TempFolder As String = strFilePath & "\TEMP"
        If System.IO.Directory.Exists(TempFolder) = False Then
            System.IO.Directory.CreateDirectory(TempFolder)
        End If
        Dim strCode = ""

        ' The file name is joined directly onto folder paths below. It is rejected here, before
        ' either transfer branch runs, if it is blank, a dot entry, or contains any character not
        ' allowed in a file name.
        If Not fcnIsPlainFileName(strFileName) Then
            Common.CommonUsing.subWriteLog(FncName, messagelog.FILE_NAME_ERR_LOG)
            strRescode = (New clsFt_Defines).CI_STATUS_INPUT_PARAMETER_ERR
            Return False
        End If

        Console.WriteLine(Common.CommonUsing.gUser_FTP)
        ' An empty FTP user selects the Tuxedo conversation; any other value uses the shared
        ' gFTP_FCE connection.
        If Common.CommonUsing.gUser_FTP = "" Then


            Try
                ' The starting result code, which stays in place only if no later step assigns
                ' one.
                strRescode = "00"
                Try
                    clsFT_Defines = New clsFt_Defines
                    clsFT_Message = New clsFt_Message


                    objUIData_Input = New Common.objUIData

                Catch exp As Exception
                    Common.CommonUsing.subWriteLog(FncName, messagelog.CREATE_CLASS_ERR_LOG)
                    strRescode = clsFT_Defines.CI_STATUS_INIT_DEFINE_ERR
                    Return False
                End Try
                ' strFileSize is converted with CType. A non-numeric size throws here and is
                ' handled by the outer catch, which logs and returns False.
                If (Not fcnTestSpaceDisk(TempFolder, CType(strFileSize, Long))) Then
                    Common.CommonUsing.subWriteLog(FncName, messagelog.RECEIVE_NOT_ENOUGH_FREESPACE)
                    strRescode = clsFT_Defines.CI_STATUS_FREESPACE_ERR
                    Return False
                End If

                ' TempFolder is passed ByRef and comes back trimmed. A missing TEMP folder fails
                ' here even though it was created above, if the create did not take effect.
                If (Not fcnValidate_Data_Input(strRoutingCode, strErrorCode, strOptionReceiveFile, strSender, _
                                               strFileName, TempFolder, _
                                            strBlockSize, strSysType, strMsgType, strFileSize)) Then
                    strRescode = clsFT_Defines.CI_STATUS_INPUT_PARAMETER_ERR
                    Return False
                End If
                MAXCAR = 0

                ' Fills the module-level MAXCAR with the largest configured block size.
                If (Not fcnGet_Block_Size_Max(MAXCAR)) Then
                    strMessage = messagelog.GET_MAX_SPEED_ERR_LOG
                    Common.CommonUsing.subWriteLog(FncName, strMessage)
                    strRescode = clsFT_Defines.CI_STATUS_GET_MAX_SPEED_ERR
                    Return False
                End If
                Try
                    ' The block size must parse as a number; otherwise a dedicated status is
                    ' returned.
                    lBlockSize = CType(strBlockSize, Long)
                Catch exp As Exception
                    strMessage = messagelog.CONVERT_BLOCK_SIZE_INTO_STRING_ERR_LOG & exp.Message
                    Common.CommonUsing.subWriteLog(FncName, strMessage)
                    strRescode = clsFT_Defines.CI_STATUS_CONVERT_BLOCKSIZE_TO_STRING_ERR
                    Return False
                End Try

                ' ReDim gives lBlockSize + 1 elements, because the upper bound is inclusive. The
                ' buffer is sized again once the server sends its own block size.
                ReDim dataBuff(CType(lBlockSize, Integer))

                ' The local destination is built before fcnCreate_ObjUIData pads TempFolder, so it
                ' uses the trimmed folder and the trimmed name.
                strMessageReceiveFromCI = Trim(TempFolder) & "\\" & strFileName
                If (Not fcnCreate_ObjUIData(strRoutingCode, _
                                            strErrorCode, _
                                            strOptionReceiveFile, strSender, _
                                            strFileName, TempFolder, strBlockSize, strSysType, strMsgType, strFileSize, _
                                            objUIData_Input)) Then
                    strMessage = messagelog.CREATE_OBJUIDATA_ERR
                    Common.CommonUsing.subWriteLog(FncName, strMessage)
                    strRescode = clsFT_Defines.CI_STATUS_MAKE_MESSAGE_FOR_CONNECT_ERR
                    Return False
                End If
                'Create Conversation connect toi nhan file moi

                '**** Connect up server
                retval = ibps_connect32("RF_SFA_0201001", objUIData_Input, IBPS_FLAGS.TPFlags.TPSIGRSTRT Or IBPS_FLAGS.TPFlags.TPRECVONLY)
                ' A connect that returns Nothing means no conversation was opened, so no
                ' disconnect is attempted on this path.
                If retval Is Nothing Then
                    strMessage = messagelog.NO_INIT_TRANSEFER_SERVICE_ERR_LOG
                    Common.CommonUsing.subWriteLog(FncName, strMessage)
                    strRescode = clsFT_Defines.CI_STATUS_CONNECT_ERR
                    Return False
                End If

                Dim _buff As String = ""
                ' The first receive must return the server's header. Every failure from here on
                ' disconnects before returning, so the conversation is not left open.
                If ibps_recv(retval, _buff, iEvent, IBPS_FLAGS.TPFlags.TPSIGRSTRT) = -1 Then
                    strMessage = messagelog.CI_RECEIVE_SING_NOT_SUCESS_ERR_LOG
                    Common.CommonUsing.subWriteLog(FncName, strMessage)
                    If ibps_discon32(retval) = -1 Then
                        strMessage = messagelog.DISCONNECT_ERR_LOG
                        Common.CommonUsing.subWriteLog(FncName, strMessage)
                    End If
                    strRescode = clsFT_Defines.CI_STATUS_RECEIVE_MESSAGE_ERR
                    Return False
                End If
                ' Receiving a success event as the first message means the service ended without
                ' sending a file, and this is treated as an error.
                If (iEvent = IBPS_FLAGS.TPEVENT.TPEV_SVCSUCC) Then
                    strMessage = messagelog.RECEIVE_FLAG_ERR_LOG
                    Common.CommonUsing.subWriteLog(FncName, strMessage)
                    If ibps_discon32(retval) = -1 Then
                        strMessage = messagelog.DISCONNECT_ERR_LOG
                        Common.CommonUsing.subWriteLog(FncName, strMessage)
                    End If
                    strRescode = clsFT_Defines.CI_STATUS_FLAG_IS_SVCSUCC_ERR
                    Return False
                Else

                    ' The message type is read from the header at its 0-based position plus 1; a
                    ' FINISH type here means the server refused the transfer.
                    strRecvMsgType = Mid(_buff, clsFT_Message.CTR_MSG_TYPE_POS + 1, clsFT_Message.MSG_TYPE_LEN)
                    strRecvMsgType = Trim(strRecvMsgType)
                    If (strRecvMsgType.Equals(clsFT_Defines.MSG_TYPE_FINISH)) Then
                        strMsg = Trim(Mid(_buff, clsFT_Message.CTR_RES_CODE_POS + 1, clsFT_Message.RES_CODE_LEN))
                        strMessage = messagelog.GET_SING_DISCONNECT_CONVERSTATION_ERR_LOG & strMsg
                        ' The Select Case picks the log text for the server's reason code.
                        ' strRescode is always replaced afterwards by
                        ' CI_STATUS_SERVER_DISCONNECT_CONVERSTATION, whichever case matched.
                        Select Case strMsg
                            Case clsFT_Defines.SR_STATUS_SND_ALLOW_ERR
                                strMessage = strMessage & messagelog.NOT_PERMIT_TRANFER_ERR_LOG
                                strRescode = clsFT_Defines.SR_STATUS_SND_ALLOW_ERR
                            Case clsFT_Defines.SR_STATUS_READ_ERR
                                strMessage = strMessage & messagelog.OPEN_FILE_SERVER_ERR_LOG
                                strRescode = clsFT_Defines.SR_STATUS_READ_ERR
                            Case clsFT_Defines.SR_STATUS_SND_ERR
                                strMessage = strMessage & messagelog.RECEIVE_SENT_ERR_LOG
                                strRescode = clsFT_Defines.SR_STATUS_READ_ERR
                            Case clsFT_Defines.SR_STATUS_DISCONNECT_ERR
                                strMessage = strMessage & messagelog.LINE_DISCONNECT_ERR_LOG
                                strRescode = clsFT_Defines.SR_STATUS_DISCONNECT_ERR
                            Case clsFT_Defines.SR_STATUS_SQL_ERR
                                strMessage = strMessage & messagelog.SQL_ERR_LOG
                                strRescode = clsFT_Defines.SR_STATUS_SQL_ERR
                            Case clsFT_Defines.SR_STATUS_MSG_ERR
                                strMessage = strMessage & messagelog.MEAAGSE_ERR_LOG
                                strRescode = clsFT_Defines.SR_STATUS_MSG_ERR
                            Case clsFT_Defines.SR_STATUS_FILE_NAME_ERR
                                strMessage = strMessage & messagelog.FILE_NAME_ERR_LOG
                                strRescode = clsFT_Defines.SR_STATUS_FILE_NAME_ERR
                            Case clsFT_Defines.SR_STATUS_OPEN_ERR
                                strMessage = strMessage & messagelog.OPEN_FILE_ERR_LOG
                                strRescode = clsFT_Defines.SR_STATUS_OPEN_ERR
                            Case clsFT_Defines.SR_STATUS_OTHER_ERR
                                strMessage = strMessage & messagelog.OTHER_ERR_LOG
                                strRescode = clsFT_Defines.SR_STATUS_OTHER_ERR
                            Case clsFT_Defines.SR_STATUS_NO_FILE
                                strMessage = strMessage & messagelog.NO_FILE_SEND_CI_ERR_LOG
                                strRescode = clsFT_Defines.SR_STATUS_NO_FILE
                            Case clsFT_Defines.SR_STATUS_MAX_SND_NO_ERR
                                strMessage = strMessage & messagelog.FILE_SENT_GREATE_TIMES_PERMIT_ERR_LOG
                                strRescode = clsFT_Defines.SR_STATUS_MAX_SND_NO_ERR
                        End Select
                        Common.CommonUsing.subWriteLog(FncName, strMessage)
                        If ibps_discon32(retval) = -1 Then
                            strMessage = messagelog.DISCONNECT_ERR_LOG
                            Common.CommonUsing.subWriteLog(FncName, strMessage)
                        End If
                        strRescode = clsFT_Defines.CI_STATUS_SERVER_DISCONNECT_CONVERSTATION
                        Return False
                    End If

                    ' The hash value and block size come from fixed header positions. A block size
                    ' that is not numeric throws into the inner catch, which marks the file for
                    ' deletion.
                    strHash_Value = Mid(_buff, clsFT_Message.CTR_HASH_VALUE_POS + 1, clsFT_Message.HASH_VALUE_LEN)
                    lBlockSize = CType(Mid(_buff, clsFT_Message.CTR_BLOCK_SIZE_POS + 1, clsFT_Message.BLOCK_SIZE_LEN), Long)

                    ReDim dataBuff(CType(lBlockSize, Integer))
                    'Nhận nội dung file từ Server

                    Try
                        ' The file is written to TEMP under the trimmed name. On failure the
                        ' conversation is closed, and the file is deleted only if
                        ' fcnReceiveDataFile asked for it.
                        If Not fcnReceiveDataFile(retval, dataBuff, strMessageReceiveFromCI, bolDelete_File) Then
                            strMessage = messagelog.RECEIVE_NOT_SUCESS_LOG
                            strRescode = clsFT_Defines.CI_STATUS_GET_DATA_FILE_ERR
                            Common.CommonUsing.subWriteLog(FncName, strMessage)
                            If ibps_discon32(retval) = -1 Then
                                strMessage = messagelog.DISCONNECT_ERR_LOG
                                Common.CommonUsing.subWriteLog(FncName, strMessage)
                            End If
                            If bolDelete_File Then fcnDelete_File(strMessageReceiveFromCI)
                            Return False
                        End If

                        ' Builds the acknowledgement: MESSAGE_LEN - RES_CODE_LEN - BANK_CODE_LEN
                        ' spaces, then the success code, then spaces up to MESSAGE_LEN. For
                        ' example, lengths 100, 2 and 8 would put the code at characters 91 to 92,
                        ' followed by 8 spaces.
                        strMessageSendDataInput = ""
                        Dim i As Integer
                        Dim length As Integer = strMessageSendDataInput.Length
                        For i = 1 To clsFT_Message.MESSAGE_LEN - length - clsFT_Message.RES_CODE_LEN - clsFT_Message.BANK_CODE_LEN
                            strMessageSendDataInput = strMessageSendDataInput & " "
                        Next
                        strMessageSendDataInput = strMessageSendDataInput & clsFT_Defines.SR_STATUS_SUCCESS
                        For i = 1 To clsFT_Message.MESSAGE_LEN - (strMessageSendDataInput.Length)
                            strMessageSendDataInput = strMessageSendDataInput & " "
                        Next i
                        Dim dtFilelist As DataTable
                        Dim blnResult As Boolean = False
                        Try
                            ' Single quotes in every value are doubled before being placed in the
                            ' SQL text. The connection is opened only if the DAL reports it is not
                            ' connected.
                            strCode = "SELECT TRX_FILE_NAME FROM tblFILE_LIST WHERE TRX_FILE_NAME='" & Replace(strFileName.Trim, "'", "''") & "'"
                            If Not objDAL.isConnected Then objDAL.Connect()

                            dtFilelist = objDAL.ExecQuery(strCode, "tbl")
                            If dtFilelist.Rows.Count = 0 Then
                                ' A new row stores SD_TIME as gTRX_DATE followed by the current
                                ' HHmmss, TRX_DATE as characters 7 to 14 of the file name, and
                                ' fixed values N, R, 00 and N for UPDATE_SUCC, SR, FILE_STATUS and
                                ' RECORD_COUNT.
                                strCode = "INSERT INTO tblFILE_LIST(SD_TIME,TRX_FILE_NAME,TRX_DATE,UPDATE_SUCC,SR,FILE_STATUS,FILE_SIZE,RECORD_COUNT,FILE_KEY) VALUES ('" & gTRX_DATE & Now.ToString("HHmmss") & "','" & Replace(strFileName.Trim, "'", "''") & "','" & Replace(Mid(strFileName, 7, 8), "'", "''") & "','N','R','00','" & Replace(strFileSize, "'", "''") & "','N','" & Replace(sFILE_KEY, "'", "''") & "')"
                            Else
                                ' An existing row for the same file name is reset to status 00 and
                                ' UPDATE_SUCC N, with a new send time and key.
                                strCode = "UPDATE tblFILE_LIST SET FILE_STATUS='00',UPDATE_SUCC='N', SD_TIME='" & gTRX_DATE & Now.ToString("HHmmss") & "', FILE_KEY='" & Replace(sFILE_KEY, "'", "''") & "' WHERE TRX_FILE_NAME='" & Replace(strFileName.Trim, "'", "''") & "'"
                            End If

                            ' An exception in the query or the write is logged and leaves
                            ' blnResult False, so it is handled the same way as a failed write.
                            blnResult = objDAL.ExecNonQuery(strCode, True)
                        Catch ex As Exception
                            Common.CommonUsing.subWriteLog(New String() {"fcnReceiveFile2" & ex.ToString})
                        End Try

                        ' The database record is written before the acknowledgement is sent, so a
                        ' failed write ends the conversation without the server ever receiving the
                        ' success code.
                        If Not blnResult Then
                            If ibps_discon32(retval) = -1 Then
                                strMessage = messagelog.DISCONNECT_ERR_LOG
                                Common.CommonUsing.subWriteLog(FncName, strMessage)
                            End If
                            strRescode = clsFT_Defines.CI_STATUS_FLAG_IS_SVCSUCC_ERR   ' Gia tri ma CI tra ve khi CI error
                            Return False
                        End If

                        ' A failed send marks the file for deletion; the block below then removes
                        ' it and disconnects.
                        If ibps_send(retval, strMessageSendDataInput, IBPS_FLAGS.TPFlags.TPRECVONLY) = -1 Then
                            Common.CommonUsing.subWriteLog(FncName, messagelog.SENT_FEDD_BACK_FROM_CI_ERR_LOG)
                            bolDelete_File = True
                        End If
                    Catch ex As Exception
                        strMessage = messagelog.HAVE_ERR_IN_TRY_CATCH_LOG & ex.ToString
                        Common.CommonUsing.subWriteLog(FncName, strMessage)
                        bolDelete_File = True
                    End Try
                    clsFT_Message = Nothing
                    clsFT_Defines = Nothing
                    ' Any deletion request from the send step or the inner catch discards the TEMP
                    ' file, closes the conversation and returns False.
                    If bolDelete_File Then
                        If (Not fcnDelete_File(strMessageReceiveFromCI)) Then
                            Common.CommonUsing.subWriteLog(FncName, messagelog.DELETE_FILE_NOT_SUCESS_ERR_LOG)
                        End If
                        If ibps_discon32(retval) = -1 Then
                            strMessage = messagelog.DISCONNECT_ERR_LOG
                            Common.CommonUsing.subWriteLog(FncName, strMessage)
                        End If
                        Return False
                    End If
                End If
            Catch exp As Exception
                strMessage = messagelog.RECEIVE_FILE_NOT_SUCESS_ERR_LOG & exp.Message
                Common.CommonUsing.subWriteLog(FncName, strMessage)
                If ibps_discon32(retval) = -1 Then
                    strMessage = messagelog.DISCONNECT_ERR_LOG
                    Common.CommonUsing.subWriteLog(FncName, strMessage)
                End If
                Return False
            End Try

            ' The request object is released only on the success path of the Tuxedo branch.
            objUIData_Input = Nothing
            'Nhận tin báo kết thúc từ CI
            If (ibps_recv(retval, strMessageSendDataInput, IBPS_FLAGS.TPFlags.TPSIGRSTRT) = -1) Then
                ' A missing final message is only logged. The transfer still counts as successful
                ' and continues to the copy step.
                Common.CommonUsing.subWriteLog(FncName, "Khong nhan duoc tin hieu cuoi")
                bolDelete_File = False
            End If
            ' The conversation is always closed here, after the final receive, whatever that
            ' receive returned.
            If ibps_discon32(retval) = -1 Then
                strMessage = messagelog.DISCONNECT_ERR_LOG
                Common.CommonUsing.subWriteLog(FncName, strMessage)
            End If

        Else
            ' FTP branch. "01" is the value that lets the download go ahead: it is the starting
            ' value when the client is already connected, or the result of Connect.
            Dim TrangThai = "01"
            Dim Result As Boolean = False
            Dim Ket_Qua As String = ""

            If (Not gFTP_FCE.isConnected) Then TrangThai = gFTP_FCE.Connect()
            If TrangThai = "01" Then
                TrangThai = gFTP_FCE.fcnGetFile(strFile_Dir.Trim & "/" & strFileName, TempFolder)
            End If
            ' Only "03" updates the file list and reaches the copy step; any other result returns
            ' False after the status is reported. Each result code sent on is two spaces followed
            ' by two characters.
            Select Case TrangThai

                Case "03"
                    Result = fcnUpdateFileList(strFileName, gTRX_DATE, strFileSize, "N", "N", sFILE_KEY, objDAL, True)
                    If Result Then
                        Ket_Qua = "  03"
                    Else
                        Ket_Qua = "  41"
                    End If
                Case "00"
                    Ket_Qua = "  42"
                Case Else
                    Ket_Qua = "  " & TrangThai
            End Select
            ' The status is reported to the server on every FTP outcome, including failures.
            subUpdateFileStatusOnServer(strFileName, Ket_Qua, objDAL)
            If TrangThai <> "03" Then
                Return False
            End If
        End If


        ' Trimming undoes the padding that fcnCreate_ObjUIData applied through its ByRef
        ' parameters, so the copy uses the real folder and file name.
        TempFolder = Trim(TempFolder)
        strFileName = Trim(strFileName)
        If IO.File.Exists(TempFolder & "\" & strFileName) Then
            System.Threading.Thread.Sleep(5)
            ' The copy overwrites any file already in strFilePath, and the TEMP copy is deleted
            ' afterwards. If no TEMP file exists, the method still returns True.
            IO.File.Copy(TempFolder & "\" & strFileName, strFilePath & "\" & strFileName, True)
            IO.File.Delete(TempFolder & "\" & strFileName)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns True only for a name that, once trimmed, is not empty, not "." or "..", and contains
    ''' none of the platform's invalid file-name characters. Those include the directory separators,
    ''' so the name cannot point into another folder.
    ''' </summary>
    Private Function fcnIsPlainFileName(ByVal strName As String) As Boolean
        If strName Is Nothing Then Return False
        Dim strTrimmed As String = strName.Trim()
        If strTrimmed.Length = 0 OrElse strTrimmed = "." OrElse strTrimmed = ".." Then Return False
        If strTrimmed.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Reports a file's result code to the server through RF_UFA_0102001. It overwrites fields of
    ''' the shared clsMess_Con from global settings, so any later code that reads clsMess_Con sees
    ''' these values.
    ''' </summary>
    Public Sub subUpdateFileStatusOnServer(ByVal sFILE_NAME As String, ByVal sRES_CODE As String, ByVal objDAL As DBTools.DAL)
        clsMess_Con.SYS_TYPE = gSYSTEM_CODE
        clsMess_Con.MSG_TYPE = gMSG_TYPE_FTL
        clsMess_Con.STATUS_CODE = "1"
        clsMess_Con.TR_DATE = gTRX_DATE
        clsMess_Con.CI_CODE = gBANK_CODE
        clsMess_Con.CI_ID = gBANK_ID
        clsMess_Con.O_RPC_ID = gO_RPC_ID
        clsMess_Con.RES_CODE = sRES_CODE
        clsMess_Con.RESPONSE_TIME = sRES_CODE
        clsMess_Con.TR_CRT_TIME = ""
        clsMess_Con.TAD_ID = gTAD_ID
        Dim strService As String = "RF_UFA_0102001"
        clsMess_Con.TR_TYPE = "510670"
        clsMess_Con.FILE_NAME = sFILE_NAME
        clsMess_Con.SEND_TIME = gTRX_DATE & Now.ToString("HHmmss")
        ' The message number comes from a serial generator that uses objDAL and the transaction
        ' date, so each report needs a working database connection.
        clsMess_Con.MSG_NO = objCom.fcnCreateSerialNo(gTRX_DATE, objDAL, True)
        clsMess_Con.Ikey_Serial = fcnGetSerial(gIKEY_SERIAL)
        Dim objUIData_Input As Common.objUIData = New Common.objUIData
        objUIData_Input.ROUTING_CODE = gROUTING_CODE
        objUIData_Input.OPTION_CODE = gOPTION_CODE
        objUIData_Input.ERROR_CODE = gERROR_CODE
        ' The request data is the message text built by clsMess_Con, passed through
        ' ibps_UTF8ToString before sending.
        objUIData_Input.DATA = mdlIBPS_Tux.ibps_UTF8ToString(clsMess_Con.getMessageReceiveFile)
        ' The same object is passed as both request and reply, so the reply overwrites the request
        ' fields. The call's result is not acted on, and a failed report does not change what
        ' fcnReceiveFile returns.
        If ibps_call32(strService, objUIData_Input, objUIData_Input, IBPS_FLAGS.TPFlags.TPNOFLAGS) = 0 Then
        End If
    End Sub
End Module
