' Provides shared helpers for a communication component. They add display columns to a
' file-receive table, look up service, table, file and control-parameter settings through a DAL,
' and decrypt received message files into a header, content lines and a trailer. They also check
' whether a transaction row already exists, load a table's message field layout, reorder message
' fields to match a file layout, and build a certificate MAC. Each lookup builds its SQL by
' concatenation, with single quotes in values doubled. Errors are handled per method: some log and
' return Nothing, "" or False, some log and rethrow, and a few have no handler.
Imports System.IO
Imports System.Text
Imports DBTools
Imports Common.CommonUsing

Partial Public Class objCom
    ''' <summary>
    ''' Shared position values. Several repeat across names (111 and 133 appear more than once), so
    ''' a value alone does not identify a field.
    ''' </summary>
    Private Shared C_INT_POS_TRX_TYPE As Integer = 9
    Private Shared C_INT_POS_TRX_DATE As Integer = 19
    Private Shared C_INT_POS_O_CI_ID As Integer = 53
    Private Shared C_INT_POS_SERIAL_NO As Integer = 84
    Private Shared C_INT_POS_RESPONSE_CODE As Integer = 66
    Private Shared C_INT_POS_OVERALL_LIMIT As Integer = 111
    Private Shared C_INT_POS_CURRENT_LIMIT As Integer = 133
    Private Shared C_INT_POS_ORG_RES_CODE_HV As Integer = 172
    Private Shared C_INT_POS_ORG_RES_CODE_LV As Integer = 158
    Private Shared C_INT_POS_ENQUEUE_REASON_HV As Integer = 216
    Private Shared C_INT_POS_PROCESS_TIME_HV As Integer = 111
    Private Shared C_INT_POS_POSTING_TIME_HV As Integer = 176
    Private Shared C_INT_POS_BALANCE_AMT As Integer = 111
    Private Shared C_INT_POS_OVERDRAF_AMT As Integer = 133
    Private Shared C_INT_POS_DR_SUM As Integer = 155
    Private Shared C_INT_POS_CR_SUM As Integer = 177
    Private Shared C_INT_POS_WAIT_CR_SUM As Integer = 221
    Private Shared C_INT_POS_WAIT_DR_SUM As Integer = 199
    Private Shared C_INT_POS_CONTENT_EX As Integer = 130


#Region "File Receive"
    'Add column DESC for dtgr_FileReceive in Frm_NH003 and NH002
    Public Shared Sub subAddColumnDataTableFileReceive(ByRef dt As DataTable)
        ' Adds five string columns to the caller's table: FILE_TYPE, DESC, DESC_EN, STATUS and
        ' STATUS_EN. If one of these names already exists, Add throws. The exception is logged and
        ' any columns added before it stay in dt.
        Try
            Dim column As DataColumn
            column = New DataColumn()
            column.DataType = GetType(System.String)
            column.ColumnName = "FILE_TYPE"
            dt.Columns.Add(column)
            column = New DataColumn()
            column.DataType = GetType(System.String)
            column.ColumnName = "DESC"
            dt.Columns.Add(column)
            column = New DataColumn()
            column.DataType = GetType(System.String)
            column.ColumnName = "DESC_EN"
            dt.Columns.Add(column)
            column = New DataColumn()
            column.DataType = GetType(System.String)
            column.ColumnName = "STATUS"
            dt.Columns.Add(column)
            column = New DataColumn()
            column.DataType = GetType(System.String)
            column.ColumnName = "STATUS_EN"
            dt.Columns.Add(column)
            column.Dispose()
        Catch ex As Exception
            subWriteLog("objCom.subAddColumnDataTableFileReceive", ex.Message)
        End Try
    End Sub

#End Region

