' Adds to clsGWCITAD the letter and reply transfer between the CITAD-side tables and the gateway
' tables. A copy routine reads source rows, runs an optional validator delegate, maps each row to
' a destination row, and decides whether to insert or update it. It then writes the source and
' destination rows through ExecuteSQLDelegate calls inside a paired "T1" transaction. The four
' validators below take the same arguments the routine passes to fcnIsvalidate, so they can be
' plugged in as ValidateFunction1 or ValidateFunction2. LetterGW2CI is the public entry that
' chooses between file import and the gateway-to-CITAD letter and reply passes.
Imports System.Data
Imports System.ServiceProcess.ServiceController
Imports System.ServiceProcess
Imports IBPSCommunication.clsCommon
Imports Common.CommonUsing
Imports DBTools
Partial Public Class clsGWCITAD

#Region "DBtoDB_letter2GW"
    ''' <summary>
    ''' Copies each row that matches sWhere1 in sTableName1 into sTableName2, row by row, each in
    ''' its own transaction. ValidateFunction1 gates the source row, and Row2Row maps it into
    ''' drTable2. ValidateFunction2 may rewrite or reject drTable2, and subCheckExistedData picks
    ''' the insert or update action. ExecuteSQLFunction1 always writes the source row back with
    ''' action 2. When the first validation passes, ExecuteSQLFunction2 then writes the destination
    ''' row. sValue1 and sValue2 must be at least as long as their field arrays. Any exception rolls
    ''' back "T1" on both connections and is rethrown.
    ''' </summary>
    Private Sub DB2DB_LETTER2GW(ByVal sTableName1 As String, _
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
                            ByVal MapType As MapTable, ByVal mtType As MapTable.MapType, _
                            ByVal objDALValidate As DAL)

        ' Despite the inline note, the code treats True as a pass: a True result applies sValue1
        ' and sends the row on to the destination.
        Dim bRowValidated As Boolean = False 'true: error , false: No error
        Dim bValidateRow2 As Boolean
        Dim drTable1 As DataRow
        Dim drTable2 As DataRow = Nothing
        bValidateRow2 = False
        Dim drSTK As DataRow
        ' Holds every source row matching sWhere1, fetched once before the loop, so rows inserted
        ' after the fetch wait for the next call.
        Dim dtTable1 As DataTable 'Table contain data

        Dim i As Integer
        Dim sRescode As String = ""
        Dim sErrorMsg As String = ""
        Try
            dtTable1 = New DataTable
            dtTable1 = DB2Table(sTableName1, sWhere1, objDAL1)
            dtTable1.TableName = sTableName1

            ' An empty result skips the loop, so no transaction is started and nothing is written.
            If dtTable1.Rows.Count > 0 Then
                For dr1Index As Integer = 0 To dtTable1.Rows.Count - 1
                    ' The one-millisecond sleeps before and after each row yield the thread
                    ' between row transactions.
                    Threading.Thread.Sleep(1)

                    drTable1 = dtTable1.Rows(dr1Index)

                    ' With no source validator, every row counts as valid and goes straight on to
                    ' mapping and copying.
                    If Not ValidateFunction1 Is Nothing Then
                        sRescode = ""
                        sErrorMsg = ""
                        bRowValidated = ValidateFunction1.Invoke(drTable1, sRescode, sErrorMsg, objDAL1, objDALValidate)
                    Else
                        bRowValidated = True
                    End If

                    If bRowValidated Then
                        If Not sUpdateField1 Is Nothing Then
                            '-------------------------------------------------------------------------
                            'sUpdateField1: fields to update data : error number, error desc...
                            'sValue1: value of sUpdateField1
                            '-------------------------------------------------------------------------
                            For j As Integer = 0 To sUpdateField1.Length - 1
                                ' Arrays are reference types, so this upper-casing also changes
                                ' the caller's sUpdateField1 array. The same upper-cased names
                                ' then reach ExecuteSQLFunction1 as its field list.
                                sUpdateField1(j) = sUpdateField1(j).ToUpper
                                If Not sValue1(j) Is Nothing Then
                                    ' A Nothing entry in sValue1 leaves that column as read from
                                    ' the database, but the field name still goes to
                                    ' ExecuteSQLFunction1.
                                    drTable1.Item(sUpdateField1(j)) = sValue1(j)
                                End If
                            Next
                        End If
                    End If

                    ' Only validated rows are mapped and offered to the destination table; the
                    ' others take the Else branch that only writes the source row.
                    If bRowValidated Then
                        'Create new row
                        Row2Row(drTable1, drTable2, MapType, mtType)
                        ' drTable2 starts as Nothing and is read here after Row2Row, so Row2Row
                        ' must supply the mapped row. Renaming its table lets later calls address
                        ' sTableName2.
                        drTable2.Table.TableName = sTableName2
                        If Not sUpdateField2 Is Nothing Then
                            '-------------------------------------------------------------------------
                            'sUpdateField2: fields to update data : error number, error desc...
                            'sValue2: value of sUpdateField2
                            '-------------------------------------------------------------------------
                            For j As Integer = 0 To sUpdateField2.Length - 1
                                ' Same rule as for the source fields: the names are upper-cased in
                                ' the caller's array, and Nothing values are skipped.
                                sUpdateField2(j) = sUpdateField2(j).ToUpper
                                If Not sValue2(j) Is Nothing Then
                                    drTable2.Item(sUpdateField2(j)) = sValue2(j)
                                End If
                            Next
                        End If
                        'check exist
                        If ValidateFunction2 Is Nothing Then
                            bValidateRow2 = True
                        Else
                            sRescode = ""
                            sErrorMsg = ""
                            ' The validator gets drTable2 before the existence check and before
                            ' the write. Any columns it rewrites, such as converted codes or a
                            ' MAC, are therefore what get looked up and stored.
                            bValidateRow2 = ValidateFunction2.Invoke(drTable2, sRescode, sErrorMsg, objDAL2, objDALValidate)
                            If bValidateRow2 = False Then
                                subWriteLog("DB2DB_LETTER2GW Validate2", sRescode, sErrorMsg)
                            End If
                        End If
                        'khi lookup ko thay thi tra ve 1. Neu bang dich chua ban ghi thi cap 2, nguoc lai tra ve 0
                        drSTK = subCheckExistedData(sTableName2, drTable2, sPrimarykey2, objDAL2, "")
                        ' Despite its name, this holds the action code passed to
                        ' ExecuteSQLFunction2. It is 1 to insert when no destination row matches
                        ' sPrimarykey2, 2 to update when one matches and the second validation
                        ' passed, and 0 when that validation failed, whether or not one matches.
                        Dim bIsCheckExised As Integer
                        ' Example: a matching destination row plus a passed validation gives
                        ' action 2. No match and a passed validation give action 1. A failed
                        ' validation gives 0 in both cases.
                        If Not drSTK Is Nothing Then
                            If bValidateRow2 = True Then 'row was existed
                                bIsCheckExised = 2 ' update
                            Else
                                bIsCheckExised = 0 'update error: khi ghi log phai ghi acction la 2 chu ko phai la 0
                            End If
                        Else
                            If bValidateRow2 = True Then
                                bIsCheckExised = 1 'add new
                            Else
                                bIsCheckExised = 0
                            End If
                        End If

                        If Not ValidateFunction1 Is Nothing Then
                            ValidateFunction1.Invoke(drTable1, sRescode, sErrorMsg, objDAL1, objDALValidate)
                        End If

                        ' The same transaction name is started on both connections, but only once
                        ' when both DAL objects are the same instance. Starting it twice on a
                        ' shared connection would nest the transaction.
                        objDAL1.StartTransaction("T1")
                        'nêu cùng kết nói ko cần 2 commend Start tranSaction và commitTransaction
                        If Not objDAL1 Is objDAL2 Then
                            objDAL2.StartTransaction("T1") 'tranh truong hop db1 nam trong transaction
                        End If

                        ' The source row is written first with fixed action 2. The destination is
                        ' attempted only if that write reports at least one affected row.
                        If ExecuteSQLFunction1.Invoke(drTable1, sPrimarykey1, 2, sWhere1, objDAL1, sUpdateField1) > 0 Then
                            ' The destination write uses the computed action. A result of zero or
                            ' less rolls back both sides, so the source update is undone as well.
                            If ExecuteSQLFunction2.Invoke(drTable2, sPrimarykey2, bIsCheckExised, sWhere2, objDAL2, sUpdateField2) > 0 Then
                                If Not objDAL2 Is objDAL1 Then
                                    objDAL2.CommitTransaction()
                                End If
                                ' The destination commits before the source. When both sides share
                                ' one DAL, the single commit here covers both writes.
                                objDAL1.CommitTransaction()
                            Else
                                'giao dich loi
                                objDAL2.RollbackTransaction("T1")
                                ' The rollback is skipped for a shared DAL because the first
                                ' rollback already ended the one transaction.
                                If Not objDAL2 Is objDAL1 Then
                                    objDAL1.RollbackTransaction("T1")
                                End If
                            End If
                        Else
                            ' No update for Origin -> no update for Destination
                            objDAL1.RollbackTransaction("T1")
                            If Not objDAL1 Is objDAL2 Then
                                objDAL2.RollbackTransaction("T1")
                            End If
                        End If
                    Else 'Not Validate First
                        ' A row that failed ValidateFunction1 is still written back to the source
                        ' with action 2, but without the sValue1 overrides. Nothing is sent to the
                        ' destination.
                        objDAL1.StartTransaction("T1")
                        If Not objDAL1 Is objDAL2 Then
                            objDAL2.StartTransaction("T1")
                        End If
                        ' The same start, commit and rollback pairing as above applies, with only
                        ' the source write inside the transaction.
                        If ExecuteSQLFunction1.Invoke(drTable1, sPrimarykey1, 2, sWhere1, objDAL1, sUpdateField1) > 0 Then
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
                    'release thread
                    Threading.Thread.Sleep(1)
                Next
            End If
        Catch ex As Exception
            ' Có th? Exception t? vi?c l?y d? li?u t? SourceTable ho?c t? vi?c ExecuteSQLFunction1 l?i trong kh?i Try nên set Rollback
            subWriteLog("devuser", "DB2DB_LETTER2GW Exception", ex.Message)
            ' Any exception, including one from DB2Table before a transaction exists, rolls back
            ' "T1" on both connections. The exception then goes to the caller, so the remaining
            ' rows of this pass are not processed.
            objDAL1.RollbackTransaction("T1")
            If Not objDAL1 Is objDAL2 Then
                objDAL2.RollbackTransaction("T1")
            End If
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as DB2DB_LETTER2GW, including the insert or update action rule and the transaction
    ''' pairing. The one difference is that a failed ValidateFunction1 is also logged with its
    ''' rescode and message before the row is handled.
    ''' </summary>
    Private Sub DB2DB_LETTER2GW_NEW(ByVal sTableName1 As String, _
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
                            ByVal MapType As MapTable, ByVal mtType As MapTable.MapType, _
                            ByVal objDALValidate As DAL)

        Dim bRowValidated As Boolean = False 'true: error , false: No error
        Dim bValidateRow2 As Boolean
        Dim drTable1 As DataRow
        Dim drTable2 As DataRow = Nothing
        bValidateRow2 = False
        Dim drSTK As DataRow
        Dim dtTable1 As DataTable 'Table contain data

        Dim i As Integer
        Dim sRescode As String = ""
        Dim sErrorMsg As String = ""
        Try
            dtTable1 = New DataTable
            dtTable1 = DB2Table(sTableName1, sWhere1, objDAL1)
            dtTable1.TableName = sTableName1

            If dtTable1.Rows.Count > 0 Then
                For dr1Index As Integer = 0 To dtTable1.Rows.Count - 1
                    Threading.Thread.Sleep(1)

                    drTable1 = dtTable1.Rows(dr1Index)

                    If Not ValidateFunction1 Is Nothing Then
                        sRescode = ""
                        sErrorMsg = ""
                        bRowValidated = ValidateFunction1.Invoke(drTable1, sRescode, sErrorMsg, objDAL1, objDALValidate)
                        ' This log entry is the only behavioural difference from DB2DB_LETTER2GW.
                        If bRowValidated = False Then
                            subWriteLog("DB2DB_LETTER2GW Validate1", sRescode, sErrorMsg)
                        End If
                    Else
                        bRowValidated = True
                    End If

                    If bRowValidated Then
                        If Not sUpdateField1 Is Nothing Then
                            '-------------------------------------------------------------------------
                            'sUpdateField1: fields to update data : error number, error desc...
                            'sValue1: value of sUpdateField1
                            '-------------------------------------------------------------------------
                            For j As Integer = 0 To sUpdateField1.Length - 1
                                sUpdateField1(j) = sUpdateField1(j).ToUpper
                                If Not sValue1(j) Is Nothing Then
                                    drTable1.Item(sUpdateField1(j)) = sValue1(j)
                                End If
                            Next
                        End If
                    End If

                    If bRowValidated Then
                        'Create new row
                        Row2Row(drTable1, drTable2, MapType, mtType)
                        drTable2.Table.TableName = sTableName2
                        If Not sUpdateField2 Is Nothing Then
                            '-------------------------------------------------------------------------
                            'sUpdateField2: fields to update data : error number, error desc...
                            'sValue2: value of sUpdateField2
                            '-------------------------------------------------------------------------
                            For j As Integer = 0 To sUpdateField2.Length - 1
                                sUpdateField2(j) = sUpdateField2(j).ToUpper
                                If Not sValue2(j) Is Nothing Then
                                    drTable2.Item(sUpdateField2(j)) = sValue2(j)
                                End If
                            Next
                        End If
                        'check exist
                        If ValidateFunction2 Is Nothing Then
                            bValidateRow2 = True
                        Else
                            sRescode = ""
                            sErrorMsg = ""
                            bValidateRow2 = ValidateFunction2.Invoke(drTable2, sRescode, sErrorMsg, objDAL2, objDALValidate)
                            If bValidateRow2 = False Then
                                subWriteLog("DB2DB_LETTER2GW Validate2", sRescode, sErrorMsg)
                            End If
                        End If
                        'khi lookup ko thay thi tra ve 1. Neu bang dich chua ban ghi thi cap 2, nguoc lai tra ve 0
                        drSTK = subCheckExistedData(sTableName2, drTable2, sPrimarykey2, objDAL2, "")
                        ' Takes 2 for an existing row with passed validation, 1 for a new row with
                        ' passed validation, and 0 whenever ValidateFunction2 failed.
                        Dim bIsCheckExised As Integer
                        If Not drSTK Is Nothing Then
                            If bValidateRow2 = True Then 'row was existed
                                bIsCheckExised = 2 ' update
                            Else
                                bIsCheckExised = 0 'update error: khi ghi log phai ghi acction la 2 chu ko phai la 0
                            End If
                        Else
                            If bValidateRow2 = True Then
                                bIsCheckExised = 1 'add new
                            Else
                                bIsCheckExised = 0
                            End If
                        End If

                        If Not ValidateFunction1 Is Nothing Then
                            ValidateFunction1.Invoke(drTable1, sRescode, sErrorMsg, objDAL1, objDALValidate)
                        End If

                        ' Opens "T1" once per distinct DAL, so a shared connection gets one
                        ' transaction and one commit or rollback.
                        objDAL1.StartTransaction("T1")
                        'nêu cùng kết nói ko cần 2 commend Start tranSaction và commitTransaction
                        If Not objDAL1 Is objDAL2 Then
                            objDAL2.StartTransaction("T1") 'tranh truong hop db1 nam trong transaction
                        End If

                        If ExecuteSQLFunction1.Invoke(drTable1, sPrimarykey1, 2, sWhere1, objDAL1, sUpdateField1) > 0 Then
                            If ExecuteSQLFunction2.Invoke(drTable2, sPrimarykey2, bIsCheckExised, sWhere2, objDAL2, sUpdateField2) > 0 Then
                                If Not objDAL2 Is objDAL1 Then
                                    objDAL2.CommitTransaction()
                                End If
                                objDAL1.CommitTransaction()
                            Else
                                'giao dich loi
                                objDAL2.RollbackTransaction("T1")
                                If Not objDAL2 Is objDAL1 Then
                                    objDAL1.RollbackTransaction("T1")
                                End If
                            End If
                        Else
                            ' No update for Origin -> no update for Destination
                            objDAL1.RollbackTransaction("T1")
                            If Not objDAL1 Is objDAL2 Then
                                objDAL2.RollbackTransaction("T1")
                            End If
                        End If
                    Else 'Not Validate First
                        objDAL1.StartTransaction("T1")
                        If Not objDAL1 Is objDAL2 Then
                            objDAL2.StartTransaction("T1")
                        End If
                        ' When validation failed, only the source row is written; its commit or
                        ' rollback still runs on both connections when they differ.
                        If ExecuteSQLFunction1.Invoke(drTable1, sPrimarykey1, 2, sWhere1, objDAL1, sUpdateField1) > 0 Then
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
                    'release thread
                    Threading.Thread.Sleep(1)
                Next
            End If
        Catch ex As Exception
            ' Có th? Exception t? vi?c l?y d? li?u t? SourceTable ho?c t? vi?c ExecuteSQLFunction1 l?i trong kh?i Try nên set Rollback
            subWriteLog("devuser", "DB2DB_LETTER2GW Exception", ex.Message)
            objDAL1.RollbackTransaction("T1")
            If Not objDAL1 Is objDAL2 Then
                objDAL2.RollbackTransaction("T1")
            End If
            Throw ex
        End Try
    End Sub

