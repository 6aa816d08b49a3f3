' Copies rows from a source table into a target table one row at a time. Each source row is read,
' optionally validated, stamped with fixed field values and mapped to a target row. It is then
' written back together with that target row inside a paired transaction on one or two DAL
' connections. The letter variant also recomputes a MAC on tblletter_msg after commit for
' transaction types 106002 and 206002. The ExecuteSQL writers are the delegates those copiers
' call: they turn a DataRow and a mode (0 skip, 1 insert, otherwise update) into SQL and return
' the affected-row count. Smaller helpers record file-processing status in TBLFILES_GTW and look
' up bank IDs, bank codes and service codes.
Option Strict Off
Option Explicit On

Imports CI
Imports Common.CommonUsing
Imports DBTools
Imports libFTPControl

Partial Public Class clsGWCITAD

    ''' <summary>
    ''' Arguments ending in 1 describe the source table and its connection, and those ending in 2
    ''' describe the target. Each row's source update and target write share one transaction named
    ''' T1; when objDAL1 and objDAL2 are the same object, it is started, committed and rolled back
    ''' once. Rows commit independently, so an exception on a later row leaves earlier rows
    ''' committed and ends the loop. sUpdateField1 and sUpdateField2 are upper-cased in place, so
    ''' the caller's arrays change.
    ''' </summary>
    Private Sub DB2DB_LETTER(ByVal sTableName1 As String, _
                                  ByVal sPrimarykey1() As String, _
                                  ByVal sWhere1 As String, _
                                  ByVal ValidateFunction1 As fcnIsvalidate, _
                                  ByVal sUpdateField1() As String, _
                                  ByVal sValue1() As String, _
                                  ByVal objDAL1 As DAL, _
                                  ByVal ExecuteSQLFunction1 As ExecuteSQLDelegate, _
                                  ByVal sTableName2 As String, _
                                  ByVal sPrimarykey2() As String, _
                                  ByVal sWhere2 As String, _
                                  ByVal ValidateFunction2 As fcnIsvalidate, _
                                  ByVal sUpdateField2() As String, _
                                  ByVal sValue2() As String, _
                                  ByVal objDAL2 As DAL, _
                                  ByVal ExecuteSQLFunction2 As ExecuteSQLDelegate, _
                                  ByVal MapType As MapTable, _
                                  ByVal mtType As MapTable.MapType, _
                                  ByVal objDALValidate As DAL)
        Dim iResult As Integer
        Dim bResult As Boolean = False
        Dim bResult2 As Boolean
        ' drResult starts as Nothing and is passed to Row2Row; the loop then uses drResult.Table,
        ' so a row must be in drResult after that call.
        Dim drSource, drResult, drExist As DataRow
        drResult = Nothing
        bResult2 = False
        Dim sErrorCode1 As String = ""
        Dim sErrorDescription1 As String = ""
        Try
            Dim dtSource As New DataTable
            dtSource = DB2Table(sTableName1, sWhere1, objDAL1)
            ' The writers build their SQL against dr.Table.TableName, so naming the loaded table
            ' here decides which table the source update targets.
            dtSource.TableName = sTableName1
            If dtSource.Rows.Count > 0 Then
                For n As Integer = 0 To dtSource.Rows.Count - 1
                    ' Pauses at least one millisecond before each row and again after it.
                    System.Threading.Thread.Sleep(1)
                    drSource = dtSource.Rows(n)
                    If ValidateFunction1 IsNot Nothing Then
                        sErrorCode1 = ""
                        sErrorDescription1 = ""
                        ' The error strings are cleared before each call so that a failure logs
                        ' only what the validator reported for this row.
                        bResult = ValidateFunction1(drSource, sErrorCode1, sErrorDescription1, objDAL1, objDALValidate)
                        If Not bResult Then
                            subWriteLog("DB2DB_LETTER Validate1", sErrorCode1, sErrorDescription1)
                        End If
                    Else
                        bResult = True
                    End If

                    ' Only validated rows receive the sValue1 overrides. A Nothing entry leaves
                    ' that column as read. sValue1 must be at least as long as sUpdateField1, or
                    ' the index throws and the exception path rolls back.
                    If bResult Then
                        'Update tra ve
                        If Not sUpdateField1 Is Nothing Then
                            For idx As Integer = 0 To sUpdateField1.Length - 1
                                sUpdateField1(idx) = sUpdateField1(idx).ToUpper
                                If Not sValue1(idx) Is Nothing Then
                                    drSource(sUpdateField1(idx)) = sValue1(idx)
                                End If
                            Next
                        End If
                    End If

                    ' The mode chosen below works like this: target row found and
                    ' ValidateFunction2 passes gives 2 (update); found and fails gives 0; not
                    ' found gives 1 (insert) here, whatever ValidateFunction2 returned.
                    If bResult Then
                        'Tao ban ghi 2
                        Row2Row(drSource, drResult, MapType, mtType)
                        ' Renaming the mapped row's table makes the writer build its SQL against
                        ' sTableName2 instead of the source table.
                        drResult.Table.TableName = sTableName2
                        If Not sUpdateField2 Is Nothing Then
                            For idx As Integer = 0 To sUpdateField2.Length - 1
                                sUpdateField2(idx) = sUpdateField2(idx).ToUpper
                                If Not sValue2(idx) Is Nothing Then
                                    drResult(sUpdateField2(idx)) = sValue2(idx)
                                End If
                            Next
                        End If
                        If ValidateFunction2 Is Nothing Then
                            bResult2 = True
                        Else
                            sErrorCode1 = ""
                            sErrorDescription1 = ""
                            bResult2 = ValidateFunction2(drResult, sErrorCode1, sErrorDescription1, objDAL2, objDALValidate)
                            If Not bResult2 Then
                                subWriteLog("DB2DB_LETTER Validate2", sErrorCode1, sErrorDescription1)
                            End If
                        End If
                        ' The existence check uses sPrimarykey2 on the target connection and alone
                        ' decides between update and insert.
                        drExist = subCheckExistedData(sTableName2, drResult, sPrimarykey2, objDAL2, "")

                        If Not drExist Is Nothing Then
                            If bResult2 Then
                                iResult = 2 'update
                            Else
                                ' With the ExecuteSQL writers in this file, mode 0 produces no SQL
                                ' and returns 0. That fails the > 0 test below, so the source
                                ' update is rolled back as well.
                                iResult = 0
                            End If
                        Else
                            iResult = 1 'insert
                        End If

                        If Not ValidateFunction1 Is Nothing Then
                            ValidateFunction1(drSource, sErrorCode1, sErrorDescription1, objDAL1, objDALValidate)
                        End If

                        ' The source row is always written in update mode (2) and before the
                        ' target row. The target write runs only if the source update affected at
                        ' least one row.
                        objDAL1.StartTransaction("T1")
                        If Not objDAL1 Is objDAL2 Then objDAL2.StartTransaction("T1")
                        If ExecuteSQLFunction1(drSource, sPrimarykey1, 2, sWhere1, objDAL1, sUpdateField1) > 0 Then
                            If ExecuteSQLFunction2(drResult, sPrimarykey2, iResult, sWhere2, objDAL2, sUpdateField2) > 0 Then
                                ' The target connection commits first, then the source; with a
                                ' shared connection only the single commit runs.
                                If Not objDAL2 Is objDAL1 Then objDAL2.CommitTransaction()
                                objDAL1.CommitTransaction()
                                ' OK, thi xem thu xem phai thu so phan hoi hay khong
                                If obj2String(drResult.Item("TRX_TYPE")) = "106002" Or obj2String(drResult.Item("TRX_TYPE")) = "206002" Then
                                    'Day la ban ghi 106002/206002
                                    Dim MSG_text_LETTER As String
                                    Dim query_LETTER As String = ""
                                    ' After both commits, a target row of type 106002 or 206002
                                    ' looks up its letter message by the LET_ originating CI,
                                    ' date, serial and type columns. Nothing more happens when no
                                    ' message is found.
                                    Dim drMsg_LETTER As DataRow = CheckLetterExist2dr(obj2String(drResult.Item("LET_O_CI_ID")), obj2String(drResult.Item("LET_TRX_DATE")), obj2String(drResult.Item("LET_SERIAL_NO")), obj2String(drResult.Item("LET_TRX_TYPE")))
                                    If drMsg_LETTER IsNot Nothing Then
                                        ' The MAC input is the message text built from MSG_KEY,
                                        ' followed by TRX_STATUS, PROCESS, APPR_IN_ID and
                                        ' APPR_IN_TIME. This is the same composition ExecuteSQLCI_
                                        ' uses for TBLTRANSACTIONMSG_ORG.
                                        MSG_text_LETTER = objCom.fcnMakeMessage(obj2String(drMsg_LETTER.Item("MSG_KEY")), objDAL2)
                                        MSG_text_LETTER = MSG_text_LETTER & obj2String(drMsg_LETTER.Item("TRX_STATUS")) & obj2String(drMsg_LETTER.Item("PROCESS")) & obj2String(drMsg_LETTER.Item("APPR_IN_ID")) & obj2String(drMsg_LETTER.Item("APPR_IN_TIME"))
                                        query_LETTER = "Update tblletter_msg set PROCESS = 10, MAC='" & objCom.fcnCreateMAC(MSG_text_LETTER) & "' where msg_key = '" & obj2String(drMsg_LETTER.Item("MSG_KEY")).Replace("'", "''") & "'"
                                        ' This update runs after the transaction has committed, so
                                        ' the row copy stays saved even if it fails. An exception
                                        ' here goes to the Catch, which logs it and rethrows.
                                        objDAL2.ExecNonQuery(query_LETTER, True)
                                    End If
                                End If
                            Else
                                ' Rollback mirrors the commit order: target connection first, then
                                ' the source if it is a different object.
                                objDAL2.RollbackTransaction("T1")
                                If Not objDAL2 Is objDAL1 Then objDAL1.RollbackTransaction("T1")
                            End If
                        Else
                            objDAL1.RollbackTransaction("T1")
                            If Not objDAL1 Is objDAL2 Then objDAL2.RollbackTransaction("T1")
                        End If
                    Else
                        ' A row that fails ValidateFunction1 is still written back in update mode.
                        ' It gets no sValue1 overrides and no target row, so only what the row
                        ' holds after validation is saved.
                        objDAL1.StartTransaction("T1")
                        If Not objDAL1 Is objDAL2 Then objDAL2.StartTransaction("T1")
                        If ExecuteSQLFunction1(drSource, sPrimarykey1, 2, sWhere1, objDAL1, sUpdateField1) > 0 Then
                            objDAL1.CommitTransaction()
                            If Not objDAL1 Is objDAL2 Then objDAL2.CommitTransaction()
                        Else
                            objDAL1.RollbackTransaction("T1")
                            If Not objDAL1 Is objDAL2 Then objDAL2.RollbackTransaction("T1")
                        End If
                    End If
                    System.Threading.Thread.Sleep(1)
                Next
            End If
        Catch ex As Exception
            ' Logs the error, rolls back the current row's transaction on both connections and
            ' rethrows, so the remaining source rows are not processed.
            subWriteLog("Dortalor-vv", "DB2DB_LETTER Exception", ex.Message)
            objDAL1.RollbackTransaction("T1")
            If Not objDAL1 Is objDAL2 Then objDAL2.RollbackTransaction("T1")
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as DB2DB_LETTER, but without the tblletter_msg MAC refresh after commit, and a
    ''' missing target row is not inserted when ValidateFunction2 failed.
    ''' </summary>
    Private Sub DB2DB_LETTERX2GW(ByVal sTableName1 As String, _
                                  ByVal sPrimarykey1() As String, _
                                  ByVal sWhere1 As String, _
                                  ByVal ValidateFunction1 As fcnIsvalidate, _
                                  ByVal sUpdateField1() As String, _
                                  ByVal sValue1() As String, _
                                  ByVal objDAL1 As DAL, _
                                  ByVal ExecuteSQLFunction1 As ExecuteSQLDelegate, _
                                  ByVal sTableName2 As String, _
                                  ByVal sPrimarykey2() As String, _
                                  ByVal sWhere2 As String, _
                                  ByVal ValidateFunction2 As fcnIsvalidate, _
                                  ByVal sUpdateField2() As String, _
                                  ByVal sValue2() As String, _
                                  ByVal objDAL2 As DAL, _
                                  ByVal ExecuteSQLFunction2 As ExecuteSQLDelegate, _
                                  ByVal MapType As MapTable, _
                                  ByVal mtType As MapTable.MapType, _
                                  ByVal objDALValidate As DAL)
        Dim iResult As Integer
        Dim bResult As Boolean = False
        Dim bResult2 As Boolean
        Dim drSource, drResult, drExist As DataRow
        drResult = Nothing
        bResult2 = False
        Dim sErrorCode1 As String = ""
        Dim sErrorDescription1 As String = ""
        Try
            Dim dtSource As New DataTable
            dtSource = DB2Table(sTableName1, sWhere1, objDAL1)
            dtSource.TableName = sTableName1
            If dtSource.Rows.Count > 0 Then
                For n As Integer = 0 To dtSource.Rows.Count - 1
                    System.Threading.Thread.Sleep(1)
                    drSource = dtSource.Rows(n)
                    If ValidateFunction1 IsNot Nothing Then
                        sErrorCode1 = ""
                        sErrorDescription1 = ""
                        bResult = ValidateFunction1(drSource, sErrorCode1, sErrorDescription1, objDAL1, objDALValidate)
                        If Not bResult Then
                            subWriteLog("DB2DB_LETTERX2GW Validate1", sErrorCode1, sErrorDescription1)
                        End If
                    Else
                        bResult = True
                    End If

                    If bResult Then
                        'Update tra ve
                        If Not sUpdateField1 Is Nothing Then
                            For idx As Integer = 0 To sUpdateField1.Length - 1
                                sUpdateField1(idx) = sUpdateField1(idx).ToUpper
                                If Not sValue1(idx) Is Nothing Then
                                    drSource(sUpdateField1(idx)) = sValue1(idx)
                                End If
                            Next
                        End If
                    End If

                    If bResult Then
                        'Tao ban ghi 2
                        Row2Row(drSource, drResult, MapType, mtType)
                        drResult.Table.TableName = sTableName2
                        If Not sUpdateField2 Is Nothing Then
                            For idx As Integer = 0 To sUpdateField2.Length - 1
                                sUpdateField2(idx) = sUpdateField2(idx).ToUpper
                                If Not sValue2(idx) Is Nothing Then
                                    drResult(sUpdateField2(idx)) = sValue2(idx)
                                End If
                            Next
                        End If
                        If ValidateFunction2 Is Nothing Then
                            bResult2 = True
                        Else
                            sErrorCode1 = ""
                            sErrorDescription1 = ""
                            bResult2 = ValidateFunction2(drResult, sErrorCode1, sErrorDescription1, objDAL2, objDALValidate)
                            If Not bResult2 Then
                                subWriteLog("DB2DB_LETTERX2GW Validate2", sErrorCode1, sErrorDescription1)
                            End If
                        End If
                        drExist = subCheckExistedData(sTableName2, drResult, sPrimarykey2, objDAL2, "")

                        If Not drExist Is Nothing Then
                            If bResult2 Then
                                iResult = 2 'update
                            Else
                                iResult = 0
                            End If
                        ElseIf bResult2 Then
                            iResult = 1 'insert
                        Else
                            ' Here a missing target row that failed ValidateFunction2 gets mode 0.
                            ' With the writers in this file that returns 0, so the source update
                            ' is rolled back too instead of being committed alone.
                            iResult = 0
                        End If

                        If Not ValidateFunction1 Is Nothing Then
                            ValidateFunction1(drSource, sErrorCode1, sErrorDescription1, objDAL1, objDALValidate)
                        End If

                        objDAL1.StartTransaction("T1")
                        If Not objDAL1 Is objDAL2 Then objDAL2.StartTransaction("T1")
                        ' Success needs both writers to return a positive count. Any other result,
                        ' including 0 from mode 0, rolls back both connections.
                        If ExecuteSQLFunction1(drSource, sPrimarykey1, 2, sWhere1, objDAL1, sUpdateField1) > 0 Then
                            If ExecuteSQLFunction2(drResult, sPrimarykey2, iResult, sWhere2, objDAL2, sUpdateField2) > 0 Then
                                If Not objDAL2 Is objDAL1 Then objDAL2.CommitTransaction()
                                objDAL1.CommitTransaction()
                            Else
                                objDAL2.RollbackTransaction("T1")
                                If Not objDAL2 Is objDAL1 Then objDAL1.RollbackTransaction("T1")
                            End If
                        Else
                            objDAL1.RollbackTransaction("T1")
                            If Not objDAL1 Is objDAL2 Then objDAL2.RollbackTransaction("T1")
                        End If
                    Else
                        ' As in DB2DB_LETTER, a source row failing ValidateFunction1 is updated on
                        ' its own, without the sValue1 overrides and with no target write.
                        objDAL1.StartTransaction("T1")
                        If Not objDAL1 Is objDAL2 Then objDAL2.StartTransaction("T1")
                        If ExecuteSQLFunction1(drSource, sPrimarykey1, 2, sWhere1, objDAL1, sUpdateField1) > 0 Then
                            objDAL1.CommitTransaction()
                            If Not objDAL1 Is objDAL2 Then objDAL2.CommitTransaction()
                        Else
                            objDAL1.RollbackTransaction("T1")
                            If Not objDAL1 Is objDAL2 Then objDAL2.RollbackTransaction("T1")
                        End If
                    End If
                    System.Threading.Thread.Sleep(1)
                Next
            End If
        Catch ex As Exception
            ' An exception ends the loop after rolling back only the current row; rows committed
            ' earlier in the loop stay committed.
            subWriteLog("Dortalor-vv", "DB2DB_LETTERX2GW Exception", ex.Message)
            objDAL1.RollbackTransaction("T1")
            If Not objDAL1 Is objDAL2 Then objDAL2.RollbackTransaction("T1")
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Upserts one row in TBLFILES_GTW keyed by file name, transaction date and processing time.
    ''' The file is looked for under pathOut\_TRX_DATE, and its creation time becomes CREATE_TIME.
    ''' The counts are Int16, so values above 32767 cannot be passed.
    ''' </summary>
    Private Function fcnWriteLogProcessResult(pathOut As String, objDAL As DAL, strFileName As String, strTrx_Date As String, strFile_Status As String, strFile_Type As String, Optional intTrx_Cnt As Int16 = 0, Optional intSucc_Cnt As Int16 = 0, Optional intErr_Cnt As Int16 = 0, Optional sFileError As String = "", Optional ProcessingTime As String = "") As Boolean
        Dim query As String = ""
        Try
            Dim strCreate_Time As String
            ' Creating pathOut\_TRX_DATE when it is missing means the folder exists afterwards
            ' even if the file itself does not.
            If System.IO.Directory.Exists(pathOut + "\" + _TRX_DATE) = False Then
                System.IO.Directory.CreateDirectory((pathOut + "\" + _TRX_DATE).Replace("\"c, System.IO.Path.DirectorySeparatorChar))
            End If
            ' The "HH" pattern is the 24-hour clock, so a file created at 15:04:05 is stored as
            ' ...150405.
            strCreate_Time = Format(System.IO.File.GetCreationTime(pathOut & "\" & _TRX_DATE & "\" & strFileName.Trim), "yyyyMMddHHmmss")
            ' For a file that does not exist, File.GetCreationTime returns a fixed placeholder
            ' time rather than throwing, so the row is still written. An empty ProcessingTime
            ' makes the key use the creation time, so repeated calls for the same file and date
            ' without ProcessingTime hit the same row.
            If ProcessingTime = "" Then ProcessingTime = strCreate_Time

            'check ton tai
            query = "SELECT * FROM TBLFILES_GTW WHERE FILE_NAME = '" & strFileName.Trim.Replace("'", "''") & "' and TRX_DATE = '" & strTrx_Date.Trim & "'  AND ProcessingTime = '" & ProcessingTime & "'"

            ' A row matching all three key parts is updated; otherwise a new row is inserted.
            If objDAL.ExecQuery(query, "tbl").Rows.Count > 0 Then

                ' An empty strFile_Status leaves the stored FILE_STATUS untouched; any other value
                ' overwrites it.
                If strFile_Status = "" Then 'Khong cap nhat truong FILE_STATUS trong truong hop nay

                    query = "UPDATE TBLFILES_GTW SET CREATE_TIME = '" & strCreate_Time.Trim &
                        "',FileErrorMsg = N'" & sFileError.Trim.Replace("'", "''") &
                        "',FILE_TYPE = '" & strFile_Type.Trim &
                        "',SUCC_CNT = " & intSucc_Cnt.ToString.Trim &
                        ",ERR_CNT = " & intErr_Cnt.ToString.Trim &
                        " WHERE  FILE_NAME = '" & strFileName.Trim.Replace("'", "''") &
                        "' and TRX_DATE = '" & strTrx_Date.Trim & "'  AND ProcessingTime = '" & ProcessingTime & "'"
                Else

                    query = "UPDATE TBLFILES_GTW SET CREATE_TIME = '" & strCreate_Time.Trim &
                         "',FileErrorMsg = N'" & sFileError.Trim.Replace("'", "''") &
                        "',FILE_STATUS = '" & strFile_Status.Trim &
                        "',FILE_TYPE = '" & strFile_Type.Trim &
                        "',SUCC_CNT = " & intSucc_Cnt.ToString.Trim &
                        ",ERR_CNT = " & intErr_Cnt.ToString.Trim &
                        " WHERE  FILE_NAME = '" & strFileName.Trim.Replace("'", "''") &
                        "' and TRX_DATE = '" & strTrx_Date.Trim & "'  AND ProcessingTime = '" & ProcessingTime & "'"
                End If

            Else 'insert
                ' Only the insert sets TRX_CNT; both update branches leave the stored TRX_CNT
                ' unchanged.
                query = "INSERT INTO TBLFILES_GTW (FILE_NAME,TRX_DATE,CREATE_TIME,FILE_STATUS,FILE_TYPE,TRX_CNT,SUCC_CNT,ERR_CNT,FileErrorMsg,ProcessingTime) VALUES ("
                query = query & "'" & strFileName.Trim.Replace("'", "''") & "','" & strTrx_Date.Trim & "','" & strCreate_Time.Trim & "','" & strFile_Status & "','" & strFile_Type & "',"
                query = query & "'" & intTrx_Cnt & "','" & intSucc_Cnt & "','" & intErr_Cnt & "','" & sFileError.Trim.Replace("'", "''") & "','" & ProcessingTime & "')"
            End If

            ' False is returned when ExecNonQuery reports False or an exception occurs.
            If objDAL.ExecNonQuery(query, True) Then
                Return True
            End If
        Catch ex As Exception
            ' Errors, including a failed directory creation or query, are logged and returned as
            ' False.
            subWriteLog("fcnWriteLogProcessResult Exception", ex.Message, fcnGetMessage("ErrfcnWriteLogProcessResult"))
            Return False
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Returns the CI_ID of the first used (USED='U') tblCI_List row whose CI_Code starts with
    ''' sbank_code. It returns an empty string when nothing matches or anything fails, including a
    ''' Nothing code. A connection is opened from C_CICONFIGFILE only when objDal is not supplied,
    ''' and only that one is disposed, so a caller's DAL stays open. Because the match is a prefix,
    ''' an empty code matches every used row and the first row returned wins.
    ''' </summary>
    Private Function BankCode2BankID(sbank_code As String, Optional objDal As DAL = Nothing) As String

        Dim bOwnDal As Boolean = False
        Try
            Dim dt As DataTable
            If objDal Is Nothing Then
                subConnectDB(C_CICONFIGFILE, objDal)
                bOwnDal = True
            End If

            dt = DB2Table("tblCI_List", "USED='U' and CI_Code like '" & sbank_code.Trim.Replace("'", "''") & "%'", objDal)
            If dt Is Nothing Then Return ""
            If dt.Rows.Count = 0 Then Return ""
            Return obj2String(dt.Rows(0)("CI_ID"))
        Catch ex As Exception
            Return ""
        Finally
            If bOwnDal AndAlso objDal IsNot Nothing Then objDal.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Inverse prefix lookup by CI_ID. There is no Catch here, so connection or query errors reach
    ''' the caller.
    ''' </summary>
    Private Function BankID2BankCode(sbank_ID As String) As String

        Dim dt As DataTable
        Dim objDal As DAL = Nothing

        Try
            ' A new connection is opened on every call and disposed in Finally, so this lookup
            ' never runs on a caller's connection or transaction.
            subConnectDB(C_CICONFIGFILE, objDal)

            ' An empty sbank_ID becomes the pattern '%', which matches every used row. With
            ' several matches, the first row's CI_CODE is returned.
            dt = DB2Table("tblCI_List", "USED='U' and CI_ID like '" & sbank_ID.Trim.Replace("'", "''") & "%'", objDal)
            If dt Is Nothing Then Return ""
            If dt.Rows.Count = 0 Then Return ""
            Return obj2String(dt.Rows(0)("CI_CODE"))
        Finally
            If Not objDal Is Nothing Then objDal.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Returns the trimmed SERV_CODE of the first TBLSERVICE_LIST row for the trimmed transaction
    ''' type, or an empty string when there is none. DataTable column lookup is case-insensitive, so
    ''' "Serv_code" finds SERV_CODE. Query errors are not caught here.
    ''' </summary>
    Public Function fcnGetServiceCode(objDAL As DAL, sTrx_Type As String) As String
        Dim sSQl As String
        Dim dt As DataTable
        Dim result As String = ""
        sSQl = "SELECT SERV_CODE FROM TBLSERVICE_LIST WHERE TRX_TYPE = '" & sTrx_Type.Trim.Replace("'", "''") & "'"
        dt = objDAL.ExecQuery(sSQl, "tbl")
        If dt.Rows.Count > 0 Then
            result = dt.Rows(0)("Serv_code").ToString.Trim
        End If
        Return result
    End Function

    ''' <summary>
    ''' Writer for the DB2DB copiers. Mode 0 does nothing and returns 0, 1 inserts, and any other
    ''' value updates by PK, sWhere and sUpdateFields, always against dr.Table.TableName. The
    ''' affected-row count is returned even when negative, and callers count only values above 0 as
    ''' success. SQL building sits outside the Try, so its errors propagate without being logged
    ''' here.
    ''' </summary>
    Private Function ExecuteSQL(dr As DataRow, PK() As String, iInsert As Integer, sWhere As String, objDAL As DAL, sUpdateFields() As String) As Integer
        Dim sSQL As String
        Dim iResult As Integer = 0
        If iInsert = 0 Then 'Ko lam gi
            Return 0
        ElseIf iInsert = 1 Then 'Insert
            sSQL = subDataRow2InsertSql(dr.Table.TableName, dr)
        Else
            sSQL = subDataRow2UpdateSql(dr.Table.TableName, dr, PK, sWhere, sUpdateFields)
        End If

        Try
            iResult = objDAL.ExecNonQueryRecord(sSQL, False)
            If iResult < 0 Then
                subWriteLog("ExecuteSQL ExecNonQueryRecord False:", sSQL)
            End If
            Return iResult
        Catch ex As Exception
            subWriteLog("ExecuteSQL", sSQL, ex.Message)
            ' Rethrowing lets the copier's Catch roll back the current row's transaction.
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Same modes and return values as ExecuteSQL, but SQL building sits inside the Try. Those
    ''' failures are logged too, with empty SQL text if building did not finish.
    ''' </summary>
    Private Function ExecuteSQL_LETTER(dr As DataRow, PK() As String, iInsert As Integer, sWhere As String, objDAL As DAL, sUpdateFields() As String) As Integer
        Dim sSQL As String = ""
        Dim iResult As Integer = 0
        Try
            If iInsert = 0 Then 'Ko lam gi
                Return 0
            ElseIf iInsert = 1 Then 'Insert
                sSQL = subDataRow2InsertSql(dr.Table.TableName, dr)
            Else
                sSQL = subDataRow2UpdateSql(dr.Table.TableName, dr, PK, sWhere, sUpdateFields)
            End If

            iResult = objDAL.ExecNonQueryRecord(sSQL, False)
            If iResult < 0 Then
                subWriteLog("ExecuteSQL_LETTER ExecNonQueryRecord False:", sSQL)
            End If
            Return iResult
        Catch ex As Exception
            subWriteLog("ExecuteSQL_LETTER", sSQL, ex.Message)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' On insert, this writer first gives the row a new MSG_KEY and SERIAL_NO and passes the serial
    ''' number to subUpdateSerialNo2TRX along with the row's RELATION_NO, bank code and TRX_DATE. It
    ''' then writes the row and recomputes the MAC for that MSG_KEY in TBLTRANSACTIONMSG_ORG. It
    ''' returns the affected-row count on success and -1 on any failure; exceptions are logged and
    ''' not rethrown.
    ''' </summary>
    Private Function ExecuteSQLCI_(dr As DataRow, PK() As String, iInsert As Integer, sWhere As String, objDAL As DAL, sUpdateFields() As String) As Integer

        Dim sSQL As String
        Dim iResult As Integer = 0
        Dim MSG_text, MAC As String

        Try
            If iInsert = 0 Then 'Ko lam gi
                Return 0
            ElseIf iInsert = 1 Then 'Insert
                ''buoc1: tao Serial_No
                dr.Item("MSG_KEY") = objCom.fcnCreateKey("O", fcnGetServiceCode(objDAL, dr.Item("Trx_Type")).ToString.Trim.Substring(0, 2).Trim, Now.Year.ToString.Substring(2, 2).Trim, objDAL, False)
                dr.Item("SERIAL_NO") = objCom.fcnCreateSerialNo(_TRX_DATE, objDAL, False)
                ' A blank key or serial returns -1 before the serial is passed on and before any
                ' insert SQL is built.
                If obj2String(dr.Item("MSG_KEY")).Trim = "" Or obj2String(dr.Item("SERIAL_NO")).Trim = "" Then
                    Return -1
                End If
                'goi cap nhat lai serial_no vao tran 202001
                subUpdateSerialNo2TRX(dr.Item("RELATION_NO"), BankID2BankCode(obj2String(dr.Item("O_CI_ID"))), dr.Item("TRX_DATE"), dr.Item("SERIAL_NO"))
                ' The key and serial assigned above become part of the inserted row, and the MAC
                ' lookup below uses that MSG_KEY.
                sSQL = subDataRow2InsertSql(dr.Table.TableName, dr)
            Else
                sSQL = subDataRow2UpdateSql(dr.Table.TableName, dr, PK, sWhere, sUpdateFields)
            End If

            iResult = objDAL.ExecNonQueryRecord(sSQL, False)
            If iResult < 0 Then
                subWriteLog("ExecuteSQLCI ExecNonQueryRecord False:", sSQL)
                ' A negative count returns -1 at once and skips the MAC update.
                Return -1
            End If

            ' tao MAC cho cac ban ghi de thoa man truong hop chuyen doi tu ban ghi proces sang ban ghi history

            'Khi tra ve ket qua 202001 thi can tao lai gia tri MAC cho TBLTRANSACTIONMSG_ORG
            MSG_text = objCom.fcnMakeMessage(obj2String(dr.Item("MSG_KEY")), objDAL)
            ' The MAC covers the message text plus status, process and approval fields, so it is
            ' recomputed after every insert or update of this row.
            MSG_text = MSG_text & obj2String(dr.Item("TRX_STATUS")) & obj2String(dr.Item("PROCESS")) & obj2String(dr.Item("APPR_IN_ID")) & obj2String(dr.Item("APPR_IN_TIME"))
            MAC = objCom.fcnCreateMAC(MSG_text)
            sSQL = "UPDATE TBLTRANSACTIONMSG_ORG SET MAC = '" & MAC & "' WHERE MSG_KEY = '" & obj2String(dr.Item("MSG_KEY")).Replace("'", "''") & "'"

            ' A zero count from the write still reaches this point and is returned as 0, which the
            ' copiers treat as failure.
            If objDAL.ExecNonQuery(sSQL, False) Then
                Return iResult
            Else
                subWriteLog("ExecuteSQLCI ExecNonQuery False:", sSQL)
                Return -1
            End If

        Catch ex As Exception
            ' The exception is logged but not rethrown. -1 is returned, so the caller rolls back
            ' the row.
            subWriteLog("ExecuteSQLCI Exception", iResult, ex.Message)
            Return -1
        End Try
        Return iResult
    End Function

End Class
