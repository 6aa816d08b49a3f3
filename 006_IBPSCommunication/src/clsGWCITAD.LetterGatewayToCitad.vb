' Copies letter rows from the gateway table TBLLETTERMSG_GTW into the CI table TBLLETTER_MSG, and
' exports processed gateway letters to files. LetterGateway2CITAD hands table names, key columns,
' filters and callbacks to DB2DB_LETTER: ValidateLetterGW2CI checks each gateway row and
' ValidateLetterCIfromGW prepares the matching CI row. LetterGateway2File picks gateway rows with
' CHECK_CODE '05' that have not been exported yet and passes them to LetterDB2File. The two update
' helpers write serial numbers and values back, keyed by _ORG columns for the gateway table and by
' _LET columns for other tables. Every value placed in SQL text goes through fcnSqlText.
Imports System.IO
Imports DBTools.DALBase
Imports System.Data.SqlClient

Partial Public Class clsGWCITAD

    '#0002 20070831 - DAL2 connect den CSDL Gateway_CORE2_CI


    Private Sub LetterGateway2CITAD(ByVal objDALGW As DBTools.DAL, ByVal objDAL As DBTools.DAL)
        ' Source table on the gateway side; the rows read from it are checked by
        ' ValidateLetterGW2CI.
        Dim tableName As String = "TBLLETTERMSG_GTW"
        Dim columnsName() As String = {"TRX_DATE_ORG", "O_CI_CODE_ORG", "SERIAL_NO_ORG", "TRX_TYPE_ORG", "CREATE_TIME"}
        ' Only rows of the current _TRX_DATE with CHECK_CODE '00' are picked up, so a row that
        ' validation marks '01' is not selected again on a later run for the same date.
        Dim strWhere As String = " TRX_DATE = '" & fcnSqlText(_TRX_DATE) & "' AND CHECK_CODE = '00' "
        ' Paired by position with defaultValue: CHECK_CODE goes with "02" and RESPONSE_CODE with
        ' Nothing, as handed to DB2DB_LETTER.
        Dim columnSelection() As String = {"CHECK_CODE", "RESPONSE_CODE"}
        Dim defaultValue() As String = {"02", Nothing}

        Dim tableName_CI As String = "TBLLETTER_MSG"
        ' Key columns of the CI-side table; ValidateLetterCIfromGW uses the same five names to
        ' look for an existing row.
        Dim columnsName_CI() As String = {"O_CI_ID", "TRX_DATE", "SERIAL_NO", "TRX_TYPE", "CREATE_TIME"}
        ' Starts empty and is passed to DB2DB_LETTER together with the CI-side callbacks.
        Dim Error_code As String = ""

        ' Paired by position with defaultValueCondition, so GTW_FLAG goes with "0".
        Dim columnCondition() As String = {"GTW_FLAG"}
        Dim defaultValueCondition() As String = {"0"}
        Dim LetterGateway2CITADFcnIsvalidate As fcnIsvalidate

        Try

            LetterGateway2CITADFcnIsvalidate = AddressOf ValidateLetterGW2CI
            ' Arguments come in two groups: gateway table, filter, gateway validator and gateway
            ' executor, then CI table, CI validator, CI executor, the _MapLetterGW2CITable mapping
            ' of type A, and objDAL, which is passed twice.
            DB2DB_LETTER(tableName, columnsName, strWhere, LetterGateway2CITADFcnIsvalidate, columnSelection, defaultValue, objDALGW, AddressOf ExecuteSQL_LETTER, tableName_CI, columnsName_CI, _
                         Error_code, AddressOf ValidateLetterCIfromGW, columnCondition, defaultValueCondition, objDAL, AddressOf ExecuteSQLCI_NOSERIAL_LETTER_Gateway2CITAD, _
                        _MapLetterGW2CITable, MapTable.MapType.A, objDAL)

        Catch ex As Exception
            ' Any exception is logged and not rethrown, so the caller gets no sign that the
            ' transfer failed.
            Common.CommonUsing.subWriteLog("Gateway", "LetterGateway2CITAD", ex.Message)
        Finally
            ' Runs after both success and failure.
            GC.Collect()
        End Try

    End Sub

    ''' <summary>
    ''' Doubles every single quote so the value stays inside one SQL literal, for example O'Neil
    ''' becomes O''Neil; Nothing gives an empty string. LIKE wildcards such as % and _ are left
    ''' unchanged.
    ''' </summary>
    Private Shared Function fcnSqlText(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function

    '#0028 20080505
    Private Sub subUpdateSerialNo2GW(ByVal strTableName As String, ByVal strSerialNo_Let As String, ByVal strTrxType_Let As String, ByVal strOCICode As String, ByVal strTrxDate As String, ByVal strSerialNo As String, _
                ByVal strTrxType As String, ByVal strLetter_Content As String)
        Dim strSQLStatement As String = ""

        ' The ORA and non-ORA branches differ only in the LETTER_CONTENT literal of the
        ' gateway-table update, which the non-ORA form prefixes with N.
        If _objDALGWCore2Ci_Letter.DBType = "ORA" Then
            ' The gateway table is matched by its _ORG key columns; any other table name falls to
            ' the _LET columns.
            If strTableName = "tbllettermsg_gtw" Then
                ' The trailing % makes LIKE match every row whose LETTER_CONTENT starts with
                ' strLetter_Content, so several rows with the same original key and a shared
                ' content prefix are all updated.
                strSQLStatement = strSQLStatement + "UPDATE " + strTableName + " SET SERIAL_NO='" & fcnSqlText(strSerialNo_Let) & "', TRX_TYPE='" & fcnSqlText(strTrxType_Let) & "'  WHERE O_CI_CODE_ORG='" & fcnSqlText(strOCICode) & "' AND " + _
                                                    "TRX_DATE_ORG='" & fcnSqlText(strTrxDate) & "' AND SERIAL_NO_ORG='" & fcnSqlText(strSerialNo) & "' AND " + _
                                                    "TRX_TYPE_ORG='" & fcnSqlText(strTrxType) & "' AND LETTER_CONTENT like '" & fcnSqlText(strLetter_Content) & "%'"
            Else
                ' Other tables are matched on the four _LET key columns only, with no content
                ' filter.
                strSQLStatement = strSQLStatement + "UPDATE " + strTableName + " SET SERIAL_NO='" & fcnSqlText(strSerialNo_Let) & "', TRX_TYPE='" & fcnSqlText(strTrxType_Let) & "'  WHERE O_CI_CODE_LET='" & fcnSqlText(strOCICode) & "' AND " + _
                                        "TRX_DATE_LET='" & fcnSqlText(strTrxDate) & "' AND SERIAL_NO_LET='" & fcnSqlText(strSerialNo) & "' AND " + _
                                        "TRX_TYPE_LET='" & fcnSqlText(strTrxType) & "'"
            End If
        Else
            If strTableName = "tbllettermsg_gtw" Then
                ' The N prefix makes the content pattern a Unicode literal.
                strSQLStatement = strSQLStatement + "UPDATE " + strTableName + " SET SERIAL_NO='" & fcnSqlText(strSerialNo_Let) & "', TRX_TYPE='" & fcnSqlText(strTrxType_Let) & "'  WHERE O_CI_CODE_ORG='" & fcnSqlText(strOCICode) & "' AND " + _
                                                    "TRX_DATE_ORG='" & fcnSqlText(strTrxDate) & "' AND SERIAL_NO_ORG='" & fcnSqlText(strSerialNo) & "' AND " + _
                                                    "TRX_TYPE_ORG='" & fcnSqlText(strTrxType) & "' AND LETTER_CONTENT like N'" & fcnSqlText(strLetter_Content) & "%'"
            Else
                strSQLStatement = strSQLStatement + "UPDATE " + strTableName + " SET SERIAL_NO='" & fcnSqlText(strSerialNo_Let) & "', TRX_TYPE='" & fcnSqlText(strTrxType_Let) & "'  WHERE O_CI_CODE_LET='" & fcnSqlText(strOCICode) & "' AND " + _
                                        "TRX_DATE_LET='" & fcnSqlText(strTrxDate) & "' AND SERIAL_NO_LET='" & fcnSqlText(strSerialNo) & "' AND " + _
                                        "TRX_TYPE_LET='" & fcnSqlText(strTrxType) & "'"

            End If
        End If
        ' The Boolean returned by ExecNonQuery is ignored here, so a failed update is not reported
        ' to the caller.
        _objDALGWCore2Ci_Letter.ExecNonQuery(strSQLStatement, False)

    End Sub

    '#0028 20080505
    Private Sub subUpdateValue2GW(ByVal strTableName As String, ByVal strSerialNo_Let As String, ByVal strTrxType_Let As String, ByVal strOCICode As String, ByVal strTrxDate As String, ByVal strSerialNo As String, _
                ByVal strTrxType As String, ByVal strCREATE_TIME As String, ByVal strRelationNoOrg As String, ByVal strAmount As String)

        Dim strSQLStatement As String = ""

        ' Both dialect branches build the same statement in effect. Apart from the new serial and
        ' type, the update sets RELATION_NO_ORG and AMOUNT_ORG and resets SD_TIME, RESPONSE_CODE,
        ' E_SIGN and APPR_TIME to empty strings.
        If _objDALGWCore2Ci_Letter.DBType = "ORA" Then
            ' For the gateway table CREATE_TIME is part of the match, so only the row with that
            ' exact creation time is updated.
            If strTableName = "tbllettermsg_gtw" Then
                strSQLStatement = strSQLStatement + "UPDATE " + strTableName + " SET SERIAL_NO='" & fcnSqlText(strSerialNo_Let) & "', TRX_TYPE='" & fcnSqlText(strTrxType_Let) & "', RELATION_NO_ORG='" & fcnSqlText(strRelationNoOrg) & "', AMOUNT_ORG='" & fcnSqlText(strAmount) & "', " + _
                        " SD_TIME='', RESPONSE_CODE='', E_SIGN='', APPR_TIME='' WHERE " + _
                                     "O_CI_CODE_ORG='" & fcnSqlText(strOCICode) & "' AND TRX_DATE_ORG='" & fcnSqlText(strTrxDate) & "' AND SERIAL_NO_ORG='" & fcnSqlText(strSerialNo) & "' AND " + _
                                     "TRX_TYPE_ORG='" & fcnSqlText(strTrxType) & "' AND CREATE_TIME = '" & fcnSqlText(strCREATE_TIME) & "'"
            Else
                ' Other tables are matched on the _LET key without CREATE_TIME.
                strSQLStatement = strSQLStatement + "UPDATE " + strTableName + " SET SERIAL_NO='" & fcnSqlText(strSerialNo_Let) & "', TRX_TYPE='" & fcnSqlText(strTrxType_Let) & "', RELATION_NO_ORG='" & fcnSqlText(strRelationNoOrg) & "', AMOUNT_ORG='" & fcnSqlText(strAmount) & "', " + _
                         " SD_TIME='', RESPONSE_CODE='', E_SIGN='', APPR_TIME='' WHERE O_CI_CODE_LET='" & fcnSqlText(strOCICode) & "' AND " + _
                          "TRX_DATE_LET='" & fcnSqlText(strTrxDate) & "' AND SERIAL_NO_LET='" & fcnSqlText(strSerialNo) & "' AND " + _
                          "TRX_TYPE_LET='" & fcnSqlText(strTrxType) & "'"

            End If
        Else ' SQL
            If strTableName = "tbllettermsg_gtw" Then
                strSQLStatement = strSQLStatement + "UPDATE " + strTableName + " SET SERIAL_NO='" & fcnSqlText(strSerialNo_Let) & "', TRX_TYPE='" & fcnSqlText(strTrxType_Let) & "', RELATION_NO_ORG='" & fcnSqlText(strRelationNoOrg) & "', AMOUNT_ORG='" & fcnSqlText(strAmount) & "', " + _
                         " SD_TIME='', RESPONSE_CODE='', E_SIGN='', APPR_TIME='' WHERE " + _
                                      "O_CI_CODE_ORG='" & fcnSqlText(strOCICode) & "' AND TRX_DATE_ORG='" & fcnSqlText(strTrxDate) & "' AND SERIAL_NO_ORG='" & fcnSqlText(strSerialNo) & "' AND " + _
                                      "TRX_TYPE_ORG='" & fcnSqlText(strTrxType) & "' AND CREATE_TIME ='" & fcnSqlText(strCREATE_TIME) & "'"
            Else

                strSQLStatement = strSQLStatement + "UPDATE " + strTableName + " SET SERIAL_NO='" & fcnSqlText(strSerialNo_Let) & "', TRX_TYPE='" & fcnSqlText(strTrxType_Let) & "', RELATION_NO_ORG='" & fcnSqlText(strRelationNoOrg) & "', AMOUNT_ORG='" & fcnSqlText(strAmount) & "', " + _
                         " SD_TIME='', RESPONSE_CODE='', E_SIGN='', APPR_TIME='' WHERE O_CI_CODE_LET='" & fcnSqlText(strOCICode) & "' AND " + _
                          "TRX_DATE_LET='" & fcnSqlText(strTrxDate) & "' AND SERIAL_NO_LET='" & fcnSqlText(strSerialNo) & "' AND " + _
                         "TRX_TYPE_LET='" & fcnSqlText(strTrxType) & "'"


            End If
        End If
        ' As in subUpdateSerialNo2GW, the execution result is ignored.
        _objDALGWCore2Ci_Letter.ExecNonQuery(strSQLStatement, False)
    End Sub

    'Validate cho CI_code ( O_CI_CODE)=BANK_CODE
    Private Function ValidateLetterGW2CI(ByVal dr As DataRow, ByRef rescode As String, ByRef sErrorMsg As String, ByVal objDALTable As DBTools.DAL, ByVal objDALValidate As DBTools.DAL) As Boolean
        Dim MAC As String = ""
        Dim tempMsg As String
        ' Prefix used by every error message below, naming the row's sender, date and original
        ' serial.
        Dim sModule As String = "CI:[" & obj2String(dr("O_CI_CODE")) & "] TRX_DATE: [" & obj2String(dr("TRX_DATE")) & "]SERIAL_NO_ORG: [" & obj2String(dr("SERIAL_NO_ORG")) & "] Error Field: "
        Dim iMsg As String = ""
        Dim result As Boolean = True
        Dim dritem As DataRow

        Dim strSQLStatement As String

        ' Checks run in order and each is guarded by result, so the first failure sets rescode and
        ' sErrorMsg. An incoming rescode other than "" or "ZZZZ" is stored in RESPONSE_CODE.
        If result And rescode <> "" And rescode <> "ZZZZ" Then

            dr("RESPONSE_CODE") = rescode
            ' The first character is dropped: "0000" gives "000" and passes, while "1413" gives
            ' "413" and fails with CHECK_CODE "01".
            If rescode.Substring(1) <> "000" Then
                dr("CHECK_CODE") = "01"
                iMsg = "RESPONSE_CODE"
                sErrorMsg = sModule & iMsg & "[" & obj2String(dr(iMsg)) & "]"
                result = False
            End If
        End If
        ' The sender must be this bank; on failure rescode "1335" is also written to
        ' RESPONSE_CODE.
        If result And obj2String(dr("O_CI_CODE")) <> _BANK_CODE.Trim() Then
            rescode = "1335"
            dr("RESPONSE_CODE") = rescode
            iMsg = "O_CI_CODE"
            sErrorMsg = sModule & iMsg & "[Ngân hàng gửi không hợp lệ " & obj2String(dr(iMsg)) & "]"
            result = False
        End If
        ' Sender equal to receiver fails with "1111"; unlike the previous check, RESPONSE_CODE is
        ' not updated here.
        If result And obj2String(dr("O_CI_CODE")) = obj2String(dr("R_CI_CODE")) Then
            rescode = "1111"
            iMsg = "O_CI_CODE"
            sErrorMsg = sModule & "O_CI_CODE[Trùng TK " & obj2String(dr("O_CI_CODE")) & "] R_CI_CODE[" & obj2String(dr("R_CI_CODE")) & "]"
            result = False
        End If
        If result Then
            ' The original transaction is looked up by the bank id converted from O_CI_CODE_ORG
            ' together with the original date, serial and type; no row means "1413".
            dritem = Serial2dr(BankCode2BankID(obj2String(dr("O_CI_CODE_ORG")), Nothing), obj2String(dr("TRX_DATE_ORG")), obj2String(dr("SERIAL_NO_ORG")), obj2String(dr("TRX_TYPE_ORG")))
            If dritem Is Nothing Then
                rescode = "1413"
                iMsg = "RELATION_NO_ORG"
                sErrorMsg = sModule & "Không tìm thấy giao dịch gốc cần tra soát" & iMsg & "[" & obj2String(dr(iMsg)) & "]"
                result = False
            Else
                ' When this bank also sent the original, the original must already have a
                ' RESPONSE_CODE whose characters two to four are "000" and which is not exactly
                ' "2000". "0000" passes, while "2000" and "1413" fail with "1422".
                If obj2String(dr("O_CI_CODE")) = obj2String(dr("O_CI_CODE_ORG")) Then
                    If dritem("RESPONSE_CODE") Is DBNull.Value Then
                        rescode = "1422"
                        sErrorMsg = sModule & "[Giao dịch gốc không đủ điều kiện để tạo lệnh tra soát]"
                        result = False
                    Else
                        If obj2String(dritem("RESPONSE_CODE")).ToString().Substring(1, 3) <> "000" Or obj2String(dritem("RESPONSE_CODE")).ToString() = "2000" Then
                            rescode = "1422"
                            sErrorMsg = sModule & "[Giao dịch gốc không đủ điều kiện để tạo lệnh tra soát]"
                            result = False
                        End If

                    End If
                Else

                    ' When another bank sent the original, the original fails only when its
                    ' PROCESS is 8.
                    If obj2String(dritem("PROCESS")) = 8 Then
                        rescode = "1422"
                        sErrorMsg = sModule & "[Giao dịch gốc không đủ điều kiện để tạo lệnh tra soát]"
                        result = False
                    End If
                End If

            End If
        End If
        '#0001 20070831 - Update thong tin loi khi import file
        If Not result Then
            ' Any failure marks the row "01", which keeps it out of the CHECK_CODE '00' filter on
            ' later runs.
            dr("CHECK_CODE") = "01"
        End If

        ' In file-based mode the failed row is moved from the success count to the error count of
        ' its file, and the file status is set to '04'.
        If Not result And _EXPORTTYPE = ImportExportType.FileBased Then
            strSQLStatement = "Update tblfiles_GTW set FILE_STATUS ='04', SUCC_CNT = SUCC_CNT -1, ERR_CNT = ERR_CNT +1 " & _
                              " where TRX_DATE = '" & fcnSqlText(obj2String(dr("TRX_DATE"))) & "' and File_name = '" & fcnSqlText(obj2String(dr("FILE_NAME"))) & "' and ProcessingTime = '" & _
                              fcnSqlText(obj2String(dr("FIleProcessingTime"))) & "'"

            ' If the update fails, the function returns False at once, so no error detail,
            ' response file, MAC or log entry is written.
            If Not objDALTable.ExecNonQuery(strSQLStatement, True) Then
                Return False
            End If

            Dim strMessageContent As String
            ' Raw file line that is stored in the error detail.
            strMessageContent = CType(dr("CONTENTFROMFILE"), String)
            ' ErrorMsg stores rescode, not sErrorMsg. Both MsgContent and ErrorMsg are stored
            ' as they are, so "1413" is stored as "1413".
            strSQLStatement = "INSERT INTO FILEERRORDETAIL(  trx_date, File_Name, LinePosition, MsgContent, ErrorMsg, CreatedOn, ProcessingTime  )  Values ('" & fcnSqlText(obj2String(dr("TRX_DATE"))) & "'," & _
                    "'" & fcnSqlText(obj2String(dr("File_Name"))) & "'," & _
                    "'" & fcnSqlText(obj2String(dr("LinePosition"))) & "'," & _
                    "'" & fcnSqlText(strMessageContent) & "','" & fcnSqlText(rescode) & "','" & Date.Now.ToString(C_DATETIMEFORMAT) & "','" & fcnSqlText(obj2String(dr("FIleProcessingTime"))) & "'" & ")"

            ' A failed insert also returns early, before the response file is written and before
            ' logging.
            If Not objDALTable.ExecNonQuery(strSQLStatement, True) Then
                Return False
            End If
            'tra loi cho CI

            fcnLetterCreateResponseFile(_TRX_DATE, False, dr("FILE_NAME") & ".log", sErrorMsg, rescode)

        End If
        ' Only rows that pass get a MAC, computed from the message that fcnCreateMessage builds
        ' with _MACFORLETTERGW.
        If result Then

            tempMsg = fcnCreateMessage(dr, _MACFORLETTERGW, True)
            MAC = fcnCreateMAC(tempMsg)
            dr("MAC") = MAC

        End If

        ' sErrorMsg is ByRef, so a message the caller passed in is logged even when the row
        ' passes.
        If sErrorMsg.Trim() <> "" Then
            Common.CommonUsing.subWriteLog(sErrorMsg)
        End If

        Return result

    End Function

    ''' <summary>
    ''' Turns bank codes into bank ids, rejects rows whose sender, receiver or original sender has
    ''' no id, then binds the row to its original transaction and sets fixed processing values.
    ''' </summary>
    Private Function ValidateLetterCIfromGW(ByVal dr As DataRow, ByRef rescode As String, ByRef sErrorMsg As String, ByVal objDALTable As DBTools.DAL, ByVal objDALValidate As DBTools.DAL) As Boolean
        Dim dritem As DataRow
        Dim iMsg As String = ""
        ' Key used to find an existing CI letter; CREATE_TIME is part of it.
        Dim strExistedKey() As String = {"O_CI_ID", "TRX_DATE", "SERIAL_NO", "TRX_TYPE", "CREATE_TIME"}

        Dim sModule As String = "CI:[" & obj2String(dr("O_CI_ID")) & "] TRX_DATE: [" & obj2String(dr("TRX_DATE")) & "]SERIAL_NO_ORG: [" & obj2String(dr("SERIAL_NO_ORG")) & "] Error Field: "

        'Set Bank ID
        dr("O_CI_ID") = ConvertDBnullData(BankCode2BankID(obj2String(dr("O_CI_ID")), objDALTable))
        ' ConvertDBnullData is applied to each lookup result, so the emptiness checks below treat
        ' an unknown code as "".
        dr("R_CI_ID") = ConvertDBnullData(BankCode2BankID(obj2String(dr("R_CI_ID")), objDALTable))
        dr("O_CI_ID_ORG") = ConvertDBnullData(BankCode2BankID(obj2String(dr("O_CI_ID_ORG")), objDALTable))

        ' The indirect bank ids are converted but never checked for an empty result.
        dr("O_INDIRECT_ORG") = ConvertDBnullData(BankCode2BankID(obj2String(dr("O_INDIRECT_ORG")), objDALTable))
        dr("R_INDIRECT_ORG") = ConvertDBnullData(BankCode2BankID(obj2String(dr("R_INDIRECT_ORG")), objDALTable))

        ' The first missing id returns False with rescode "1XXX" and the field name in sErrorMsg.
        If obj2String(dr("O_CI_ID")) = "" Then
            iMsg = "O_CI_ID"
            rescode = "1XXX"
            sErrorMsg = sModule + iMsg
            Return False
        End If
        If obj2String(dr("R_CI_ID")) = "" Then
            iMsg = "R_CI_ID"
            rescode = "1XXX"
            sErrorMsg = sModule + iMsg
            Return False
        End If

        If obj2String(dr("O_CI_ID_ORG")) = "" Then
            iMsg = "O_CI_ID_ORG"
            rescode = "1XXX"
            sErrorMsg = sModule + iMsg
            Return False
        End If

        'CREATE_TIME cho message tra loi

        If obj2String(dr("CREATE_TIME")) = "" Then
            ' Must be filled before subCheckExistedData runs, because CREATE_TIME is one of the
            ' key columns.
            dr("CREATE_TIME") = System.DateTime.Now.ToString(C_DATETIMEFORMAT)
        End If

        ' Only line feeds are removed; carriage returns stay in the content.
        dr("LETTER_CONTENT") = obj2String(dr("LETTER_CONTENT")).Replace(vbLf, "")

        ' O_CI_ID_ORG already holds a bank id at this point, so it is passed directly, while
        ' ValidateLetterGW2CI converts from a code.
        dritem = Serial2dr(obj2String(dr("O_CI_ID_ORG")), obj2String(dr("TRX_DATE_ORG")), obj2String(dr("SERIAL_NO_ORG")), obj2String(dr("TRX_TYPE_ORG")))

        If dritem Is Nothing Then
            rescode = "1413"
            iMsg = "SERIAL_NO_ORG"
            sErrorMsg = sModule & "Không tìm thấy giao dịch gốc cần tra soát" & iMsg & "[" & obj2String(dr(iMsg)) & "]"
            Return False
        Else
            ' The original's key fields are replaced with the values stored on the found
            ' transaction.
            dr("TRX_TYPE_ORG") = obj2String(dritem("TRX_TYPE"))
            dr("TRX_DATE_ORG") = obj2String(dritem("TRX_DATE"))
            dr("SERIAL_NO_ORG") = obj2String(dritem("SERIAL_NO"))

            dr("PROCESS") = "3"
            dr("TRX_STATUS") = "110000000000100"

            ' The letter type follows the original type's first two characters: "201001" gives
            ' "206001", and any other prefix gives "106001".
            If obj2String(dr("TRX_TYPE_ORG")).Substring(0, 2) = "20" Then
                dr("TRX_TYPE") = "206001"
            Else
                dr("TRX_TYPE") = "106001"
            End If

            '  check tblletter_msg of CI 
            Dim drletter As DataRow
            ' Looks for a CI letter with the same five key values.
            drletter = subCheckExistedData("TBLLETTER_MSG", dr, strExistedKey, objDALTable, "")

            ' When one exists, its RESPONSE_CODE is copied into rescode and the row, and the row
            ' is still accepted.
            If Not drletter Is Nothing Then
                rescode = obj2String(drletter("RESPONSE_CODE"))
                dr("RESPONSE_CODE") = rescode
                iMsg = "RESPONSE_CODE"
            End If

            Return True
        End If

    End Function


    ''' <summary>
    ''' Exports gateway letters whose CHECK_CODE is '05' and that have not yet been written to a
    ''' result file, going back iBackDate days from _TRX_DATE.
    ''' </summary>
    Private Sub LetterGateway2File(ByVal objDAL As DBTools.DAL, ByVal objDALGW As DBTools.DAL)
        Dim tableName As String = "TBLLETTERMSG_GTW"
        Dim columnsName() As String = {"TRX_DATE", "SERIAL_NO", "O_CI_CODE", "TRX_TYPE"}
        Dim wherecols() As String

        Dim wherevalues() As String

        Dim strWhere As String
        Dim LetterGateway2FileDelegate As ExecuteSQLDelegate
        Dim LetterGateway2FileFcnIsvalidate As fcnIsvalidate

        ' A null CREATE_FILE_RESULT_FLAG counts as not exported; the date bound is compared as
        ' text.
        strWhere = " CHECK_CODE in ('05') and (CREATE_FILE_RESULT_FLAG = '0' or CREATE_FILE_RESULT_FLAG is null) and trx_date >= '" & BackDate(_TRX_DATE, iBackDate) & "'"

        LetterGateway2FileFcnIsvalidate = AddressOf ValidateLetterGW2Export

        ' Paired by position with wherevalues: CREATE_FILE_RESULT_FLAG goes with "1" and FILE_NAME
        ' with "".
        wherecols = {"CREATE_FILE_RESULT_FLAG", "FILE_NAME"}
        wherevalues = {"1", ""}

        LetterGateway2FileDelegate = AddressOf ExecuteSQL

        Try

            Dim filetype As String
            ' File type code passed to LetterDB2File together with _BANK_CODE.
            filetype = "06GWILM"
            LetterDB2File(tableName, columnsName, strWhere, LetterGateway2FileFcnIsvalidate, wherecols, wherevalues, objDALGW, objDAL, _
                       LetterGateway2FileDelegate, filetype, _BANK_CODE, Nothing)
        Catch ex As Exception
            ' Exceptions are logged and swallowed; unlike LetterGateway2CITAD, no GC.Collect
            ' follows.
            Common.CommonUsing.subWriteLog("Gateway", "LetterGateway2File", ex.Message)
        End Try

    End Sub

End Class
