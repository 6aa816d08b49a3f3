Imports Common.CommonUsing
Imports DBTools
Imports System.IO
Imports Common.mdlIBPS_Tux

Partial Public Class objCom

    ''' <summary>
    ''' Loads one low-value file into TBLTRANSACTIONMSG_ORG as a single transaction named T1: the
    ''' header is applied first, then each fixed-width content line is either merged into an
    ''' existing row or inserted as a new one, its MAC is recomputed, and the trailer is applied
    ''' last. Each step's success flag goes into arrResult, and the transaction commits only if none
    ''' of them is False.
    ''' </summary>
    Private Shared Function fcnUpdateDataLowValue2DB2(ByVal strFileName As String, ByVal strHeaderFile As String, ByVal strTrailerFile As String, ByVal iContentFile() As String, ByVal objDAL As DAL) As Boolean
        Dim strSQL As String

        Dim bolResult As Boolean = False
        Dim arrResult As ArrayList = New ArrayList
        Dim strServiceCode As String
        Dim strLowValueTableName As String
        Dim strBackupTableName As String
        Dim strHighValueFields As String
        Dim strBackupFields As String
        Dim strLowValueFields As String
        Dim dtBackupDataTable, dtDataTable As DataTable
        Dim iCnt As Integer
        Dim arrFieldSize As List(Of clsField)
        Dim arrBackupFields As List(Of clsField)
        Dim arrLowValueFields As List(Of clsField)
        Dim arrOrderByFile As List(Of clsField)
        Dim strSerialNo As String, strOCIIDNumber As String, strTRXDate As String
        Dim strErrStatus As String, strResponseCode As String, strBalanceTime As String
        Dim strTRXType As String, strRelationNo As String, varField As clsField
        Dim iFieldOrder As Integer, iStartPosition As Integer
        Dim strMsgKey As String
        Dim strWhereStr As String, varOrderField As clsField
        ' An empty body returns False before any transaction starts, so the header and trailer are
        ' not applied either.
        If iContentFile.Length < 1 Then Return False
        arrFieldSize = New List(Of clsField)
        arrBackupFields = New List(Of clsField)
        arrLowValueFields = New List(Of clsField)
        arrOrderByFile = New List(Of clsField)
        Try
            If Not objDAL.isConnected Then objDAL.Connect()
            ' Every later write passes False as its commit flag so that it joins T1 and is
            ' committed or rolled back with the whole file.
            objDAL.StartTransaction("T1")
            'Update Header belong to file.
            bolResult = fcnUpdateHeaderFile(strHeaderFile, objDAL, False)
            arrResult.Add(bolResult)

            ' The transaction type is read only from characters 8 to 13 of the first content line.
            ' Every line of the file is then parsed with the layout chosen by that one type.
            strTRXType = iContentFile(0).Substring(8, 6)
            strBackupTableName = "TBLTRANSACTIONMSG_ORG"

            strServiceCode = fcnGetServ_Code2(strTRXType)
            ' strServiceCode and strLowValueTableName both come from fcnGetServ_Code2 with the
            ' same argument. arrFieldSize and arrLowValueFields are therefore loaded for the same
            ' name: one is used to find the key fields and the other to build the insert.
            strHighValueFields = fcn_GetFieldName(strServiceCode, arrFieldSize, objDAL)
            strBackupFields = fcn_GetFieldName(strBackupTableName, arrBackupFields, objDAL)

            strLowValueTableName = fcnGetServ_Code2(strTRXType)
            strLowValueFields = fcn_GetFieldName(strLowValueTableName, arrLowValueFields, objDAL)
            ' arrOrderByFile decides which file fields become insert columns and supplies the
            ' MoneyField flag for each of them.
            arrOrderByFile = fcnOrderMsgByFile(arrLowValueFields, arrBackupFields)
            For iCnt = 0 To iContentFile.Length - 1
                strSerialNo = ""
                strOCIIDNumber = ""
                strTRXDate = ""
                strErrStatus = ""
                strBalanceTime = ""
                strResponseCode = ""
                strRelationNo = ""
                iFieldOrder = 0
                iStartPosition = 0
                ' Field sizes are summed in order to find where each field starts in the line. For
                ' example, with a first field of size 8, a SERIAL_NO field that comes next starts
                ' at 8. A line shorter than the layout makes Substring throw, and the outer Catch
                ' rolls back the whole file.
                For Each varField In arrFieldSize
                    If varField.FieldName.ToUpper = "SERIAL_NO" Then 'Lay Ser No
                        strSerialNo = iContentFile(iCnt).Substring(iStartPosition, _
                           varField.FieldSize).Trim()
                        iFieldOrder += 1
                    ElseIf varField.FieldName.ToUpper = "RELATION_NO" Then 'Lay relation No
                        strRelationNo = iContentFile(iCnt).Substring(iStartPosition, _
                           varField.FieldSize).Trim()
                        iFieldOrder += 1
                    ElseIf varField.FieldName.ToUpper = "O_CI_ID" Then 'Lay o_ci_id
                        strOCIIDNumber = iContentFile(iCnt).Substring(iStartPosition, _
                           varField.FieldSize).Trim()
                        iFieldOrder += 1
                    ElseIf varField.FieldName.ToUpper = "TRX_DATE" Then 'Lay trx_date
                        strTRXDate = iContentFile(iCnt).Substring(iStartPosition, _
                           varField.FieldSize).Trim()
                        iFieldOrder += 1
                    ElseIf varField.FieldName.ToUpper = "ERR_STATUS" Then
                        strErrStatus = iContentFile(iCnt).Substring(iStartPosition, _
                           varField.FieldSize).Trim()
                        iFieldOrder += 1
                    ElseIf varField.FieldName.ToUpper = "RESPONSE_CODE" Then
                        strResponseCode = iContentFile(iCnt).Substring(iStartPosition, _
                           varField.FieldSize).Trim()
                        iFieldOrder += 1
                    ElseIf varField.FieldName.ToUpper = "BALANCE_TIME" Then
                        strBalanceTime = iContentFile(iCnt).Substring(iStartPosition, _
                           varField.FieldSize).Trim()
                        iFieldOrder += 1
                    End If
                    iStartPosition += varField.FieldSize
                    ' The scan stops once all seven key fields have been found. If any of them is
                    ' absent from the layout, its string stays empty.
                    If iFieldOrder = 7 Then Exit For
                Next
                If strBalanceTime.Trim = "" Then
                    ' A blank balance time is replaced by the current local time in the 14-digit
                    ' yyyyMMddHHmmss form.
                    strBalanceTime = Now.ToString("yyyyMMddHHmmss")
                End If
                strWhereStr = ""
                'Update to backup table
                If strOCIIDNumber = gBANK_ID Then
                    ' Rows whose O_CI_ID equals gBANK_ID are also matched on RELATION_NO,
                    ' converted with ibps_StringToUTF8. Rows from any other O_CI_ID are matched on
                    ' date, origin and serial only.
                    strWhereStr = " WHERE TRX_DATE='" & Replace(strTRXDate, "'", "''") & "' AND O_CI_ID='" & Replace(strOCIIDNumber, "'", "''") & "' AND SERIAL_NO='" & Replace(strSerialNo, "'", "''") & "' AND RELATION_NO=N'" & Replace(Common.mdlIBPS_Tux.ibps_StringToUTF8(strRelationNo), "'", "''") & "'"
                Else
                    strWhereStr = " WHERE TRX_DATE='" & Replace(strTRXDate, "'", "''") & "' AND O_CI_ID='" & Replace(strOCIIDNumber, "'", "''") & "' AND SERIAL_NO='" & Replace(strSerialNo, "'", "''") & "'"
                End If
                'check exist data
                strSQL = "SELECT * FROM TBLTRANSACTIONMSG_ORG " & strWhereStr
                dtBackupDataTable = objDAL.ExecQuery(strSQL, "tbl")
                ' An existing row is updated in place. When no row exists, the line is inserted as
                ' a new row instead.
                If (dtBackupDataTable.Rows.Count > 0) Then
                    ' Mid(...,2) takes everything from the second character on. If the stored code
                    ' is "1000" and the file's code is "2000", both tails are "000" and "2000" >
                    ' "1000" by string comparison, so the row is updated. With "0000" in the file
                    ' the update is skipped and nothing is added to arrResult.
                    If Mid(CStr(dtBackupDataTable.Rows(0)("RESPONSE_CODE")), 2) = "000" Then
                        If Mid(strResponseCode, 2) = "000" _
                            And strResponseCode > dtBackupDataTable.Rows(0)("RESPONSE_CODE").ToString() Then
                            strSQL = "UPDATE TBLTRANSACTIONMSG_ORG SET " & _
                                    "BALANCE_TIME='" & Replace(strBalanceTime, "'", "''") & "'," & _
                                    "ERR_STATUS='" & Replace(strErrStatus, "'", "''") & "'," & _
                                    "RESPONSE_CODE='" & Replace(strResponseCode, "'", "''") & "', GTW_FLAG='0',TRX_FILE_NAME='" & Replace(strFileName, "'", "''") & "'" & strWhereStr
                            bolResult = objDAL.ExecNonQuery(strSQL, False)
                            arrResult.Add(bolResult)
                        End If
                    Else
                        ' When the stored code does not end in "000", the file's values always
                        ' overwrite it, and GTW_FLAG is reset to '0'.
                        strSQL = "UPDATE TBLTRANSACTIONMSG_ORG SET " & _
                                "BALANCE_TIME='" & Replace(strBalanceTime, "'", "''") & "'," & _
                                "ERR_STATUS='" & Replace(strErrStatus, "'", "''") & "'," & _
                                "RESPONSE_CODE='" & Replace(strResponseCode, "'", "''") & "', GTW_FLAG='0',TRX_FILE_NAME='" & Replace(strFileName, "'", "''") & "'" & strWhereStr
                        bolResult = objDAL.ExecNonQuery(strSQL, False)
                        arrResult.Add(bolResult)
                    End If

                    If strOCIIDNumber = gBANK_ID Then
                        ' For the bank's own rows, the queued message with the same date, serial
                        ' and transaction type gets the new response code as well.
                        strSQL = "UPDATE TBLMESSAGE_QUEUE SET " & _
                                        "RESPONSE_CODE='" & Replace(strResponseCode, "'", "''") & "' " & _
                                        "WHERE TRX_DATE = '" & Replace(strTRXDate, "'", "''") & "' " & _
                                            "AND SERIAL_NO = '" & Replace(strSerialNo, "'", "''") & "' " & _
                                            "AND TRX_TYPE = '" & Replace(strTRXType, "'", "''") & "'"
                        bolResult = objDAL.ExecNonQuery(strSQL, False)
                        arrResult.Add(bolResult)
                    End If
                Else
                    Dim strSqlFieldName As String = ""
                    Dim strSqlFieldValue As String = ""
                    Dim iStart As Integer = 0
                    Dim iFieldSize As Integer
                    Dim strContentValue As String
                    Try
                        ' arrLowValueFields is walked in file order, and iStart moves by each
                        ' field's size even when that field is not one of the insert columns.
                        For Each varField In arrLowValueFields
                            iFieldSize = varField.FieldSize
                            strContentValue = iContentFile(iCnt).Substring(iStart, _
                                                       varField.FieldSize)
                            For Each varOrderField In arrOrderByFile
                                If varOrderField.FieldName = varField.FieldName Then
                                    If varOrderField.MoneyField = "T" Then
                                        ' A money field drops its last two characters and the rest
                                        ' is parsed as Decimal. For example, "000001234500"
                                        ' becomes "0000012345", which gives "12345". A non-numeric
                                        ' value throws and is caught below.
                                        strContentValue = CStr(Convert.ToDecimal(strContentValue.Substring(0, strContentValue.Length - 2)))
                                    End If
                                    ' E_SIGN keeps its padding, while every other value is
                                    ' trimmed. All values have their quotes doubled for the SQL
                                    ' literal.
                                    If varOrderField.FieldName = "E_SIGN" Then
                                        strContentValue = ibps_StringToUTF8(strContentValue).Replace("'", "''")
                                    Else
                                        strContentValue = ibps_StringToUTF8(strContentValue).Replace("'", "''").Trim()
                                    End If
                                    If varOrderField.FieldName = "RELATION_NO" And strOCIIDNumber <> gBANK_ID Then
                                        ' For other banks' rows, the file's RELATION_NO is
                                        ' replaced by a new per-date number reserved inside T1.
                                        ' fcnCreateRelationB returns "00000001" on failure instead
                                        ' of throwing.
                                        strContentValue = Replace(fcnCreateRelationB(strTRXDate, objDAL, False), "'", "''")
                                    End If
                                    strSqlFieldName = strSqlFieldName & "," & varOrderField.FieldName
                                    If DBType.ToUpper = "SQL" Then
                                        strSqlFieldValue = strSqlFieldValue & ",N'" & strContentValue & "'"
                                    Else
                                        strSqlFieldValue = strSqlFieldValue & ",'" & strContentValue & "'"
                                    End If
                                    ' Only the first matching entry in arrOrderByFile is used, so
                                    ' each file field yields at most one column.
                                    Exit For
                                End If
                            Next
                            iStart += varField.FieldSize
                        Next
                    Catch ex As Exception
                        subWriteLog("fcnUpdateDataFileBackUp2DB Exception 1", ex.ToString())
                        ' A parse failure rolls back T1 and returns at once, so the remaining
                        ' lines and the trailer are not processed.
                        objDAL.RollbackTransaction("T1")
                        Return False
                    End Try

                    'CREATE MSG KEY
                    strSqlFieldName = "(MSG_KEY" & strSqlFieldName & ",Trx_File_Name,TRX_STATUS,Process,GTW_FLAG)"
                    ' The year is passed as two digits, for example "24" for 2024. fcnCreateKey
                    ' stores "24" as the key year but puts only its character at index 1, "4",
                    ' into the key. The key is reserved inside T1, and fcnCreateKey throws on
                    ' failure, which ends in the outer rollback.
                    strMsgKey = fcnCreateKey("O", strLowValueTableName, DateTime.Now.Year.ToString().Substring(2, 2), objDAL, False)
                    strSqlFieldValue = "('" & strMsgKey & "'" & strSqlFieldValue & ",'" & Replace(strFileName, "'", "''") & "','000000000000000','8','0' )"
                    strSQL = "INSERT INTO " & strBackupTableName & strSqlFieldName & " VALUES " & strSqlFieldValue
                    bolResult = objDAL.ExecNonQuery(strSQL, False)
                    If Not bolResult Then
                        ' A failed insert is only logged here. Its False in arrResult causes the
                        ' rollback after all lines have been processed.
                        subWriteLog("fcnUpdateDataLowValue2DB2 ExecNonQuery Err", strSQL)
                    End If

                    arrResult.Add(bolResult)
                End If

                Dim strToday_timeDB2 As String = ""
                Dim strToday_IDDB2 As String = ""
                ' The row is read back whether it was just updated or inserted, so that its MAC
                ' reflects the stored key, status and approval fields.
                If strOCIIDNumber = gBANK_ID Then
                    strSQL = "SELECT MSG_KEY, TRX_STATUS, PROCESS, APPR_IN_TIME, APPR_IN_ID, MAC" & _
                        " FROM TBLTRANSACTIONMSG_ORG" & _
                        " WHERE SERIAL_NO='" & Replace(strSerialNo, "'", "''") & "'" & _
                        " and O_CI_ID='" & Replace(strOCIIDNumber, "'", "''") & "'" & _
                        " and TRX_DATE='" & Replace(strTRXDate, "'", "''") & "' AND RELATION_NO=N'" & Replace(Common.mdlIBPS_Tux.ibps_StringToUTF8(strRelationNo), "'", "''") & "'"
                Else
                    strSQL = "SELECT MSG_KEY, TRX_STATUS, PROCESS, APPR_IN_TIME, APPR_IN_ID, MAC" & _
                        " FROM TBLTRANSACTIONMSG_ORG" & _
                        " WHERE SERIAL_NO='" & Replace(strSerialNo, "'", "''") & "'" & _
                        " and O_CI_ID='" & Replace(strOCIIDNumber, "'", "''") & "'" & _
                        " and TRX_DATE='" & Replace(strTRXDate, "'", "''") & "'"
                End If

                dtDataTable = objDAL.ExecQuery(strSQL, "tbl")
                If dtDataTable.Rows.Count > 0 Then
                    Dim strTRX_STATUS As String
                    Dim strPROCESS As String
                    Dim strMac As String
                    Dim strBackupMsgKey As String
                    Dim strNewMac As String
                    strTRX_STATUS = dtDataTable.Rows(0)("TRX_STATUS").ToString()
                    strPROCESS = dtDataTable.Rows(0)("PROCESS").ToString()
                    strToday_timeDB2 = dtDataTable.Rows(0)("APPR_IN_TIME").ToString().Trim()
                    strToday_IDDB2 = dtDataTable.Rows(0)("APPR_IN_ID").ToString().Trim()
                    strMac = dtDataTable.Rows(0)("MAC").ToString()
                    strBackupMsgKey = fcnMakeMessage(dtDataTable.Rows(0)("MSG_KEY").ToString(), objDAL)
                    ' The MAC input is fcnMakeMessage's output followed by TRX_STATUS, PROCESS,
                    ' APPR_IN_ID and APPR_IN_TIME, in that order. Changing the order or the
                    ' trimming changes every MAC.
                    strNewMac = fcnCreateMAC(strBackupMsgKey & strTRX_STATUS & strPROCESS & strToday_IDDB2 & strToday_timeDB2)
                    If strOCIIDNumber = gBANK_ID Then
                        strSQL = "UPDATE TBLTRANSACTIONMSG_ORG SET" & _
                        " MAC = '" & strNewMac & "'" & _
                        " WHERE SERIAL_NO='" & Replace(strSerialNo, "'", "''") & "'" & _
                        " AND O_CI_ID='" & Replace(strOCIIDNumber, "'", "''") & "'" & _
                        " AND TRX_DATE='" & Replace(strTRXDate, "'", "''") & "' AND RELATION_NO=N'" & Replace(Common.mdlIBPS_Tux.ibps_StringToUTF8(strRelationNo), "'", "''") & "'"
                    Else
                        ' The MAC update uses the same match as the backup-table lookup above, so
                        ' it reaches the same row.
                        strSQL = "UPDATE TBLTRANSACTIONMSG_ORG SET" & _
                        " MAC = '" & strNewMac & "'" & _
                        " WHERE SERIAL_NO='" & Replace(strSerialNo, "'", "''") & "'" & _
                        " AND O_CI_ID='" & Replace(strOCIIDNumber, "'", "''") & "'" & _
                        " AND TRX_DATE='" & Replace(strTRXDate, "'", "''") & "'"
                    End If

                    bolResult = objDAL.ExecNonQuery(strSQL, False)
                    If Not bolResult Then
                        subWriteLog("fcnUpdateDataLowValue2DB2 ExecNonQuery Err", strSQL)
                    End If
                    arrResult.Add(bolResult)
                End If
            Next

            ' The trailer is applied last, after every content line has been processed.
            bolResult = fcnUpdateTrailerFile(strTrailerFile, objDAL, False)
            arrResult.Add(bolResult)

            ' A single False from any step, including the header or trailer, undoes the whole
            ' file. A skipped update adds no entry and so does not block the commit.
            If arrResult.Contains(False) Then
                objDAL.RollbackTransaction("T1")
                Return False
            End If

            objDAL.CommitTransaction()
            Return True

        Catch ex As Exception
            ' Any exception, including one thrown by fcnCreateKey or a bad Substring, rolls back
            ' T1 and logs the file name.
            objDAL.RollbackTransaction("T1")
            subWriteLog("fcnUpdateDataLowValue2DB2 Exception 2", strFileName, ex.Message)
            Return False
        Finally
            If Not arrFieldSize Is Nothing Then arrFieldSize = Nothing
            If Not arrResult Is Nothing Then arrResult = Nothing
        End Try
    End Function

End Class
