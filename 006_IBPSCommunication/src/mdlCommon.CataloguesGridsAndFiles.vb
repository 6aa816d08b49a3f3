' Loads reference tables from the database and answers lookups against in-memory copies of them:
' response-code descriptions, file descriptions, types and target tables keyed by the first six
' characters of a file name, and service categories. subGetBankInfo fills the global date and bank
' identifiers, and later steps depend on them; fcnCopyFile2 uses gTRX_DATE, so it must run after
' that load. Other routines record file arrivals in tblFILE_LIST, add striped rows to grids, and
' copy or delete files. The last two routines check which update components a version folder holds
' and run a gateway script inside one transaction.
Imports System.IO
Imports DBTools
Imports Common.CommonUsing
Imports FormCommon.frmCommon
Imports System.Threading.Thread
Imports System.Security.Cryptography
Partial Module mdlCommon

#Region "Declaration of global variables"

#End Region
#Region "Functon create Datatable HVFORMAT"
    ''' <summary>
    ''' Returns the field layout rows whose HF is non-zero, in HF order, with FIELD_CODE trimmed and
    ''' upper-cased. The two dialects differ only in the trim function. Any other DBType value
    ''' leaves strSql empty when it is passed to ExecQuery.
    ''' </summary>
    Public Function fcnCreateDatatableHVFORMAT() As DataTable
        Dim strSql As String = ""
        Select Case DBType
            Case "SQL"
                strSql = "SELECT rtrim(ltrim(upper(field_code))) as FIELD_CODE, FIELD_TYPE, FIELD_SIZE, MONEYFIELD " & _
                        "FROM TBLTRANSACTIONMESSAGEFORMAT where HF <> 0 and HF is not null order by HF "
            Case "ORA"
                strSql = "SELECT trim(upper(field_code)) as FIELD_CODE, FIELD_TYPE, FIELD_SIZE, MONEYFIELD " & _
                        "FROM TBLTRANSACTIONMESSAGEFORMAT where HF <> 0 and HF is not null order by HF "
        End Select

        ' Runs on the shared module-level clsDAL, unlike subGetBankInfo, which opens its own
        ' connection.
        Return clsDAL.ExecQuery(strSql, "tbl")
    End Function
#End Region
#Region "Function create Datatable CI_List"
    ''' <summary>
    ''' Loads every column of tblCI_List, unfiltered, through the shared clsDAL.
    ''' </summary>
    Public Function fcnCreateDatatableCI_List() As DataTable
        Dim strSQL As String = "SELECT * FROM tblCI_List"
        Return clsDAL.ExecQuery(strSQL, "tbl")
    End Function
#End Region
#Region "Function create Datatable File_Info"
    ''' <summary>
    ''' Loads tblFile_Info in full. The file lookups below filter its in-memory copy, gDtFile_Info,
    ''' on FILE_NAME.
    ''' </summary>
    Public Function fcnCreateDatatableFile_Info() As DataTable
        Dim strSQL As String = "SELECT * FROM tblFile_Info"
        Return clsDAL.ExecQuery(strSQL, "tbl")
    End Function
#End Region
    '----------------------------------------------------------------
    Public Function fcnCreateDatatableRES_CODE() As DataTable
        ' Supplies the RESPONSE_CODE and two description columns that subGetDescriptionRES_CODE
        ' reads from gDtRES_CODE.
        Dim strSQL As String
        strSQL = "SELECT RESPONSE_CODE, DESCRIPTION_V, DESCRIPTION_E FROM TBLLISTRESPONSECODE"

        Return clsDAL.ExecQuery(strSQL, "tbl")
    End Function
