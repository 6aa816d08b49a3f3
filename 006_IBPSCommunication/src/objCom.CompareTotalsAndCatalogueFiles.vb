' Loads the body records of a received fixed-width file into database tables inside one named
' transaction, with fcnUpdateHeaderFile run before the records and fcnUpdateTrailerFile after
' them. fcnUpdateDataCompareFile0406 cuts each record at fixed offsets into a compare-totals row
' and inserts or updates it in one of four tables, chosen from the file-name prefix and the
' transaction type. fcnUpdateDataSynchronus2DB fills a catalogue table from a field layout read
' through the DAL and matches file fields to table columns by name. Both collect every step's
' Boolean result in a list and commit only when none is False. Any exception rolls the work back
' and is logged.
Imports Common
Imports Common.CommonUsing
Partial Public Class objCom
#Region "update data file 6  4"
    Private Shared Function fcnUpdateDataCompareFile0406(ByVal strFileName As String, ByVal strHeaderFile As String, ByVal strTrailerFile As String, ByVal strFileType As String, ByVal iContentFile() As String, ByVal strYear As String, ByVal objDAL As DBTools.DAL) As Boolean
        Dim strCI_ID As String = ""
        Dim strSQL As String
        Dim objDT As DataTable
        Dim blnResult As Boolean
        Dim intStartRec, intFieldIndex As Integer
        Dim strAmount As String
        Dim strSDRV As String
        Dim strTrxCount As String
        Dim strTrxDate As String
        Dim strTrxType As String = ""
        Dim strTableName As String
        Dim strTrxCode As String
        strTrxCount = ""
        strAmount = ""
        strSDRV = ""

        ' Mid is 1-based, so this takes the eight characters that follow the six-character prefix
        ' tested below. The value is used as TRX_DATE for every record of the file.
        strTrxDate = Mid(strFileName, 7, 8)
        strSQL = ""
        strTableName = ""
        strTrxCode = ""
        Dim WhereCondition As String
        blnResult = False
        Dim objList As New ArrayList
        ' An empty body returns False before any connection or transaction, so neither the header
        ' nor the trailer is written.
        If iContentFile.Length < 1 Then Return False
        If Not objDAL.isConnected Then objDAL.Connect()
        Try
            ' The transaction named "T1" wraps the header, all records and the trailer. The
            ' rollbacks below use the same name, while the commit passes no name.
            objDAL.StartTransaction("T1")
            blnResult = fcnUpdateHeaderFile(strHeaderFile, objDAL, False)
            objList.Add(blnResult)
            For intRec = 0 To iContentFile.Length - 1
                intFieldIndex = 0
                ' Record layout by zero-based running offset: 0–7 CI_ID, 8–13 type, 14–21 count,
                ' 22–51 amount (30 chars), 52 SD_RV. intFieldIndex + 1 turns each running offset
                ' into Mid's 1-based start.
                strCI_ID = Mid(iContentFile(intRec), 1, 8)
                intFieldIndex = intFieldIndex + 8
                strTrxType = Mid(iContentFile(intRec), intFieldIndex + 1, 6)
                intFieldIndex = intFieldIndex + 6
                strTrxCount = Mid(iContentFile(intRec), intFieldIndex + 1, 8)
                ' CLng drops leading zeros, so "00000125" becomes "125". A non-numeric count
                ' throws, and the Catch then rolls back the whole file.
                strTrxCount = CLng(strTrxCount).ToString
                intFieldIndex = intFieldIndex + 8
                strAmount = Mid(iContentFile(intRec), intFieldIndex + 1, 30)
                intFieldIndex = intFieldIndex + 30
                ' The last two characters of the amount field are cut before conversion. For
                ' example, "000000000000000000000001234500" becomes
                ' "0000000000000000000000012345", which CDec turns into 12345. If the record is
                ' too short to reach this field, the length is negative, Mid throws, and the file
                ' is rolled back.
                strAmount = CDec(Mid(strAmount, 1, strAmount.Length - 2)).ToString

                strSDRV = Mid(iContentFile(intRec), intFieldIndex + 1, 1)
                intFieldIndex = intFieldIndex + 1
                ' The prefix picks the table family: RHL_CS gives code "01" and RHL_HS gives "02".
                ' A type beginning with "10" picks the first table of each pair. With any other
                ' prefix, no branch matches, the variables keep their earlier values, and an empty
                ' strTrxCode takes the CI_ID-keyed path.
                If Mid(strFileName, 1, 6) = "RHL_CS" And Mid(strTrxType, 1, 2) = "10" Then
                    strTableName = "tblLV_Compare_Collect".ToUpper
                    strTrxCode = "01"
                Else
                    If Mid(strFileName, 1, 6) = "RHL_CS" And Mid(strTrxType, 1, 2) <> "10" Then
                        strTableName = "tblHV_Compare_Collect".ToUpper
                        strTrxCode = "01"
                    Else
                        If Mid(strFileName, 1, 6) = "RHL_HS" And Mid(strTrxType, 1, 2) = "10" Then
                            strTableName = "tblHLV_Compare_Collect".ToUpper
                            strTrxCode = "02"
                        Else
                            If Mid(strFileName, 1, 6) = "RHL_HS" And Mid(strTrxType, 1, 2) <> "10" Then
                                strTableName = "tblHHV_Compare_Collect".ToUpper
                                strTrxCode = "02"
                            End If
                        End If
                    End If
                End If
                ' For code "01", rows are keyed only by date, type and SD_RV, so records that
                ' differ only in CI_ID hit the same row. For other codes, CI_ID is part of the
                ' key. Single quotes are doubled so the values stay inside their SQL literals.
                If strTrxCode = "01" Then
                    WhereCondition = " TRX_DATE='" & strTrxDate.Replace("'", "''") & "' AND TRX_TYPE='" & strTrxType.Replace("'", "''") & "' AND SD_RV='" & strSDRV.Replace("'", "''") & "'"
                Else
                    WhereCondition = " TRX_DATE='" & strTrxDate.Replace("'", "''") & "' AND CI_ID='" & strCI_ID.Replace("'", "''") & "' AND TRX_TYPE='" & strTrxType.Replace("'", "''") & "'  AND SD_RV='" & strSDRV.Replace("'", "''") & "'"
                End If

                ' This existence check chooses between INSERT and UPDATE. Loading the same file
                ' again rewrites the amount and count instead of adding duplicate rows.
                strSQL = "SELECT  TRX_DATE,TRX_TYPE,TRX_FILE_NAME FROM " & strTableName & " WHERE " & WhereCondition
                objDT = objDAL.ExecQuery(strSQL, "tbl")
                If (objDT.Rows.Count = 0) Then
                    If strTrxCode = "01" Then
                        strSQL = "INSERT INTO " & strTableName & "(TRX_DATE,TRX_TYPE,AMOUNT,TRX_COUNT,SD_RV,TRX_FILE_NAME)"
                        ' Amount and count have already been through CDec/CLng, so they are
                        ' concatenated without quote doubling.
                        strSQL = strSQL & " VALUES ('" & strTrxDate.Replace("'", "''") & "','" & strTrxType.Replace("'", "''") & "','" & strAmount & "','" & strTrxCount & "','" & strSDRV.Replace("'", "''") & "','" & strFileName.Replace("'", "''") & "')"
                    Else
                        strSQL = "INSERT INTO " & strTableName & "(TRX_DATE,CI_ID,TRX_TYPE,AMOUNT,TRX_COUNT,SD_RV,TRX_FILE_NAME)"
                        strSQL = strSQL & " VALUES ('" & strTrxDate.Replace("'", "''") & "','" & strCI_ID.Replace("'", "''") & "','" & strTrxType.Replace("'", "''") & "','" & strAmount & "','" & strTrxCount & "','" & strSDRV.Replace("'", "''") & "','" & strFileName.Replace("'", "''") & "')"
                    End If
                Else
                    ' The update leaves the key columns alone and rewrites only the amount, the
                    ' count and the name of the file that last touched the row.
                    strSQL = "UPDATE " & strTableName & " SET AMOUNT='" & strAmount & "',TRX_COUNT='" & strTrxCount & "',TRX_FILE_NAME='" & strFileName.Replace("'", "''") & "' WHERE " & WhereCondition
                End If
                ' A failed statement does not stop the loop. Its False result is kept in objList
                ' and causes a rollback after the trailer.
                blnResult = objDAL.ExecNonQuery(strSQL, False)
                objList.Add(blnResult)
            Next
            blnResult = fcnUpdateTrailerFile(strTrailerFile, objDAL, False)
            objList.Add(blnResult)
            ' The list holds one result for the header, one per record and one for the trailer. A
            ' single False undoes everything.
            If objList.Contains(False) Then
                objDAL.RollbackTransaction("T1")
                Return False
            End If

            objDAL.CommitTransaction()
            Return True

        Catch ex As Exception
            ' Any exception, including conversion errors from CLng or CDec, undoes the header and
            ' all records written so far. The full exception text is logged.
            objDAL.RollbackTransaction("T1")
            subWriteLog("objCom.fcnUpdateDataCompareFile0406", strFileName, ex.ToString)
            Return False
        End Try
    End Function