#Region "Search Column in Table"

    Public Shared Function fcnGetServiceName(ByVal sTrx_Type As String, ByVal objDAL As DAL) As String
        Dim dt As DataTable
        Dim sSQLQuery As String
        Dim sSERVICE_NAME As String = ""
        Try
            ' Takes TUX_SERV from the first row. If the trade type has no row, Rows(0) throws and
            ' the exception reaches the caller, so callers must handle an unknown type.
            sSQLQuery = "SELECT TUX_SERV FROM tblService_List WHERE TRX_TYPE = '" & Replace(sTrx_Type, "'", "''") & "'"
            dt = objDAL.ExecQuery(sSQLQuery, "tbl")
            sSERVICE_NAME = dt.Rows(0).Item(0).ToString
        Catch ex As Exception
            Throw ex
        End Try
        Return sSERVICE_NAME
    End Function
    Public Shared Function fcnGetFile_Type(ByVal sFile_Name As String, ByRef sFileDesc As String, ByRef sFileDesc_EN As String) As String
        Try
            ' Uses the shared connection in mdlCommon rather than a passed DAL, and connects only
            ' when it is not already connected.
            If mdlCommon.clsDAL.isConnected = False Then mdlCommon.clsDAL.Connect()

            Dim sSQLQuery As String
            ' Only the first six characters of the file name are matched, so "ABCDEF_001.txt" is
            ' looked up as "ABCDEF". A shorter name is used whole.
            sSQLQuery = "SELECT DESCRIPTION_V, DESCRIPTION_E, FILE_TYPE FROM tblFile_Info WHERE FILE_NAME = '" & Replace(Mid(sFile_Name, 1, 6), "'", "''") & "'"

            Dim dt As DataTable
            dt = mdlCommon.clsDAL.ExecQuery(sSQLQuery, "tbl")

            ' A row with a NULL FILE_TYPE yields fixed Vietnamese and English descriptions and
            ' returns "". When no row exists, Rows(0) throws, the error is logged and Nothing is
            ' returned with both descriptions unchanged. Callers can therefore tell "" from
            ' Nothing.
            If dt.Rows(0).Item("FILE_TYPE") Is DBNull.Value Then
                sFileDesc = "File phien ban"
                sFileDesc_EN = "File version"
                Return ""
            End If

            sFileDesc = dt.Rows(0).Item("DESCRIPTION_V").ToString
            sFileDesc_EN = dt.Rows(0).Item("DESCRIPTION_E").ToString
            Return dt.Rows(0).Item("FILE_TYPE").ToString
        Catch ex As Exception
            subWriteLog("objCom.fcnGetFile_Type", sFile_Name, ex.ToString)
            Return Nothing
        End Try
    End Function

    Private Shared Function fcnGetTable_Name(ByVal sTrx_Type As String, ByVal sFile_Name As String, ByVal objDAL As DAL) As String
        Try
            Dim sSQLQuery As String
            Dim tblFileInfo As DataTable

            ' Matches the trimmed six-character name prefix together with the trade type. A
            ' trimmed name under six characters makes Substring throw, which is logged and gives
            ' Nothing.
            sSQLQuery = "SELECT * FROM tblFile_Info WHERE FILE_NAME = '" & Replace(sFile_Name.Trim.Substring(0, 6), "'", "''") & "' and TRX_TYPE = '" & Replace(sTrx_Type, "'", "''") & "'"

            tblFileInfo = objDAL.ExecQuery(sSQLQuery, "tbl")

            If tblFileInfo Is Nothing Then
                Return Nothing
            End If

            If (Not tblFileInfo Is Nothing) AndAlso tblFileInfo.Rows.Count > 0 AndAlso Not tblFileInfo.Rows(0).Item("TABLE_NAME") Is DBNull.Value Then
                ' Returns the first row's TABLE_NAME converted to String. Nothing means no row, a
                ' NULL name or an error.
                Return tblFileInfo.Rows(0).Item("TABLE_NAME")
            End If

            Return Nothing
        Catch ex As Exception
            subWriteLog("objCom.fcnGetTable_Name:", ex.Message)
            Return Nothing
        End Try
    End Function
    Private Shared Function fcnGetServ_Code(ByVal sTrx_Type As String, ByVal objDAL As DAL) As String
        Dim tblServList As DataTable
        Dim sSQLQuery As String
        Try
            ' Looks up SERV_CODE for the trade type the same way. The first row's value is
            ' returned, and Nothing covers a missing row, a NULL code or an error.
            sSQLQuery = "Select * From tblService_List WHERE Trx_Type = '" & Replace(sTrx_Type, "'", "''") & "'"
            tblServList = objDAL.ExecQuery(sSQLQuery, "tbl")

            If tblServList Is Nothing Then
                Return Nothing
            End If
            If (Not tblServList Is Nothing) AndAlso tblServList.Rows.Count > 0 AndAlso Not tblServList.Rows(0).Item("SERV_CODE") Is DBNull.Value Then
                Return tblServList.Rows(0).Item("SERV_CODE")
            End If
            Return Nothing
        Catch ex As Exception
            subWriteLog("objCom.fcnGetTrx_Type", ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' tim ten bang theo Trx_Type
    ''' </summary>
    ''' <param name="i_strTrxType"></param>
    ''' <param name="objDAL"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function fcnGetTableName(ByVal i_strTrxType As String, ByVal objDAL As DAL) As String
        Dim tblList As DataTable
        Dim strTable_Name As String = ""
        Dim sQuery As String

        Try
            'Tim ten bang can lay du lieu dien doi chieu
            sQuery = "SELECT TABLE_NAME FROM TBLSERVICE_LIST WHERE TRX_TYPE = '" & Replace(i_strTrxType, "'", "''") & "'"
            tblList = objDAL.ExecQuery(sQuery, "tbl")
            If Not tblList Is Nothing Then
                If tblList.Rows.Count > 0 Then
                    If Not tblList.Rows(0).IsNull("TABLE_NAME") Then
                        strTable_Name = tblList.Rows(0)("TABLE_NAME").ToString()
                    End If
                End If
            End If
            Return strTable_Name
        Catch ex As Exception
            subWriteLog("fcnGetTableName", ex.Message)
            Return strTable_Name
        End Try

    End Function
    Public Shared Function fcnGetTableName(ByVal i_strMsg_Key As String, ByVal i_strTrxType As String, ByVal objDAL As DAL) As String
        Dim tblList As DataTable
        Dim strTable_Name As String = ""
        Dim sQuery As String = ""
        'Tim ten bang can lay du lieu dien doi chieu
        sQuery = "SELECT TABLE_NAME FROM TBLSERVICE_LIST WHERE SERV_CODE = '" & Replace(i_strMsg_Key.Substring(0, 2), "'", "''") & "' AND TRX_TYPE = '" & Replace(i_strTrxType, "'", "''") & "'"
        tblList = objDAL.ExecQuery(sQuery, "tbl")
        If Not tblList Is Nothing Then
            If tblList.Rows.Count > 0 Then
                If Not tblList.Rows(0).IsNull("TABLE_NAME") Then
                    strTable_Name = tblList.Rows(0)("TABLE_NAME").ToString.ToUpper
                End If
            End If
        End If
        Return strTable_Name
    End Function

#End Region


    ''' <summary>
    ''' Return: 00: file khong co noi dung. Luon cung cap out bien Header, Trailer
    '''         01: giai ma thanh cong tat ca cac dong noi dung
    '''         02: khong doc duoc file, file co noi dung khong dung hoac giai ma du lieu that bai
    ''' </summary>
    ''' <param name="strFullFileName"></param>
    ''' <param name="oHeaderFile"></param>
    ''' <param name="oContentFile"></param>
    ''' <param name="oContentFile_SEQ"></param>
    ''' <param name="oTrailerFile"></param>
    ''' <param name="sFile_Key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function fcnDecryptFile(ByVal strFullFileName As String, _
                                          ByRef oHeaderFile As String, _
                                          ByRef oContentFile() As String, _
                                          ByRef oContentFile_SEQ() As String, _
                                          ByRef oTrailerFile As String, _
                                          Optional ByVal sFile_Key As String = "") As String
        ' bRes first records whether a decompressed copy was made, so that copy can be deleted
        ' after reading. It is later reused for each row's decrypt result.
        Dim bRes As Boolean = False
        Dim sReturn As String = ""
        Try
            Dim ilistFileData, irsltDeCrypto As ArrayList
            ilistFileData = New ArrayList
            irsltDeCrypto = New ArrayList
            Dim strContent As String = ""
            'Kiem tra xem ten file co duoi .gz, neu co giai nen truoc. 
            If Right(strFullFileName, 3) = ".gz" Then
                Dim strFileUnZip As String = strFullFileName.Replace(".gz", "")
                Call deCompressFile(strFullFileName, strFileUnZip)
                strFullFileName = strFileUnZip
                bRes = True
            End If

            ' Reads the whole file in the system default ANSI encoding.
            Dim sr As New StreamReader(strFullFileName, System.Text.Encoding.Default)
            Dim strFileReturn As String = sr.ReadToEnd
            sr.Close()

            ' Only the temporary decompressed file is deleted; the original .gz file is kept.
            If bRes Then
                If System.IO.File.Exists(strFullFileName) Then
                    System.IO.File.Delete(strFullFileName)
                End If
            End If

            Dim strFileName As String = System.IO.Path.GetFileName(strFullFileName)
            Dim strFileNamePre As String = ""
            ' The six-character name prefix is passed to the decrypt routine. A name shorter than
            ' six characters throws, and the result becomes "02".
            If strFileName.Length > 0 Then
                strFileNamePre = strFileName.Substring(0, 6)
            End If
            ' Splits on LF only and drops empty entries. For CRLF files each line keeps its
            ' trailing CR, which is removed per row below.
            ilistFileData.AddRange(strFileReturn.Split(CType(vbLf, Char()), System.StringSplitOptions.RemoveEmptyEntries))

            If (ilistFileData.Count > 0) Then
                ' Empty entries are already gone, so this removes only a whitespace-only last
                ' line, such as a lone CR.
                If (ilistFileData(ilistFileData.Count - 1).ToString.Trim = "") Then
                    'Remove dong cuoi cung neu no rong
                    ilistFileData.RemoveAt(ilistFileData.Count - 1)
                End If
                'Header file. 
                oHeaderFile = ilistFileData(0).ToString
                'Trailer file. 
                oTrailerFile = ilistFileData(ilistFileData.Count - 1).ToString
                'Remove Header and Trailer
                ilistFileData.RemoveAt(0)
                ' With only one line, header and trailer are both set to it. The first RemoveAt
                ' empties the list, the second gets index -1 and throws, and the result is "02".
                ilistFileData.RemoveAt(ilistFileData.Count - 1)
                'Content file  
                If (ilistFileData.Count = 0) Then
                    'There is no content in the file. 
                    oContentFile = Nothing
                    oContentFile_SEQ = Nothing
                    ' "00" means the file held only a header and a trailer. Both content arrays
                    ' are set to Nothing.
                    sReturn = "00"
                Else
                    ' Both arrays are sized to the content lines, and i advances in step with
                    ' DemRow, so entry i matches line i.
                    ReDim oContentFile(ilistFileData.Count - 1)
                    ReDim oContentFile_SEQ(ilistFileData.Count - 1)
                    Dim DemRow As Integer
                    Dim i As Integer = 0
                    For DemRow = 0 To ilistFileData.Count - 1
                        Threading.Thread.Sleep(1)
                        strContent = ilistFileData(DemRow).ToString
                        ' Strips a trailing CR (character code 13) left over from CRLF line ends.
                        If Asc(Mid(strContent, strContent.Length, 1)) = 13 Then
                            strContent = Mid(strContent, 1, strContent.Length - 1) & ""
                        End If
                        ' Characters 3 to 10 hold the sequence and the first ten characters are
                        ' skipped before decrypting. "01000000071A2B" gives SEQ "00000007" and
                        ' ciphertext "1A2B". A line under ten characters throws, making the whole
                        ' result "02".
                        oContentFile_SEQ(i) = strContent.Substring(2, 8)
                        ' fcn3DES_Decrypt2 writes the plain text into oContentFile(i) by reference
                        ' and returns success. Each result is collected so every line is still
                        ' attempted after a failure.
                        bRes = fcn3DES_Decrypt2(Right(strContent, strContent.Length - 10), sFile_Key, oContentFile(i), strFileNamePre)
                        irsltDeCrypto.Add(bRes)
                        i = i + 1
                    Next
                    ' A single failed line makes the result "02", even though the other lines'
                    ' outputs are filled.
                    If irsltDeCrypto.Contains(False) = True Then
                        sReturn = "02"
                    Else
                        sReturn = "01"
                    End If
                    irsltDeCrypto.Clear()
                    ilistFileData.Clear()
                End If
            Else
                ' A file with no non-empty lines returns "02", and the header, trailer and content
                ' outputs are not assigned.
                sReturn = "02"
            End If
        Catch ex As Exception
            ' Any exception returns "02". Outputs assigned before the failure keep their values.
            subWriteLog("objCom.fcnDecryptFile Exception", strFullFileName, ex.ToString)
            sReturn = "02"
            bRes = False
        End Try
        Return sReturn
    End Function