#Region "Sub get Description RES_CODE "
    ''' <summary>
    ''' Fills both descriptions through ByRef from the in-memory response-code table, without a
    ''' database call. A missing code or any error yields the fixed placeholder pair instead, so
    ''' callers always get non-empty strings.
    ''' </summary>
    Public Sub subGetDescriptionRES_CODE(ByVal sRES_CODE As String, ByRef sDESC As String, ByRef sDESC_EN As String)
        Try
            ' The code is inserted directly into the DataTable filter expression. A value
            ' containing a single quote makes the expression invalid, which lands in the Catch and
            ' returns the placeholders.
            Dim drs() As DataRow = gDtRES_CODE.Select("RESPONSE_CODE='" & sRES_CODE & "'")
            ' When several rows share the code, only the first match is used.
            If drs.Length > 0 Then
                sDESC = drs(0)("DESCRIPTION_V").ToString
                sDESC_EN = drs(0)("DESCRIPTION_E").ToString
            Else
                ' The not-found branch and the Catch branch assign the same placeholder pair, so
                ' callers cannot tell a missing code from a failed lookup.
                sDESC = "#Chưa xác định#"
                sDESC_EN = "#Undefine#"
            End If
        Catch ex As Exception
            sDESC = "#Chưa xác định#"
            sDESC_EN = "#Undefine#"
            subWriteLog("mdlCommon.subGetDescriptionRES_CODE", ex.ToString)
        End Try
    End Sub
#End Region
#Region "Function getDescriptionFile_Type"
    ''' <summary>
    ''' Looks a file up by the first six characters of its name. It returns FILE_TYPE and fills both
    ''' descriptions through ByRef. If nothing matches, or the lookup fails, it returns an empty
    ''' type and placeholder descriptions.
    ''' </summary>
    Public Function fcnGetDescriptionFile_Type(ByVal sFILE_NAME As String, ByRef sDESC As String, ByRef sDESC_EN As String) As String
        Dim sFile_Type As String = ""
        Try
            ' Mid(name, 1, 6) takes characters 1 to 6. A name shorter than six characters is used
            ' whole, and an empty name matches only an empty FILE_NAME.
            Dim drs() As DataRow = gDtFile_Info.Select("FILE_NAME='" & Mid(sFILE_NAME, 1, 6) & "'")
            If drs.Length > 0 Then
                sDESC = drs(0)("DESCRIPTION_V").ToString
                sDESC_EN = drs(0)("DESCRIPTION_E").ToString
                sFile_Type = drs(0)("FILE_TYPE").ToString()
            Else
                sDESC = "#Chưa xác định#"
                sDESC_EN = "#Undefine#"
                sFile_Type = ""
            End If
        Catch ex As Exception
            ' Unlike fcnGetFile_Type2, this Catch also resets the ByRef descriptions.
            sDESC = "#Chưa xác định#"
            sDESC_EN = "#Undefine#"
            sFile_Type = ""
            subWriteLog("mdlCommon.subGetDescriptionFile_Type", ex.ToString)
        End Try

        ' An empty return means the caller has no file type, whether the name was unknown or the
        ' lookup threw.
        Return sFile_Type
    End Function
#End Region
#Region "function check Is High Service"
    ''' <summary>
    ''' Returns True only when the service code is found and its first row's CAT_ID reads exactly
    ''' "2". An unknown code, any other category, or an exception gives False.
    ''' </summary>
    Public Function fcnIsHighService2(ByVal sSERV_CODE As String) As Boolean
        Dim bOK As Boolean = False
        Try
            Dim drs() As DataRow = gDtService_List.Select("SERV_CODE='" & sSERV_CODE & "'")
            If drs.Length > 0 Then
                ' CAT_ID is compared as text, so a stored value such as " 2" or "02" does not
                ' count.
                bOK = drs(0)("CAT_ID").ToString = "2"
            End If
        Catch ex As Exception
            subWriteLog("mdlCommon.fcnIsHighService2", ex.ToString)
        End Try
        Return bOK
    End Function
