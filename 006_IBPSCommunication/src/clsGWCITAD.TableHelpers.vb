Imports Common.CommonUsing
Imports DBTools
Imports CICompress

Partial Public Class clsGWCITAD

#Region "CONSTANT"

#End Region

#Region "FUNCTION AND SUBROUTINE"

    ''' <summary>
    ''' Builds one INSERT for the row, listing every column of the row's table in column order with
    ''' its value as a quoted literal. A Nothing row gives "", and so does a table with no columns.
    ''' </summary>
    Private Function subDataRow2InsertSql(ByVal sTableName As String, ByVal drInput As DataRow) As String
        Dim iLoop As Integer
        Dim sColName As String
        Dim sFieldList As String = ""
        Dim sValueList As String = ""
        Dim sColValue As String = ""
        Dim sSQL As String = ""
        Dim sSpace As String = ""
        Dim objdata As Object
        If drInput Is Nothing = True Then Return ""
        '------ append data
        For iLoop = 0 To drInput.Table.Columns.Count - 1
            sColName = drInput.Table.Columns(iLoop).ColumnName
            sFieldList = sFieldList & "," & sColName
            '----------------------------
            If drInput(iLoop) Is DBNull.Value = True Then
                ' DBNull becomes an unquoted NULL. Every other value is converted with obj2String,
                ' its single quotes are doubled and it is trimmed, so " O'Neil " becomes
                ' 'O''Neil'.
                sValueList &= ",NULL "
            Else
                objdata = drInput(iLoop)
                ' When DBType is "SQL", literals get the N prefix for Unicode text. Any other
                ' DBType uses plain quotes.
                If DBType = "SQL" Then
                    sValueList = sValueList & ",N'" & obj2String(drInput(iLoop)).Replace("'", "''").Trim & "'"
                Else
                    sValueList = sValueList & ",'" & obj2String(drInput(iLoop)).Replace("'", "''").Trim & "'"
                End If
            End If
            '-----------------------------------
        Next
        If drInput.Table.Columns.Count > 0 Then
            ' For example, columns A and B holding "1" and DBNull give Insert into T(A,B) values
            ' (N'1',NULL ) under DBType "SQL".
            sSQL = "Insert into " & sTableName & "(" & Mid(sFieldList, 2) & ") values (" & Mid(sValueList, 2) & ")"
        End If

        Return sSQL
    End Function
    ''' <summary>
    ''' Builds an UPDATE for the row with a WHERE on the key values. With UpdateFields, only the
    ''' listed columns are set, and a listed key is set too. Without it, every non-key column is
    ''' set. Names are matched after ToUpper with Array.IndexOf, which is case-sensitive, so both
    ''' arrays must hold upper-case names.
    ''' </summary>
    Private Function subDataRow2UpdateSql(ByVal sTableName As String, ByVal drInput As DataRow, ByVal sPrimarykey() As String, Optional ByVal sAdditionWhere As String = "", Optional ByVal UpdateFields() As String = Nothing) As String
        Dim iLoop As Integer
        Dim sColName As String
        Dim sFieldList As String = ""
        Dim sColValue As String = ""
        Dim sValueList As String = ""
        Dim sSQL As String = ""
        Dim sSpace As String = ""
        If drInput Is Nothing = True Then Return ""
        '------ append data
        sSQL = "Update " & sTableName & " set "
        ' Unlike the INSERT builder, DBNull is not turned into NULL here. obj2String gives "" for
        ' it, so the column is set to an empty string literal.
        For iLoop = 0 To drInput.Table.Columns.Count - 1
            sColName = drInput.Table.Columns(iLoop).ColumnName

            '----------------------------
            If DBType = "SQL" Then
                If UpdateFields Is Nothing = False Then
                    ' With UpdateFields
                    If Array.IndexOf(UpdateFields, sColName.ToUpper) >= 0 Then
                        sFieldList = sFieldList & "," & sColName & " = N'" & obj2String(drInput(iLoop)).Replace("'", "''").Trim & "'"
                    End If
                Else
                    If Array.IndexOf(sPrimarykey, sColName.ToUpper) < 0 Then
                        sFieldList = sFieldList & "," & sColName & " = N'" & obj2String(drInput(iLoop)).Replace("'", "''").Trim & "'"
                    End If
                End If
            Else
                If UpdateFields Is Nothing = False Then
                    ' With UpdateFields
                    If Array.IndexOf(UpdateFields, sColName.ToUpper) >= 0 Then
                        sFieldList = sFieldList & "," & sColName & " = '" & obj2String(drInput(iLoop)).Replace("'", "''").Trim & "'"
                    End If
                Else
                    If Array.IndexOf(sPrimarykey, sColName.ToUpper) < 0 Then
                        sFieldList = sFieldList & "," & sColName & " = '" & obj2String(drInput(iLoop)).Replace("'", "''").Trim & "'"
                    End If
                End If
            End If
        Next
        If drInput.Table.Columns.Count > 0 Then
            ' Mid drops the leading comma of the first "col = 'value'" pair.
            sSQL = sSQL & Mid(sFieldList, 2)
        End If
        ' The key values come from the same row, so a changed key value would target the row that
        ' has the new key.
        sSQL = sSQL & " " & fcnCondition2WhereString(drInput, sPrimarykey, sAdditionWhere)

        Return sSQL
    End Function
    ''' <summary>
    ''' Joins "key = 'value'" for each key with " and ", appends sAdditionWhere, then replaces the
    ''' first " and" with " where". For keys A and B holding 1 and 2 the result is " where  A = N'1'
    ''' and B = N'2'". With no keys and no extra clause it returns "", so the caller's statement has
    ''' no filter.
    ''' </summary>
    Private Function fcnCondition2WhereString(ByVal drInput As DataRow, ByVal sPrimarykey() As String, Optional ByVal sAdditionWhere As String = "") As String
        Dim sSQL As String = ""
        Dim iLoop As Integer
        If drInput Is Nothing = False Then
            ' sPrimarykey must not be Nothing when a row is given, because its Length is read.
            ' Each key must also be a column of the row. Key values are not trimmed, unlike the
            ' values the builders write.
            For iLoop = 0 To sPrimarykey.Length - 1
                If DBType = "SQL" Then
                    sSQL = sSQL & " and " & sPrimarykey(iLoop) & " = N'" & obj2String(drInput(sPrimarykey(iLoop))).Replace("'", "''") & "'"
                Else
                    sSQL = sSQL & " and " & sPrimarykey(iLoop) & " = '" & obj2String(drInput(sPrimarykey(iLoop))).Replace("'", "''") & "'"
                End If
            Next
        End If

        If sAdditionWhere <> "" Then sSQL &= " and " & sAdditionWhere
        If sSQL <> "" Then
            ' Mid(sSQL, 5) drops the four characters " and" of the first clause and keeps the
            ' space after them.
            sSQL = " where " & Mid(sSQL, 5)
        End If
        Return sSQL
    End Function
    ''' <summary>
    ''' Returns "" for Nothing and for any ToString that throws. DBNull.Value also gives "", which
    ''' callers use as their test for an empty value.
    ''' </summary>
    Private Function obj2String(ByVal obj As Object) As String
        Dim Result As String
        If obj Is Nothing Then Return ""
        Try
            Result = obj.ToString
        Catch ex As Exception
            Result = ""
        End Try
        Return Result

    End Function
    ''' <summary>
    ''' Maps any value whose string form is empty (Nothing, DBNull or "") to DBNull.Value and
    ''' returns every other value unchanged. A value of only spaces is not mapped, because no trim
    ''' is done.
    ''' </summary>
    Private Function ConvertDBnullData(ByVal obj As Object) As Object
        Dim Result
        If obj2String(obj) = "" Then
            Return DBNull.Value
        Else
            Try
                Result = obj
            Catch ex As Exception
                Result = DBNull.Value
            End Try
        End If
        Return Result

    End Function
    ''' <summary>
    ''' Formats a date value with C_DATEFORMAT. Nothing, DBNull and anything CDate cannot convert
    ''' give "".
    ''' </summary>
    Private Function date2String(ByVal obj As Object) As String
        Dim Result As String
        If obj Is Nothing Then Return ""
        Try
            Result = CDate(obj).ToString(C_DATEFORMAT)
        Catch ex As Exception
            Result = ""
        End Try
        Return Result

    End Function
    ''' <summary>
    ''' Works like date2String, but with C_DATETIMEFORMAT.
    ''' </summary>
    Private Function DateTime2String(ByVal obj As Object) As String
        Dim Result As String
        If obj Is Nothing Then Return ""
        Try
            Result = CDate(obj).ToString(C_DATETIMEFORMAT)
        Catch ex As Exception
            Result = ""
        End Try
        Return Result

    End Function
    ''' <summary>
    ''' The return type depends on the input. Nothing or "" gives "", text that does not match
    ''' C_DATEFORMAT exactly gives Nothing, and a match gives a boxed Date. Because the provider is
    ''' Nothing, the current culture is used.
    ''' </summary>
    Private Function String2Date(ByVal obj As String) As Object
        If obj Is Nothing Then Return ""
        If obj = "" Then Return ""
        Dim Result As Object
        Try
            Result = DateTime.ParseExact(obj, C_DATEFORMAT, Nothing)
        Catch ex As Exception
            Result = Nothing
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' Has the same three outcomes as String2Date, but parses with C_DATETIMEFORMAT.
    ''' </summary>
    Private Function String2DateTime(ByVal obj As String) As Object
        If obj Is Nothing Then Return ""
        If obj = "" Then Return ""
        Dim Result As Object
        Try
            Result = DateTime.ParseExact(obj, C_DATETIMEFORMAT, Nothing)
        Catch ex As Exception
            Result = Nothing
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' Reads all of TBLFEE and returns FEE_CODE from the first row, or "" when the table is empty.
    ''' There is no ORDER BY, so the first row is whatever the database returns first. A failure is
    ''' logged and rethrown, and by then DB2Table has already disconnected objDaL.
    ''' </summary>
    Private Function fcnGetDefaultFeeFlag(ByVal objDaL As DAL) As String
        Dim dtb As DataTable
        Dim Result As String = ""
        Try
            dtb = DB2Table("TBLFEE", "", objDaL)
            If dtb.Rows.Count > 0 Then
                Result = obj2String(dtb.Rows(0).Item("FEE_CODE"))
            End If
        Catch ex As Exception
            subWriteLog("fcnGetDefaultFeeFlag Exception", ex.Message)
            Throw ex
        End Try
        Return Result

    End Function
    ''' <summary>
    ''' Follows the same pattern as fcnGetDefaultFeeFlag, for OPERT2 from TBLOPERATION2.
    ''' </summary>
    Private Function fcnGetDefaultOpert2(ByVal objDaL As DAL) As String
        Dim dtb As DataTable
        Dim Result As String = ""
        Try
            dtb = DB2Table("TBLOPERATION2", "", objDaL)
            If dtb.Rows.Count > 0 Then
                Result = obj2String(dtb.Rows(0).Item("OPERT2"))
            End If
        Catch ex As Exception
            subWriteLog("fcnGetDefaultOpert2 Exception", ex.Message)
            Throw ex
        End Try
        Return Result

    End Function
    ''' <summary>
    ''' Follows the same pattern as fcnGetDefaultFeeFlag, for OPERT1 from TBLOPERATION1.
    ''' </summary>
    Private Function fcnGetDefaultOpert1(ByVal objDaL As DAL) As String
        Dim dtb As DataTable
        Dim Result As String = ""
        Try
            dtb = DB2Table("TBLOPERATION1", "", objDaL)
            If dtb.Rows.Count > 0 Then
                Result = obj2String(dtb.Rows(0).Item("OPERT1"))
            End If
        Catch ex As Exception
            subWriteLog("fcnGetDefaultOpert1 Exception", ex.Message)
            Throw ex
        End Try
        Return Result

    End Function

    ''' <summary>
    ''' Upserts each row into the table named by dtInput.TableName, so that name must be the target
    ''' table. A row that passes ValidateFunction (or every row, when it is Nothing) is updated when
    ''' subCountdata finds its key, and inserted otherwise. Rows must have a LinePosition column,
    ''' and rejected rows need CONTENTFROMFILE when an error list is given.
    ''' </summary>
    Private Sub Table2DB(ByVal dtInput As DataTable, ByVal sPrimarykey As String(), ByVal ValidateFunction As fcnIsvalidate, ByVal objDalTable As DAL, ByVal objDalValidateDate As DAL, ByRef dtErrorList As DataTable)
        Dim bValidateStatus As Boolean
        Dim iRow As Integer
        Dim FP As New FileProcessing
        Dim strErrorCode As String = ""
        Dim strErrorMessage As String = ""
        Dim SqlTran As String
        Try
            For iRow = 0 To dtInput.Rows.Count - 1
                If ValidateFunction Is Nothing Then
                    bValidateStatus = True
                Else
                    bValidateStatus = ValidateFunction.Invoke(dtInput.Rows(iRow), strErrorCode, strErrorMessage, objDalTable, objDalValidateDate)
                End If
                If bValidateStatus = True Then
                    'check data exist
                    If subCountdata(dtInput.TableName, dtInput.Rows(iRow), sPrimarykey, objDalTable) > 0 Then
                        '------GENERATE STRING NAY ()
                        SqlTran = subDataRow2UpdateSql(dtInput.TableName, dtInput.Rows(iRow), sPrimarykey)
                    Else
                        SqlTran = subDataRow2InsertSql(dtInput.TableName, dtInput.Rows(iRow))
                    End If
                    If objDalTable.ExecNonQuery(SqlTran, True) = True Then
                        ' Only a row whose statement succeeded has its changes accepted. A failed
                        ' row keeps its pending state and gets an error entry that holds the SQL
                        ' text.
                        dtInput.Rows(iRow).AcceptChanges()
                    Else
                        FP.AddErrorList(dtErrorList, _TRX_DATE, C_UNKNOWNFILENAME, SqlTran, "SQL Error", dtInput.Rows(iRow).Item("LinePosition"))
                    End If
                Else
                    ' A rejected row is recorded only when an error list was passed in. Otherwise
                    ' it is skipped silently.
                    If Not dtErrorList Is Nothing Then
                        FP.AddErrorList(dtErrorList, _TRX_DATE, C_UNKNOWNFILENAME, obj2String(dtInput.Rows(iRow).Item("CONTENTFROMFILE")), strErrorMessage, dtInput.Rows(iRow).Item("LinePosition"))
                    End If
                End If
            Next
            FP = Nothing
        Catch ex As Exception

            ' An exception stops the loop. Rows already executed stay written, and the rest are
            ' not processed.
            subWriteLog("Table2DB Exception", ex.Message)
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Works like the first overload, but counts inserts, updates and errors, and passes
    ''' sUpdateFields to the UPDATE builder. The counters are zeroed on entry, so they describe this
    ''' call only. For example, five rows with two new, two existing and one rejected give 2, 2 and
    ''' 1.
    ''' </summary>
    Private Sub Table2DB(ByVal dtInput As DataTable, ByVal sPrimarykey As String(), ByVal ValidateFunction As fcnIsvalidate, ByVal objDalTable As DAL, ByVal objDalValidateDate As DAL, ByRef dtErrorList As DataTable, ByRef iNumberInsert As Integer, ByRef iNumberUpdate As Integer, ByRef iNumberError As Integer, Optional ByVal sUpdateFields As String() = Nothing)
        Dim bValidateStatus As Boolean
        Dim bInsertStatus As Boolean
        Dim iRow As Integer
        Dim FP As New FileProcessing
        Dim strErrorCode As String = ""
        Dim strErrorMessage As String = ""
        Dim SqlTran As String
        bInsertStatus = False
        iNumberInsert = 0
        iNumberUpdate = 0
        iNumberError = 0
        Try
            For iRow = 0 To dtInput.Rows.Count - 1
                ' This flag is reset for every row, so an UPDATE after an INSERT is not counted as
                ' an insert.
                bInsertStatus = False
                If ValidateFunction Is Nothing Then
                    bValidateStatus = True
                Else
                    bValidateStatus = ValidateFunction.Invoke(dtInput.Rows(iRow), strErrorCode, strErrorMessage, objDalTable, objDalValidateDate)
                End If
                If bValidateStatus = True Then
                    'check data exist
                    If subCountdata(dtInput.TableName, dtInput.Rows(iRow), sPrimarykey, objDalTable) > 0 Then
                        '------UPDATE 
                        SqlTran = subDataRow2UpdateSql(dtInput.TableName, dtInput.Rows(iRow), sPrimarykey, , sUpdateFields)
                    Else
                        '-----INSERT
                        SqlTran = subDataRow2InsertSql(dtInput.TableName, dtInput.Rows(iRow))
                        bInsertStatus = True
                    End If
                    If objDalTable.ExecNonQuery(SqlTran, True) = True Then
                        dtInput.Rows(iRow).AcceptChanges()
                        If bInsertStatus = True Then
                            iNumberInsert = iNumberInsert + 1
                        Else
                            iNumberUpdate = iNumberUpdate + 1
                        End If
                    Else
                        FP.AddErrorList(dtErrorList, _TRX_DATE, C_UNKNOWNFILENAME, SqlTran, "SQL Error", dtInput.Rows(iRow).Item("LinePosition"))
                        iNumberError = iNumberError + 1
                    End If
                Else
                    If dtErrorList Is Nothing = False Then
                        ' Unlike the first overload, the error entry holds strErrorMessage where
                        ' the content goes and strErrorCode where the message goes.
                        FP.AddErrorList(dtErrorList, _TRX_DATE, C_UNKNOWNFILENAME, strErrorMessage, strErrorCode, dtInput.Rows(iRow).Item("LinePosition"))
                    End If
                    iNumberError = iNumberError + 1
                End If
            Next
            FP = Nothing
        Catch ex As Exception
            ' This overload rethrows without writing a log entry.
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Counts the rows that match the row's key values plus sAdditionWhere. It returns -1 when
    ''' there is no DAL, and it counts the whole table when there is no key and no extra clause.
    ''' </summary>
    Private Function subCountdata(ByVal sTableName As String, ByVal drInput As DataRow, ByVal sPrimarykey As String(), ByVal objdal As DAL, Optional ByVal sAdditionWhere As String = "") As Integer
        If objdal Is Nothing Then Return -1
        Dim sSQL As String
        Dim rowcount As Integer
        Dim dtb As DataTable
        Try

            sSQL = "Select count(*) from " & sTableName & " " & fcnCondition2WhereString(drInput, sPrimarykey, sAdditionWhere)
            dtb = objdal.ExecQuery(sSQL, "tbl")
            ' The first cell of the single-row count result is taken as the count.
            rowcount = dtb.Rows(0).Item(0)

        Catch ex As Exception
            Throw ex
        End Try

        Return rowcount
    End Function

    ''' <summary>
    ''' Runs a complete count query from the caller and returns its first cell, or -1 when there is
    ''' no DAL.
    ''' </summary>
    Private Function subCheckExistedRelationNo(ByVal strRelationNoQuery As String, ByVal objDALCI As DAL) As Integer
        If objDALCI Is Nothing Then Return -1
        Dim rowcount As Integer
        Dim dtb As DataTable
        Try
            dtb = objDALCI.ExecQuery(strRelationNoQuery, "tbl")
            rowcount = dtb.Rows(0).Item(0)
        Catch ex As Exception
            Throw ex
        End Try

        Return rowcount
    End Function

    ''' <summary>
    ''' Loads the first stored row that matches the key and fills the blanks of drInput from it. A
    ''' column present in both whose input value has an empty string form takes the stored value, so
    ''' an empty NAME becomes "ABC" while "XYZ" stays. It returns the stored row, or Nothing when
    ''' there is no match.
    ''' </summary>
    Private Function subCheckExistedData(ByVal sTableName As String, ByRef drInput As DataRow, ByVal sPrimarykey As String(), ByVal objdal As DAL, Optional ByVal sAdditionWhere As String = "") As DataRow
        Dim drResult As DataRow = Nothing
        Dim iLoopCol As Integer
        Dim sSQL As String
        Dim dtb As DataTable
        Try
            sSQL = "Select * from " & sTableName & " " & fcnCondition2WhereString(drInput, sPrimarykey, sAdditionWhere)
            dtb = objdal.ExecQuery(sSQL, "tbl")

            If dtb.Rows.Count > 0 Then
                drResult = dtb.Rows(0)
                For iLoopCol = 0 To drResult.Table.Columns.Count - 1
                    If drInput.Table.Columns.Contains(drResult.Table.Columns(iLoopCol).ColumnName) = True Then
                        If obj2String(drInput.Item(drResult.Table.Columns(iLoopCol).ColumnName)) = "" Then
                            drInput.Item(drResult.Table.Columns(iLoopCol).ColumnName) = drResult.Item(drResult.Table.Columns(iLoopCol).ColumnName)
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return drResult
    End Function
    ''' <summary>
    ''' Selects every column of sTableName, adding sWhere when it is not empty. The result is named
    ''' after the table, so it can go straight to Table2DB. On failure objDal is disconnected before
    ''' the rethrow.
    ''' </summary>
    Private Function DB2Table(ByVal sTableName As String, ByVal sWhere As String, ByVal objDal As DAL) As DataTable
        Dim sSQL As String
        Dim dtReturn As DataTable = Nothing

        Try
            sSQL = "SELECT * FROM " & sTableName
            If sWhere <> "" Then
                sSQL = sSQL & " where " & sWhere
            End If
            dtReturn = objDal.ExecQuery(sSQL, "tbl")
            dtReturn.TableName = sTableName
        Catch ex As Exception
            objDal.Disconnect()
            Throw ex
        End Try

        Return dtReturn
    End Function
    ''' <summary>
    ''' Runs the given statement unchanged and does not rename the result table.
    ''' </summary>
    Private Function DB2Table(ByVal sSQLInput As String, ByVal objDal As DAL) As DataTable
        Dim sSQL As String
        Dim dtReturn As DataTable = Nothing

        Try
            sSQL = sSQLInput
            dtReturn = objDal.ExecQuery(sSQL, "tbl")
        Catch ex As Exception
            Throw ex
        End Try

        Return dtReturn
    End Function

    ''' <summary>
    ''' Converts each source row with Row2Row and collects the results. dtDestinationTable is
    ''' cleared to Nothing first, so a Nothing or empty source gives Nothing rather than an empty
    ''' table.
    ''' </summary>
    Private Sub Table2Table(ByVal dtSourceTable As DataTable, ByRef dtDestinationTable As DataTable, ByVal MapType As MapTable, ByVal mtType As MapTable.MapType)
        Dim drTemp As DataRow
        Dim iRow As Integer = 0
        Dim drDestinationRow As DataRow
        dtDestinationTable = Nothing
        '-----------CHECK DATA
        If dtSourceTable Is Nothing Then Exit Sub
        If dtSourceTable.Rows.Count = 0 Then Exit Sub

        '----------CONVERT DATA
        Try
            For iRow = 0 To dtSourceTable.Rows.Count - 1
                drTemp = Nothing
                Row2Row(dtSourceTable.Rows(iRow), drTemp, MapType, mtType) 'cover data
                ' The schema comes from the first converted row. Later rows are copied by
                ' ItemArray position, so every Row2Row call must produce its columns in the same
                ' order, which holds when all source rows share one table.
                If dtDestinationTable Is Nothing Then
                    dtDestinationTable = drTemp.Table.Copy
                    dtDestinationTable.Clear()
                End If
                drDestinationRow = dtDestinationTable.NewRow
                drDestinationRow.ItemArray = drTemp.ItemArray
                dtDestinationTable.Rows.Add(drDestinationRow)
                'add data
                If drTemp.Table Is Nothing = False Then
                    ' Each call of Row2Row builds a fresh table, which is disposed once its row is
                    ' copied.
                    drTemp.Table.Dispose()
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Builds a new one-row table from the source row through the map. Each source column whose
    ''' upper-cased name has a map entry adds its target column once, then stores the value trimmed
    ''' and cut to iNumberDigit characters. Then the map's extra entries, numbered from 1, add
    ''' columns that have no source.
    ''' </summary>
    Private Sub Row2Row(ByVal drSourceRow As DataRow, ByRef drDestinationRow As DataRow, ByVal MapType As MapTable, ByVal mtType As MapTable.MapType)
        Dim iCol As Integer = 0
        Dim sDBColumnname As String = ""
        Dim iNumberDigit As Integer
        Dim sType As System.Type = Nothing
        Dim objValue As Object = Nothing
        Dim dtb As DataTable = Nothing
        '------------CHECK DATA
        If drSourceRow Is Nothing = True Then Exit Sub
        '------------CONVERT DATA
        dtb = New DataTable
        Try
            drDestinationRow = dtb.NewRow
            For iCol = 0 To drSourceRow.Table.Columns.Count - 1
                If MapType.getMap(mtType, drSourceRow.Table.Columns.Item(iCol).ColumnName.ToUpper, sDBColumnname, sType, iNumberDigit, objValue) = True Then
                    'add column
                    If dtb.Columns.Contains(sDBColumnname) = False Then
                        TableAddColumn(dtb, sDBColumnname, sType, iNumberDigit, True)
                    End If
                    'add data
                    If drSourceRow.Item(drSourceRow.Table.Columns.Item(iCol).ColumnName) Is DBNull.Value = False Then
                        ' A numeric value keeps its last iNumberDigit characters (with 4, "123456"
                        ' becomes "3456"). Any other value keeps its first iNumberDigit characters
                        ' ("ABCDEF" becomes "ABCD"). TRX_DATE and F12 take the text path even when
                        ' numeric, so their leading characters survive.
                        If IsNumeric(obj2String(drSourceRow.Item(drSourceRow.Table.Columns.Item(iCol).ColumnName)).Trim) And sDBColumnname <> "TRX_DATE" And sDBColumnname <> "F12" Then
                            'padding 0 for number
                            drDestinationRow.Item(sDBColumnname) = Microsoft.VisualBasic.Right(obj2String(drSourceRow.Item(drSourceRow.Table.Columns.Item(iCol).ColumnName)).Trim().PadLeft(iNumberDigit, " "), iNumberDigit).Trim
                        Else
                            'remove " for String
                            drDestinationRow.Item(sDBColumnname) = obj2String(drSourceRow.Item(drSourceRow.Table.Columns.Item(iCol).ColumnName)).Trim.PadRight(iNumberDigit, " ").Substring(0, iNumberDigit).Trim
                        End If
                    Else
                        ' A DBNull source takes the map's value instead, and an empty map value is
                        ' stored as DBNull.
                        If objValue.ToString = "" Then
                            drDestinationRow.Item(sDBColumnname) = DBNull.Value
                        Else
                            drDestinationRow.Item(sDBColumnname) = obj2String(objValue).Trim
                        End If
                    End If


                End If
            Next
            ' The extra columns are looked up by the keys "1" to getOtherCount. They are filled
            ' only from the map's value, and an empty value becomes DBNull.
            For iCol = 1 To MapType.getOtherCount(mtType)
                If MapType.getMap(mtType, iCol.ToString, sDBColumnname, sType, iNumberDigit, objValue) = True Then
                    'add column
                    If dtb.Columns.Contains(sDBColumnname) = False Then
                        TableAddColumn(dtb, sDBColumnname, sType, iNumberDigit, True)
                    End If
                    'add data

                    If obj2String(objValue) = "" Then
                        drDestinationRow.Item(sDBColumnname) = DBNull.Value
                    Else
                        drDestinationRow.Item(sDBColumnname) = obj2String(objValue).Trim
                    End If
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
#End Region

End Class