#End Region

    'Check validate data in service tables before updating the transactions
#Region "Validate Data List"

    ''' <summary>
    ''' Accepts a letter row only if the sixth character of TRX_STATUS is "1" and the original
    ''' transaction it refers to can be found. Any other case returns False, which stops the row
    ''' from being copied onward.
    ''' </summary>
    Private Function ValidateLetterCI2GW(ByVal dr As DataRow, ByRef rescode As String, ByRef sErrorMsg As String, ByVal objDALTable As DAL, ByVal objDALValidate As DAL) As Boolean
        Dim drOrg As DataRow
        Dim sFromCITad As String = "Letter Message CI:[" & obj2String(dr.Item("O_CI_ID")) & "] TRX_DATE: [" & obj2String(dr.Item("TRX_DATE")) & "]" & "SERIAL_NO: [" & obj2String(dr.Item("SERIAL_NO")) & "] Error Field: "
        Dim sFieldName As String = ""
        Dim sErrAlarm As String = ""

        ' The function result is set to True up front. Every rejecting path below sets it to False
        ' before leaving.
        ValidateLetterCI2GW = True

        Try

            ' Example: a status of "ABCDE1" has "1" at index 5 and passes. A status shorter than
            ' six characters makes Substring throw, and the Catch returns False.
            If obj2String(dr.Item("TRX_STATUS")).Substring(5, 1) = "1" Then
            Else
                subWriteLog("ValidateLetterCI2GW", "Giao dich chưa được kiểm soát đến: " & sFromCITad)
                ' giao dịch chưa kiểm soát và để ở đó chờ kiểm soát
                ValidateLetterCI2GW = False
                Exit Function
            End If
        Catch ex As Exception
            rescode = ""
            ValidateLetterCI2GW = False
            Return ValidateLetterCI2GW
        End Try

        Try
            'Original Transaction ID
            drOrg = Serial2dr(obj2String(dr.Item("O_CI_ID_ORG")), obj2String(dr.Item("TRX_DATE_ORG")), obj2String(dr.Item("SERIAL_NO_ORG")), obj2String(dr.Item("TRX_TYPE_ORG")))
            ' The original transaction is looked up from the ORG fields: CI id, date, serial
            ' number and transaction type. If it is absent, the method sets rescode "1413" and an
            ' sErrorMsg naming SERIAL_NO_ORG, which the caller can log.
            If drOrg Is Nothing Then
                rescode = "1413"
                subWriteLog("ValidateLetterCI2GW", "Không tìm thấy giao dịch gốc của tra soát ", "O_CI_CODE_ORG:" & BankID2BankCode(obj2String(dr.Item("O_CI_ID_ORG"))), obj2String(dr.Item("TRX_DATE_ORG")), obj2String(dr.Item("SERIAL_NO_ORG")))
                sFieldName = "SERIAL_NO_ORG"
                sErrorMsg = "Không tìm thấy giao dịch gốc của tra soát " & sFromCITad & "[" & sFieldName & "]"

                ValidateLetterCI2GW = False

                Exit Function
            End If
            ValidateLetterCI2GW = True
        Catch ex As Exception
            ' A failure during the lookup clears rescode but leaves sErrorMsg unchanged and
            ' rejects the row.
            rescode = ""
            ValidateLetterCI2GW = False
        End Try
    End Function

    ''' <summary>
    ''' Prepares a gateway letter row rather than filtering it: it never returns False unless
    ''' something throws. It converts the CI fields with BankID2BankCode, then signs the row by
    ''' building a message with _MACFORLETTERGW and storing fcnCreateMAC of it in MAC. The row is
    ''' changed in place, so the caller writes the converted codes and MAC.
    ''' </summary>
    Private Function ValidateLetterGWFromCI(ByVal dr As DataRow, ByRef rescode As String, ByRef sErrorMsg As String, ByVal objDALTable As DAL, ByVal objDALValidate As DAL) As Boolean
        Dim iResult As Integer
        Dim sFromCITad As String = "CI:[" & obj2String(dr.Item("O_CI_CODE")) & "] TRX_DATE: [" & obj2String(dr.Item("TRX_DATE")) & "]" & "SERIAL_NO_ORG: [" & obj2String(dr.Item("SERIAL_NO_ORG")) & "]" & "Error Field: "
        Dim sASCII As String
        Dim sMAC As String
        Dim sTmp As String = ""

        Dim sErrAlarm As String = ""
        Try
            ' The ORG column values are passed to Serial2OtherInforGW. Its integer result decides
            ' below whether R_CI_CODE_ORG still needs converting here.
            iResult = Serial2OtherInforGW(dr.Item("O_CI_CODE_ORG"), dr.Item("TRX_DATE_ORG"), dr.Item("SERIAL_NO_ORG"), dr.Item("TRX_TYPE_ORG"), dr.Item("RELATION_NO_ORG"), dr.Item("R_CI_CODE_ORG"), dr.Item("O_INDIRECT_ORG"), dr.Item("R_INDIRECT_ORG"), dr.Item("CURRENCY_ORG"), dr.Item("AMOUNT_ORG"))

            'ko validate truong nay
            dr.Item("O_CI_CODE") = BankID2BankCode(obj2String(dr.Item("O_CI_CODE")))
            dr.Item("R_CI_CODE") = BankID2BankCode(obj2String(dr.Item("R_CI_CODE")))

            'ko validate truong nay
            dr.Item("O_CI_CODE_ORG") = BankID2BankCode(obj2String(dr.Item("O_CI_CODE_ORG")))
            ' Only when the result is zero or less is R_CI_CODE_ORG converted here; a positive
            ' result leaves the column as it stands.
            If iResult <= 0 Then
                dr.Item("R_CI_CODE_ORG") = BankID2BankCode(obj2String(dr.Item("R_CI_CODE_ORG")))
            End If

            ' The MAC is computed after every code conversion, so it covers the converted values
            ' that are stored.
            sTmp = fcnCreateMessage(dr, _MACFORLETTERGW, True)
            sMAC = fcnCreateMAC(sTmp)
            dr.Item("MAC") = sMAC

            ValidateLetterGWFromCI = True
        Catch ex As Exception
            ' Any exception clears rescode, logs the message and rejects the row without touching
            ' sErrorMsg.
            rescode = ""
            sErrAlarm = ex.Message
            subWriteLog("Gateway", "ValidateLetterGWFromCI", ex.Message)
            ValidateLetterGWFromCI = False
        End Try
    End Function

    ''' <summary>
    ''' Checks only the status flag: the sixth character of TRX_STATUS must be "1". On success it
    ''' returns the True it was set to on entry, and it leaves rescode and sErrorMsg unchanged.
    ''' </summary>
    Private Function ValidateLetterReplyCI2GW(ByVal dr As DataRow, ByRef rescode As String, ByRef sErrorMsg As String, ByVal objDALTable As DAL, ByVal objDALValidate As DAL) As Boolean
        Dim sFromCITad As String = "Letter Message CI:[" & obj2String(dr.Item("O_CI_ID")) & "] TRX_DATE: [" & obj2String(dr.Item("TRX_DATE")) & "]" & "SERIAL_NO: [" & obj2String(dr.Item("SERIAL_NO")) & "] Error Field: "
        Dim sErrAlarm As String = ""
        Dim sTmp As String = ""

        ValidateLetterReplyCI2GW = True

        Try
            ' A status shorter than six characters throws here, and the Catch logs it and returns
            ' False.
            If obj2String(dr.Item("TRX_STATUS")).Substring(5, 1) = "1" Then
            Else
                subWriteLog("ValidateLetterReplyCI2GW", "Giao dich gốc chưa được kiểm soát đến: " & sFromCITad)
                ValidateLetterReplyCI2GW = False
                Exit Function
            End If
        Catch ex As Exception
            rescode = ""
            sErrAlarm = ex.Message
            subWriteLog("ValidateLetterReplyCI2GW", ex.Message)
            ValidateLetterReplyCI2GW = False
        End Try
    End Function

    ''' <summary>
    ''' Reply counterpart of ValidateLetterGWFromCI. It passes the LET and ORG columns to
    ''' GetOtherInforGW2Reply, converts O_CI_CODE and R_CI_CODE, and stores a MAC built with
    ''' _MACFORREPLYGW. It returns True unless an exception occurs.
    ''' </summary>
    Private Function ValidateReplyGWFromCI(ByVal dr As DataRow, ByRef rescode As String, ByRef sErrorMsg As String, ByVal objDALTable As DAL, ByVal objDALValidate As DAL) As Boolean
        Dim iResult As Integer
        Dim sFromCITad As String = "CI:[" & obj2String(dr.Item("O_CI_CODE")) & "] TRX_DATE: [" & obj2String(dr.Item("TRX_DATE")) & "]" & "SERIAL_NO_LET: [" & obj2String(dr.Item("SERIAL_NO_LET")) & "]" & "Error Field: "
        Dim sASCII As String
        Dim sMAC As String
        Dim sTmp As String = ""

        Dim sErrAlarm As String = ""
        Try
            iResult = GetOtherInforGW2Reply(dr.Item("O_CI_CODE_LET"), dr.Item("TRX_DATE_LET"), dr.Item("SERIAL_NO_LET"), dr.Item("TRX_TYPE_LET"), dr.Item("O_CI_CODE_LET"), dr.Item("R_CI_CODE_LET"), dr.Item("O_CI_CODE_ORG"), dr.Item("CURRENCY_ORG"), dr.Item("AMOUNT_ORG"), dr.Item("SERIAL_NO_ORG"), dr.Item("TRX_DATE_ORG"), dr.Item("RELATION_NO_ORG"), dr.Item("R_CI_CODE_ORG"))

            'ko validate truong nay
            dr.Item("O_CI_CODE") = BankID2BankCode(obj2String(dr.Item("O_CI_CODE")))
            dr.Item("R_CI_CODE") = BankID2BankCode(obj2String(dr.Item("R_CI_CODE")))

            ' Signing happens after the code conversion, so the MAC matches the stored codes;
            ' unlike the letter variant, no ORG code is converted here.
            sTmp = fcnCreateMessage(dr, _MACFORREPLYGW, True)
            sMAC = fcnCreateMAC(sTmp)
            dr.Item("MAC") = sMAC

            ValidateReplyGWFromCI = True
        Catch ex As Exception
            ' On failure the MAC column keeps whatever value it had, and the row is rejected.
            rescode = ""
            sErrAlarm = ex.Message
            subWriteLog("Gateway", "ValidateReplyGWFromCI", ex.Message)
            ValidateReplyGWFromCI = False
        End Try
    End Function