#End Region
#Region "function get File Type by File_Name "
    ''' <summary>
    ''' Performs the same six-character lookup as fcnGetDescriptionFile_Type. The difference is that
    ''' when an exception occurs, the caller's ByRef descriptions keep whatever values they held
    ''' before the call.
    ''' </summary>
    Public Function fcnGetFile_Type2(ByVal sFile_Name As String, ByRef sFileDesc As String, ByRef sFileDesc_EN As String) As String
        Dim sFile_Type As String = ""
        Try
            ' The key is characters 1 to 6 of the name, matching the FILE_NAME values in
            ' gDtFile_Info.
            Dim drs() As DataRow = gDtFile_Info.Select("FILE_NAME='" & Mid(sFile_Name, 1, 6) & "'")
            If drs.Length > 0 Then
                sFileDesc = drs(0)("DESCRIPTION_V").ToString
                sFileDesc_EN = drs(0)("DESCRIPTION_E").ToString
                sFile_Type = drs(0)("FILE_TYPE").ToString
            Else
                sFileDesc = "#Chưa xác định#"
                sFileDesc_EN = "#Undefine#"
            End If

        Catch ex As Exception
            ' Only the log is written here; sFile_Type stays empty and the descriptions are not
            ' touched.
            subWriteLog("mdlCommon.subGetDescriptionFile_Type", ex.ToString)
        End Try
        Return sFile_Type
    End Function
    ''' <summary>
    ''' Uses the same six-character key to return the Trx_Type and Table_Name columns. On a miss or
    ''' an error, the placeholder strings are written into both outputs. Callers that build SQL from
    ''' sTABLE_NAME therefore receive a placeholder value, not an empty one.
    ''' </summary>
    Public Sub subGetDescriptionFile_TableName(ByVal sFILE_NAME As String, ByRef sTRX_TYPE As String, ByRef sTABLE_NAME As String)
        Try
            ' gDtFile_Info must contain Trx_Type and Table_Name columns; if it does not, the Catch
            ' applies.
            Dim drs() As DataRow = gDtFile_Info.Select("FILE_NAME='" & Mid(sFILE_NAME, 1, 6) & "'")
            If drs.Length > 0 Then
                sTRX_TYPE = drs(0)("Trx_Type").ToString
                sTABLE_NAME = drs(0)("Table_Name").ToString
            Else
                sTRX_TYPE = "#Chưa xác định#"
                sTABLE_NAME = "#Undefine#"
            End If
        Catch ex As Exception
            sTRX_TYPE = "#Chưa xác định#"
            sTABLE_NAME = "#Undefine#"
            subWriteLog("mdlCommon.subGetDescriptionFile_Type", ex.ToString)
        End Try
    End Sub