#End Region
#Region "update data file 6"
    Private Shared Function fcnUpdateDataSynchronus2DB(ByVal strFileName As String, ByVal strHeaderFile As String, ByVal strTrailerFile As String, ByVal iContentFile() As String, ByVal strYear As String, ByVal objDAL As DBTools.DAL) As Boolean
        Dim objList As New ArrayList
        Dim blnResult As Boolean
        Dim objDT As DataTable
        If iContentFile.Length < 1 Then Return False
        If Not objDAL.isConnected Then objDAL.Connect()
        Dim strFileDescription As String = ""
        Dim strTableName As String = ""
        Dim strServCode As String
        Dim strCI_ID As String = ""
        Dim strCIName As String = ""
        Dim strBranchName As String = ""
        ' The description and table name are filled in from the file name, and the service code
        ' used to look up the file layout comes from that description.
        mdlCommon.subGetDescriptionFile_TableName(strFileName, strFileDescription, strTableName)
        Dim strCI_ID_New As String = ""
        strServCode = mdlCommon.fcnGetServ_Code2(strFileDescription)
        Dim strSQL As String
        Dim FieldList_File As String
        Dim FieldList_Table As String
        Dim objListFieldFile As List(Of clsField)
        Dim objListFieldDefine As List(Of clsField)
        ' If no service code is found, the method logs and returns False before a transaction
        ' starts, so nothing is written.
        If strServCode Is Nothing Then
            subWriteLog("objCom.fcnUpdateDataSynchronus2DB", "Khong lay duoc SERV_CODE lay cau truc du lieu ")
            Return False


        End If
        objListFieldFile = New List(Of clsField)
        objListFieldDefine = New List(Of clsField)
        ' objListFieldFile receives the record layout (field names and sizes, in file order) for
        ' the service code. objListFieldDefine receives the column definitions for the target
        ' table.
        FieldList_File = fcn_GetFieldName(strServCode, objListFieldFile, objDAL)
        FieldList_Table = fcn_GetFieldName(strTableName, objListFieldDefine, objDAL)
        Dim objListdefine As List(Of clsField) = New List(Of clsField)
        ' objListdefine supplies the column names and MoneyField flags used below. Only file
        ' fields with a same-named entry here reach the SQL.
        objListdefine = fcnOrderMsgByFile(objListFieldFile, objListFieldDefine)
        Try
            objDAL.StartTransaction("T1")
            blnResult = fcnUpdateHeaderFile(strHeaderFile, objDAL, False)
            objList.Add(blnResult)
            Dim strFieldKey As String = ""
            ' Sets the column that identifies a row in each known table. For a table not listed,
            ' strFieldKey stays empty and the transaction is rolled back at the check below.
            Select Case strTableName.ToUpper
                Case "TBLCI_SYSTEM"
                    strFieldKey = "CI_SYSTEM_ID"
                Case "TBLCI_LIST"
                    strFieldKey = "CI_ID"
                Case "TBLSERVER_LIST"
                    strFieldKey = "SERVER_ID"
                Case "TBLPROVINCE_LIST"
                    strFieldKey = "PROVINCE_ID"
                Case "TBLCERT_INFO"
                    strFieldKey = "SERIAL_NUMBER"
                Case "TBLCURRENCY"
                    strFieldKey = "ID"
                Case "TBLTRX_TYPE"
                    strFieldKey = "ID"
                Case "TBLVALUABLE_PAPERS"
                    strFieldKey = "ID"
                Case "TBLVST_CQT"
                    strFieldKey = "CQT_ID"
                Case "TBLVST_MCH"
                    strFieldKey = "MA_CHUONG"
                Case "TBLVST_NDK"
                    strFieldKey = "MA_NDKT"
                Case "TBLVST_XNK"
                    strFieldKey = "MA_LH"
                Case "TBLVST_PHT"
                    strFieldKey = "CI_SYSTEM_ID"
            End Select
            ' For these prefixes, the target table is emptied first, so the file replaces its
            ' whole content and every record then takes the insert path. When no case matches,
            ' blnResult still holds the header result, and adding it again does no harm.
            Select Case True
                Case Mid(strFileName, 1, 6) = "RCER12"
                    strSQL = "DELETE FROM TBLCERT_INFO"
                    blnResult = objDAL.ExecNonQuery(strSQL, False)
                Case Mid(strFileName, 1, 6) = "RCMA12"
                    strSQL = "DELETE FROM TBLCI_LIST"
                    blnResult = objDAL.ExecNonQuery(strSQL, False)
                Case Mid(strFileName, 1, 6) = "RCUR12"
                    strSQL = "DELETE FROM TBLCURRENCY"
                    blnResult = objDAL.ExecNonQuery(strSQL, False)
                Case Mid(strFileName, 1, 6) = "RTRX12"
                    strSQL = "DELETE FROM TBLTRX_TYPE"
                    blnResult = objDAL.ExecNonQuery(strSQL, False)
                Case Mid(strFileName, 1, 6) = "RPAP12"
                    strSQL = "DELETE FROM TBLVALUABLE_PAPERS"
                    blnResult = objDAL.ExecNonQuery(strSQL, False)
                Case Mid(strFileName, 1, 6) = "RCQT12"
                    strSQL = "DELETE FROM TBLVST_CQT"
                    blnResult = objDAL.ExecNonQuery(strSQL, False)
                Case Mid(strFileName, 1, 6) = "RMCH12"
                    strSQL = "DELETE FROM TBLVST_MCH"
                    blnResult = objDAL.ExecNonQuery(strSQL, False)
                Case Mid(strFileName, 1, 6) = "RNKT12"
                    strSQL = "DELETE FROM TBLVST_NDK"
                    blnResult = objDAL.ExecNonQuery(strSQL, False)
                Case Mid(strFileName, 1, 6) = "RXNK12"
                    strSQL = "DELETE FROM TBLVST_XNK"
                    blnResult = objDAL.ExecNonQuery(strSQL, False)
                Case Mid(strFileName, 1, 6) = "RCCM12"
                    strSQL = "DELETE FROM TBLVST_PHT"
                    blnResult = objDAL.ExecNonQuery(strSQL, False)
            End Select
            objList.Add(blnResult)
            ' This check runs after the header update and any DELETE have run inside the
            ' transaction, so the rollback undoes both.
            If strFieldKey = "" Then
                objDAL.RollbackTransaction("T1")
                Return False
            End If
            For intRec = 0 To iContentFile.Length - 1
                strCI_ID_New = ""
                Dim intKeyPos As Integer = 0
                ' The key's start is the sum of the sizes of the fields before it. For example,
                ' with sizes 8 and 12 ahead of the key, the key starts at 20. If the key field is
                ' missing from the layout, strCI_ID_New stays empty and rows are matched on an
                ' empty key.
                For Each objField As clsField In objListFieldFile
                    If objField.FieldName.ToUpper = strFieldKey Then
                        strCI_ID_New = iContentFile(intRec).Substring(intKeyPos, objField.FieldSize).Trim
                        Exit For
                    End If
                    intKeyPos += objField.FieldSize
                Next
                ' In TBLCERT_INFO, a record whose first 12 characters trim to SUBCA000 is matched
                ' by CI_CODE instead. Its serial number is kept in strCI_ID, and the key switches
                ' back to SERIAL_NUMBER only after the row is written.
                If strTableName = "TBLCERT_INFO" And Mid(iContentFile(intRec), 1, 12).Trim.ToUpper = "SUBCA000" Then
                    strCI_ID = strCI_ID_New
                    strCI_ID_New = "SUBCA000"
                    strFieldKey = "CI_CODE"

                End If
                strSQL = "SELECT Count(*) FROM " & strTableName & " WHERE " & strFieldKey & "='" & strCI_ID_New.Replace("'", "''") & "'"
                objDT = objDAL.ExecQuery(strSQL, "tbl")
                strSQL = ""
                ' The count decides whether the record updates an existing row or is inserted.
                If CInt(objDT.Rows(0).Item(0).ToString) > 0 Then
                    Dim intStartPos As Integer = 0
                    ' Every field except the last is cut at its fixed size, and Substring throws
                    ' if the record is shorter. The last field takes the rest of the line, so its
                    ' length may differ from its defined size.
                    For intCol = 0 To objListFieldFile.Count - 1
                        Dim objField As clsField = objListFieldFile.Item(intCol)
                        Dim FieldValue As String
                        If intCol = objListFieldFile.Count - 1 Then
                            FieldValue = iContentFile(intRec).Substring(intStartPos).Trim
                        Else
                            FieldValue = iContentFile(intRec).Substring(intStartPos, objField.FieldSize).Trim
                        End If

                        ' File fields that have no matching column are skipped for SQL, but their
                        ' size still advances intStartPos, which keeps the later offsets correct.
                        For Each objfield_define As clsField In objListdefine
                            If objfield_define.FieldName = objField.FieldName Then
                                ' Money fields lose their last two characters, so "1234500"
                                ' becomes "12345". An empty or one-character value makes Substring
                                ' throw and rolls back the file.
                                If objfield_define.MoneyField = "T" Then
                                    FieldValue = FieldValue.Substring(0, FieldValue.Length - 2)
                                End If
                                ' Quotes are doubled before the ibps_StringToUTF8 conversion, and
                                ' the result is wrapped in an N'' literal.
                                FieldValue = ibps_StringToUTF8(FieldValue.Replace("'", "''")).Trim
                                If strTableName.ToUpper = "TBLCI_LIST" Then
                                    If objfield_define.FieldName = "CI_NAME" Then
                                        strCIName = FieldValue
                                    End If
                                    If objfield_define.FieldName = "BRANCH_NAME" Then
                                        strBranchName = FieldValue
                                    End If
                                End If
                                ' Each assignment is added with a leading comma, and the first
                                ' comma is removed once the loop ends.
                                strSQL = strSQL & "," & objfield_define.FieldName & "=N'" & FieldValue & "'"
                                Exit For
                            End If
                        Next

                        intStartPos += objField.FieldSize
                    Next
                    If strSQL <> "" Then
                        strSQL = strSQL.Substring(1)
                    End If
                    strSQL = "UPDATE " & strTableName & " SET " & strSQL & " WHERE " & strFieldKey & "='" & strCI_ID_New.Replace("'", "''") & "'"



                    blnResult = objDAL.ExecNonQuery(strSQL, False)
                    objList.Add(blnResult)
                    strSQL = ""
                    ' After a certificate row is written, its MAC column is set from
                    ' fcnCreateMAC_CERT. For a SUBCA000 row, the serial number and SERIAL_NUMBER
                    ' key are restored first, so this update targets the row by serial.
                    If strTableName.Trim.ToUpper = "TBLCERT_INFO" Then
                        If strCI_ID_New = "SUBCA000" Then
                            strCI_ID_New = strCI_ID
                            strFieldKey = "SERIAL_NUMBER"
                        End If
                        Dim macvalue As String = fcnCreateMAC_CERT(strCI_ID_New, objDAL)
                        strSQL = "UPDATE " & strTableName & " SET MAC='" & macvalue & "' WHERE " & strFieldKey & "='" & strCI_ID_New.Replace("'", "''") & "'"
                        blnResult = objDAL.ExecNonQuery(strSQL, False)
                        objList.Add(blnResult)
                    End If
                    ' CI_NAME is rewritten as name, a space, then branch name, so "ABC" and "HN"
                    ' give "ABC HN". This uses the values captured while building the update.
                    If strTableName.ToUpper = "TBLCI_LIST" Then
                        strSQL = "UPDATE " & strTableName & " SET CI_NAME=N'" & strCIName & " " & strBranchName & "' WHERE " & strFieldKey & "='" & strCI_ID_New.Replace("'", "''") & "'"
                        blnResult = objDAL.ExecNonQuery(strSQL, False)
                        objList.Add(blnResult)
                    End If
                Else
                    ' The insert path collects the matched column names and values into parallel
                    ' comma-led lists.
                    Dim FieldNameFile As String = ""
                    Dim strValueField As String = ""
                    Dim intStartPos As Integer = 0
                    For intCol = 0 To objListFieldFile.Count - 1
                        Dim objField As clsField = objListFieldFile.Item(intCol)
                        Dim FieldValue As String
                        If intCol = objListFieldFile.Count - 1 Then
                            FieldValue = iContentFile(intRec).Substring(intStartPos).Trim
                        Else
                            FieldValue = iContentFile(intRec).Substring(intStartPos, objField.FieldSize).Trim
                        End If
                        For Each objfield_define As clsField In objListdefine
                            If objfield_define.FieldName = objField.FieldName Then
                                If objfield_define.MoneyField = "T" Then
                                    FieldValue = FieldValue.Substring(0, FieldValue.Length - 2)
                                End If
                                FieldValue = ibps_StringToUTF8(FieldValue.Replace("'", "''")).Trim
                                FieldNameFile = FieldNameFile & "," & objfield_define.FieldName
                                ' When DBType is "SQL", values are written as N'' Unicode
                                ' literals. Otherwise plain quotes are used.
                                If DBType.ToUpper = "SQL" Then
                                    strValueField = strValueField & ",N'" & FieldValue & "'"
                                Else
                                    strValueField = strValueField & ",'" & FieldValue & "'"
                                End If

                                If strTableName.ToUpper = "TBLCI_LIST" Then
                                    If objfield_define.FieldName = "CI_NAME" Then
                                        strCIName = FieldValue
                                    End If
                                    If objfield_define.FieldName = "BRANCH_NAME" Then
                                        strBranchName = FieldValue
                                    End If
                                End If
                                Exit For
                            End If
                        Next

                        intStartPos += objField.FieldSize
                    Next
                    ' The leading comma is removed from each list. If no file field matched a
                    ' column, Substring(1) on an empty string throws and the Catch rolls back.
                    FieldNameFile = "(" & FieldNameFile.Trim.Substring(1) & ")"
                    strValueField = "(" & strValueField.Trim.Substring(1) & ")"
                    strSQL = "INSERT INTO " & strTableName & FieldNameFile & " VALUES " & strValueField


                    blnResult = objDAL.ExecNonQuery(strSQL, False)
                    objList.Add(blnResult)
                    If strTableName.Trim.ToUpper = "TBLCERT_INFO" Then
                        If strCI_ID_New = "SUBCA000" Then
                            strCI_ID_New = strCI_ID
                            strFieldKey = "SERIAL_NUMBER"
                        End If
                        Dim macvalue As String = fcnCreateMAC_CERT(strCI_ID_New, objDAL)
                        strSQL = "UPDATE " & strTableName & " SET MAC='" & macvalue & "' WHERE " & strFieldKey & "='" & strCI_ID_New.Replace("'", "''") & "'"
                        blnResult = objDAL.ExecNonQuery(strSQL, False)
                        objList.Add(blnResult)
                    End If
                    If strTableName.ToUpper = "TBLCI_LIST" Then
                        strSQL = "UPDATE " & strTableName & " SET CI_NAME=N'" & strCIName & " " & strBranchName & "' WHERE " & strFieldKey & "='" & strCI_ID_New.Replace("'", "''") & "'"
                        blnResult = objDAL.ExecNonQuery(strSQL, False)
                        objList.Add(blnResult)
                    End If
                End If
            Next
            ' The trailer is written last, so its result joins the list before the single
            ' commit-or-rollback decision.
            blnResult = fcnUpdateTrailerFile(strTrailerFile, objDAL, False)
            objList.Add(blnResult)
            If objList.Contains(False) Then
                objDAL.RollbackTransaction("T1")
                Return False
            End If

            objDAL.CommitTransaction()
            Return True

        Catch ex As Exception
            ' This method logs only ex.Message, under the name "objCom.fcnUpdateDataSynchronus".
            objDAL.RollbackTransaction("T1")
            subWriteLog("objCom.fcnUpdateDataSynchronus", strFileName, ex.Message)
            Return False
        End Try
    End Function
#End Region

End Class
