' Provides shared helpers for converting Vietnamese text between Unicode and a legacy single-byte
' encoding, loading configuration, and looking up rows in module-level tables. subReadConfigInfo
' runs a batch of tblENV_CONTROL queries into module globals, then fills the lookup tables
' gDtFile_Info, gDtRES_CODE, gDtService_List, gDtHVFormat and gDtCI_List. The fcn* lookups filter
' those in-memory tables and return an empty string or False when there is no match or an error.
' subSetConnectInfo reads globals that subReadConfigInfo sets, so configuration must be loaded
' first. The getTRX_STEP and getBankCode helpers query the database directly instead.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text
Imports Common
Imports DBTools

Partial Module mdlCommon

    ''' <summary>
    ''' Scans ii in order and returns the index of the first entry equal to the decimal text of i.
    ''' When nothing matches, the function falls off the end and returns the Integer default of 0,
    ''' the same value as a match on the first entry.
    ''' </summary>
    Private Function gInd(ByVal i As Integer, ByVal ii() As String) As Integer
        Dim j As Integer
        For j = 0 To ii.Length - 1
            If i.ToString = ii(j) Then
                Return j
            End If
        Next
    End Function

    ''' <summary>
    ''' Converts each character by looking up its UTF-16 code in the decimal list, then taking the
    ''' character at the same position in the VNI table. Characters not in the list are copied
    ''' unchanged. Only the VNI table is read here.
    ''' </summary>
    Public Function Unicode2ABC(ByVal str As String) As String
        Try
            ' In VB an empty or Nothing string equals "", so either input comes back as given
            ' without entering the loop.
            If str = "" Then Return str
            Dim TCVN As String = "x¸µ¶·¹¨¾»¼½Æ©ÊÇÈÉËÐÌÎÏÑªÕÒÓÔÖÝ×ØÜÞãßáâä«èåæçé¬íêëìîóïñòô­øõö÷ùýúûüþ®¸µ¶·¹¡¾»¼½Æ¢ÊÇÈÉËÐÌÎÏÑ£ÕÒÓÔÖÝ×ØÜÞãßáâä¤èåæçé¥íêëìîóïñòô¦øõö÷ùýúûüþ§"
            Dim VNI As String = "x¸µ¶·¹¨¾»¼½Æ©ÊÇÈÉËÐÌÎÏÑªÕÒÓÔÖÝ×ØÜÞãßáâä«èåæçé¬íêëìîóïñòô­øõö÷ùýúûüþ®¸µ¶·¹¡¡¡¡¡¡¢¢¢¢¢¢ÐÌÎÏÑ££££££Ý×ØÜÞãßáâä¤¤¤¤¤¤¥¥¥¥¥¥óïñòô¦¦¦¦¦¦ýúûüþ§"
            Dim unicode As String = "120,225,224,7843,227,7841,259,7855,7857,7859,7861,7863,226,7845,7847,7849,7851,7853,233,232,7867,7869,7865,234,7871,7873,7875,7877,7879,237,236,7881,297,7883,243,242,7887,245,7885,244,7889,7891,7893,7895,7897,417,7899,7901,7903,7905,7907,250,249,7911,361,7909,432,7913,7915,7917,7919,7921,253,7923,7927,7929,7925,273,225,224,7843,227,7841,258,7855,7857,7859,7861,7863,194,7845,7847,7849,7851,7853,233,232,7867,7869,7865,202,7871,7873,7875,7877,7879,237,236,7881,297,7883,243,242,7887,245,7885,212,7889,7891,7893,7895,7897,416,7899,7901,7903,7905,7907,250,249,7911,361,7909,431,7913,7915,7917,7919,7921,253,7923,7927,7929,7925,272"
            ' Splitting the comma list gives an array whose indexes line up, zero-based, with the
            ' characters of the VNI table.
            Dim uni() As String = unicode.Split(",".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
            Dim i As Integer
            Dim result As String = ""
            For i = 1 To str.Length
                ' AscW gives the character's UTF-16 code, and gInd compares it as decimal text
                ' against the list. Duplicate codes in the list resolve to their first position.
                Dim pos As Integer = gInd(AscW(Mid(str, i, 1)), uni)
                ' A result of 0 means either no match or a match on the first entry, and both
                ' cases copy the original character.
                If pos > 0 Then
                    ' Mid is 1-based, so pos + 1 picks the VNI character at the same zero-based
                    ' index as the matched code. For example, pos 5 reads the sixth VNI character.
                    result = result + Mid(VNI, pos + 1, 1)
                Else
                    result = result + Mid(str, i, 1)
                End If
            Next
            Return result
        Catch ex As Exception
            ' Any failure shows a message box and yields an empty string rather than a partial
            ' result.
            MsgBox("FileMigration.f2Unicode " + ex.Message)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Performs the reverse mapping: each input character found in the TCVN table is replaced by
    ''' the character whose code sits at the same position in the decimal list. Other characters
    ''' pass through unchanged. An empty input returns an empty string.
    ''' </summary>
    Public Function ABC2Unicode(ByVal str As String) As String
        Try
            Dim TCVN As String = "x¸µ¶·¹¨¾»¼½Æ©ÊÇÈÉËÐÌÎÏÑªÕÒÓÔÖÝ×ØÜÞãßáâä«èåæçé¬íêëìîóïñòô­øõö÷ùýúûüþ®¸µ¶·¹¡¾»¼½Æ¢ÊÇÈÉËÐÌÎÏÑ£ÕÒÓÔÖÝ×ØÜÞãßáâä¤èåæçé¥íêëìîóïñòô¦øõö÷ùýúûüþ§"
            Dim unicode As String = "120,225,224,7843,227,7841,259,7855,7857,7859,7861,7863,226,7845,7847,7849,7851,7853,233,232,7867,7869,7865,234,7871,7873,7875,7877,7879,237,236,7881,297,7883,243,242,7887,245,7885,244,7889,7891,7893,7895,7897,417,7899,7901,7903,7905,7907,250,249,7911,361,7909,432,7913,7915,7917,7919,7921,253,7923,7927,7929,7925,273,225,224,7843,227,7841,258,7855,7857,7859,7861,7863,194,7845,7847,7849,7851,7853,233,232,7867,7869,7865,202,7871,7873,7875,7877,7879,237,236,7881,297,7883,243,242,7887,245,7885,212,7889,7891,7893,7895,7897,416,7899,7901,7903,7905,7907,250,249,7911,361,7909,431,7913,7915,7917,7919,7921,253,7923,7927,7929,7925,272"
            Dim uni() As String = unicode.Split(",".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
            Dim i As Integer
            Dim pos As Integer
            Dim result As String = ""
            For i = 1 To str.Length
                ' InStr is 1-based and returns the first occurrence, so a character appearing
                ' twice in TCVN always maps by its first position. A return of 0 means the
                ' character is absent.
                pos = InStr(TCVN, Mid(str, i, 1))
                If pos > 0 Then
                    ' pos - 1 converts InStr's 1-based position to the zero-based index of uni.
                    ' For example, pos 3 reads uni(2) and emits ChrW of that code.
                    result = result + ChrW(CInt(uni(pos - 1)))
                Else
                    result = result + Mid(str, i, 1)
                End If
            Next
            Dim retStr As String = ""
            Dim c As String = result
            Dim indx As Integer = 0
            Dim l As Integer = c.Length
            ' Rebuilds the string one character at a time by encoding each Char as its two UTF-16
            ' bytes with BitConverter and decoding them back with Encoding.Unicode.
            Do While indx < l
                Dim ch = c(indx)
                Dim b() As Byte = BitConverter.GetBytes(ch)
                retStr = retStr & System.Text.Encoding.Unicode.GetString(b)
                indx += 1
            Loop
            Return retStr
        Catch ex As Exception
            MsgBox("FileMigration.f2Unicode " + ex.Message)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Fills Desc and Desc_EN with "code:description" taken from the first gDtRES_CODE row for the
    ''' code, using the DESCRIPTION_V and DESCRIPTION_E columns.
    ''' </summary>
    Public Sub subGetResCodeDescription(ByVal sRESPONSE_CODE As String, ByRef Desc As String, ByRef Desc_EN As String)
        Dim dr() As DataRow
        Dim sCriteria As String = ""
        Try
            ' The code is inserted into the filter expression as given. An exception from Select,
            ' including one from a malformed expression, goes to the catch block.
            dr = gDtRES_CODE.Select("RESPONSE_CODE='" + sRESPONSE_CODE + "'")
            ' With no matching row, both ByRef outputs keep whatever the caller passed in.
            If dr.Length > 0 Then
                Desc = sRESPONSE_CODE + ":" + dr(0)("DESCRIPTION_V").ToString
                Desc_EN = sRESPONSE_CODE + ":" + dr(0)("DESCRIPTION_E").ToString
            End If
        Catch ex As Exception
            ' On an exception, both outputs become just the code followed by a colon, and the
            ' error is logged.
            Desc = sRESPONSE_CODE + ":"
            Desc_EN = sRESPONSE_CODE + ":"
            subWriteLog("Dev-xx.mdlcommon.subGetResCodeDescription Exception", Desc, ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the STEP stored for a transaction date, using the module's shared clsDAL connection
    ''' and opening it first if needed. When no row exists, it falls back to "3".
    ''' </summary>
    Public Function getTRX_STEP(ByVal sTRX_DATE As String) As String
        Dim sSelSQL As String
        Dim dt As DataTable
        Dim sStep As String = ""
        ' Single quotes in the date are doubled so that they stay inside the SQL literal.
        sSelSQL = "SELECT STEP FROM tblDATE_STEP WHERE TRX_DATE='" & Replace(sTRX_DATE, "'", "''") & "'"
        If clsDAL.isConnected = False Then clsDAL.Connect()
        dt = clsDAL.ExecQuery(sSelSQL, "tbl")
        If dt.Rows.Count > 0 Then
            sStep = dt.Rows(0)("STEP").ToString
        Else
            sStep = "3"
        End If
        Return sStep
    End Function
    ''' <summary>
    ''' Same lookup as the overload above, but it runs on the caller's DAL instance, connecting it
    ''' if needed, instead of the shared clsDAL.
    ''' </summary>
    Public Function getTRX_STEP(ByVal sTRX_DATE As String, ByVal objDAL As DAL) As String
        Dim sSelSQL As String
        Dim dt As DataTable
        Dim sStep As String = ""
        sSelSQL = "SELECT STEP FROM tblDATE_STEP WHERE TRX_DATE='" & Replace(sTRX_DATE, "'", "''") & "'"
        If objDAL.isConnected = False Then objDAL.Connect()
        dt = objDAL.ExecQuery(sSelSQL, "tbl")
        If dt.Rows.Count > 0 Then
            sStep = dt.Rows(0)("STEP").ToString
        Else
            sStep = "3"
        End If
        Return sStep
    End Function
    ''' <summary>
    ''' Maps a bank ID to its CI_CODE from tblCI_List through the given DAL. It returns an empty
    ''' string when no row matches.
    ''' </summary>
    Public Function getBankCode(ByVal sBank_ID As String, ByVal objDAL As DAL) As String
        Dim sSelSQL As String
        Dim dt As DataTable
        Dim sBankCode As String = ""
        sSelSQL = "SELECT CI_CODE as BANK_CODE FROM tblCI_List WHERE CI_ID='" & Replace(sBank_ID, "'", "''") & "'"
        If objDAL.isConnected = False Then objDAL.Connect()
        dt = objDAL.ExecQuery(sSelSQL, "tbl")
        If dt.Rows.Count > 0 Then
            sBankCode = dt.Rows(0)("BANK_CODE").ToString
        End If
        Return sBankCode
    End Function
    ''' <summary>
    ''' Builds the connection message once and then refreshes every field on each call, so a reused
    ''' clsMess_Con always carries the current globals and a new send time. gSYSTEM_CODE, gTAD_ID,
    ''' gIKEY_SERIAL and gCI_VERSION are set by subReadConfigInfo.
    ''' </summary>
    Public Sub subSetConnectInfo()
        Try
            If clsMess_Con Is Nothing Then
                clsMess_Con = New objMESSAGE("CI")
            End If
            With clsMess_Con
                .SYS_TYPE = gSYSTEM_CODE
                .MSG_TYPE = "4001"
                .TR_TYPE = "404001"
                .TR_DATE = gTRX_DATE
                ' The send time is 14 digits in year, month, day, hour, minute and second order,
                ' on a 24-hour clock.
                .SEND_TIME = Now.ToString("yyyyMMddHHmmss")
                .CI_ID = gBANK_ID
                .CI_CODE = gBANK_CODE
                .TAD_ID = gTAD_ID
                ' The TAD name, IP and MAC fields are passed ByRef so that subGetComputerInfo can
                ' fill them directly on the message object.
                Call subGetComputerInfo(.TAD_NAME, .TAD_IP, .TAD_MAC)
                .Ikey_Serial = fcnGetSerial(gIKEY_SERIAL)
                .CI_VERSION = gCI_VERSION
                ' USER_ID reuses the TAD ID rather than a separate user value.
                .USER_ID = gTAD_ID
            End With
        Catch ex As Exception
            ' On failure, the context values are logged and any fields already assigned remain on
            ' clsMess_Con.
            subWriteLog("Dev-xx.mdlCommon.subSetConnectInfo Exception", "BANK_ID:" & gBANK_ID, "BANK_CODE:" & gBANK_CODE, "TAD_ID:" & gTAD_ID, "RPC_ID:" & gO_RPC_ID, gCI_VERSION, gIKEY_SERIAL, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the text before the first space. For example, "K123 extra" gives "K123", while a
    ''' string with no space is returned whole.
    ''' </summary>
    Public Function fcnGetSerial(ByVal sIKEY_FULL As String) As String
        Dim tmp As String() = sIKEY_FULL.Split(" "c)
        Return tmp(0)
    End Function

    ''' <summary>
    ''' Runs all configuration queries in one batch and assigns each result to a global. The code
    ''' reads ds.Tables(n) for the nth query in sSelSQLs, so adding or reordering queries means
    ''' updating every index below.
    ''' </summary>
    Public Sub subReadConfigInfo()
        Dim sSQL As String
        Dim ds As DataSet

        Dim sSelSQLs As String() = { _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'IP_ADDRESS'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'PORT_NUMBER'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'FILE_PERCENT'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'PERIOD_NORMAL'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'CONNECT_TYPE'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'PHONE_NUMBER'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'ROUTING_CODE'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'ERROR_CODE'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'OPTION_CODE'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'TRX_LOOP'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'POS_TRX_DATE'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'MSG_TYPE_FTL'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'SYSTEM_CODE'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'BLOCK_SIZE'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'MESSAGES_NUM'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'USE_GATEWAY'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'IKEY_SERIAL'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'TAD_ID'", _
            "SELECT VALUE,DESCRIPTION FROM tblENV_CONTROL WHERE TYPE = 'CI_VERSION'", _
            "SELECT VALUE,DESCRIPTION FROM tblENV_CONTROL WHERE TYPE= 'NEW_VERSION'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE= 'CITAD_DIR'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE= 'COMMUNICATION_DIR'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE= 'VERSION_DIR'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE= 'UPDATER_DIR'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE= 'DIALUP_USER'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE= 'DIALUP_PASS'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE= 'IP2_ADDRESS'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE= 'PORT2_NUMBER'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE= 'MODEM_TYPE'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE= 'TIME_AUTO'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE= 'BACKUP_DIR'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE= 'IMP_LETTER'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE= 'WRITE_LOG'", _
            "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE= 'WRITE_LOG_TEST'"}
        Try
            ' The shared connection opened here is also used by the table loaders called later in
            ' this method.
            If clsDAL.isConnected = False Then clsDAL.Connect()
            ds = clsDAL.ExecQueries(sSelSQLs)
            ' Each read takes Rows(0) without a count check except WRITE_LOG_TEST. A missing
            ' configuration row throws, jumps to the catch, and leaves every later global
            ' unassigned.
            IP_SERVER = ds.Tables(0).Rows(0)(0).ToString
            PORT = ds.Tables(1).Rows(0)(0).ToString
            gFILE_PERCENT = ds.Tables(2).Rows(0)(0).ToString
            gPERIOD_NORMAL = ds.Tables(3).Rows(0)(0).ToString
            gCONNECT_TYPE = ds.Tables(4).Rows(0)(0).ToString
            gPHONE_NUMBER = ds.Tables(5).Rows(0)(0).ToString

            gROUTING_CODE = ds.Tables(6).Rows(0)(0).ToString
            gERROR_CODE = ds.Tables(7).Rows(0)(0).ToString
            gOPTION_CODE = ds.Tables(8).Rows(0)(0).ToString
            ' The CInt conversions throw on non-numeric values, which also aborts the remaining
            ' assignments.
            gTRX_LOOP = CInt(ds.Tables(9).Rows(0)(0).ToString)
            gPOS_TRX_DATE = CInt(ds.Tables(10).Rows(0)(0).ToString)
            gMSG_TYPE_FTL = ds.Tables(11).Rows(0)(0).ToString
            gSYSTEM_CODE = ds.Tables(12).Rows(0)(0).ToString
            gBLOCK_SIZE = ds.Tables(13).Rows(0)(0).ToString
            gMESSAGES_NUM = CInt(ds.Tables(14).Rows(0)(0).ToString)
            gUseGateway = ds.Tables(15).Rows(0)(0).ToString
            gIKEY_SERIAL = ds.Tables(16).Rows(0)(0).ToString
            gTAD_ID = ds.Tables(17).Rows(0)(0).ToString
            ' IMP_LETTER is query 31 in the array, so it is read out of sequence here.
            gIMP_LETTER = ds.Tables(31).Rows(0)(0).ToString

            gCI_VERSION = ds.Tables(18).Rows(0)(0).ToString
            ' The configured CI version is capped at _VersionNew, so a stored value above it is
            ' replaced by _VersionNew.
            If gCI_VERSION > _VersionNew Then
                gCI_VERSION = _VersionNew
            End If

            ' The CI_VERSION and NEW_VERSION queries select two columns, so DESCRIPTION can be
            ' read from the same row.
            gDATE_CI_VERSION = ds.Tables(18).Rows(0)("DESCRIPTION").ToString
            gNEW_VERSION = ds.Tables(19).Rows(0)(0).ToString
            gDATE_NEW_VERSION = ds.Tables(19).Rows(0)("DESCRIPTION").ToString
            gCITAD_DIR = ds.Tables(20).Rows(0)(0).ToString
            gIBPSCommunication_DIR = ds.Tables(21).Rows(0)(0).ToString
            gVERSION_DIR = ds.Tables(22).Rows(0)(0).ToString
            gUPDATER_DIR = ds.Tables(23).Rows(0)(0).ToString
            ' The lookup tables are rebuilt only after the earlier reads succeed. An exception
            ' before this point leaves the previous tables in place.
            Call subGetBankInfo()
            gDtFile_Info = fcnCreateDatatableFile_Info()
            gDtRES_CODE = fcnCreateDatatableRES_CODE()
            gDtService_List = fcnCreateDatatableService_List()
            gDtHVFormat = fcnCreateDatatableHVFORMAT()
            gDtCI_List = fcnCreateDatatableCI_List()

            gDialup_User = ds.Tables(24).Rows(0)(0).ToString
            ' The dial-up password is stored encrypted and decrypted through
            ' CommonUsing.DecryptText2 on load.
            gDialup_Password = CommonUsing.DecryptText2(ds.Tables(25).Rows(0)(0).ToString)
            IP2_SERVER = ds.Tables(26).Rows(0)(0).ToString
            PORT2 = ds.Tables(27).Rows(0)(0).ToString
            gMODEM_TYPE = ds.Tables(28).Rows(0)(0).ToString
            gAuto_Connect = CInt(ds.Tables(29).Rows(0)(0).ToString)
            gBACKUP_DIR = ds.Tables(30).Rows(0)(0).ToString
            ' Both log flags are only ever set to True here and never reset to False, so a repeat
            ' call cannot turn logging off.
            If ds.Tables(32).Rows(0)(0).ToString = "1" Then
                bWRITE_LOG = True
            End If
            ' WRITE_LOG_TEST is the only optional setting. When its row is absent, one is inserted
            ' with value "0" so that it exists on the next load, and the flag stays at its current
            ' value.
            If ds.Tables(33).Rows.Count > 0 Then
                If ds.Tables(33).Rows(0)(0).ToString = "1" Then
                    bWRITE_LOG_TEST = True
                End If
            Else
                sSQL = "insert into tblenv_control (TYPE, VALUE, UNIT, DESCRIPTION, DISPLAY) values ('" & "WRITE_LOG_TEST" & "', '" & "0" & "', '', '', '')"
                If clsDAL.isConnected = False Then clsDAL.Connect()
                clsDAL.ExecNonQuery(sSQL, True)

            End If
        Catch ex As Exception
            subWriteLog("subReadConfigInfo Exception", "BANK_ID:" & gBANK_ID _
                          , "BANK_CODE:" & gBANK_CODE _
                          , "TAD_ID:" & gTAD_ID _
                          , "RPC_ID:" & gO_RPC_ID _
                          , gCI_VERSION, gIKEY_SERIAL, ex.Message)
        End Try
    End Sub
    ' determine exist record
    Public Function fcnIsExistRecordDatatable(ByVal dt As DataTable, ByVal sCriteria As String, ByRef row As DataRow) As Boolean
        Dim dr() As DataRow
        Dim bolResult As Boolean = False
        Try
            dr = dt.Select(sCriteria)
            If dr.Length > 0 Then
                row = dr(0)
                bolResult = True
            End If
        Catch ex As Exception
            subWriteLog("Dev-xx.mdlCommon.fcnIsExistRecordDatatable Exception", ex.ToString)
            Return bolResult
        End Try
        Return bolResult
    End Function
    ''' <summary>
    ''' Same check as above without returning the row. An invalid filter expression is logged and
    ''' treated as no match.
    ''' </summary>
    Public Function fcnIsExistRecordDatatable(ByVal dt As DataTable, ByVal sCriteria As String) As Boolean
        Dim dr() As DataRow
        Dim bolResult As Boolean = False
        Try
            dr = dt.Select(sCriteria)
            If dr.Length > 0 Then
                bolResult = True
            End If
        Catch ex As Exception
            subWriteLog("Dev-xx.mdlCommon.fcnIsExistRecordDatatable Exception", ex.ToString)
            Return bolResult
        End Try
        Return bolResult
    End Function
    ''' <summary>
    ''' Returns CI_CLASS for the bank from the in-memory gDtCI_List, or an empty string when the
    ''' bank is not listed or the filter fails.
    ''' </summary>
    Public Function fcnBankType(ByVal sBank_ID As String) As String
        Dim dr() As DataRow
        Dim sBankType As String = ""
        Try
            dr = gDtCI_List.Select("CI_ID='" + sBank_ID + "'")
            If dr.Length > 0 Then
                sBankType = dr(0)("CI_CLASS").ToString
            End If
        Catch ex As Exception
            subWriteLog("Dev-xx.mdlCommon.fcnBankType Exception", ex.ToString)
            Return sBankType
        End Try
        Return sBankType
    End Function
    ''' <summary>
    ''' A bank counts as direct only when its Direct_Type column reads exactly "1". An unlisted bank
    ''' or a failed filter gives False.
    ''' </summary>
    Public Function fcnIsDirectBank(ByVal sBank_ID As String) As Boolean
        Dim dr() As DataRow
        Dim bolResult As Boolean = False
        Try
            dr = gDtCI_List.Select("CI_ID='" + sBank_ID + "'")
            If dr.Length > 0 Then
                bolResult = (dr(0)("Direct_Type").ToString = "1")
            End If
        Catch ex As Exception
            subWriteLog("Dev-xx.mdlCommon.fcnIsDirectBank Exception", ex.ToString)
            Return bolResult
        End Try
        Return bolResult
    End Function
    ''' <summary>
    ''' Finds the target table for a transaction type and file name in gDtFile_Info, matching only
    ''' the file name's first six characters.
    ''' </summary>
    Public Function fcnGetTable_Name2(ByVal sTrx_Type As String, ByVal sFile_Name As String) As String
        Dim dr() As DataRow
        Dim sTableName As String = ""
        Dim sCriteria As String = ""
        Try
            ' Mid(sFile_Name, 1, 6) on "ABCDEFG.txt" gives "ABCDEF". A shorter name is used whole.
            sCriteria = "TRX_TYPE='" & sTrx_Type & "' AND FILE_NAME='" & Mid(sFile_Name, 1, 6) & "'"
            dr = gDtFile_Info.Select(sCriteria)
            If dr.Length > 0 Then
                sTableName = dr(0)("TABLE_NAME").ToString
            End If
        Catch ex As Exception
            subWriteLog("Dev-xx.mdlCommon.fcnGetTable_Name2 Exception", ex.ToString)
            Return sTableName
        End Try
        Return sTableName
    End Function
    ''' <summary>
    ''' Looks up TABLE_NAME in gDtService_List by transaction type alone. When several rows share
    ''' the type, the first one wins.
    ''' </summary>
    Public Function fcnGetTable_Name4(ByVal sTrx_Type As String) As String
        Dim dr() As DataRow
        Dim sTableName As String = ""
        Try
            dr = gDtService_List.Select("TRX_TYPE='" + sTrx_Type + "'")
            If dr.Length > 0 Then
                sTableName = dr(0)("TABLE_NAME").ToString
            End If
        Catch ex As Exception
            subWriteLog("Dev-xx.mdlCommon.fcnGetTable_Name4 Exception", ex.ToString)
            Return sTableName
        End Try
        Return sTableName
    End Function
    ''' <summary>
    ''' Derives the service code from the first two characters of the message key and returns the
    ''' TABLE_NAME for that code and type pair. The result is a string typed as Object, and it is
    ''' empty when there is no match.
    ''' </summary>
    Public Function fcnGetTable_Name3(ByVal sMsg_Key As String, ByVal sTRX_TYPE As String) As Object
        Dim dr() As DataRow
        Dim sTableName As String = ""

        Dim sServ_Code As String = Mid(sMsg_Key, 1, 2)
        Try
            ' For transaction type 501001 the key prefix is ignored, and the service code is
            ' forced to "HL".
            If sTRX_TYPE = "501001" Then
                sServ_Code = "HL"
            End If
            dr = gDtService_List.Select("SERV_CODE='" + sServ_Code + "' AND TRX_TYPE='" + sTRX_TYPE + "'")
            If dr.Length > 0 Then
                sTableName = dr(0)("TABLE_NAME").ToString
            End If
        Catch ex As Exception
            subWriteLog("Dev-xx.mdlCommon.fcnGetTable_Name3 Exception", ex.ToString)
            Return sTableName
        End Try
        Return sTableName
    End Function
    ''' <summary>
    ''' Returns the SERV_CODE of the first gDtService_List row with the given transaction type, or
    ''' an empty string.
    ''' </summary>
    Public Function fcnGetServ_Code2(ByVal sTrx_Type As String) As String
        Dim dr() As DataRow
        Dim sServ_Code As String = ""
        Try
            dr = gDtService_List.Select("TRX_TYPE='" + sTrx_Type + "'")
            If dr.Length > 0 Then
                sServ_Code = dr(0)("SERV_CODE").ToString
            End If
        Catch ex As Exception
            subWriteLog("Dev-xx.mdlCommon.fcnGetServ_Code2 Exception", ex.ToString)
            Return sServ_Code
        End Try
        Return sServ_Code
    End Function

    ''' <summary>
    ''' Returns the TUX_SERV column of the first service row for the transaction type, or an empty
    ''' string when none matches or the filter throws.
    ''' </summary>
    Public Function fcnGetServiceName2(ByVal sTrx_Type As String) As String
        Dim dr() As DataRow
        Dim sServiceName As String = ""
        Try
            dr = gDtService_List.Select("Trx_Type='" + sTrx_Type + "'")
            If dr.Length > 0 Then
                sServiceName = dr(0)("TUX_SERV").ToString
            End If
        Catch ex As Exception
            subWriteLog("Dev-xx.mdlCommon.fcnGetServiceName2 Exception", ex.ToString)
            Return sServiceName
        End Try
        Return sServiceName
    End Function

    ''' <summary>
    ''' Loads the whole tblService_List through clsDAL without checking isConnected first.
    ''' subReadConfigInfo opens the connection before calling it.
    ''' </summary>
    Public Function fcnCreateDatatableService_List() As DataTable
        Dim sSelSQL As String

        sSelSQL = "SELECT * FROM tblService_List"

        Return clsDAL.ExecQuery(sSelSQL, "tbl")
    End Function

End Module