#Region "Get ENV_CONTROL"
    ''' <summary>
    ''' Get value of ENV_Control
    ''' </summary>
    ''' <param name="strParaName"></param>
    ''' <param name="objDAL"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function fcnGetENV_ControlValue(ByVal strParaName As String, ByVal objDAL As DAL) As String
        Try
            Dim sqlQuery As String
            Dim dt As DataTable

            ' The parameter name is trimmed before matching TYPE. The first column of the first
            ' row is returned as a String.
            sqlQuery = "SELECT VALUE FROM TBLENV_CONTROL WHERE TYPE ='" & Replace(strParaName.Trim, "'", "''") & "'"
            dt = objDAL.ExecQuery(sqlQuery, "tbl")

            ' A missing table, no rows or a NULL value all return Nothing. So do errors, which are
            ' logged.
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 AndAlso Not dt.Rows(0).Item(0) Is DBNull.Value Then
                Return dt.Rows(0).Item(0)
            End If

            Return Nothing
        Catch ex As Exception
            subWriteLog("objCom.fcnGetENV_ControlValue", ex.Message)
            Return Nothing
        End Try
    End Function

#End Region
#Region "Get ControlGW"
    Public Shared Function fcnGetPARA_NAME_ControlGW(ByVal strPARA_NAME As String, ByVal objDAL As DAL) As String
        Dim temp As String = ""
        ' Selects the name itself, so this works as an existence check. It returns the trimmed
        ' name when a row exists and "" when absent or NULL. Errors are logged together with the
        ' SQL and rethrown.
        Dim strSQL As String = "SELECT PARA_NAME FROM TBLCI_PARA_GTW WHERE PARA_NAME = '" & Replace(strPARA_NAME, "'", "''") & "'"
        Try
            Dim dt As DataTable = objDAL.ExecQuery(strSQL, "tbl")
            If dt.Rows.Count > 0 Then
                temp = IIf(dt.Rows(0)("PARA_NAME") Is DBNull.Value, "", dt.Rows(0)("PARA_NAME").ToString.Trim)
            End If
        Catch ex As Exception
            subWriteLog("fcnGetPARA_NAME_ControlGW", ex.Message, strSQL)
            temp = ""
            Throw ex
        End Try
        Return temp
    End Function
    Public Shared Function fcnGetPARA_VALUE_ControlGW(ByVal strPARA_NAME As String, ByVal objDAL As DAL) As String
        Dim temp As String = ""
        ' Returns the trimmed PARA_VALUE, or "" when the name is absent or the value is NULL.
        ' Errors are logged with the SQL and rethrown.
        Dim strSQL As String = "SELECT PARA_VALUE FROM TBLCI_PARA_GTW WHERE PARA_NAME = '" & Replace(strPARA_NAME, "'", "''") & "'"
        Try
            Dim dt As DataTable = objDAL.ExecQuery(strSQL, "tbl")
            If dt.Rows.Count > 0 Then
                temp = IIf(dt.Rows(0)("PARA_VALUE") Is DBNull.Value, "", dt.Rows(0)("PARA_VALUE").ToString.Trim)
            End If
        Catch ex As Exception
            subWriteLog("fcnGetPARA_VALUE_ControlGW", ex.Message, strSQL)
            temp = ""
            Throw ex
        End Try
        Return temp
    End Function
#End Region

    ''' <summary>
    ''' Runs a query supplied by the caller on objDAL, connecting first if needed. The first column
    ''' of the first row becomes the message key.
    ''' </summary>
    Private Shared Function fcnExistMLNS(ByVal strSQL As String, ByRef sMSG_KEY As String, ByVal objDAL As DAL) As Boolean
        Try
            Dim tblMLNS As DataTable
            If objDAL.isConnected = False Then objDAL.Connect()
            tblMLNS = objDAL.ExecQuery(strSQL, "tbl")
            If tblMLNS Is Nothing Or tblMLNS.Rows.Count = 0 Then
                Return False
            End If
            If tblMLNS.Rows.Count = 0 Then
                Return False
            End If
            ' Returns True only for a non-NULL, non-empty value. In every other case sMSG_KEY is
            ' left as the caller passed it, and errors are logged and return False.
            If (Not tblMLNS.Rows(0).Item(0) Is DBNull.Value) AndAlso tblMLNS.Rows(0).Item(0) <> "" Then
                sMSG_KEY = tblMLNS.Rows(0).Item(0).ToString
                Return True
            End If
            Return False
        Catch ex As Exception
            subWriteLog("objCom.fcnExistMLNS Exception", ex.Message)
            Return False
        End Try
    End Function

    Private Shared Function fcnExist_Trx(ByVal sTable_Name As String, ByVal sO_CI_ID As String, _
                        ByVal sSerial_No As String, ByVal sTrx_Date As String, ByRef sSTATUS As String, _
                        ByVal objDAL As DAL) As Boolean
        Dim sSQLQuery As String
        Dim tblTemp As DataTable
        Try
            ' The table name goes into the SQL as given, without quotes, so it must be a real
            ' table name, such as one from fcnGetTableName. A row is found by trade date, O_CI_ID
            ' and serial number.
            sSQLQuery = "SELECT TRX_STATUS  FROM " & sTable_Name & _
            " WHERE Trx_Date = '" & Replace(sTrx_Date, "'", "''") & _
            "' AND O_CI_ID = '" & Replace(sO_CI_ID, "'", "''") & _
            "' and Serial_No = '" & Replace(sSerial_No, "'", "''") & "'"
            If objDAL.isConnected = False Then objDAL.Connect()
            tblTemp = objDAL.ExecQuery(sSQLQuery, "tbl")
            If tblTemp Is Nothing Or tblTemp.Rows.Count = 0 Then
                Return False
            End If
            If tblTemp.Rows.Count = 0 Then
                Return False
            End If
            If (Not tblTemp.Rows(0).Item(0) Is DBNull.Value) AndAlso tblTemp.Rows(0).Item(0) <> "" Then
                ' The status is the 6th character of TRX_STATUS, so "123456" gives "6". A shorter
                ' value throws, and the exception is logged and passed on to the caller.
                sSTATUS = tblTemp.Rows(0).Item(0).ToString.Substring(5, 1)
                Return True
            End If
            Return False
        Catch ex As Exception
            subWriteLog("objCom.fcnExist_Trx", ex.Message)
            Throw
        End Try
    End Function

    Private Shared Function fcnExist_Trx(ByVal sTable_Name As String, ByVal sO_CI_ID As String, _
                       ByVal sSerial_No As String, ByVal sTrx_Date As String, ByRef sSTATUS As String, _
                       ByVal objDAL As DAL, ByRef sProcess As String, ByRef sOldMac As String) As Boolean
        Dim sSQLQuery As String
        Dim tblTemp As DataTable
        Try
            ' Same lookup as the overload above, but it also returns PROCESS and MAC as text
            ' through the ByRef arguments. A status under six characters throws to the caller
            ' after logging.
            sSQLQuery = "SELECT TRX_STATUS, PROCESS, MAC  FROM " & sTable_Name & _
            " WHERE Trx_Date = '" & Replace(sTrx_Date, "'", "''") & _
            "' AND O_CI_ID = '" & Replace(sO_CI_ID, "'", "''") & _
            "' and Serial_No = '" & Replace(sSerial_No, "'", "''") & "'"
            If objDAL.isConnected = False Then objDAL.Connect()
            tblTemp = objDAL.ExecQuery(sSQLQuery, "tbl")
            If tblTemp Is Nothing Or tblTemp.Rows.Count = 0 Then
                Return False
            End If
            If tblTemp.Rows.Count = 0 Then
                Return False
            End If
            ' False, with the outputs unchanged, when no row matches or TRX_STATUS is NULL or
            ' empty.
            If (Not tblTemp.Rows(0).Item(0) Is DBNull.Value) AndAlso tblTemp.Rows(0).Item(0) <> "" Then
                sSTATUS = tblTemp.Rows(0).Item(0).ToString.Substring(5, 1)
                sProcess = tblTemp.Rows(0).Item(1).ToString
                sOldMac = tblTemp.Rows(0)("MAC").ToString
                Return True
            End If
            Return False
        Catch ex As Exception
            subWriteLog("objCom.fcnExist_Trx", ex.Message)
            Throw
        End Try
    End Function

    Private Shared Function fcnExist_Trx(ByVal sTable_Name As String, ByVal sSerial_No As String, _
                        ByVal sTrx_Date As String, ByRef sStatus As String, ByVal objDAL As DAL) As Boolean
        Dim sSQLQuery As String
        Dim tblTemp As DataTable
        Try
            ' This overload keys only on serial number and trade date, without O_CI_ID. The first
            ' matching row is used whatever its O_CI_ID.
            sSQLQuery = "SELECT trx_status FROM " & sTable_Name & _
            " WHERE  Serial_No = '" & Replace(sSerial_No, "'", "''") & _
            "' AND Trx_Date = '" & Replace(sTrx_Date, "'", "''") & "'"
            If objDAL.isConnected = False Then objDAL.Connect()
            tblTemp = objDAL.ExecQuery(sSQLQuery, "tbl")
            If tblTemp Is Nothing Then
                Return False
            End If
            If tblTemp.Rows.Count = 0 Then
                Return False
            End If
            If (Not tblTemp.Rows(0).Item(0) Is DBNull.Value) AndAlso tblTemp.Rows(0).Item(0) <> "" Then
                ' Takes the same sixth status character as the other overloads. Errors are logged
                ' and rethrown.
                sStatus = tblTemp.Rows(0).Item(0).ToString.Substring(5, 1)
                Return True
            End If
            Return False
        Catch ex As Exception
            subWriteLog("objCom.fcnExist_Trx", ex.Message)
            Throw
        End Try
    End Function

    Private Shared Function fcn_GetFieldName(ByVal strTableName As String, ByRef ArrField As List(Of clsField), ByVal objDAL As DAL) As String
        Dim strSQL As String
        Dim tblFieldName As DataTable
        Dim drow As DataRow
        Dim iField As clsField
        Dim strSize As Integer
        Dim strType, strMoneyfield As String
        Dim iStartCount As Integer = -1
        Try
            iStartCount = ArrField.Count
            ' strTableName is used as a column of tblTransactionMessageFormat. Rows with 0 in that
            ' column are left out and the rest are sorted by it, so its values set the field order
            ' for that table, such as 1, 2, 3.
            strSQL = "SELECT Field_Code,Field_Size,Field_Type,MONEYFIELD, " & strTableName & " FROM tblTransactionMessageFormat WHERE (" & strTableName & "<>0) ORDER BY " & strTableName
            tblFieldName = objDAL.ExecQuery(strSQL, "tbl")
            Dim FieldName As String = ""
            ' ArrField is appended to, not cleared, and must already exist. On an error, it is
            ' logged, "" is returned and entries added by this call are removed from ArrField.
            For Each drow In tblFieldName.Rows
                ' Rows whose Field_Code is NULL or empty are skipped and add nothing to the list
                ' or the name string.
                If (Not drow("Field_Code") Is DBNull.Value) AndAlso drow("Field_Code") <> "" Then
                    iField = New clsField
                    iField.FieldName = drow("Field_Code")
                    If (Not drow("Field_Type") Is DBNull.Value) AndAlso drow("Field_Type") <> "" Then
                        strType = drow("Field_Type")
                    Else
                        strType = ""
                    End If
                    ' Size falls back to 0 when NULL or not positive, type to "", and the money
                    ' flag to "F".
                    strSize = 0
                    If (Not drow("Field_Size") Is DBNull.Value) AndAlso drow("Field_Size") > 0 Then
                        strSize = drow("Field_Size")
                    End If
                    If (Not drow("MoneyField") Is DBNull.Value) AndAlso drow("MoneyField") <> "" Then
                        strMoneyfield = drow("MoneyField")
                    Else
                        strMoneyfield = "F"
                    End If
                    ArrField.Add(New clsField(drow("Field_Code"), strType, strSize, strMoneyfield))
                    ' The returned list starts with a comma: fields A and B give ",A,B". No
                    ' matching rows give "".
                    FieldName = FieldName + "," + drow("Field_Code")
                End If
            Next
            Return FieldName
        Catch ex As Exception
            subWriteLog("objCom.fcn_GetFieldName", ex.Message)
            If iStartCount >= 0 AndAlso ArrField.Count > iStartCount Then
                ArrField.RemoveRange(iStartCount, ArrField.Count - iStartCount)
            End If
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Sap xep lai ArrM theo dung thu tu cua ArrF
    ''' </summary>
    ''' <param name="arrF"></param>
    ''' <param name="arrM"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function fcnOrderMsgByFile(ByVal arrF As List(Of clsField), ByVal arrM As List(Of clsField)) As List(Of clsField)
        Dim i, j As Integer
        Dim ArrTemp As List(Of clsField)

        ArrTemp = New List(Of clsField)
        Try
            ' For each field of arrF, the first arrM field with the same name is appended. arrM
            ' fields not in arrF are dropped and arrF names missing from arrM are skipped. So arrF
            ' [A,B,C] with arrM [C,A,X] gives [A,C]. Errors are logged and return Nothing.
            For i = 0 To arrF.Count - 1
                For j = 0 To arrM.Count - 1
                    If arrM.Item(j).FieldName = arrF.Item(i).FieldName Then
                        ArrTemp.Add(arrM.Item(j))
                        Exit For
                    End If
                Next
            Next
            Return ArrTemp
        Catch ex As Exception
            subWriteLog("objCom.fcnOrderMsgByFile", ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Tạo giá trị MAC_CERT.
    ''' </summary>
    ''' <param name="sSERIAL_NUMBER"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function fcnCreateMAC_CERT(ByVal sSERIAL_NUMBER As String, ByVal objDAL As DAL) As String
        Dim tbl As DataTable
        Dim CI_CODE As String = ""
        Dim APPROVER_ID As String = ""
        Dim CERT_TYPE As String = ""
        Dim CERT_STATUS As String = ""
        Dim TIME_REVOKED As String = ""
        Dim TIME_EXPIRY As String = ""
        Dim CONTENTS As String = ""
        Dim strMAC_CERT As String = ""
        Dim strSQL As String

        ' There is no handler, so query errors reach the caller. NULL columns become "" through
        ' ToString.
        strSQL = "SELECT CI_CODE,APPROVER_ID,SERIAL_NUMBER,CERT_TYPE,CERT_STATUS,TIME_REVOKED,CONTENTS,TIME_EXPIRY FROM TBLCERT_INFO WHERE SERIAL_NUMBER='" & Replace(sSERIAL_NUMBER, "'", "''") & "'"
        tbl = objDAL.ExecQuery(strSQL, "tbl")
        ' With no matching certificate, every field stays "" and the MAC is built over the serial
        ' number alone.
        If tbl.Rows.Count > 0 Then
            CI_CODE = tbl.Rows(0)("CI_CODE").ToString.Trim
            APPROVER_ID = tbl.Rows(0)("APPROVER_ID").ToString.Trim
            CERT_TYPE = tbl.Rows(0)("CERT_TYPE").ToString.Trim
            CERT_STATUS = tbl.Rows(0)("CERT_STATUS").ToString.Trim
            TIME_REVOKED = tbl.Rows(0)("TIME_REVOKED").ToString.Trim
            CONTENTS = tbl.Rows(0)("CONTENTS").ToString.Trim
            TIME_EXPIRY = tbl.Rows(0)("TIME_EXPIRY").ToString.Trim
            tbl.Dispose()
        End If
        ' Fields are joined with no separator in a fixed order: CI_CODE, APPROVER_ID, serial,
        ' type, status, time revoked, contents, expiry. Changing the order changes the MAC. The
        ' serial is the argument as passed, not a trimmed value from the database.
        strMAC_CERT = strMAC_CERT & CI_CODE
        strMAC_CERT = strMAC_CERT & APPROVER_ID
        strMAC_CERT = strMAC_CERT & sSERIAL_NUMBER
        strMAC_CERT = strMAC_CERT & CERT_TYPE
        strMAC_CERT = strMAC_CERT & CERT_STATUS
        strMAC_CERT = strMAC_CERT & TIME_REVOKED
        strMAC_CERT = strMAC_CERT & CONTENTS
        strMAC_CERT = strMAC_CERT & TIME_EXPIRY
        ' The joined string is passed to fcnCreateMAC, and its result is returned unchanged.
        strMAC_CERT = fcnCreateMAC(strMAC_CERT)
        Return strMAC_CERT
    End Function

End Class
