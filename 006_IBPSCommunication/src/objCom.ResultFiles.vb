Imports System.ServiceProcess
Imports DBTools
Imports System.Windows.Forms
Imports Common.CommonUsing
Imports Common.mdlIBPS_Tux
Imports CICompress.CICompress

Partial Public Class objCom
    ''' <summary>
    ''' Loads one received result file into the database as a single transaction. It writes the
    ''' header, then inserts or updates one log row per content line, and writes the trailer last.
    ''' Each row's MAC is recomputed after it is written, and matching original messages for
    ''' pre-auth debit records are adjusted too. It returns True only when every recorded step
    ''' succeeded and the transaction was committed. Otherwise it rolls back transaction "T1" and
    ''' returns False. bCreateMACSuccess is only ever set to False here, so the caller's initial
    ''' value stands when MAC creation succeeds.
    ''' </summary>
    Private Shared Function fcnUpdateDataFileTypeAllTrx2DB(ByVal strFileName As String, ByVal strHeaderFile As String, ByVal strTrailerFile As String, ByVal iContentFile() As String, ByVal strYear As String, ByVal objDAL As DAL, ByRef bCreateMACSuccess As Boolean) As Boolean
        Dim bResult As Boolean = False
        Dim IsCheckReturnedItemX As Boolean = False
        ' Collects the Boolean outcome of the header, every SQL statement, each failed MAC attempt
        ' and the trailer. Steps carry on after a failure, and the list is checked once at the
        ' end, so a single False anywhere rolls back the whole file.
        Dim arrCommandSQL As New ArrayList
        Try
            ' An empty content array is rejected before any connection or transaction is opened,
            ' so nothing needs rolling back here.
            If iContentFile.Length < 1 Then
                Return False
            End If

            If Not objDAL.isConnected() Then
                objDAL.Connect()
            End If
            ' Transaction "T1" spans the header, all content lines and the trailer, so the file is
            ' stored all-or-nothing. Every early return below therefore rolls back "T1" first.
            objDAL.StartTransaction("T1")
            '--- Cap nhat tblTransactionHeader
            bResult = fcnUpdateHeaderFile(strHeaderFile, objDAL, False)
            arrCommandSQL.Add(bResult)
            ' The timestamp is taken once, so BALANCE_TIME values written on the update path and
            ' on LF rows all share one value for the whole file.
            Dim strCurrentDate As String = Now.ToString("yyyyMMddHHmmss")
            Dim iDirect As String = "I"
            Dim strSQL As String = ""
            Dim strMsgKey As String
            Dim lstSearchFields As List(Of clsField)
            Dim lstField As List(Of clsField)
            Dim lstFieldOrder As List(Of clsField)
            Dim strSearchFields As String
            Dim strfields As String

            For i As Integer = 0 To iContentFile.Length - 1
                '--- Tim kiem cac cac fieldname de update du lieu ra bang log
                Dim strServicekey As String = iContentFile(i).Substring(8, 6)
                Dim strSrevName As String = fcnGetServ_Code2(strServicekey)
                If strSrevName = "" Then
                    subWriteLog("fcnUpdateDataFileTypeAllTrx2DB", strFileName, "Khong lay duoc SERV_CODE lay cau truc du lieu ")
                    objDAL.RollbackTransaction("T1")
                    Return False
                End If
                ' The table is resolved from both the service key and the file name, so the same
                ' service key can map to different tables for different files.
                Dim strTableName = fcnGetTable_Name2(strServicekey, strFileName)
                If strTableName Is Nothing Then
                    subWriteLog("fcnUpdateDataFileTypeAllTrx2DB", strFileName, "Khong lay duoc ten bang lay cau truc du lieu ")
                    objDAL.RollbackTransaction("T1")
                    Return False
                End If
                lstSearchFields = New List(Of clsField)
                lstFieldOrder = New List(Of clsField)
                ' Two field lists are loaded. lstSearchFields, found through the service code,
                ' gives the order and fixed widths used to slice the line. lstFieldOrder, found
                ' through the table name, describes the table's columns.
                strSearchFields = fcn_GetFieldName(strSrevName, lstSearchFields, objDAL)
                strfields = fcn_GetFieldName(strTableName, lstFieldOrder, objDAL)

                'Them Field Content_ex vao tinh MAC call back
                If strFileName.Substring(0, 6) = "RHV101" Or strFileName.Substring(0, 6) = "RLV101" Then
                    strSearchFields = strSearchFields & strSearchFields & ",CONTENT_EX"
                    strfields = strfields & strfields & ",CONTENT_EX"
                    lstSearchFields.Add(New clsField("CONTENT_EX", "AN", 3000, "F"))
                    lstFieldOrder.Add(New clsField("CONTENT_EX", "AN", 3000, "F"))
                End If

                lstField = New List(Of clsField)
                ' lstField is only used by name lookup below. A layout field with no entry of the
                ' same name in lstField is still skipped over in the line but is never written to
                ' the table.
                lstField = fcnOrderMsgByFile(lstSearchFields, lstFieldOrder)
                Dim strSERIAL_NO As String = "", strO_ID As String = ""
                Dim strTRX_DATE As String = "", strRESPONSE_CODE As String = ""
                '--- Tim gia tri cac cac fieldname de update du lieu ra bang log
                Dim iField As Integer = 0, iStart As Integer = 0
                For Each objField As clsField In lstSearchFields
                    If objField.FieldName.ToUpper = "SERIAL_NO" Then
                        strSERIAL_NO = iContentFile(i).Substring(iStart, objField.FieldSize).Trim()
                        iField += 1
                    ElseIf objField.FieldName.ToUpper = "O_CI_ID" Then
                        strO_ID = iContentFile(i).Substring(iStart, objField.FieldSize).Trim()
                        iField += 1
                    ElseIf objField.FieldName.ToUpper = "TRX_DATE" Then
                        strTRX_DATE = iContentFile(i).Substring(iStart, objField.FieldSize).Trim()
                        iField += 1
                    ElseIf objField.FieldName.ToUpper = "RESPONSE_CODE" Then
                        strRESPONSE_CODE = iContentFile(i).Substring(iStart, objField.FieldSize).Trim()
                        iField += 1
                    End If
                    iStart = iStart + objField.FieldSize
                    ' The scan stops once all four keys are found. Any key that is missing from
                    ' the layout keeps its empty string value.
                    If iField = 4 Then Exit For
                Next
                ' Quote-doubled copies are used only inside the SQL WHERE clauses, while the raw
                ' values are passed to fcnExist_Trx and written to the log.
                Dim strSqlTRX_DATE As String = strTRX_DATE.Replace("'", "''")
                Dim strSqlO_ID As String = strO_ID.Replace("'", "''")
                Dim strSqlSERIAL_NO As String = strSERIAL_NO.Replace("'", "''")
                Dim strTRXSTATUS As String = "", strMSG_KEY As String = ""
                Dim strKEY As String = ""
                ' If a row with the same TRX_DATE, O_CI_ID and SERIAL_NO already exists, it is
                ' updated; otherwise a new row is inserted in the Else branch.
                If fcnExist_Trx(strTableName, strO_ID, strSERIAL_NO, strTRX_DATE, strTRXSTATUS, objDAL, strMSG_KEY, strKEY) Then
                    ' An existing row whose status is "1" is left untouched and only logged,
                    ' unless this line carries response code "13", in which case it is
                    ' overwritten.
                    If strTRXSTATUS = "1" And strRESPONSE_CODE <> "13" Then 'ko xu ly loi len cua TCT
                        subWriteLog("Transferation.fcnUpdateDataFileTypeAllTrx2DB", strTRX_DATE & ":O_ID:" & strO_ID & ":" & strSERIAL_NO, "O:" & strKEY)
                    Else
                        Dim strField As String = ""
                        Dim iLengContent As Integer = 0
                        ' iLengContent tracks the read offset. It advances by each field's width,
                        ' including skipped RELATION_NO fields, so later fields stay aligned.
                        For Each objField As clsField In lstSearchFields
                            Try
                                ' RELATION_NO is never overwritten on an existing row, but its
                                ' width is still consumed below.
                                If objField.FieldName <> "RELATION_NO" Then
                                    Dim strContentVal As String = iContentFile(i).Substring(iLengContent, objField.FieldSize)
                                    For Each f As clsField In lstField
                                        If f.FieldName = objField.FieldName Then
                                            '2017-06-08: Chuyen ve so tien bo 2 so cuoi
                                            If f.MoneyField = "T" Then
                                                strContentVal = strContentVal.Substring(0, strContentVal.Length - 2)
                                                Dim d As Decimal
                                                d = Convert.ToDecimal(strContentVal)
                                                strContentVal = d.ToString()
                                            End If

                                            ' E_SIGN keeps its surrounding spaces, while every
                                            ' other field is trimmed after quote doubling and
                                            ' UTF-8 conversion.
                                            If f.FieldName = "E_SIGN" Then
                                                strContentVal = ibps_StringToUTF8(strContentVal.Replace("'", "''"))
                                            Else
                                                strContentVal = ibps_StringToUTF8(strContentVal.Replace("'", "''")).Trim
                                            End If

                                            If f.FieldName = "RELATION_NO" And strO_ID <> gBANK_ID Then
                                                strContentVal = fcnCreateRelationB(strTRX_DATE, objDAL, False)
                                            End If

                                            ' BALANCE_TIME from the file is ignored and replaced
                                            ' with the single timestamp taken at the start.
                                            If objField.FieldName.ToUpper = "BALANCE_TIME" Then
                                                strContentVal = strCurrentDate
                                            End If

                                            ' For SQL Server, values get the N prefix so they are
                                            ' stored as Unicode. In CONTENT, each CRLF becomes a
                                            ' concatenation with char(13), so the stored text
                                            ' keeps only a carriage return at each line break.
                                            If DBType.ToUpper = "SQL" Then
                                                '2018-06-06 them thuoc tinh field=N'val'
                                                If f.FieldName = "CONTENT" Then
                                                    strField = strField & "," & f.FieldName & "=N'" & strContentVal.Replace(vbCrLf, "' + char(13) + N'") & "'"
                                                Else
                                                    strField = strField & "," & f.FieldName & "=N'" & strContentVal & "'"
                                                End If
                                            Else
                                                '2017-06-06: Them thuoc tinh field='val'
                                                strField = strField & "," & f.FieldName & "='" & strContentVal & "'"
                                            End If
                                            Exit For
                                        End If
                                    Next
                                End If
                                '2017-05-25: Cong do dai field vao vi tri doc
                                iLengContent = iLengContent + objField.FieldSize
                            Catch ex As Exception
                                ' Any failure on one field, such as a line too short for its
                                ' layout or a bad money value, logs the file, field, offset, width
                                ' and whole line. It then rolls back the entire file.
                                subWriteLog("fcnUpdateDataFileTypeAllTrx2DB Exception", strFileName, objField.FieldName, iLengContent.ToString, objField.FieldSize.ToString, "ContentFile", iContentFile(i), ex.ToString)
                                objDAL.RollbackTransaction("T1")
                                Return False
                            End Try
                        Next
                        If strField <> "" Then
                            ' Removes the leading comma left by building the list as
                            ' ",A='x',B='y'".
                            strField = strField.Substring(1)
                        End If
                        ' them update banlance_time
                        If strSrevName.ToUpper = "LF" Then ' Neu la Local Fee thi phai update BANLANCE_TIME cua so hien tai.
                            strField = strField & ",BALANCE_TIME ='" & strCurrentDate & "'"
                        End If
                        ' The UPDATE is keyed on the same three columns used for the existence
                        ' check.
                        strSQL = "UPDATE " & strTableName & " SET " & strField & _
                        " WHERE TRX_DATE ='" & strSqlTRX_DATE & "' AND O_CI_ID ='" & strSqlO_ID & "' AND SERIAL_NO ='" & strSqlSERIAL_NO & "'"
                        bResult = objDAL.ExecNonQuery(strSQL, False)
                        arrCommandSQL.Add(bResult)

                        '--- Cap nhat MSG_KEY vao Log
                        strSQL = "SELECT * FROM " & strTableName & " WHERE TRX_DATE = '" & strSqlTRX_DATE & "' AND O_CI_ID = '" & strSqlO_ID & "' AND SERIAL_NO = '" & strSqlSERIAL_NO & "'"
                        Dim strContent As String = "", strMAC As String = "", strMAC_CODE As String = ""
                        Dim strAPPR_IN_TIME As String = "", strAPPR_IN_ID As String = ""
                        Dim tblRecord As DataTable = objDAL.ExecQuery(strSQL, "tbl")
                        ' If the row is not found, or the table has no MAC column, the MAC step is
                        ' skipped without recording a failure.
                        If tblRecord.Rows.Count > 0 Then
                            If tblRecord.Columns.Contains("MAC") Then
                                strMAC_CODE = tblRecord.Rows(0).Item("MAC").ToString.Trim
                                strMSG_KEY = tblRecord.Rows(0).Item("MSG_KEY").ToString.Trim
                                strTRXSTATUS = tblRecord.Rows(0).Item("TRX_STATUS").ToString.Trim
                                Dim strPROCESS As String = tblRecord.Rows(0).Item("PROCESS").ToString.Trim
                                ' Approval id and time are added to the MAC input only for tables
                                ' that have an APPR_IN_ID column; otherwise they stay empty.
                                If tblRecord.Columns.Contains("APPR_IN_ID") Then
                                    strAPPR_IN_TIME = tblRecord.Rows(0).Item("APPR_IN_TIME").ToString.Trim
                                    strAPPR_IN_ID = tblRecord.Rows(0).Item("APPR_IN_ID").ToString.Trim
                                End If
                                strContent = fcnMakeMessage(strMSG_KEY, objDAL)
                                ' The MAC covers the message rebuilt from MSG_KEY, followed by
                                ' status, process, approval id and approval time in that order.
                                ' Any later change to these columns needs the MAC recomputed in
                                ' the same way.
                                strMAC = fcnCreateMAC(strContent & strTRXSTATUS & strPROCESS & strAPPR_IN_ID & strAPPR_IN_TIME)

                                ' An empty MAC or an empty message marks failure and adds False,
                                ' forcing a rollback at the end. The UPDATE below still runs, but
                                ' it will be discarded.
                                If String.IsNullOrEmpty(strMAC) Or String.IsNullOrEmpty(strContent) Then
                                    bCreateMACSuccess = False
                                    arrCommandSQL.Add(bCreateMACSuccess)
                                End If

                                strSQL = "UPDATE " & strTableName & " SET MAC='" & strMAC & "'" & _
                                " WHERE  TRX_DATE = '" & strSqlTRX_DATE & "' AND O_CI_ID = '" & strSqlO_ID & "' AND SERIAL_NO = '" & strSqlSERIAL_NO & "'"
                                bResult = objDAL.ExecNonQuery(strSQL, False)
                                arrCommandSQL.Add(bResult)

                                subWriteLog("fcnUpdateDataFileTypeAllTrx2DB ", strTRX_DATE & ":O_ID:" & strO_ID & ":" & strSERIAL_NO, "N:" & strMAC, "[" & strContent & "]")
                            End If
                        End If
                    End If
                Else
                    Dim strField As String = ""
                    Dim strValue As String = ""
                    ' iBlock plays the same role as iLengContent on the update path. Here
                    ' RELATION_NO is not skipped, so a new row gets a value for it.
                    Dim iBlock As Integer = 0
                    For Each objField As clsField In lstSearchFields
                        Try
                            Dim strContentVal As String = iContentFile(i).Substring(iBlock, objField.FieldSize)
                            For Each f As clsField In lstField
                                If f.FieldName = objField.FieldName Then
                                    '2017-06-08 chuyen ve dang so tien bo 2 so cuoi
                                    If f.MoneyField = "T" Then
                                        strContentVal = strContentVal.Substring(0, strContentVal.Length - 2)
                                        Dim d As Decimal
                                        d = Convert.ToDecimal(strContentVal)
                                        strContentVal = d.ToString()
                                    End If

                                    If f.FieldName = "E_SIGN" Then
                                        strContentVal = ibps_StringToUTF8(strContentVal.Replace("'", "''"))
                                    Else
                                        strContentVal = ibps_StringToUTF8(strContentVal.Replace("'", "''")).Trim
                                    End If

                                    ' For a sender other than gBANK_ID, the relation number from
                                    ' the file is replaced with one generated for the transaction
                                    ' date.
                                    If f.FieldName = "RELATION_NO" And strO_ID <> gBANK_ID Then
                                        strContentVal = fcnCreateRelationB(strTRX_DATE, objDAL, False)
                                    End If

                                    If objField.FieldName.ToUpper = "BALANCE_TIME" Then
                                        ' Unlike the update path, the insert path takes a fresh
                                        ' timestamp for each BALANCE_TIME field.
                                        strContentVal = Now.ToString("yyyyMMddHHmmss")
                                    End If
                                    ' Column names and values are appended in the same step, so
                                    ' the INSERT column list and VALUES list stay in matching
                                    ' order.
                                    strField = strField & "," & f.FieldName

                                    If DBType.ToUpper = "SQL" Then
                                        '2018-06-06 them tien to N cho chuoi Unicode
                                        If f.FieldName = "CONTENT" Then
                                            strValue = strValue & ",N'" & strContentVal.Replace(vbCrLf, "' + char(13) + N'") & "'"
                                        Else
                                            strValue = strValue & ",N'" & strContentVal & "'"
                                        End If
                                    Else
                                        '2017-06-06: Them thuoc tinh ''
                                        strValue = strValue & ",'" & strContentVal.Trim & "'"
                                    End If
                                    Exit For
                                End If
                            Next
                            iBlock = iBlock + objField.FieldSize
                        Catch ex As Exception
                            subWriteLog("fcnUpdateDataFileTypeAllTrx2DB Exception", strFileName, objField.FieldName, iBlock.ToString, objField.FieldSize.ToString, "ContentFile", iContentFile(i), ex.ToString)
                            objDAL.RollbackTransaction("T1")
                            Return False
                        End Try
                    Next

                    '--- Insert thông tin vào bảng log chu kỳ
                    strMsgKey = fcnCreateKey(iDirect, strServicekey, strYear.Substring(2, 2), objDAL, False)
                    If strSrevName.ToUpper = "LF" Then
                        ' Every inserted row gets the file name, TRX_STATUS '000000000000000' and
                        ' PROCESS '8'. LF rows also receive BALANCE_TIME.
                        strField = "(MSG_KEY" & strField & ",TRX_FILE_NAME,TRX_STATUS,PROCESS,BALANCE_TIME)"
                        strValue = "('" & strMsgKey & "'" & strValue & ",'" & strFileName.Replace("'", "''") & "','000000000000000','8','" & strCurrentDate & "')"
                    Else
                        strField = "(MSG_KEY" & strField & ",TRX_FILE_NAME,TRX_STATUS,PROCESS)"
                        strValue = "('" & strMsgKey & "'" & strValue & ",'" & strFileName.Replace("'", "''") & "','000000000000000','8')"
                    End If
                    strSQL = "INSERT INTO " & strTableName & strField & " VALUES " & strValue
                    bResult = objDAL.ExecNonQuery(strSQL, False)
                    arrCommandSQL.Add(bResult)

                    '--- Cap nhat mã xác thực MAC
                    strSQL = "SELECT * FROM " & strTableName & " WHERE TRX_DATE = '" & strSqlTRX_DATE & "' AND O_CI_ID = '" & strSqlO_ID & "' AND SERIAL_NO = '" & strSqlSERIAL_NO & "'"
                    ' The new row is read back so its MAC can be computed over the stored values,
                    ' exactly as on the update path.
                    Dim tblRecord As DataTable = objDAL.ExecQuery(strSQL, "tbl")
                    Dim strContent As String = "", strMAC As String = "", strMAC_CODE As String = ""
                    Dim strAPPR_IN_TIME As String = "", strAPPR_IN_ID As String = ""
                    Dim strPROCESS As String = ""
                    If tblRecord.Rows.Count > 0 Then
                        If tblRecord.Columns.Contains("MAC") Then
                            strMAC_CODE = tblRecord.Rows(0).Item("MAC").ToString.Trim
                            strMSG_KEY = tblRecord.Rows(0).Item("MSG_KEY").ToString.Trim
                            strTRXSTATUS = tblRecord.Rows(0).Item("TRX_STATUS").ToString.Trim
                            strPROCESS = tblRecord.Rows(0).Item("PROCESS").ToString.Trim
                            If tblRecord.Columns.Contains("APPR_IN_ID") Then
                                strAPPR_IN_TIME = tblRecord.Rows(0).Item("APPR_IN_TIME").ToString.Trim
                                strAPPR_IN_ID = tblRecord.Rows(0).Item("APPR_IN_ID").ToString.Trim
                            End If
                            strContent = fcnMakeMessage(strMSG_KEY, objDAL)
                            strMAC = fcnCreateMAC(strContent & strTRXSTATUS & strPROCESS & strAPPR_IN_ID & strAPPR_IN_TIME)

                            ' As on the update path, a missing MAC or message records failure,
                            ' while the MAC UPDATE still executes inside the transaction.
                            If String.IsNullOrEmpty(strMAC) Or String.IsNullOrEmpty(strContent) Then
                                bCreateMACSuccess = False
                                arrCommandSQL.Add(bCreateMACSuccess)
                            End If

                            strSQL = "UPDATE " & strTableName & " SET MAC='" & strMAC & "'" & _
                            " WHERE TRX_DATE = '" & strSqlTRX_DATE & "' AND O_CI_ID = '" & strSqlO_ID & "' AND SERIAL_NO = '" & strSqlSERIAL_NO & "'"
                            bResult = objDAL.ExecNonQuery(strSQL, False)
                            arrCommandSQL.Add(bResult)
                        End If
                    End If
                End If

                '--- Check tblPre_Auth_Debitx
                If strTableName.ToUpper = "TBLPRE_AUTH_DEBITX" Then
                    Dim strSQLPRE_AUTH_DEBITX As String = ""
                    Dim strTRX_TYPE_DebitX As String = ""
                    Dim strRESPONSE_CODE_DebitX As String = ""
                    Dim strTRX_DATE_DebitX As String = ""
                    Dim strO_CI_ID_DebitX As String = ""
                    Dim strSERIAL_NO_DebitX As String = ""
                    Dim strTRX_STATUS_DebitX As String = ""
                    Dim strPROCESS_DebitX As String = ""
                    Dim strMSG_KEY_ORG As String = ""
                    Dim strAPPR_IN_TIME_DebitX As String = ""
                    Dim strAPPR_IN_ID_DebitX As String = ""
                    Dim strMAC_DebitX As String = ""
                    Dim strRESPONSE_CODE_ORG As String = ""

                    strSQLPRE_AUTH_DEBITX = "SELECT P.TRX_TYPE as TRX_TYPE_DEBITX, P.RESPONSE_CODE as RESPONSE_CODE_DEBITX,"
                    strSQLPRE_AUTH_DEBITX = strSQLPRE_AUTH_DEBITX & " T.RESPONSE_CODE as RESPONSE_CODE_ORG,T.MSG_KEY as MSG_KEY_ORG, T.SERIAL_NO as SERIAL_NO_ORG,"
                    strSQLPRE_AUTH_DEBITX = strSQLPRE_AUTH_DEBITX & " T.TRX_DATE as TRX_DATE_ORG, T.O_CI_ID as O_CI_ID_ORG, T.TRX_STATUS as TRX_STATUS_ORG, T.PROCESS as PROCESS_ORG, T.APPR_IN_TIME as APPR_IN_TIME_ORG, T.APPR_IN_ID as APPR_IN_ID_ORG, T.MAC as MAC_ORG "
                    ' The original is matched on serial number, transaction date and sending CI id
                    ' taken from the debit row's *_ORG columns. Only the first matching row is
                    ' used.
                    strSQLPRE_AUTH_DEBITX = strSQLPRE_AUTH_DEBITX & " FROM tblTransactionMSG_ORG T INNER JOIN tblPre_Auth_DebitX P ON T.SERIAL_NO=P.SERIAL_NO_ORG AND T.TRX_DATE=P.TRX_DATE_ORG "
                    strSQLPRE_AUTH_DEBITX = strSQLPRE_AUTH_DEBITX & (" AND T.O_CI_ID=P.O_CI_ID_ORG")
                    strSQLPRE_AUTH_DEBITX = strSQLPRE_AUTH_DEBITX & " WHERE P.TRX_DATE = '" & strSqlTRX_DATE & "' AND P.O_CI_ID = '" & strSqlO_ID & "' AND P.SERIAL_NO = '" & strSqlSERIAL_NO & "'"
                    Dim tbl2 As DataTable = objDAL.ExecQuery(strSQLPRE_AUTH_DEBITX, "tbl")
                    If Not tbl2 Is Nothing Then
                        If tbl2.Rows.Count > 0 Then
                            strTRX_TYPE_DebitX = tbl2.Rows(0).Item("TRX_TYPE_DEBITX").ToString.Trim
                            strRESPONSE_CODE_ORG = tbl2.Rows(0).Item("RESPONSE_CODE_ORG").ToString.Trim
                            strRESPONSE_CODE_DebitX = tbl2.Rows(0).Item("RESPONSE_CODE_DEBITX").ToString.Trim
                            strMSG_KEY_ORG = tbl2.Rows(0).Item("MSG_KEY_ORG").ToString.Trim

                            strSERIAL_NO_DebitX = tbl2.Rows(0).Item("SERIAL_NO_ORG").ToString.Trim
                            strTRX_DATE_DebitX = tbl2.Rows(0).Item("TRX_DATE_ORG").ToString.Trim
                            strO_CI_ID_DebitX = tbl2.Rows(0).Item("O_CI_ID_ORG").ToString.Trim
                            strTRX_STATUS_DebitX = tbl2.Rows(0).Item("TRX_STATUS_ORG").ToString.Trim
                            strPROCESS_DebitX = tbl2.Rows(0).Item("PROCESS_ORG").ToString.Trim
                            strAPPR_IN_TIME_DebitX = tbl2.Rows(0).Item("APPR_IN_TIME_ORG").ToString.Trim
                            strAPPR_IN_ID_DebitX = tbl2.Rows(0).Item("APPR_IN_ID_ORG").ToString.Trim
                            strMAC_DebitX = tbl2.Rows(0).Item("MAC_ORG").ToString.Trim

                            ' Cap nhat trong tblTransactionMSG_ORG ResponseCode = "5516"
                            IsCheckReturnedItemX = True
                            If IsCheckReturnedItemX = (strTRX_TYPE_DebitX = "105003" Or strTRX_TYPE_DebitX = "205003") Then
                                strRESPONSE_CODE_ORG = tbl2.Rows(0).Item("RESPONSE_CODE_ORG").ToString.Trim
                            ElseIf IsCheckReturnedItemX = (strTRX_TYPE_DebitX = "105004" Or strTRX_TYPE_DebitX = "205004") Then
                                strRESPONSE_CODE_ORG = "5516"
                            End If
                            ' The original row is updated even when its response code is
                            ' unchanged. TRX_STATUS is included in the key so that only the row
                            ' just read is touched.
                            strSQLPRE_AUTH_DEBITX = "UPDATE tblTransactionMSG_ORG  SET RESPONSE_CODE='" & strRESPONSE_CODE_ORG.Replace("'", "''") & "' WHERE TRX_DATE = '" & strTRX_DATE_DebitX.Replace("'", "''") & "' AND O_CI_ID = '" & strO_CI_ID_DebitX.Replace("'", "''") & "' AND SERIAL_NO = '" & strSERIAL_NO_DebitX.Replace("'", "''") & "' AND TRX_STATUS='" & strTRX_STATUS_DebitX.Replace("'", "''") & "'"
                            bResult = objDAL.ExecNonQuery(strSQLPRE_AUTH_DEBITX, False)
                            arrCommandSQL.Add(bResult)

                            ' Cap nhat MAC
                            Dim strContentMACDebitX As String = fcnMakeMessage(strMSG_KEY_ORG, objDAL)
                            strMAC_DebitX = fcnCreateMAC(strContentMACDebitX & strTRX_STATUS_DebitX & strPROCESS_DebitX & strAPPR_IN_ID_DebitX & strAPPR_IN_TIME_DebitX)
                            strSQLPRE_AUTH_DEBITX = "UPDATE tblTransactionMSG_ORG  SET MAC='" & strMAC_DebitX & "' WHERE  TRX_DATE = '" & strTRX_DATE_DebitX.Replace("'", "''") & "' AND O_CI_ID = '" & strO_CI_ID_DebitX.Replace("'", "''") & "' AND SERIAL_NO = '" & strSERIAL_NO_DebitX.Replace("'", "''") & "' AND TRX_STATUS='" & strTRX_STATUS_DebitX.Replace("'", "''") & "'"
                            bResult = objDAL.ExecNonQuery(strSQLPRE_AUTH_DEBITX, False)
                            arrCommandSQL.Add(bResult)
                        End If
                    End If
                End If
            Next
            '--- Cap nhat tblTransactionTrailer
            bResult = fcnUpdateTrailerFile(strTrailerFile, objDAL, False)
            arrCommandSQL.Add(bResult)
            ' ArrayList.Contains compares boxed Booleans by value, so any False recorded by any
            ' step rolls the whole file back.
            If arrCommandSQL.Contains(False) = True Then
                objDAL.RollbackTransaction("T1")
                fcnUpdateDataFileTypeAllTrx2DB = False
            Else
                objDAL.CommitTransaction()
                fcnUpdateDataFileTypeAllTrx2DB = True
            End If

        Catch ex As Exception
            ' Any unexpected exception, such as a short content line or a failed query, also rolls
            ' back "T1", is logged with the file name, and returns False.
            objDAL.RollbackTransaction("T1")
            subWriteLog("fcnUpdateDataFileTypeAllTrx2DB Exception", strFileName, ex.ToString)
            fcnUpdateDataFileTypeAllTrx2DB = False
        End Try
    End Function

End Class