#End Region
#Region "Function getDate"
    ''' <summary>
    ''' Reads the working date, bank identifiers and one comment in a single batch on a private
    ''' connection, and stores them in globals. It then derives gTRX_STEP from that date on the same
    ''' connection and closes it. Errors are logged and shown to the user, not rethrown.
    ''' </summary>
    Public Sub subGetBankInfo()
        ' A local variable that shadows the module's clsDAL. This connection is opened here and
        ' disposed on both the success path and the error path.
        Dim clsDAL As DBTools.DAL = Nothing
        Try
            ' A bound of 5 gives six statements, indexes 0 to 5. ds.Tables is read in the same
            ' order, so any new query must be appended at the end to keep the existing indexes
            ' valid.
            Dim strSQL(5) As String
            strSQL(0) = "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'GLOBAL_DATE'"
            strSQL(1) = "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'BANK_ID'"
            strSQL(2) = "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'BANK_CODE'"
            strSQL(3) = "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'O_RPC_ID'"
            strSQL(4) = "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE = 'TAD_ID'"
            ' This is the only result treated as optional; tables 0 to 4 are read at Rows(0)
            ' unconditionally.
            strSQL(5) = "SELECT COMMENTS FROM TBLTRX_TYPE WHERE ID = '901'"
            ' Connection settings come from the global DB* values, so they must be loaded before
            ' this routine is called.
            clsDAL = New DBTools.DAL("SQL")
            With clsDAL
                .DBType = DBType
                .ServerName = DBServerName
                .DatabaseName = DBDatabaseName
                .UserName = DBUserName
                .Password = DBPassword
                If (.isConnected = False) Then .Connect()
            End With
            ' ExecQueries returns one DataTable per statement. A missing ENV_CONTROL row leaves
            ' its table empty, and the Rows(0) access below then throws into the Catch.
            Dim ds As DataSet = clsDAL.ExecQueries(strSQL)
            If Not (ds Is Nothing) Then
                ' The globals are assigned one at a time. If a later read fails, the earlier
                ' globals keep their new values, and the later ones keep whatever they held
                ' before.
                gTRX_DATE = ds.Tables(0).Rows(0).Item(0).ToString
                gBANK_ID = ds.Tables(1).Rows(0).Item(0).ToString
                gBANK_CODE = ds.Tables(2).Rows(0).Item(0).ToString
                gO_RPC_ID = ds.Tables(3).Rows(0).Item(0).ToString
                gTAD_ID = ds.Tables(4).Rows(0).Item(0).ToString
                Dim sMessage As String = ""
                ' Table 5 is checked for rows before it is read, so a missing trx type 901 leaves
                ' sMessage empty.
                If ds.Tables(5).Rows.Count > 0 Then
                    sMessage = CStr(ds.Tables(5).Rows(0).Item(0))
                End If

                ' gVER_DATE is assigned a fixed literal here rather than a value from the
                ' database.
                Dim str As String = "20001201"
                gVER_DATE = str

                ' Must run before the disconnect below, because getTRX_STEP is given this same
                ' open connection along with the newly read date.
                gTRX_STEP = getTRX_STEP(gTRX_DATE, clsDAL)

                ds.Dispose()
                ds = Nothing
            End If
            ' Closes the connection only after every read and the step calculation are done.
            If Not clsDAL Is Nothing Then
                If clsDAL.isConnected Then
                    clsDAL.Disconnect()
                End If
                clsDAL.Dispose()
                clsDAL = Nothing
            End If

        Catch ex As Exception
            ' Logs the current values of the globals, which shows how far loading got before the
            ' failure, and then shows the message for 5000.
            subWriteLog("dev-user.mdlCommon.subGetBankInfo Exception", gTRX_DATE, gBANK_ID, gBANK_CODE, gO_RPC_ID, gTAD_ID, gVER_DATE, "STEP" & gTRX_STEP, ex.Message)
            Dim ErrMess As String = ex.Message
            subShowFormMessage(ErrMess, 5000)

            If Not clsDAL Is Nothing Then
                If clsDAL.isConnected Then
                    clsDAL.Disconnect()
                End If
                clsDAL.Dispose()
            End If
        End Try

    End Sub
#End Region
#Region "Function update FILE_LIST"


    ''' <summary>
    ''' Inserts a new row into tblFILE_LIST, or resets the existing row for the same trimmed file
    ''' name. Both paths set FILE_STATUS '00', UPDATE_SUCC 'N', a fresh SD_TIME and the FILE_KEY.
    ''' Pass isCommit False to keep the write inside a transaction the caller already holds. Returns
    ''' False on any error, without logging.
    ''' </summary>
    Public Function fcnUpdateFileList(ByVal sTRX_FILE_NAME As String, ByVal sTRX_DATE As String, ByVal sFILE_SIZE As String, ByVal sUPDATE_SUCC As String, ByVal sRECORD_COUNT As String, ByVal sFILE_KEY As String, ByVal objDAL As DBTools.DAL, Optional ByVal isCommit As Boolean = True) As Boolean
        Dim bOK As Boolean = False
        Try

            ' Each value is quoted by doubling its apostrophes, so a name such as O'X is stored
            ' intact.
            Dim strSQL As String = "SELECT TRX_FILE_NAME FROM tblFILE_LIST WHERE TRX_FILE_NAME='" & sTRX_FILE_NAME.Trim.Replace("'", "''") & "'"
            If (objDAL.isConnected = False) Then objDAL.Connect()
            Dim dt As DataTable = objDAL.ExecQuery(strSQL, "tbl")
            ' An empty result means the file is new; any matching row sends the call to the UPDATE
            ' branch.
            If dt.Rows.Count = 0 Then
                ' SD_TIME is sTRX_DATE followed by the current time as HHmmss; for example, at
                ' 14:30:05 the suffix is 143005. TRX_DATE is taken from characters 7 to 14 of the
                ' file name, not from sTRX_DATE. New rows also get SR 'R'.
                strSQL = "INSERT INTO tblFILE_LIST(SD_TIME,TRX_FILE_NAME,TRX_DATE,UPDATE_SUCC,SR,FILE_STATUS,FILE_SIZE,RECORD_COUNT,FILE_KEY) " & _
                        "VALUES ('" & Replace(sTRX_DATE, "'", "''") & Now.ToString("HHmmss") & "','" & sTRX_FILE_NAME.Trim.Replace("'", "''") & "','" & Replace(Mid(sTRX_FILE_NAME, 7, 8), "'", "''") & "','N','R','00','" & Replace(sFILE_SIZE, "'", "''") & "','" & Replace(sRECORD_COUNT, "'", "''") & "','" & Replace(sFILE_KEY, "'", "''") & "')"
            Else
                ' An update leaves FILE_SIZE, RECORD_COUNT, TRX_DATE and SR as they were; only the
                ' status flags, SD_TIME and FILE_KEY change.
                strSQL = "UPDATE tblFILE_LIST SET FILE_STATUS='00',UPDATE_SUCC='N', SD_TIME='" & Replace(sTRX_DATE, "'", "''") & Now.ToString("HHmmss") & "', FILE_KEY='" & Replace(sFILE_KEY, "'", "''") & "' WHERE TRX_FILE_NAME='" & sTRX_FILE_NAME.Trim.Replace("'", "''") & "'"
            End If
            dt.Dispose()
            ' The result reflects only the INSERT or UPDATE; the earlier SELECT does not affect
            ' it.
            bOK = objDAL.ExecNonQuery(strSQL, isCommit)
        Catch ex As Exception
            ' Connection failures, query failures and a null objDAL all end here, silently.
            bOK = False
        End Try
        Return bOK
    End Function
#End Region
#Region "Function create Datatable FileQueue"
    ''' <summary>
    ''' Builds an empty table of nine string columns for the file queue. Its column order differs
    ''' from the cell order used by subAddRow2FileQueue, where size comes after the descriptions, so
    ''' rows must be mapped by column name.
    ''' </summary>
    Public Function fcnCreateDatatableFileQueue() As DataTable
        Dim dt As New DataTable
        Dim column As DataColumn
        column = New DataColumn
        column.ColumnName = "FILE_NAME"
        column.DataType = GetType(String)
        dt.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "FILE_SIZE"
        column.DataType = GetType(String)
        dt.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "FILE_TYPE"
        column.DataType = GetType(String)
        dt.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "FILE_DESC"
        column.DataType = GetType(String)
        dt.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "FILE_DESC_EN"
        column.DataType = GetType(String)
        dt.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "FILE_STATUS"
        column.DataType = GetType(String)
        dt.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "RES_CODE_FILE"
        column.DataType = GetType(String)
        dt.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "FILE_KEY"
        column.DataType = GetType(String)
        dt.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "FILE_DIR"
        column.DataType = GetType(String)
        dt.Columns.Add(column)

        Return dt
    End Function