#End Region


    'Process transaction data from cico_letter_transaction and cico_reply_transaction tables 
    Public Sub LetterGW2CI()
        ' All exceptions, including those the copy routines rethrow, are logged here and not
        ' passed on, so a failed pass simply ends until the next call.
        Try
            ' When gALLOW_PACKAGE is set, only the file-based import runs, with optional begin and
            ' end log lines. The gateway-to-CITAD letter and reply passes are skipped entirely.
            If gALLOW_PACKAGE Then
                If _IMPORTTYPE = ImportExportType.FileBased Then
                    If bWRITE_LOG = True Then
                        subWriteLog("subLetterImportFile2GW begin")
                    End If
                    subLetterImportFile2GW(_objDALCore2Ci_Letter, _objDALGWCore2Ci_Letter)
                    If bWRITE_LOG = True Then
                        subWriteLog("subLetterImportFile2GW end")
                    End If
                End If
            Else
                ' Without packaging, the file import runs first when the import type is FileBased.
                ' Rows it brings in are then visible to the two passes that follow.
                If _IMPORTTYPE = ImportExportType.FileBased Then
                    subLetterImportFile2GW(_objDALCore2Ci_Letter, _objDALGWCore2Ci_Letter)
                End If

                '******************************** Letter From GW -> CI ****************************************
                '----------------------------------- Letter information -------------------------------------------
                LetterGateway2CITAD(_objDALGWCore2Ci_Letter, _objDALCore2Ci_Letter)

                '********************************* Reply From Gw -> CI **************************************
                ReplyGateway2CITAD(_objDALGWCore2Ci_Letter, _objDALCore2Ci_Letter)
            End If

        Catch ex As Exception
            ' The log entry records only the exception message; which pass failed is not recorded.
            subWriteLog("Gateway", "LetterGW2CI", ex.Message)
        End Try

    End Sub

End Class
