' Loads the parsed parts of a received bank file (header line, content records, trailer line) into
' the database. fcnUpdateDataMsg turns the file name into a type code and sends the parts to the
' loader for that type. The two loaders defined here follow one pattern: write the content
' records, then record the header and trailer. The header and trailer writers replace any earlier
' row for the same file name and date by deleting it and then inserting. subUpdateFileStatus then
' writes the final status to tblFILE_LIST and moves the physical file to a folder chosen by that
' status. All SQL is built by concatenating strings, so text values pass through fcnSqlValue or
' have their quotes doubled inline.
Imports System.Data.SqlClient
Imports DBTools.DAL
Imports Common.mdlIBPS_Tux
Imports Common.CommonUsing
Imports FormCommon.FileXMLProcess
Imports FormCommon.SQLStringProcess
Imports System.IO
Imports System.Math
Imports IBPSCommunication.objFileStruct


Partial Public Class objCom
    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' SQL literal, for example
    ''' O'Neil becomes O''Neil. Nothing becomes an empty string, so the concatenation that follows
    ''' never receives a null.
    ''' </summary>
    Private Shared Function fcnSqlValue(ByVal sValue As String) As String
        If sValue Is Nothing Then Return ""
        Return sValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Loads a backup file whose name begins with RESULT. Each content line lists file names. For
    ''' each name, the status is looked up in tblFILE_LIST for the file's date and written into
    ''' TBLRECOVERY_DETAIL: an existing row is updated, otherwise a new row is inserted. All of
    ''' these statements and the trailer run in one transaction, T1, which is committed only when
    ''' every statement reports success.
    ''' </summary>
    Private Shared Function fcnUpdateFileResultBackUp2DB(ByVal strFileName As String, _
                                                    ByVal strHeaderFile As String, _
                                                    ByVal strTrailerFile As String, _
                                                    ByVal iContentFile() As String, _
                                                    ByVal strYear As String, _
                                                    ByVal objDAL As DBTools.DAL) As Boolean
        Dim flagResult As Boolean = False
        Try
            ' Collects the Boolean result of each statement so that one commit-or-rollback
            ' decision can be made after the last write.
            Dim fcnCommit As New ArrayList
            ' Empty content returns False before any connection or transaction is opened.
            If iContentFile.Length = 0 Then
                Return False
            End If
            If Not objDAL.isConnected Then objDAL.Connect()
            Dim Servcode As String

            Dim strContent_Code As String
            Dim RecordCount As Integer
            Dim sContent As String
            Dim SerialNo As String
            Dim strTrx As String
            Dim FileStatusCode As String
            Dim FileNameBU() As String
            ' The serial number comes from the first 8 characters of the first content line only.
            ' It is reused on every row this file inserts.
            SerialNo = Mid(iContentFile(0), 1, 8)
            ' Mid is 1-based, so this takes characters 7 to 14 of the file name. These are the
            ' eight characters that follow a six-character prefix such as RESULT.
            Dim TrxDate As String = Mid(strFileName, 7, 8)
            Servcode = ""
            strContent_Code = ""
            sContent = ""
            FileStatusCode = ""
            objDAL.StartTransaction("T1")
            ' Both tables are read once for the whole date. Each later existence check then runs
            ' against these in-memory snapshots instead of querying the database per name.
            Dim dttblFILE_LIST As DataTable = objDAL.ExecQuery("SELECT * FROM tblFILE_LIST WHERE TRX_DATE='" & fcnSqlValue(TrxDate) & "'", "tbl")
            Dim dttblRECOVERY_DETAIL As DataTable = objDAL.ExecQuery("SELECT * FROM tblRECOVERY_DETAIL WHERE TRX_DATE='" & fcnSqlValue(TrxDate) & "'", "tbl")
            Dim drCheck As DataRow = Nothing
            For i = 0 To iContentFile.Length - 1
                drCheck = Nothing
                ' A content line is laid out as characters 1 to 8 serial, 9 to 14 service code, 15
                ' to 22 record count, and then from 23 onward a run of 25-character file names. A
                ' non-numeric count makes CInt throw, and the Catch block then rolls back T1.
                Servcode = Mid(iContentFile(i), 9, 6)
                RecordCount = CInt(Mid(iContentFile(i), 15, 8))
                strContent_Code = Mid(iContentFile(i), 23)
                'Phan tich noi dung viet vao bang noi dung sao ke
                ReDim FileNameBU(RecordCount - 1)
                ' The names are cut at 1-based offsets j*25+1. A count of 3 reads offsets 1, 26
                ' and 51. A count of 0 gives an empty array, so the line contributes no rows.
                For j As Integer = 0 To RecordCount - 1
                    FileNameBU(j) = Mid(strContent_Code, j * 25 + 1, 25)
                    ' The code reads drCheck afterwards as the matched row. A name missing from
                    ' tblFILE_LIST is recorded with status "00".
                    If fcnIsExistRecordDatatable(dttblFILE_LIST, "TRX_FILE_NAME='" & fcnSqlValue(FileNameBU(j)) & "'", drCheck) Then
                        FileStatusCode = drCheck.Item("FILE_STATUS").ToString()
                    Else
                        FileStatusCode = "00"
                    End If

                    ' The recovery snapshot was taken before any inserts and is not reloaded. A
                    ' name that appears twice in the same file therefore takes the insert branch
                    ' both times.
                    If fcnIsExistRecordDatatable(dttblRECOVERY_DETAIL, "FILE_NAME='" & fcnSqlValue(FileNameBU(j)) & "'", drCheck) Then
                        strTrx = "UPDATE TBLRECOVERY_DETAIL SET FILE_STATUS='" & fcnSqlValue(FileStatusCode) & "' WHERE FILE_NAME='" & fcnSqlValue(FileNameBU(j)) & "' "
                        ' The second argument is False, the same flag the header and trailer
                        ' writers expose as flagCommit. The update therefore stays inside T1 until
                        ' the final decision.
                        flagResult = objDAL.ExecNonQuery(strTrx, False)
                        fcnCommit.Add(flagResult)

                    Else
                        'Luu thanh thong tin chung tu
                        strTrx = "INSERT INTO TBLRECOVERY_DETAIL(SERIAL_NO,TRX_DATE,FILE_TYPE,FILE_COUNT,FILE_NAME,FILE_STATUS) " & _
                                    " VALUES('" & fcnSqlValue(SerialNo) & "','" & fcnSqlValue(TrxDate) & "','" & fcnSqlValue(Servcode) & "','" & RecordCount.ToString() & "','" & fcnSqlValue(FileNameBU(j)) & "','" & fcnSqlValue(FileStatusCode) & "')"
                        ' An inserted row stores the service code as FILE_TYPE and the line's
                        ' total name count as FILE_COUNT. Every name from the same line gets the
                        ' same FILE_COUNT.
                        flagResult = objDAL.ExecNonQuery(strTrx, False)
                        fcnCommit.Add(flagResult)

                    End If
                Next
            Next
            ' The trailer is written with the same DAL and without committing, so it joins T1. A
            ' trailer failure therefore rolls back every detail row as well.
            flagResult = fcnUpdateTrailerFile(strTrailerFile, objDAL, False)
            fcnCommit.Add(flagResult)
            ' A single False anywhere undoes all updates, inserts and the trailer. Nothing from
            ' this file is kept partially.
            If fcnCommit.Contains(False) Then
                objDAL.RollbackTransaction("T1")
                flagResult = False
            Else
                objDAL.CommitTransaction()
                flagResult = True
            End If
            fcnCommit.Clear()
            Return flagResult
        Catch ex As Exception
            ' An exception from parsing or SQL undoes everything written so far in T1 and makes
            ' the method report False.
            objDAL.RollbackTransaction("T1")
            subWriteLog("objCom.fcnUpdateDataFileBackUp2DB", strFileName, ex.Message)
            flagResult = False
        End Try
        Return flagResult
    End Function
    ''' <summary>
    ''' Loads an MLNS file. The service code and target table are derived from characters 9 to 14 of
    ''' the first record, and the two field layouts are loaded. The header is written, then each
    ''' record either refreshes an existing TBLVST_ADD row or inserts a new one built field by field
    ''' from the layout. Each record commits in its own transaction. Header and trailer go through
    ''' clsDALUpdateHeaderTrailerFile with immediate commit, so they persist independently of the
    ''' record transactions.
    ''' </summary>
    Private Shared Function fcnUpdateMLNSFile2DB(ByVal strFileName As String, _
                                   ByVal strHeaderFile As String, _
                                   ByVal strTrailerFile As String, _
                                   ByVal iContentFile() As String, _
                                   ByVal strYear As String, _
                                   ByVal objDAL As DBTools.DAL) As Boolean

        ' Empty content returns False without touching the database.
        If iContentFile.Length < 1 Then
            Return False
        Else
            Dim servCode As String = ""
            Dim serial_no As String = ""
            Dim o_ci_id As String = ""
            Dim trx_date As String = ""

            Dim cont_code As String = ""

            Dim MSG_TYPE As String = ""
            Dim TableName As String

            Dim lstSQL As New ArrayList
            Dim flagCommit As Boolean = True
            Dim KEY_TYPE As String = "I"
            ' One yyyyMMddHHmmss timestamp is taken per file. Every record updated or inserted by
            ' this call gets the same BALANCE_TIME.
            Dim DATE_TIME As String = Now.ToString("yyyyMMddHHmmss")


            If Not objDAL.isConnected Then objDAL.Connect()

            ' Substring is 0-based, so (8, 6) covers characters 9 to 14. This runs before the Try
            ' block: a first line shorter than 14 characters throws to fcnUpdateDataMsg, which
            ' logs it and returns False.
            serial_no = iContentFile(0).Substring(8, 6)
            servCode = fcnGetServ_Code2(serial_no)
            If servCode Is Nothing Then
                subWriteLog("fcnUpdateMLNSFile2DB ERR:", "Khong lay duoc SERV_CODE lay cau truc du lieu ")
                Return False
            End If
            TableName = fcnGetTable_Name2(serial_no, strFileName)
            If TableName Is Nothing Then
                subWriteLog("fcnUpdateMLNSFile2DB ERR:", "Khong lay duoc ten bang lay cau truc du lieu ")
                Return False
            End If

            Dim lstFieldName_IBPS As New List(Of clsField)
            Dim lstFieldName_Bank As New List(Of clsField)
            ' The list arguments are filled here. lstFieldName_IBPS, loaded by service code,
            ' drives how each record is cut into fields. lstFieldName_Bank, loaded by table name,
            ' is combined with it to build the insert column set.
            Dim _Banklen As Object = fcn_GetFieldName(servCode, lstFieldName_IBPS, objDAL)
            Dim _IBPSlen As Object = fcn_GetFieldName(TableName, lstFieldName_Bank, objDAL)


            Try
                'Tra file header ve ngan hang nhan
                If Not clsDALUpdateHeaderTrailerFile.isConnected Then clsDALUpdateHeaderTrailerFile.Connect()
                fcnUpdateHeaderFile(strHeaderFile, clsDALUpdateHeaderTrailerFile, True)
                For I As Integer = 0 To iContentFile.Length - 1
                    ' Each record opens its own T1 and commits it at the end of the iteration. If
                    ' a later record fails, the earlier records stay committed.
                    objDAL.StartTransaction("T1")
                    Dim order As New List(Of clsField)
                    ' order holds the fields that may become insert columns. A record field is
                    ' written only when its name appears here, and order also supplies the
                    ' MoneyField flag.
                    order = fcnOrderMsgByFile(lstFieldName_IBPS, lstFieldName_Bank)
                    'lay key tung cai de insert
                    Dim dem = 0
                    Dim icount_s = 0
                    ' Walks the layout while accumulating offsets: sizes 8, 6, 8 give offsets 0,
                    ' 8, 14. The loop stops once all five key fields are found. A field missing
                    ' from the layout keeps the value left by the previous record, because these
                    ' variables live outside the record loop.
                    For Each fname As clsField In lstFieldName_IBPS
                        If fname.FieldName.ToUpper = "SERIAL_NO" Then

                            serial_no = iContentFile(I).Substring(icount_s, fname.FieldSize).Trim()
                            dem = dem + 1
                        ElseIf fname.FieldName.ToUpper = "O_CI_ID" Then
                            o_ci_id = iContentFile(I).Substring(icount_s, fname.FieldSize).Trim()
                            dem = dem + 1

                        ElseIf fname.FieldName.ToUpper = "TRX_DATE" Then
                            trx_date = iContentFile(I).Substring(icount_s, fname.FieldSize).Trim()
                            dem = dem + 1
                        ElseIf fname.FieldName.ToUpper = "TRX_TYPE_ORG" Then
                            MSG_TYPE = iContentFile(I).Substring(icount_s, fname.FieldSize).Trim()
                            dem = dem + 1
                        ElseIf fname.FieldName.ToUpper = "CONTENT_EX" Then
                            cont_code = iContentFile(I).Substring(icount_s, fname.FieldSize).Trim()
                            dem = dem + 1
                        End If
                        icount_s = icount_s + fname.FieldSize
                        If dem = 5 Then
                            Exit For
                        End If
                    Next

                    ' A row is matched on serial number, CI id, date and original transaction
                    ' type. strWhere is reused in the updates below, so they target exactly the
                    ' rows this query found.
                    Dim stSQLUpdate = "select MSG_KEY from TBLVST_ADD "
                    Dim strWhere As String = " where SERIAL_NO='" & fcnSqlValue(serial_no) & "' and O_CI_ID='" & _
                    fcnSqlValue(o_ci_id) & "' and TRX_DATE='" & fcnSqlValue(trx_date) & "' and TRX_TYPE_ORG='" & fcnSqlValue(MSG_TYPE) & "'"
                    stSQLUpdate = stSQLUpdate & strWhere
                    Dim mno As String = ""
                    Dim status As String = ""
                    Dim sDesc As String = ""
                    Dim msgStatus As String = ""
                    Dim sql As String
                    TableName = "TBLTRANSACTIONMSG_ORG"
                    ' Existing row: if a matching transaction in TBLTRANSACTIONMSG_ORG has mno "1"
                    ' and a status other than "13", the row is left untouched. In every other case
                    ' CONTENT_EX, BALANCE_TIME and TRX_FILE_NAME are refreshed. No existing row
                    ' leads to a full insert.
                    If fcnExistMLNS(stSQLUpdate, msgStatus, objDAL) Then
                        If fcnExist_Trx(TableName, o_ci_id, serial_no, trx_date, mno, objDAL, status, sDesc) Then
                            ' No statement runs on this branch. flagCommit becomes True and
                            ' nothing is added to lstSQL, so this record cannot make the file
                            ' fail.
                            If mno = "1" And status <> "13" Then
                                flagCommit = True
                            Else
                                'Update msg
                                sql = "update TBLVST_ADD set CONTENT_EX='" & fcnSqlValue(cont_code) & "', BALANCE_TIME='" & DATE_TIME & "', TRX_FILE_NAME='" & fcnSqlValue(strFileName) & "'" & strWhere
                                flagCommit = objDAL.ExecNonQuery(sql, False)
                                lstSQL.Add(flagCommit)
                            End If
                        Else
                            'Update msg
                            sql = "update TBLVST_ADD set CONTENT_EX='" & fcnSqlValue(cont_code) & "', BALANCE_TIME='" & DATE_TIME & "', TRX_FILE_NAME='" & fcnSqlValue(strFileName) & "'" & strWhere
                            flagCommit = objDAL.ExecNonQuery(sql, False)
                            lstSQL.Add(flagCommit)
                        End If
                    Else
                        Dim columnName As String = ""
                        Dim columnValue As String = ""
                        Dim k As Integer = 0

                        ' k tracks the running offset over the full layout, so fields that are
                        ' skipped still advance the position of the next field.
                        For Each fname As clsField In lstFieldName_IBPS
                            Dim sValue As String = iContentFile(I).Substring(k, fname.FieldSize)
                            For Each field As clsField In order
                                If field.FieldName = fname.FieldName Then
                                    ' Money fields drop their last two characters before
                                    ' conversion. "000012345600" becomes "0000123456" and then
                                    ' Decimal 123456. IndexOf is 0-based while Mid is 1-based, so
                                    ' Mid(s, IndexOf("-")+1) starts at the minus sign: "0000-123"
                                    ' becomes "-123", then -123. Non-numeric text makes Convert
                                    ' throw, which rolls the record back.
                                    If field.MoneyField = "T" Then
                                        'Cắt bỏ 2 số cuối
                                        sValue = sValue.Substring(0, sValue.Length - 2)
                                        If sValue.Contains("-") Then sValue = Mid(sValue, sValue.IndexOf("-") + 1)
                                        Dim valuenumber As Decimal = Convert.ToDecimal(sValue)
                                        sValue = valuenumber.ToString()
                                    End If
                                    ' Quotes are doubled inline here rather than through
                                    ' fcnSqlValue. The value is trimmed first, so padding in
                                    ' fixed-width fields is not stored.
                                    sValue = sValue.Trim.Replace("'", "''")
                                    columnName = columnName & "," & field.FieldName
                                    'Neu SQL
                                    If Common.CommonUsing.DBType.ToUpper = "SQL" Then
                                        columnValue = columnValue & ",N'" & sValue & "'"
                                    Else
                                        columnValue = columnValue & ",'" & sValue & "'"
                                    End If
                                    Exit For
                                End If
                            Next
                            k = k + fname.FieldSize
                        Next
                        ' Columns run MSG_KEY, then the matched layout fields in layout order,
                        ' then TRX_FILE_NAME and BALANCE_TIME. columnValue is built in the same
                        ' order, so both lists line up.
                        columnName = "(MSG_KEY" & columnName & ",TRX_FILE_NAME,BALANCE_TIME)"
                        ' The key is built from type "I", the service code and the last two digits
                        ' of the four-digit year string. For example, "yyyy" contributes "yy".
                        Dim stKEY As String = fcnCreateKey(KEY_TYPE, servCode, strYear.Substring(2, 2), objDAL, False)
                        columnValue = "('" & stKEY & "'" & columnValue & ",'" & fcnSqlValue(strFileName) & "','" & DATE_TIME & "')"
                        TableName = "TBLVST_ADD"

                        sql = "INSERT INTO " & TableName & columnName & " VALUES " & columnValue
                        ' The finished statement is passed through ibps_StringToUTF8 before
                        ' execution, so the whole SQL text, not just the values, is converted.
                        sql = ibps_StringToUTF8(sql)
                        flagCommit = objDAL.ExecNonQuery(sql, False)
                        lstSQL.Add(flagCommit)

                    End If

                    ' The record's transaction is committed whatever its statement returned. Its
                    ' success is reflected only in lstSQL.
                    objDAL.CommitTransaction()
                Next
                'Update file Trailer
                fcnUpdateTrailerFile(strTrailerFile, clsDALUpdateHeaderTrailerFile, True)
                ' Any False in lstSQL makes the file report failure, even though the records that
                ' succeeded are already committed.
                lstSQL.Add(flagCommit)

                If lstSQL.Contains(False) Then
                    Return False
                Else
                    Return True
                End If
            Catch ex As Exception
                ' Only the record in progress is rolled back. Earlier records, the header and any
                ' trailer already written stay in the database.
                objDAL.RollbackTransaction("T1")
                subWriteLog("fcnUpdateMLNSFile2DB Exception:", strFileName, ex.Message)
                Return False
            End Try
        End If
    End Function


    ''' <summary>
    ''' Header layout, 1-based: 1–2 record style, 3–10 sequence, 11–22 branch, 23–30 CI id, 31–55
    ''' file name, 56–63 date, 64–71 record count. Every field is trimmed, and the branch is parsed
    ''' but not stored. The row for the same file name and date is deleted before inserting, so
    ''' reprocessing a file replaces its header. True is returned whatever the two statements
    ''' report. Only an exception gives False.
    ''' </summary>
    Private Shared Function fcnUpdateHeaderFile(ByVal iHeaderFile As String, _
                                               ByVal objDAL As DBTools.DAL, _
                                               Optional ByVal flagCommit As Boolean = False) As Boolean
        Dim flagResult As Boolean
        Try
            flagResult = False
            Dim RECORD_STYLE As String = Mid(iHeaderFile, 1, 2).Trim
            Dim SEQUECE As String = Mid(iHeaderFile, 3, 8).Trim
            Dim BRANCH_ID As String = Mid(iHeaderFile, 11, 12).Trim
            Dim CI_ID As String = Mid(iHeaderFile, 23, 8).Trim
            Dim TRX_FILE_NAME As String = Mid(iHeaderFile, 31, 25).Trim
            Dim TRX_DATE As String = Mid(iHeaderFile, 56, 8).Trim
            Dim RECORD_COUNT As String = Mid(iHeaderFile, 64, 8).Trim
            Dim strSQL As String = "DELETE FROM TBLHEADERFILE WHERE TRX_FILE_NAME='" & fcnSqlValue(TRX_FILE_NAME) & "' and TRX_DATE='" & fcnSqlValue(TRX_DATE) & "'"
            flagResult = objDAL.ExecNonQuery(strSQL, flagCommit)
            'Tao du lieu ghi vao CSDL
            strSQL = "INSERT INTO TBLHEADERFILE( CI_ID, TRX_FILE_NAME, RECORD_STYLE, " & _
                                    " SEQUECE, RECORD_COUNT, TRX_DATE) " & _
                     " VALUES('" & fcnSqlValue(CI_ID) & "','" & fcnSqlValue(TRX_FILE_NAME) & "','" & fcnSqlValue(RECORD_STYLE) & "','" & _
                                    fcnSqlValue(SEQUECE) & "','" & fcnSqlValue(RECORD_COUNT) & "','" & fcnSqlValue(TRX_DATE) & "')"
            flagResult = objDAL.ExecNonQuery(strSQL, flagCommit)

            Return True
        Catch ex As Exception
            subWriteLog("objCom.fcnUpdateHeaderFile Exception", iHeaderFile, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same fixed-width layout and delete-then-insert replacement as the header. The record count
    ''' is normalised through Int64 and then Int32, so "00000042" is stored as "42". Eight digits at
    ''' most fit in Int32. A non-numeric count is logged and stored as an empty string. The
    ''' statements' results are ignored: True unless an exception occurs.
    ''' </summary>
    Private Shared Function fcnUpdateTrailerFile(ByVal iTrailerFile As String, _
                                               ByVal objDAL As DBTools.DAL, _
                                               Optional ByVal flagCommit As Boolean = False) As Boolean
        Dim RECORD_STYLE As String = ""
        Dim SEQUECE As String = ""
        Dim BRANCH_ID As String = ""
        Dim CI_ID As String = ""
        Dim TRX_FILE_NAME As String = ""
        Dim RECORD_COUNT As String = ""
        Dim strSQL As String = ""
        Dim TRX_DATE As String = ""
        Try
            RECORD_STYLE = Mid(iTrailerFile, 1, 2).Trim
            SEQUECE = Mid(iTrailerFile, 3, 8).Trim
            BRANCH_ID = Mid(iTrailerFile, 11, 12).Trim
            CI_ID = Mid(iTrailerFile, 23, 8).Trim
            TRX_FILE_NAME = Mid(iTrailerFile, 31, 25).Trim
            TRX_DATE = Mid(iTrailerFile, 56, 8).Trim
            If IsNumeric(Mid(iTrailerFile, 64, 8).Trim) Then
                Dim sNumSend As Int32 = CInt(Convert.ToInt64(Mid(iTrailerFile, 64, 8).Trim))
                RECORD_COUNT = sNumSend.ToString
            Else : subWriteLog("objCom.fcnUpdateTrailerFile", Mid(iTrailerFile, 64, 8))
            End If
            strSQL = "DELETE FROM TBLTRAILERFILE WHERE TRX_FILE_NAME='" & fcnSqlValue(TRX_FILE_NAME) & "' and TRX_DATE='" & fcnSqlValue(TRX_DATE) & "'"
            objDAL.ExecNonQuery(strSQL, flagCommit)
            strSQL = "INSERT INTO TBLTRAILERFILE(CI_ID, TRX_FILE_NAME, RECORD_STYLE, " & _
                                            " SEQUECE, RECORD_COUNT,TRX_DATE) " & _
                                    " VALUES('" & fcnSqlValue(CI_ID) & "','" & fcnSqlValue(TRX_FILE_NAME) & "','" & _
                                                            fcnSqlValue(RECORD_STYLE) & "','" & _
                                                            fcnSqlValue(SEQUECE) & "','" & _
                                                            fcnSqlValue(RECORD_COUNT) & "','" & fcnSqlValue(TRX_DATE) & "')"
            objDAL.ExecNonQuery(strSQL, flagCommit)

            Return True
        Catch ex As Exception
            subWriteLog("objCom.fcnUpdateTrailerFile", iTrailerFile, ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Stores the final status, count and success flag in tblFILE_LIST, committed immediately. The
    ''' same sFILE_NAME string serves as the TRX_FILE_NAME key and as the path of the file to move.
    ''' Status "01" goes to the processing folder, "02" to the error folder's DECRYPT subfolder,
    ''' "03" to its UPDATE subfolder. Any other status leaves the destination empty.
    ''' </summary>
    Public Sub subUpdateFileStatus(ByVal sFILE_NAME As String, ByVal sFILE_UPDATE_SUCC As String, ByVal sFILE_RECORD_COUNT As String, ByVal sFILE_STATUS As String, ByVal objDAL As DBTools.DAL)
        Dim sql As String
        Dim flagUpdateSQL As String
        Dim strDescFile As String = ""
        Dim fiBANK_FILE As New FileInfo(sFILE_NAME)

        sql = "UPDATE tblFILE_LIST SET UPDATE_SUCC='" & fcnSqlValue(sFILE_UPDATE_SUCC) & "',FILE_STATUS='" & fcnSqlValue(sFILE_STATUS) & "', RECORD_COUNT='" & fcnSqlValue(sFILE_RECORD_COUNT) & "' WHERE TRX_FILE_NAME='" & fcnSqlValue(sFILE_NAME) & "'"
        If Not objDAL.isConnected Then objDAL.Connect()
        flagUpdateSQL = objDAL.ExecNonQuery(sql, True)
        Select Case sFILE_STATUS
            Case "01" 'Good file
                strDescFile = gFileProcessDir
            Case "02" 'File Loi Giai ma
                strDescFile = gFileErrorProcessDir & "\DECRYPT"
            Case "03" 'File Loi Du lieu
                strDescFile = gFileErrorProcessDir & "\UPDATE"
        End Select

        ' The original is deleted only when the copy reports success, so a failed copy leaves the
        ' file where it was.
        If fcnCopyFile(fiBANK_FILE.FullName, strDescFile) Then
            fiBANK_FILE.Delete()
        End If
    End Sub

    ''' <summary>
    ''' Looks up the type code of the file from its name and sends header, content and trailer to
    ''' the matching loader on the shared clsDALUpdateFile connection. Each branch logs a failure
    ''' and returns that loader's result. The current year is passed as a four-digit string to the
    ''' loaders that take one.
    ''' </summary>
    Public Shared Function fcnUpdateDataMsg(ByVal iFileName As String, _
                                        ByVal iHeaderFile As String, _
                                        ByVal iContentFile() As String, _
                                        ByVal iContentFile_SEQ() As String, _
                                        ByVal iTrailerFile As String, _
                                        ByRef bCreateMACSuccess As Boolean) As Boolean
        Try
            Dim fileFX As String = ""
            Dim fileCT As String = ""

            Dim strFileTypeBD As String = fcnGetDescriptionFile_Type(iFileName, fileFX, fileCT)
            If Not clsDALUpdateFile.isConnected Then clsDALUpdateFile.Connect()
            Select Case strFileTypeBD
                Case "01" 'File chung thu(Tra cuu giao dich ket qua)
                    ' bCreateMACSuccess is handed only to the type "01" loader. For every other
                    ' type its value stays as the caller set it.
                    Dim flagUpdateResult As Boolean = fcnUpdateDataFileTypeAllTrx2DB(iFileName, _
                                                                          iHeaderFile, _
                                                                          iTrailerFile, _
                                                                          iContentFile, _
                                                                          Now.Year.ToString, _
                                                                          clsDALUpdateFile, _
                                                                          bCreateMACSuccess)
                    If flagUpdateResult Then
                        Return True
                    Else
                        subWriteLog("TelvoTix.fcnUpdateDataFileTypeAllTrx2DB", iFileName, " Cap nhat file loi")
                        Return False
                    End If

                Case "02" 'File Gia tri thap
                    Dim flagUpdateResult As Boolean = fcnUpdateDataLowValue2DB2(iFileName, _
                                                                          iHeaderFile, _
                                                                          iTrailerFile, _
                                                                          iContentFile, _
                                                                          clsDALUpdateFile)
                    If flagUpdateResult Then
                        Return True
                    Else
                        subWriteLog("TelvoTix.fcnUpdateDataLowValue2DB2", iFileName, " Cap nhat file loi")
                        Return False
                    End If

                Case "03" 'File canh bao
                    Dim flagUpdateResult As Boolean = fcnUpdateDataWarningFile2DB(iFileName, _
                                                                                iHeaderFile, _
                                                                                iTrailerFile, _
                                                                                iContentFile, _
                                                                                Now.Year.ToString, _
                                                                                clsDALUpdateFile)
                    If flagUpdateResult Then
                        Return True
                    Else
                        subWriteLog("TelvoTix.fcnUpdateDataWarningFile2DB", iFileName, " Cap nhat file loi")
                        Return False
                    End If

                ' Types "04" and "06" share one loader, which receives the type code so it can
                ' tell them apart.
                Case "04", "06" 'File dong doi chieu 044 voi file ket qua giao dich VSDFF052
                    Dim flagUpdateResult As Boolean = fcnUpdateDataCompareFile0406(iFileName, _
                                                                                   iHeaderFile, _
                                                                                   iTrailerFile, _
                                                                                   strFileTypeBD, _
                                                                                   iContentFile, _
                                                                                   Now.Year.ToString, _
                                                                                   clsDALUpdateFile)
                    If flagUpdateResult Then
                        Return True
                    Else
                        subWriteLog("TelvoTix.fcnUpdateDataCompareFile0406", iFileName, " Cap nhat file loi")
                        Return False
                    End If

                Case "05" 'File dong doi chieu VSDFF051 voi IBPS
                    Dim flagUpdateResult As Boolean = fcnUpdateDataCompareFile05(iFileName, _
                                                                                   iHeaderFile, _
                                                                                   iTrailerFile, _
                                                                                   strFileTypeBD, _
                                                                                   iContentFile, _
                                                                                   Now.Year.ToString, _
                                                                                   clsDALUpdateFile)
                    If flagUpdateResult Then
                        Return True
                    Else
                        subWriteLog("TelvoTix.fcnUpdateDataCompareFile05", iFileName, " Cap nhat file loi")
                        Return False
                    End If

                Case "07" 'File sao luu du lieu
                    ' Within type "07", a name starting with RESULT, in any letter case, holds
                    ' lists of file names and uses the recovery loader above. Any other name goes
                    ' to the general backup loader.
                    If Mid(iFileName, 1, 6).ToUpper = "RESULT" Then
                        Dim flagUpdateResult As Boolean = fcnUpdateFileResultBackUp2DB(iFileName, _
                                                                                       iHeaderFile, _
                                                                                       iTrailerFile, _
                                                                                       iContentFile, _
                                                                                       Now.Year.ToString, _
                                                                                       clsDALUpdateFile)
                        If flagUpdateResult Then
                            Return True
                        Else
                            subWriteLog("TelvoTix.fcnUpdateFileResultBackUp2DB", iFileName, " Cap nhat file loi")
                            Return False
                        End If
                    Else
                        Dim flagUpdateResult As Boolean = fcnUpdateDataFileBackUp2DB(iFileName, _
                                                                                        iHeaderFile, _
                                                                                        iTrailerFile, _
                                                                                        iContentFile, _
                                                                                        Now.Year.ToString, _
                                                                                        clsDALUpdateFile)
                        If flagUpdateResult Then
                            Return True
                        Else
                            subWriteLog("TelvoTix.fcnUpdateDataFileBackUp2DB", iFileName, " Cap nhat file loi")
                            Return False
                        End If
                    End If

                Case "08"
                    Dim flagUpdateResult As Boolean = fcnUpdateDataSynchronus2DB(iFileName, _
                                                                                        iHeaderFile, _
                                                                                        iTrailerFile, _
                                                                                        iContentFile, _
                                                                                        Now.Year.ToString, _
                                                                                        clsDALUpdateFile)
                    If flagUpdateResult Then
                        Return True
                    Else
                        subWriteLog("TelvoTix.fcnUpdateDataSynchronus2DB", iFileName, " Cap nhat file loi")
                        Return False
                    End If

                ' Type "09" uses the MLNS loader above. That loader can throw on a short first
                ' record, and the Catch block here then logs it and returns False.
                Case "09"  'Nhan file MLNS
                    Dim flagUpdateResult As Boolean = fcnUpdateMLNSFile2DB(iFileName, _
                                                                            iHeaderFile, _
                                                                            iTrailerFile, _
                                                                            iContentFile, _
                                                                            Now.Year.ToString, _
                                                                            clsDALUpdateFile)
                    If flagUpdateResult Then
                        Return True
                    Else
                        subWriteLog("TelvoTix.fcnUpdateMLNSFile2DB", iFileName, " Cap nhat file loi")
                        Return False
                    End If

                ' An unrecognised type loads nothing and falls through to return True.
                Case Else
            End Select

            Return True
        Catch ex As Exception
            ' The full exception text, including the stack, is logged with the file name before
            ' returning False.
            subWriteLog("objCom.fcnUpdateDataMsg Exception", iFileName, ex.ToString)
            Return False
        End Try
    End Function

End Class