#End Region
    ''' <summary>
    ''' Adds a message row to dtResult, rebinds the grid to it, and sorts by No. dtResult must
    ''' already have the named columns, including No.
    ''' </summary>
    Public Sub subAddRow2MsgResult(ByVal dgv As DataGridView, ByRef dtResult As DataTable, ByVal sMsgKey As String, ByVal sSoGD As String, ByVal sThoiGianTao As String, ByVal sThoiGianGui As String, ByVal sLoaiDV As String, ByVal sLoaiDV_EN As String, ByVal sNHNhan As String, ByVal sTinhTrang As String, ByVal sTinhTrang_EN As String, ByVal sTRX_TYPE As String)
        Try
            Dim row As DataRow
            row = dtResult.NewRow()
            ' The first row gets No 1. Each later row gets the No of the grid's current top row
            ' minus one; for example, if the top row shows 0, the new row gets -1.
            If dtResult.Rows.Count > 0 Then
                ' The value is read from the grid, not from dtResult. It therefore depends on the
                ' grid's current sort putting the intended row at index 0.
                If IsNumeric(dgv.Rows(0).Cells("No").Value) Then
                    row("No") = CLng(dgv.Rows(0).Cells("No").Value) - 1
                Else
                    ' A non-numeric No in the top row gives the new row the fixed value -10000.
                    row("No") = -10000
                End If
            Else
                row("No") = 1
            End If
            row("MSG_KEY") = sMsgKey
            row("SERIAL_NO") = sSoGD
            row("SQ") = sThoiGianTao
            row("SD_TIME") = sThoiGianGui
            row("TRX_TYPE_NAME") = sLoaiDV
            row("TRX_TYPE_NAME_EN") = sLoaiDV_EN
            row("R_CI_CODE") = sNHNhan
            row("DESCRIPTION") = sTinhTrang
            row("DESCRIPTION_EN") = sTinhTrang_EN
            row("TRX_TYPE") = sTRX_TYPE
            dtResult.Rows.Add(row)
            ' Binding and sorting go through the callback helpers, so this routine can be called
            ' from a thread other than the one that owns the grid.
            subSetDataSource2DataGridViewCallback(dgv, dtResult)

            subSetSortDataGridViewCallback(dgv, "No")
        Catch ex As Exception
            subWriteLog("subAddRow2MsgResult", ex.ToString)
        End Try

    End Sub
