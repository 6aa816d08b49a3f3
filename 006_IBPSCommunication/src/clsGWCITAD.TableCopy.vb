' Copies rows from a source table into a target table, where source and target may use different
' DAL connections, with one transaction per row. Each method loads the source rows with DB2Table
' and checks each row with an optional source validator. It stamps fixed values into the row, maps
' it to a target row with Row2Row, and checks that row with an optional target validator. It then
' uses subCheckExistedData on the target key to pick insert, update or no-change mode. The source
' row is written back through ExecuteSQLFunction1 and the target row through ExecuteSQLFunction2,
' inside a transaction named T1 opened on both DAL objects and committed only when the write calls
' report success. The methods differ in whether the source filter is cleared before the write-back
' and in which affected-row count counts as success.
Imports Common.CommonFucNumber
Imports Common.CommonDateFunction
Imports DBTools
Imports System.Data.SqlClient
Imports Common
Imports libwscdnet.ws_Cls
Imports IBPSCommunication.mdlCommon
Imports FormCommon.M08_NguonHoatDong
Imports FormCommon.M02_TinhChatKhoanChi
Imports CommonAppConfig.CommonProcedure.common
Imports System.Data.OleDb


Partial Public Class clsGWCITAD
#Region "DB to DB"
    ''' <summary>
    ''' Copies each row that matches sWhere1 from sTableName1 into sTableName2. Parameters ending in
    ''' 1 describe the source side and those ending in 2 the target side. objDAL1 and objDAL2 may be
    ''' the same object, and every start, commit and rollback checks this with Is, so the same
    ''' object is not asked to start T1 twice. objDALValidate is passed only to the two validators.
    ''' </summary>
    Private Sub DB2DB_Recon2GatewayNEW(ByVal sTableName1 As String, ByVal sPrimarykey1() As String, ByVal sWhere1 As String, ByVal ValidateFunction1 As fcnIsvalidate, ByVal sUpdateField1() As String, ByVal sValue1() As String, ByVal objDAL1 As DAL, ByVal ExecuteSQLFunction1 As ExecuteSQLDelegate, _
                            ByVal sTableName2 As String, ByVal sPrimarykey2() As String, ByVal sWhere2 As String, ByVal ValidateFunction2 As fcnIsvalidate, ByVal sUpdateField2() As String, ByVal sValue2() As String, ByVal objDAL2 As DAL, ByVal ExecuteSQLFunction2 As ExecuteSQLDelegate, ByVal MapType As MapTable, ByVal mtType As MapTable.MapType, ByVal objDALValidate As DAL)
        Dim intTemp As Integer
        Dim isValidate1 As Boolean = False
        Dim isValidate2 As Boolean = False
        Dim drSource As DataRow
        Dim drDestination As DataRow = Nothing
        isValidate2 = False
        Dim drResult As DataRow
        Dim dtSource As DataTable
        Dim iCountSelect As Integer, J As Integer
        Dim strMsg As String = ""
        Dim iStatus As String = ""
        Try
            dtSource = New DataTable
            ' DB2Table reads the rows that match sWhere1 through objDAL1. Naming the table after
            ' sTableName1 gives each row a Table.TableName that identifies the source when the row
            ' is handed to the validators and the write delegate.
            dtSource = DB2Table(sTableName1, sWhere1, objDAL1)
            dtSource.TableName = sTableName1
            'Init data
            sWhere1 = ""

            ' Because sWhere1 has just been emptied, every ExecuteSQLFunction1 call below receives
            ' an empty string instead of the filter used for the load. An empty result skips the
            ' loop entirely, so no log line is written and no transaction is opened.
            If dtSource.Rows.Count > 0 Then
                ' Only the begin and end lines depend on bWRITE_LOG; validation failures and
                ' exceptions are logged regardless of it.
                If bWRITE_LOG Then
                    Common.CommonUsing.subWriteLog(New String() {"DB2DB begin ", sTableName1, dtSource.Rows.Count.ToString})
                End If
                ' Rows are handled one at a time, each in its own transaction. An exception
                ' partway through leaves earlier rows committed and leaves the loop through the
                ' Catch.
                For iCountSelect = 0 To dtSource.Rows.Count - 1
                    ' Pauses 1 ms before and after each row, yielding the thread between rows.
                    Threading.Thread.Sleep(1)
                    drSource = dtSource.Rows(iCountSelect)
                    'step 1 : validate
                    If Not ValidateFunction1 Is Nothing Then
                        ' strMsg and iStatus are cleared before each validator call, so any text
                        ' the validator hands back, and the log line below, belongs to this row
                        ' only.
                        strMsg = ""
                        iStatus = ""
                        isValidate1 = ValidateFunction1(drSource, strMsg, iStatus, objDAL1, objDALValidate)
                        If Not isValidate1 Then
                            Common.CommonUsing.subWriteLog(New String() {"DB2DB Validate1", strMsg, iStatus})
                        End If
                    Else
                        ' With no source validator, every loaded row is treated as valid.
                        isValidate1 = True
                    End If
                    If isValidate1 Then
                        If Not sUpdateField1 Is Nothing Then
                            ' Names are uppercased in place, so the caller's sUpdateField1 array
                            ' itself changes, and the uppercase names later reach
                            ' ExecuteSQLFunction1. sValue1 is indexed by the same J and must be at
                            ' least as long; a shorter array throws and ends in the Catch.
                            ' Example: fields {"status","note"} with values {"1", Nothing} set
                            ' STATUS to "1" and leave NOTE as loaded.
                            For J = 0 To sUpdateField1.Length - 1
                                sUpdateField1(J) = sUpdateField1(J).ToUpper
                                If Not sValue1(J) Is Nothing Then
                                    drSource(sUpdateField1(J)) = sValue1(J)
                                End If
                            Next
                        End If
                    End If
                    If isValidate1 Then
                        'Chuyen du lieu
                        Row2Row(drSource, drDestination, MapType, mtType)
                        ' drDestination is Nothing before Row2Row, so this line depends on Row2Row
                        ' handing back a row attached to a table. Renaming that table to
                        ' sTableName2 lets the mapped row carry the target name into the target
                        ' validator and ExecuteSQLFunction2.
                        drDestination.Table.TableName = sTableName2
                        If Not sUpdateField2 Is Nothing Then
                            ' Same stamping as on the source side, but done after mapping, so
                            ' these fixed values override whatever Row2Row copied. sValue2 must be
                            ' at least as long as sUpdateField2.
                            For J = 0 To sUpdateField2.Length - 1
                                sUpdateField2(J) = sUpdateField2(J).ToUpper
                                If Not sValue2(J) Is Nothing Then
                                    drDestination(sUpdateField2(J)) = sValue2(J)
                                End If
                            Next
                        End If

                        'validate2
                        If ValidateFunction2 Is Nothing Then
                            ' Without a target validator, an existing target row always gets mode
                            ' 2.
                            isValidate2 = True
                        Else
                            strMsg = ""
                            iStatus = ""
                            ' The target validator receives objDAL2, the target connection, plus
                            ' objDALValidate. Its result only matters when the target row already
                            ' exists.
                            isValidate2 = ValidateFunction2(drDestination, strMsg, iStatus, objDAL2, objDALValidate)
                            If Not isValidate2 Then
                                Common.CommonUsing.subWriteLog(New String() {"DB2DB Validate2", strMsg, iStatus})
                            End If
                        End If
                        'step 3 : check SKHS ton tai tren CSDL dich chua
                        drResult = subCheckExistedData(sTableName2, drDestination, sPrimarykey2, objDAL2, "")
                        ' Chooses the mode for ExecuteSQLFunction2. An existing row that passes
                        ' validate2 gives 2, an existing row that fails it gives 0, and a missing
                        ' row gives 1 whatever validate2 returned. Example: a row whose key is
                        ' already in the target and that fails validate2 gets mode 0, while the
                        ' same row with a new key gets mode 1 and is inserted.
                        If Not drResult Is Nothing Then
                            If isValidate2 Then
                                intTemp = 2 'update
                            Else
                                intTemp = 0 'ko update
                            End If
                        Else
                            intTemp = 1 'add
                        End If

                        If Not ValidateFunction1 Is Nothing Then
                            ' The source validator runs again on the same row after the target
                            ' checks, and its Boolean result is discarded. strMsg and iStatus are
                            ' not cleared first, so they go into this call holding whatever the
                            ' previous validator left.
                            ValidateFunction1(drSource, strMsg, iStatus, objDAL1, objDALValidate)
                        End If

                        'Begin transaction
                        'step 4 : insert du lieu
                        objDAL1.StartTransaction("T1")
                        ' T1 is opened on objDAL2 only when it is a different object; with a
                        ' shared DAL, one transaction covers both writes.
                        If Not objDAL1 Is objDAL2 Then
                            objDAL2.StartTransaction("T1")
                        End If

                        ' The source row is always written with mode 2 and the uppercased update
                        ' fields. The target write runs only if that call returns more than 0.
                        ' Both calls must return more than 0 for the pair to commit; any 0 or
                        ' negative result rolls back both sides, keeping the source write-back and
                        ' the target write together. With mode 0, the value ExecuteSQLFunction2
                        ' returns still decides whether the source write-back survives.
                        If ExecuteSQLFunction1(drSource, sPrimarykey1, 2, sWhere1, objDAL1, sUpdateField1) > 0 Then
                            If ExecuteSQLFunction2(drDestination, sPrimarykey2, intTemp, sWhere2, objDAL2, sUpdateField2) > 0 Then
                                ' On success the target side commits first and the source side
                                ' second; with a shared DAL, the single commit covers both.
                                objDAL2.CommitTransaction()
                                If Not objDAL2 Is objDAL1 Then
                                    objDAL1.CommitTransaction()
                                End If
                            Else
                                objDAL2.RollbackTransaction("T1")
                                If Not objDAL2 Is objDAL1 Then
                                    objDAL1.RollbackTransaction("T1")
                                End If
                            End If
                        Else
                            objDAL1.RollbackTransaction("T1")
                            If Not objDAL1 Is objDAL2 Then
                                objDAL2.RollbackTransaction("T1")
                            End If
                        End If
                    Else
                        'Begin transaction
                        objDAL1.StartTransaction("T1")
                        ' A row that failed source validation is still written back to the source
                        ' with mode 2 but never reaches the target, and the sUpdateField1 values
                        ' were not stamped into it. The transaction on a distinct objDAL2 is
                        ' opened and then committed or rolled back without doing any work of its
                        ' own.
                        If Not objDAL1 Is objDAL2 Then
                            objDAL2.StartTransaction("T1")
                        End If

                        ' A result of 0 or less rolls back the source write-back for this row.
                        If ExecuteSQLFunction1(drSource, sPrimarykey1, 2, sWhere1, objDAL1, sUpdateField1) > 0 Then
                            objDAL1.CommitTransaction()
                            If Not objDAL1 Is objDAL2 Then
                                objDAL2.CommitTransaction()
                            End If
                        Else
                            objDAL1.RollbackTransaction("T1")
                            If Not objDAL1 Is objDAL2 Then
                                objDAL2.RollbackTransaction("T1")
                            End If
                        End If
                    End If
                    ' Second pause, taken after the row's transaction has finished.
                    Threading.Thread.Sleep(1)
                Next
                If bWRITE_LOG Then
                    Common.CommonUsing.subWriteLog(New String() {"DB2DB end ", sTableName1, dtSource.Rows.Count.ToString})
                End If
            End If
        Catch ex As Exception
            Common.CommonUsing.subWriteLog(New String() {"Dev-aa", "DB2DB Exception", ex.Message})
            ' Any exception, including one from a delegate or from a short sValue array, rolls
            ' back T1 on both DAL objects and is then rethrown to the caller. Rows committed in
            ' earlier iterations stay committed.
            objDAL1.RollbackTransaction("T1")
            If Not objDAL1 Is objDAL2 Then
                objDAL2.RollbackTransaction("T1")
            End If
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same per-row sequence as DB2DB_Recon2GatewayNEW, including emptying sWhere1 after
    ''' the load. It uses the same log labels, so log lines from the two methods cannot be told
    ''' apart.
    ''' </summary>
    Private Sub DB2DB_RescodeCI2GW(ByVal sTableName1 As String, ByVal sPrimarykey1() As String, ByVal sWhere1 As String, ByVal ValidateFunction1 As fcnIsvalidate, ByVal sUpdateField1() As String, ByVal sValue1() As String, ByVal objDAL1 As DAL, ByVal ExecuteSQLFunction1 As ExecuteSQLDelegate, _
                            ByVal sTableName2 As String, ByVal sPrimarykey2() As String, ByVal sWhere2 As String, ByVal ValidateFunction2 As fcnIsvalidate, ByVal sUpdateField2() As String, ByVal sValue2() As String, ByVal objDAL2 As DAL, ByVal ExecuteSQLFunction2 As ExecuteSQLDelegate, ByVal MapType As MapTable, ByVal mtType As MapTable.MapType, ByVal objDALValidate As DAL)
        Dim intTemp As Integer
        Dim isValidate1 As Boolean = False
        Dim isValidate2 As Boolean = False
        Dim drSource As DataRow
        Dim drDestination As DataRow = Nothing
        isValidate2 = False
        Dim drResult As DataRow
        Dim dtSource As DataTable
        Dim iCountSelect As Integer, J As Integer
        Dim strMsg As String = ""
        Dim iStatus As String = ""
        Try
            dtSource = New DataTable
            ' Source rows come from objDAL1 filtered by sWhere1. The filter is cleared right
            ' after, so ExecuteSQLFunction1 gets an empty sWhere1 for every row, while
            ' ExecuteSQLFunction2 still gets sWhere2 unchanged.
            dtSource = DB2Table(sTableName1, sWhere1, objDAL1)
            dtSource.TableName = sTableName1
            'Init data
            sWhere1 = ""

            If dtSource.Rows.Count > 0 Then
                If bWRITE_LOG Then
                    Common.CommonUsing.subWriteLog(New String() {"DB2DB begin ", sTableName1, dtSource.Rows.Count.ToString})
                End If
                For iCountSelect = 0 To dtSource.Rows.Count - 1
                    Threading.Thread.Sleep(1)
                    drSource = dtSource.Rows(iCountSelect)
                    'step 1 : validate
                    If Not ValidateFunction1 Is Nothing Then
                        strMsg = ""
                        iStatus = ""
                        ' A false result does not drop the row: the row still gets the mode-2
                        ' write-back to the source in the Else branch below, but it is not copied.
                        isValidate1 = ValidateFunction1(drSource, strMsg, iStatus, objDAL1, objDALValidate)
                        If Not isValidate1 Then
                            Common.CommonUsing.subWriteLog(New String() {"DB2DB Validate1", strMsg, iStatus})
                        End If
                    Else
                        isValidate1 = True
                    End If
                    If isValidate1 Then
                        If Not sUpdateField1 Is Nothing Then
                            For J = 0 To sUpdateField1.Length - 1
                                ' Uppercasing happens for every valid row and on the caller's own
                                ' array, so a later call with the same array sees the names
                                ' already uppercased.
                                sUpdateField1(J) = sUpdateField1(J).ToUpper
                                If Not sValue1(J) Is Nothing Then
                                    drSource(sUpdateField1(J)) = sValue1(J)
                                End If
                            Next
                        End If
                    End If
                    If isValidate1 Then
                        'Chuyen du lieu
                        Row2Row(drSource, drDestination, MapType, mtType)
                        drDestination.Table.TableName = sTableName2
                        If Not sUpdateField2 Is Nothing Then
                            For J = 0 To sUpdateField2.Length - 1
                                sUpdateField2(J) = sUpdateField2(J).ToUpper
                                If Not sValue2(J) Is Nothing Then
                                    ' A Nothing entry in sValue2 leaves the value that Row2Row
                                    ' mapped in place.
                                    drDestination(sUpdateField2(J)) = sValue2(J)
                                End If
                            Next
                        End If

                        'validate2
                        If ValidateFunction2 Is Nothing Then
                            isValidate2 = True
                        Else
                            strMsg = ""
                            iStatus = ""
                            isValidate2 = ValidateFunction2(drDestination, strMsg, iStatus, objDAL2, objDALValidate)
                            If Not isValidate2 Then
                                Common.CommonUsing.subWriteLog(New String() {"DB2DB Validate2", strMsg, iStatus})
                            End If
                        End If
                        'step 3 : check SKHS ton tai tren CSDL dich chua
                        drResult = subCheckExistedData(sTableName2, drDestination, sPrimarykey2, objDAL2, "")
                        ' A Nothing result from subCheckExistedData, looked up by the sPrimarykey2
                        ' columns through objDAL2, means the key is absent and leads to mode 1.
                        If Not drResult Is Nothing Then
                            If isValidate2 Then
                                intTemp = 2 'update
                            Else
                                intTemp = 0 'ko update
                            End If
                        Else
                            intTemp = 1 'add
                        End If

                        If Not ValidateFunction1 Is Nothing Then
                            ValidateFunction1(drSource, strMsg, iStatus, objDAL1, objDALValidate)
                        End If

                        'Begin transaction
                        'step 4 : insert du lieu
                        objDAL1.StartTransaction("T1")
                        If Not objDAL1 Is objDAL2 Then
                            objDAL2.StartTransaction("T1")
                        End If

                        ' The source write-back comes first, so if it fails, the target write
                        ' never runs for this row.
                        If ExecuteSQLFunction1(drSource, sPrimarykey1, 2, sWhere1, objDAL1, sUpdateField1) > 0 Then
                            If ExecuteSQLFunction2(drDestination, sPrimarykey2, intTemp, sWhere2, objDAL2, sUpdateField2) > 0 Then
                                objDAL2.CommitTransaction()
                                If Not objDAL2 Is objDAL1 Then
                                    objDAL1.CommitTransaction()
                                End If
                            Else
                                objDAL2.RollbackTransaction("T1")
                                If Not objDAL2 Is objDAL1 Then
                                    objDAL1.RollbackTransaction("T1")
                                End If
                            End If
                        Else
                            objDAL1.RollbackTransaction("T1")
                            If Not objDAL1 Is objDAL2 Then
                                objDAL2.RollbackTransaction("T1")
                            End If
                        End If
                    Else
                        'Begin transaction
                        objDAL1.StartTransaction("T1")
                        If Not objDAL1 Is objDAL2 Then
                            objDAL2.StartTransaction("T1")
                        End If

                        If ExecuteSQLFunction1(drSource, sPrimarykey1, 2, sWhere1, objDAL1, sUpdateField1) > 0 Then
                            objDAL1.CommitTransaction()
                            If Not objDAL1 Is objDAL2 Then
                                objDAL2.CommitTransaction()
                            End If
                        Else
                            objDAL1.RollbackTransaction("T1")
                            If Not objDAL1 Is objDAL2 Then
                                objDAL2.RollbackTransaction("T1")
                            End If
                        End If
                    End If
                    Threading.Thread.Sleep(1)
                Next
                If bWRITE_LOG Then
                    Common.CommonUsing.subWriteLog(New String() {"DB2DB end ", sTableName1, dtSource.Rows.Count.ToString})
                End If
            End If
        Catch ex As Exception
            ' Logs the exception message before rolling back T1 on both sides and rethrowing,
            ' which also ends the loop over the remaining rows.
            Common.CommonUsing.subWriteLog(New String() {"Dev-aa", "DB2DB Exception", ex.Message})
            objDAL1.RollbackTransaction("T1")
            If Not objDAL1 Is objDAL2 Then
                objDAL2.RollbackTransaction("T1")
            End If
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Same per-row copy as the two methods above, except that sWhere1 is kept after the load, so
    ''' ExecuteSQLFunction1 receives the same filter that selected the rows. Each write still counts
    ''' as successful only when it returns more than 0.
    ''' </summary>
    Private Sub DB2DB(ByVal sTableName1 As String, ByVal sPrimarykey1() As String, ByVal sWhere1 As String, ByVal ValidateFunction1 As fcnIsvalidate, ByVal sUpdateField1() As String, ByVal sValue1() As String, ByVal objDAL1 As DAL, ByVal ExecuteSQLFunction1 As ExecuteSQLDelegate, _
                            ByVal sTableName2 As String, ByVal sPrimarykey2() As String, ByVal sWhere2 As String, ByVal ValidateFunction2 As fcnIsvalidate, ByVal sUpdateField2() As String, ByVal sValue2() As String, ByVal objDAL2 As DAL, ByVal ExecuteSQLFunction2 As ExecuteSQLDelegate, ByVal MapType As MapTable, ByVal mtType As MapTable.MapType, ByVal objDALValidate As DAL)
        Dim intTemp As Integer
        Dim isValidate1 As Boolean = False
        Dim isValidate2 As Boolean = False
        Dim drSource As DataRow
        Dim drDestination As DataRow = Nothing
        isValidate2 = False
        Dim drResult As DataRow
        Dim dtSource As DataTable
        Dim iCountSelect As Integer, J As Integer
        Dim strMsg As String = ""
        Dim iStatus As String = ""
        Try
            dtSource = New DataTable
            dtSource = DB2Table(sTableName1, sWhere1, objDAL1)
            dtSource.TableName = sTableName1

            If dtSource.Rows.Count > 0 Then
                If bWRITE_LOG Then
                    Common.CommonUsing.subWriteLog(New String() {"DB2DB begin ", sTableName1, dtSource.Rows.Count.ToString})
                End If
                ' dtSource holds the whole result in memory before any row is written, so changes
                ' made by the loop's own writes are not read back into it.
                For iCountSelect = 0 To dtSource.Rows.Count - 1
                    Threading.Thread.Sleep(1)
                    drSource = dtSource.Rows(iCountSelect)
                    'step 1 : validate
                    If Not ValidateFunction1 Is Nothing Then
                        strMsg = ""
                        iStatus = ""
                        isValidate1 = ValidateFunction1(drSource, strMsg, iStatus, objDAL1, objDALValidate)
                        If Not isValidate1 Then
                            Common.CommonUsing.subWriteLog(New String() {"DB2DB Validate1", strMsg, iStatus})
                        End If
                    Else
                        isValidate1 = True
                    End If
                    If isValidate1 Then
                        If Not sUpdateField1 Is Nothing Then
                            For J = 0 To sUpdateField1.Length - 1
                                sUpdateField1(J) = sUpdateField1(J).ToUpper
                                If Not sValue1(J) Is Nothing Then
                                    drSource(sUpdateField1(J)) = sValue1(J)
                                End If
                            Next
                        End If
                    End If
                    If isValidate1 Then
                        'Chuyen du lieu
                        Row2Row(drSource, drDestination, MapType, mtType)
                        drDestination.Table.TableName = sTableName2
                        If Not sUpdateField2 Is Nothing Then
                            For J = 0 To sUpdateField2.Length - 1
                                sUpdateField2(J) = sUpdateField2(J).ToUpper
                                If Not sValue2(J) Is Nothing Then
                                    drDestination(sUpdateField2(J)) = sValue2(J)
                                End If
                            Next
                        End If

                        'validate2
                        If ValidateFunction2 Is Nothing Then
                            ' isValidate2 is assigned in both branches before use, so a value from
                            ' one row does not carry over to the next.
                            isValidate2 = True
                        Else
                            strMsg = ""
                            iStatus = ""
                            isValidate2 = ValidateFunction2(drDestination, strMsg, iStatus, objDAL2, objDALValidate)
                            If Not isValidate2 Then
                                Common.CommonUsing.subWriteLog(New String() {"DB2DB Validate2", strMsg, iStatus})
                            End If
                        End If
                        'step 3 : check SKHS ton tai tren CSDL dich chua
                        drResult = subCheckExistedData(sTableName2, drDestination, sPrimarykey2, objDAL2, "")
                        ' The three-way choice means a target row that exists but fails validate2
                        ' still goes through ExecuteSQLFunction2, with mode 0, instead of being
                        ' skipped.
                        If Not drResult Is Nothing Then
                            If isValidate2 Then
                                intTemp = 2 'update
                            Else
                                intTemp = 0 'ko update
                            End If
                        Else
                            intTemp = 1 'add
                        End If

                        If Not ValidateFunction1 Is Nothing Then
                            ValidateFunction1(drSource, strMsg, iStatus, objDAL1, objDALValidate)
                        End If

                        'Begin transaction
                        'step 4 : insert du lieu
                        objDAL1.StartTransaction("T1")
                        If Not objDAL1 Is objDAL2 Then
                            objDAL2.StartTransaction("T1")
                        End If

                        ' Here sWhere1 still holds the load filter when it is passed to the source
                        ' write delegate.
                        If ExecuteSQLFunction1(drSource, sPrimarykey1, 2, sWhere1, objDAL1, sUpdateField1) > 0 Then
                            If ExecuteSQLFunction2(drDestination, sPrimarykey2, intTemp, sWhere2, objDAL2, sUpdateField2) > 0 Then
                                objDAL2.CommitTransaction()
                                If Not objDAL2 Is objDAL1 Then
                                    objDAL1.CommitTransaction()
                                End If
                            Else
                                objDAL2.RollbackTransaction("T1")
                                If Not objDAL2 Is objDAL1 Then
                                    objDAL1.RollbackTransaction("T1")
                                End If
                            End If
                        Else
                            objDAL1.RollbackTransaction("T1")
                            If Not objDAL1 Is objDAL2 Then
                                objDAL2.RollbackTransaction("T1")
                            End If
                        End If
                    Else
                        'Begin transaction
                        objDAL1.StartTransaction("T1")
                        ' ExecuteSQLFunction2 is not called in this branch, so the target table is
                        ' left untouched for this row.
                        If Not objDAL1 Is objDAL2 Then
                            objDAL2.StartTransaction("T1")
                        End If

                        If ExecuteSQLFunction1(drSource, sPrimarykey1, 2, sWhere1, objDAL1, sUpdateField1) > 0 Then
                            objDAL1.CommitTransaction()
                            If Not objDAL1 Is objDAL2 Then
                                objDAL2.CommitTransaction()
                            End If
                        Else
                            objDAL1.RollbackTransaction("T1")
                            If Not objDAL1 Is objDAL2 Then
                                objDAL2.RollbackTransaction("T1")
                            End If
                        End If
                    End If
                    Threading.Thread.Sleep(1)
                Next
                If bWRITE_LOG Then
                    Common.CommonUsing.subWriteLog(New String() {"DB2DB end ", sTableName1, dtSource.Rows.Count.ToString})
                End If
            End If
        Catch ex As Exception
            ' The Catch rolls back T1 for the current row. The exception then leaves the loop, so
            ' later rows are not processed in this call.
            Common.CommonUsing.subWriteLog(New String() {"Dev-aa", "DB2DB Exception", ex.Message})
            objDAL1.RollbackTransaction("T1")
            If Not objDAL1 Is objDAL2 Then
                objDAL2.RollbackTransaction("T1")
            End If
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Same per-row copy as DB2DB, keeping sWhere1, but for validated rows both write results are
    ''' accepted when they are 0 or more, so a write that affects no rows still commits. Rows that
    ''' failed source validation still need a result above 0. Its log lines use the DB2DB_ADD label.
    ''' </summary>
    Private Sub DB2DB_ADD(ByVal sTableName1 As String, ByVal sPrimarykey1() As String, ByVal sWhere1 As String, ByVal ValidateFunction1 As fcnIsvalidate, ByVal sUpdateField1() As String, ByVal sValue1() As String, ByVal objDAL1 As DAL, ByVal ExecuteSQLFunction1 As ExecuteSQLDelegate, _
                            ByVal sTableName2 As String, ByVal sPrimarykey2() As String, ByVal sWhere2 As String, ByVal ValidateFunction2 As fcnIsvalidate, ByVal sUpdateField2() As String, ByVal sValue2() As String, ByVal objDAL2 As DAL, ByVal ExecuteSQLFunction2 As ExecuteSQLDelegate, ByVal MapType As MapTable, ByVal mtType As MapTable.MapType, ByVal objDALValidate As DAL)
        Dim intTemp As Integer
        Dim isValidate1 As Boolean = False
        Dim isValidate2 As Boolean = False
        Dim drSource As DataRow
        Dim drDestination As DataRow = Nothing
        isValidate2 = False
        Dim drResult As DataRow
        Dim dtSource As DataTable
        Dim iCountSelect As Integer, J As Integer
        Dim strMsg As String = ""
        Dim iStatus As String = ""
        Try
            dtSource = New DataTable
            dtSource = DB2Table(sTableName1, sWhere1, objDAL1)
            dtSource.TableName = sTableName1

            If dtSource.Rows.Count > 0 Then
                If bWRITE_LOG Then
                    ' The DB2DB_ADD prefix separates this method's log entries from those of the
                    ' other three methods.
                    Common.CommonUsing.subWriteLog(New String() {"DB2DB_ADD begin ", sTableName1, dtSource.Rows.Count.ToString})
                End If
                For iCountSelect = 0 To dtSource.Rows.Count - 1
                    Threading.Thread.Sleep(1)
                    drSource = dtSource.Rows(iCountSelect)
                    'step 1 : validate
                    If Not ValidateFunction1 Is Nothing Then
                        strMsg = ""
                        iStatus = ""
                        isValidate1 = ValidateFunction1(drSource, strMsg, iStatus, objDAL1, objDALValidate)
                        If Not isValidate1 Then
                            Common.CommonUsing.subWriteLog(New String() {"DB2DB_ADD Validate1", strMsg, iStatus})
                        End If
                    Else
                        isValidate1 = True
                    End If
                    If isValidate1 Then
                        If Not sUpdateField1 Is Nothing Then
                            For J = 0 To sUpdateField1.Length - 1
                                sUpdateField1(J) = sUpdateField1(J).ToUpper
                                If Not sValue1(J) Is Nothing Then
                                    drSource(sUpdateField1(J)) = sValue1(J)
                                End If
                            Next
                        End If
                    End If
                    If isValidate1 Then
                        'Chuyen du lieu
                        Row2Row(drSource, drDestination, MapType, mtType)
                        drDestination.Table.TableName = sTableName2
                        If Not sUpdateField2 Is Nothing Then
                            For J = 0 To sUpdateField2.Length - 1
                                sUpdateField2(J) = sUpdateField2(J).ToUpper
                                If Not sValue2(J) Is Nothing Then
                                    drDestination(sUpdateField2(J)) = sValue2(J)
                                End If
                            Next
                        End If

                        'validate2
                        If ValidateFunction2 Is Nothing Then
                            isValidate2 = True
                        Else
                            strMsg = ""
                            iStatus = ""
                            isValidate2 = ValidateFunction2(drDestination, strMsg, iStatus, objDAL2, objDALValidate)
                            If Not isValidate2 Then
                                Common.CommonUsing.subWriteLog(New String() {"DB2DB_ADD Validate2", strMsg, iStatus})
                            End If
                        End If
                        'step 3 : check SKHS ton tai tren CSDL dich chua
                        drResult = subCheckExistedData(sTableName2, drDestination, sPrimarykey2, objDAL2, "")
                        ' The mode choice is the same as in DB2DB. Combined with the >= 0 tests
                        ' below, mode 0 for an existing but invalid target row still commits the
                        ' source write-back when ExecuteSQLFunction2 returns 0.
                        If Not drResult Is Nothing Then
                            If isValidate2 Then
                                intTemp = 2 'update
                            Else
                                intTemp = 0 'ko update
                            End If
                        Else
                            intTemp = 1 'add
                        End If

                        If Not ValidateFunction1 Is Nothing Then
                            ValidateFunction1(drSource, strMsg, iStatus, objDAL1, objDALValidate)
                        End If

                        'Begin transaction
                        'step 4 : insert du lieu
                        objDAL1.StartTransaction("T1")
                        If Not objDAL1 Is objDAL2 Then
                            objDAL2.StartTransaction("T1")
                        End If

                        ' A result of exactly 0 counts as success here. Example: a source write
                        ' returning 1 and a target write returning 0 commit both sides, while
                        ' DB2DB rolls back the same pair. Only a negative result rolls back.
                        If ExecuteSQLFunction1(drSource, sPrimarykey1, 2, sWhere1, objDAL1, sUpdateField1) >= 0 Then
                            If ExecuteSQLFunction2(drDestination, sPrimarykey2, intTemp, sWhere2, objDAL2, sUpdateField2) >= 0 Then
                                objDAL2.CommitTransaction()
                                If Not objDAL2 Is objDAL1 Then
                                    objDAL1.CommitTransaction()
                                End If
                            Else
                                objDAL2.RollbackTransaction("T1")
                                If Not objDAL2 Is objDAL1 Then
                                    objDAL1.RollbackTransaction("T1")
                                End If
                            End If
                        Else
                            objDAL1.RollbackTransaction("T1")
                            If Not objDAL1 Is objDAL2 Then
                                objDAL2.RollbackTransaction("T1")
                            End If
                        End If
                    Else
                        'Begin transaction
                        objDAL1.StartTransaction("T1")
                        If Not objDAL1 Is objDAL2 Then
                            objDAL2.StartTransaction("T1")
                        End If

                        ' The branch for invalid rows keeps the stricter > 0 test, so a source
                        ' write-back that affects no rows is rolled back.
                        If ExecuteSQLFunction1(drSource, sPrimarykey1, 2, sWhere1, objDAL1, sUpdateField1) > 0 Then
                            objDAL1.CommitTransaction()
                            If Not objDAL1 Is objDAL2 Then
                                objDAL2.CommitTransaction()
                            End If
                        Else
                            objDAL1.RollbackTransaction("T1")
                            If Not objDAL1 Is objDAL2 Then
                                objDAL2.RollbackTransaction("T1")
                            End If
                        End If
                    End If
                    Threading.Thread.Sleep(1)
                Next
                If bWRITE_LOG Then
                    Common.CommonUsing.subWriteLog(New String() {"DB2DB_ADD end ", sTableName1, dtSource.Rows.Count.ToString})
                End If
            End If
        Catch ex As Exception
            ' Exception entries carry the DB2DB_ADD label; the rollback on both DAL objects and
            ' the rethrow follow the same order as in the other methods.
            Common.CommonUsing.subWriteLog(New String() {"Dev-aa", "DB2DB_ADD Exception", ex.Message})
            objDAL1.RollbackTransaction("T1")
            If Not objDAL1 Is objDAL2 Then
                objDAL2.RollbackTransaction("T1")
            End If
            Throw ex
        End Try
    End Sub
#End Region

End Class