#Region "Sub add row 2 dgv File Queue"

    ''' <summary>
    ''' Builds an unbound grid row with a checkbox followed by nine text cells, in the order name,
    ''' type, two descriptions, size, two statuses, key, directory. That order must match the grid's
    ''' column order. The row is then handed to subAddRowGrid.
    ''' </summary>
    Public Sub subAddRow2FileQueue(ByVal dgv As DataGridView, ByVal bChecked As Boolean, ByVal sFileName As String, ByVal sFileType As String, ByVal sMoTa As String, ByVal sMoTa_EN As String, ByVal sKichThuoc As String, ByVal sTrangThai As String, ByVal sTrangThai_EN As String, ByVal sFILE_KEY As String, ByVal sFILE_DIR As String)
        Try
            ' A DataGridViewRow built without CreateCells takes cells by position, so adding,
            ' removing or reordering a cell shifts every later value into the wrong column.
            Dim row As New DataGridViewRow
            Dim C1 As DataGridViewCell
            C1 = New DataGridViewCheckBoxCell()
            C1.Value = bChecked
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sFileName
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sFileType
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sMoTa
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sMoTa_EN
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sKichThuoc
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sTrangThai
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sTrangThai_EN
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sFILE_KEY
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sFILE_DIR
            row.Cells.Add(C1)

            ' The stripe colour is chosen from the last row. An empty grid leaves the new row's
            ' BackColor unset.
            If dgv.RowCount > 0 Then
                ' An unset BackColor is Color.Empty, which does not equal LemonChiffon. For
                ' example, the first row is unset, the second becomes LemonChiffon, and the third
                ' becomes White.
                If dgv.Rows(dgv.RowCount - 1).DefaultCellStyle.BackColor = System.Drawing.Color.LemonChiffon Then
                    row.DefaultCellStyle.BackColor = System.Drawing.Color.White
                Else
                    row.DefaultCellStyle.BackColor = System.Drawing.Color.LemonChiffon
                End If
            End If

            subAddRowGrid(dgv, row)
        Catch ex As Exception
            subWriteLog("subAddRow2FileQueue", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a received-file row with a checkbox and eight text cells, ending with the file
    ''' status. The row is striped, optionally shown in red bold as an error, and passed to
    ''' subInsertRowGrid.
    ''' </summary>
    Public Sub subAddRow2FileReceive(ByVal dgv As DataGridView, ByVal bChecked As Boolean, ByVal sFileName As String, ByVal sFileType As String, ByVal sMoTa As String, ByVal sMoTa_EN As String, ByVal sKichThuoc As String, ByVal sTrangThai As String, ByVal sTrangThai_EN As String, ByVal sFile_Status As String, Optional ByVal isRowError As Boolean = False)
        Try
            Dim row As New DataGridViewRow
            Dim C1 As DataGridViewCell
            C1 = New DataGridViewCheckBoxCell()
            C1.Value = bChecked
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sFileName
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sFileType
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sMoTa
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sMoTa_EN
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sKichThuoc
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sTrangThai
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sTrangThai_EN
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sFile_Status
            row.Cells.Add(C1)

            ' Unlike the queue grid, the stripe here is chosen from row 0, not from the last row.
            If dgv.RowCount > 0 Then
                If dgv.Rows(0).DefaultCellStyle.BackColor = System.Drawing.Color.LemonChiffon Then
                    row.DefaultCellStyle.BackColor = System.Drawing.Color.White
                Else
                    row.DefaultCellStyle.BackColor = System.Drawing.Color.LemonChiffon
                End If
            End If

            ' The error style is set after the stripe, so an error row keeps its alternating
            ' background and changes only the font and its colour.
            If isRowError Then
                row.DefaultCellStyle.ForeColor = System.Drawing.Color.Red
                row.DefaultCellStyle.Font = New System.Drawing.Font("Arial", 8, FontStyle.Bold)
            End If

            ' Inserts through subInsertRowGrid instead of subAddRowGrid, which explains why the
            ' neighbouring row is read at index 0.
            subInsertRowGrid(dgv, row)

        Catch ex As Exception
            subWriteLog("mdlCommon.subAddRow2FileReceive", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a row for files still required from the other side: seven text cells and no checkbox.
    ''' It uses the same row-0 striping and error styling as subAddRow2FileReceive.
    ''' </summary>
    Public Sub subAddRow2FileRequireReceive(ByVal dgv As DataGridView, ByVal sFileName As String, ByVal sFileType As String, ByVal sMoTa As String, ByVal sMoTa_EN As String, ByVal sKichThuoc As String, ByVal sTrangThai As String, ByVal sTrangThai_EN As String, Optional ByVal isRowError As Boolean = False)
        Try
            Dim row As New DataGridViewRow
            Dim C1 As DataGridViewCell

            ' The first cell is the file name; the target grid must not start with a checkbox
            ' column.
            C1 = New DataGridViewTextBoxCell
            C1.Value = sFileName
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sFileType
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sMoTa
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sMoTa_EN
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sKichThuoc
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sTrangThai
            row.Cells.Add(C1)

            C1 = New DataGridViewTextBoxCell
            C1.Value = sTrangThai_EN
            row.Cells.Add(C1)

            ' The colour alternates against row 0, in the same way as the received-file grid.
            If dgv.RowCount > 0 Then
                If dgv.Rows(0).DefaultCellStyle.BackColor = System.Drawing.Color.LemonChiffon Then
                    row.DefaultCellStyle.BackColor = System.Drawing.Color.White
                Else
                    row.DefaultCellStyle.BackColor = System.Drawing.Color.LemonChiffon
                End If
            End If

            If isRowError Then
                row.DefaultCellStyle.ForeColor = System.Drawing.Color.Red
                row.DefaultCellStyle.Font = New System.Drawing.Font("Arial", 8, FontStyle.Bold)
            End If

            subInsertRowGrid(dgv, row)

        Catch ex As Exception
            subWriteLog("subAddRow2FileRequireReceive", ex.ToString)
        End Try
    End Sub
#End Region
#Region "sub function copy file"
    ''' <summary>
    ''' Copies a file into a subfolder of sProcessDir named after characters 7 to 14 of the file
    ''' name, creating that folder when needed. Returns True on success; on failure it logs the
    ''' error and returns False.
    ''' </summary>
    Public Function fcnCopyFile(ByVal sFileName As String, ByVal sProcessDir As String) As Boolean
        Try
            Dim f As New FileInfo(sFileName)
            ' Resets the source file's attributes to Normal before copying, which clears read-only
            ' and hidden flags on the source itself.
            f.Attributes = IO.FileAttributes.Normal
            ' For example, a file named AAAAAA12345678.txt goes to sProcessDir\12345678. A name of
            ' six characters or fewer gives an empty folder part.
            Dim sPath As String = sProcessDir & "\" & Mid(f.Name, 7, 8)
            If Not Directory.Exists(sPath) Then
                Directory.CreateDirectory(sPath)
            End If
            ' Deletes an existing target even though CopyTo below is also told to overwrite.
            If File.Exists(sPath & "\" & f.Name) Then
                File.Delete(sPath & "\" & f.Name)
            End If
            ' The source is left in place; removing it is left to the caller, for instance through
            ' fcnDeleteFile.
            f.CopyTo(sPath & "\" & f.Name, True)
            Return True
        Catch ex As Exception
            subWriteLog("mdlCommon.fcnCopyFile", ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same as fcnCopyFile, except the subfolder is named after gTRX_DATE rather than part of the
    ''' file name. gTRX_DATE is set by subGetBankInfo, so that must run first.
    ''' </summary>
    Public Function fcnCopyFile2(ByVal sFileName As String, ByVal sProcessDir As String) As Boolean
        Try
            Dim f As New FileInfo(sFileName)
            f.Attributes = IO.FileAttributes.Normal
            ' If gTRX_DATE is still empty, the path becomes sProcessDir followed by a bare
            ' separator.
            Dim sPath As String = sProcessDir & "\" & gTRX_DATE
            If Not Directory.Exists(sPath) Then
                Directory.CreateDirectory(sPath)
            End If
            If File.Exists(sPath & "\" & f.Name) Then
                File.Delete(sPath & "\" & f.Name)
            End If
            f.CopyTo(sPath & "\" & f.Name, True)
            Return True
        Catch ex As Exception
            subWriteLog("mdlCommon.fcnCopyFile2", ex.Message)
            Return False
        End Try
    End Function
#End Region
#Region "sub Delete file from Window"
    ''' <summary>
    ''' Returns True when the file is gone afterwards, including when it never existed. Returns
    ''' False, with a log entry, only when the delete throws.
    ''' </summary>
    Public Function fcnDeleteFile(ByVal sFileName As String) As Boolean
        Try
            ' The existence check makes deleting a missing file a success, not an error.
            If File.Exists(sFileName) Then
                File.Delete(sFileName)
            End If
            Return True
        Catch ex As Exception
            subWriteLog("mdlCommon.fcnDeleteFile", ex.Message)
            Return False
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Records which update components a version folder contains, as five flags written to
    ''' VERSION_UPDATE_INFO in tblENV_CONTROL. The statement is committed at once, and its result is
    ''' not checked.
    ''' </summary>
    Public Sub subCheckVersionContain(ByVal dirVersion As String, ByVal objDAL As DBTools.DAL)
        Dim strSQL As String = ""
        Dim str As String = ""
        Dim strVersionContain As String = ""

        ' The three DirectoryInfo objects start on the same path; dirData and dirScript are
        ' replaced by the loop variables below.
        Dim dirVersionContain As New IO.DirectoryInfo(dirVersion)
        Dim dirData As New IO.DirectoryInfo(dirVersion)
        Dim dirScript As New IO.DirectoryInfo(dirVersion)

        If (objDAL.isConnected = False) Then objDAL.Connect()

        ' Collects the names of the immediate subfolders, plus the subfolders of SCRIPT, into one
        ' space-separated string; deeper levels are not examined.
        For Each dirData In dirVersionContain.GetDirectories
            str = str & dirData.Name & " "
            ' The comparison is case-sensitive, so only a folder named exactly SCRIPT has its
            ' children listed.
            If dirData.Name = "SCRIPT" Then
                For Each dirScript In dirData.GetDirectories
                    str = str & dirScript.Name & " "
                Next

            End If
        Next
        ' Each flag is 0 when the name is found and 1 when it is absent, in the order UPDATER,
        ' CIWEB, COM, CI_SCRIPT, GW_SCRIPT, separated by #. For example, folders UPDATER and
        ' SCRIPT\GW_SCRIPT give "0#1#1#1#0".
        If str.Contains("UPDATER") Then
            strVersionContain = "0#"
        Else
            strVersionContain = "1#"
        End If
        If str.Contains("CIWEB") Then
            strVersionContain = strVersionContain & "0#"
        Else
            strVersionContain = strVersionContain & "1#"
        End If
        ' The check is a substring test, so any folder name containing COM, such as COMMON, sets
        ' this flag to 0.
        If str.Contains("COM") Then
            strVersionContain = strVersionContain & "0#"
        Else
            strVersionContain = strVersionContain & "1#"
        End If

        If str.Contains("CI_SCRIPT") Then
            strVersionContain = strVersionContain & "0#"
        Else
            strVersionContain = strVersionContain & "1#"
        End If

        If str.Contains("GW_SCRIPT") Then
            strVersionContain = strVersionContain & "0"
        Else
            strVersionContain = strVersionContain & "1"
        End If

        ' Overwrites the existing row; if no VERSION_UPDATE_INFO row exists, nothing is inserted.
        strSQL = "UPDATE tblENV_CONTROL SET VALUE='" & strVersionContain & "' " & _
        " WHERE TYPE='VERSION_UPDATE_INFO'"

        objDAL.ExecNonQuery(strSQL, True)
    End Sub
    ''' <summary>
    ''' Runs the gateway script for the current database type inside transaction T1. It commits only
    ''' if every statement containing insert or update succeeded; otherwise it rolls back and
    ''' returns False.
    ''' </summary>
    Public Function Exec_Script_Gateway(ByVal objDAL As DBTools.DAL) As Boolean
        Exec_Script_Gateway = False
        Dim arExect As New ArrayList
        Dim i As Integer
        ' The script is read from gVERSION_DIR\<sPrefix + gDATE_NEW_VERSION +
        ' gNEW_VERSION>\SCRIPT\GW_SCRIPT\<DBType>, so those globals must be set first.
        ' fcnGetScript supplies one statement per array element.
        Dim strScript() As String = fcnGetScript(gVERSION_DIR & "\" & sPrefix & gDATE_NEW_VERSION & gNEW_VERSION & "\SCRIPT\GW_SCRIPT\" & objDAL.DBType)

        If (objDAL.isConnected = False) Then objDAL.Connect()
        ' Every statement below runs with commit set to False, so nothing is kept until the
        ' CommitTransaction call after the loop.
        objDAL.StartTransaction("T1")

        For i = 0 To strScript.Length - 1

            Dim exec As Boolean = False
            ' Classification is a case-insensitive substring test on the whole statement. Text
            ' such as a column named last_update therefore also counts as an update.
            exec = strScript(i).ToString.ToLower.Contains("insert") Or strScript(i).ToString.ToLower.Contains("update")
            If exec Then
                Exec_Script_Gateway = objDAL.ExecNonQuery(strScript(i), False)
                arExect.Add(Exec_Script_Gateway)
            Else

                ' Results of the other statements, such as DDL, are not recorded, so their
                ' failures do not cause a rollback.
                objDAL.ExecNonQueryRecord(strScript(i), False)
            End If

        Next

        ' For example, results True then False cause a rollback and return False. A script with no
        ' insert or update statements leaves the list empty, so it commits and returns True.
        If arExect.Contains(False) = True Then
            objDAL.RollbackTransaction("T1")
            Exec_Script_Gateway = False
        Else
            objDAL.CommitTransaction()
            Exec_Script_Gateway = True
        End If
        arExect = Nothing
    End Function

End Module
