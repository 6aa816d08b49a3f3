' Looks up original transactions and letter rows in the CITAD database, and moves incoming letters
' and letter replies into gateway tables. Each lookup function opens its own DAL through
' subConnectDB, builds a WHERE clause from values passed through EscapeSqlLiteral, reads the first
' matching row with DB2Table, and disposes the DAL in Finally. The reply lookups work in two
' steps: a TBLLETTER_MSG row supplies the *_ORG keys that locate the original row in
' tbltransactionmsg_org. LetterCI2Core drives the transfer with the shared letter DAL pair and
' then runs the file exporters; in package mode it runs only the exporters.
Imports DBTools.DAL
Imports System.Runtime.InteropServices
Imports Common.CommonUsing
Imports CICompress.Compress
Imports FormCommon.FileUtils
Imports common.clsStartupComponents
Imports common.clsControlGW
Partial Public Class clsGWCITAD


    'Declare _objDAL:

    Private Shared Function EscapeSqlLiteral(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Finds the original transaction by date, sending bank, serial and type. It returns -1 when
    ''' DB2Table gives Nothing, 0 when no row matches, and otherwise the row count. Only in that
    ''' last case are the ByRef outputs filled, all from the first row. Bank IDs are turned into
    ''' bank codes before they are returned.
    ''' </summary>
    Private Function Serial2OtherInforGW(ByVal sO_CI_ID As String, ByVal sTrx_Date As String, ByVal sSerialNo As String, ByVal sTrxType As String, _
                            ByRef sRelationNo As Object, _
                            ByRef sRCICode As Object, _
                            ByRef sO_INDIRECT_Code As Object, _
                            ByRef sR_INDIRECT_Code As Object, _
                            ByRef sCurrency As Object, _
                            ByRef sAmount As Object) As Integer

        Dim mydtb As DataTable = Nothing
        Dim objDAL As DBTools.DAL = Nothing
        ' The date and bank ID are trimmed and the serial and type are not, so they must match
        ' exactly. A Nothing date or bank ID makes Trim throw, and the Catch logs and rethrows it.
        Try
            subConnectDB(C_CICONFIGFILE, objDAL)
            mydtb = Me.DB2Table("TBLTRANSACTIONMSG_ORG", "TRX_DATE='" & EscapeSqlLiteral(sTrx_Date.Trim) & "' and O_CI_ID = '" & EscapeSqlLiteral(sO_CI_ID.Trim) & "' and Serial_no = '" & EscapeSqlLiteral(sSerialNo) & "' and trx_type = '" & EscapeSqlLiteral(sTrxType) & "'", objDAL)

            ' -1 and 0 are kept apart so callers can tell a failed read from a lookup that simply
            ' found nothing.
            If mydtb Is Nothing Then Return -1
            If mydtb.Rows.Count = 0 Then Return 0
            sRelationNo = obj2String(mydtb.Rows(0)("RELATION_NO"))
            sRCICode = BankID2BankCode(obj2String(mydtb.Rows(0)("R_CI_ID")))
            sO_INDIRECT_Code = BankID2BankCode(obj2String(mydtb.Rows(0)("O_INDIRECT_ID")))
            sR_INDIRECT_Code = BankID2BankCode(obj2String(mydtb.Rows(0)("R_INDIRECT_ID")))
            sCurrency = obj2String(mydtb.Rows(0)("CURRENCY"))
            sAmount = obj2String(mydtb.Rows(0)("AMOUNT"))
            Return mydtb.Rows.Count
        Catch ex As Exception
            subWriteLog("Gateway", "Serial2OtherInforGW", ex.Message)
            Throw ex
        Finally
            ' Runs on every Return as well as on exceptions, so each call releases its connection.
            ' If subConnectDB left objDAL as Nothing, there is nothing to dispose.
            If Not objDAL Is Nothing Then objDAL.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Uses the same filter as Serial2OtherInforGW but returns the whole first row, or Nothing both
    ''' when the read fails and when nothing matches.
    ''' </summary>
    Private Function Serial2dr(ByVal sO_CI_ID As String, ByVal sTrx_Date As String, ByVal sSerialNo As String, ByVal sTrxType As String) As DataRow
        Dim mydtb As DataTable = Nothing
        Dim objDAL As DBTools.DAL = Nothing
        Try
            subConnectDB(C_CICONFIGFILE, objDAL)

            mydtb = Me.DB2Table("TBLTRANSACTIONMSG_ORG", "TRX_DATE='" & EscapeSqlLiteral(sTrx_Date.Trim) & "' and O_CI_ID = '" & EscapeSqlLiteral(sO_CI_ID.Trim) & "' and Serial_no = '" & EscapeSqlLiteral(sSerialNo) & "' and Trx_Type = '" & EscapeSqlLiteral(sTrxType) & "'", objDAL)

            If mydtb Is Nothing Then Return Nothing
            If mydtb.Rows.Count = 0 Then Return Nothing
            ' The row is returned after its DAL is disposed, so callers must read only its values
            ' and not expect a live connection behind it.
            Return mydtb.Rows(0)
        Catch ex As Exception
            subWriteLog("Gateway", "Serial2dr", ex.Message)
            Throw ex
        Finally
            If Not objDAL Is Nothing Then objDAL.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Locates the original transaction by relation number rather than serial. With several matches
    ''' only the first row returned by DB2Table is used.
    ''' </summary>
    Private Function Relation2dr(ByVal sO_CI_ID As String, ByVal sTrx_Date As String, ByVal sRelationNo As String) As DataRow
        Dim mydtb As DataTable = Nothing
        Dim objDAL As DBTools.DAL = Nothing
        Try

            subConnectDB(C_CICONFIGFILE, objDAL)
            mydtb = Me.DB2Table("TBLTRANSACTIONMSG_ORG", "TRX_DATE='" & EscapeSqlLiteral(sTrx_Date.Trim) & "' and O_CI_ID = '" & EscapeSqlLiteral(sO_CI_ID.Trim) & "' and Relation_no = '" & EscapeSqlLiteral(sRelationNo) & "'", objDAL)

            If mydtb Is Nothing Then Return Nothing
            If mydtb.Rows.Count = 0 Then Return Nothing
            Return mydtb.Rows(0)
        Catch ex As Exception
            subWriteLog("Gateway", "Relation2dr", ex.Message)
            Throw ex
        Finally
            If Not objDAL Is Nothing Then objDAL.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Searches the letter table keyed on the receiving bank (R_CI_ID), not the sending bank used
    ''' by the transaction lookups, and returns Nothing when absent.
    ''' </summary>
    Private Function SerialLetter2dr(ByVal sR_CI_ID As String, ByVal sTrx_Date As String, ByVal sSerialNo As String, ByVal sTrxType As String) As DataRow
        Dim mydtb As DataTable = Nothing
        Dim objDAL As DBTools.DAL = Nothing
        Try
            subConnectDB(C_CICONFIGFILE, objDAL)
            mydtb = Me.DB2Table("TBLLETTER_MSG", "TRX_DATE='" & EscapeSqlLiteral(sTrx_Date.Trim) & "' and R_CI_ID = '" & EscapeSqlLiteral(sR_CI_ID.Trim) & "' and Serial_no = '" & EscapeSqlLiteral(sSerialNo) & "' and Trx_Type = '" & EscapeSqlLiteral(sTrxType) & "'", objDAL)
            If mydtb Is Nothing Then Return Nothing
            If mydtb.Rows.Count = 0 Then Return Nothing
            Return mydtb.Rows(0)
        Catch ex As Exception
            subWriteLog("Gateway", "Serial2dr", ex.Message)
            Throw ex
        Finally
            If Not objDAL Is Nothing Then objDAL.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Resolves a letter reply back to its original transaction in two reads on one connection. The
    ''' letter row's O_CI_ID and R_CI_ID give the letter bank codes, and its TRX_DATE_ORG,
    ''' O_CI_ID_ORG, SERIAL_NO_ORG and TRX_TYPE_ORG columns key the second query. It returns -1 or 0
    ''' from whichever step fails, or the count of matching original rows.
    ''' </summary>
    Private Function GetOtherInforGW2Reply(ByVal sO_CI_ID As String, ByVal sTrx_Date As String, ByVal sSerialNo As String, ByVal sTrxType As String, _
                            ByRef sO_CI_CODE_LET As Object, _
                            ByRef sR_CI_CODE_LET As Object, _
                            ByRef sOCICode As Object, _
                            ByRef sCurrency As Object, _
                            ByRef sAmount As Object, _
                            ByRef sSerialOrg As Object, _
                            ByRef sTrxDateOrg As Object, _
                            ByRef sRelation_no As Object, _
                            ByRef sRCICode As Object) As Integer
        Dim myLetterdtb As DataTable
        Dim myTransactiondtb As DataTable
        Dim objDAL As DBTools.DAL = Nothing
        Try
            subConnectDB(C_CICONFIGFILE, objDAL)
            myLetterdtb = Me.DB2Table("TBLLETTER_MSG", "TRX_DATE='" & EscapeSqlLiteral(sTrx_Date.Trim) & "' and O_CI_ID = '" & EscapeSqlLiteral(sO_CI_ID.Trim) & "' and Serial_no = '" & EscapeSqlLiteral(sSerialNo) & "' and trx_type = '" & EscapeSqlLiteral(sTrxType) & "'", objDAL)

            If myLetterdtb Is Nothing Then Return -1
            If myLetterdtb.Rows.Count = 0 Then Return 0


            ' These two outputs are set before the second query, so when that query returns -1 or
            ' 0 the caller still gets the letter bank codes while the other outputs stay
            ' unchanged.
            sO_CI_CODE_LET = BankID2BankCode(obj2String(myLetterdtb.Rows(0)("O_CI_ID")))
            sR_CI_CODE_LET = BankID2BankCode(obj2String(myLetterdtb.Rows(0)("R_CI_ID")))

            ' The ORG values come from the database, so they are escaped as well; obj2String turns
            ' each column value into text first.
            myTransactiondtb = Me.DB2Table("tbltransactionmsg_org", "TRX_DATE='" & EscapeSqlLiteral(obj2String(myLetterdtb.Rows(0)("TRX_DATE_ORG"))) & "' and O_CI_ID = '" & EscapeSqlLiteral(obj2String(myLetterdtb.Rows(0)("O_CI_ID_ORG"))) & "' and Serial_no = '" & EscapeSqlLiteral(obj2String(myLetterdtb.Rows(0)("SERIAL_NO_ORG"))) & "' and trx_type = '" & EscapeSqlLiteral(obj2String(myLetterdtb.Rows(0)("TRX_TYPE_ORG"))) & "'", objDAL)

            If myTransactiondtb Is Nothing Then Return -1
            If myTransactiondtb.Rows.Count = 0 Then Return 0

            sOCICode = BankID2BankCode(obj2String(myTransactiondtb.Rows(0)("O_CI_ID")))
            sCurrency = obj2String(myTransactiondtb.Rows(0)("CURRENCY"))
            sAmount = obj2String(myTransactiondtb.Rows(0)("AMOUNT"))

            sSerialOrg = obj2String(myTransactiondtb.Rows(0)("SERIAL_NO"))
            sTrxDateOrg = obj2String(myTransactiondtb.Rows(0)("TRX_DATE"))
            sRelation_no = obj2String(myTransactiondtb.Rows(0)("RELATION_NO"))
            sRCICode = BankID2BankCode(obj2String(myTransactiondtb.Rows(0)("R_CI_ID")))

            Return myTransactiondtb.Rows.Count
        Catch ex As Exception
            subWriteLog("Gateway", "GetOtherInforGW2Reply", ex.Message)
            Throw ex
        Finally
            If Not objDAL Is Nothing Then objDAL.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Runs the same two-step letter-to-original lookup but returns only the relation number,
    ''' sending bank code and original date. It uses the same -1, 0 or row-count results.
    ''' </summary>
    Private Function GetRelation_no_orgGW2Reply(ByVal sO_CI_ID As String, ByVal sTrx_Date As String, ByVal sSerialNo As String, ByVal sTrxType As String, _
                          ByRef sRelation_no As Object, _
                           ByRef sOCICode As Object, _
                          ByRef sTrxDateOrg As Object) As Integer
        Dim myLetterdtb As DataTable
        Dim myTransactiondtb As DataTable
        Dim objDAL As DBTools.DAL = Nothing
        Try
            subConnectDB(C_CICONFIGFILE, objDAL)
            myLetterdtb = Me.DB2Table("TBLLETTER_MSG", "TRX_DATE='" & EscapeSqlLiteral(sTrx_Date.Trim) & "' and O_CI_ID = '" & EscapeSqlLiteral(sO_CI_ID.Trim) & "' and Serial_no = '" & EscapeSqlLiteral(sSerialNo) & "' and trx_type = '" & EscapeSqlLiteral(sTrxType) & "'", objDAL)

            If myLetterdtb Is Nothing Then Return -1
            If myLetterdtb.Rows.Count = 0 Then Return 0

            myTransactiondtb = Me.DB2Table("tbltransactionmsg_org", "TRX_DATE='" & EscapeSqlLiteral(obj2String(myLetterdtb.Rows(0)("TRX_DATE_ORG"))) & "' and O_CI_ID = '" & EscapeSqlLiteral(obj2String(myLetterdtb.Rows(0)("O_CI_ID_ORG"))) & "' and Serial_no = '" & EscapeSqlLiteral(obj2String(myLetterdtb.Rows(0)("SERIAL_NO_ORG"))) & "' and trx_type = '" & EscapeSqlLiteral(obj2String(myLetterdtb.Rows(0)("TRX_TYPE_ORG"))) & "'", objDAL)

            If myTransactiondtb Is Nothing Then Return -1
            If myTransactiondtb.Rows.Count = 0 Then Return 0

            sRelation_no = obj2String(myTransactiondtb.Rows(0)("RELATION_NO"))
            sOCICode = BankID2BankCode(obj2String(myTransactiondtb.Rows(0)("O_CI_ID")))
            sTrxDateOrg = obj2String(myTransactiondtb.Rows(0)("TRX_DATE"))
            Return myTransactiondtb.Rows.Count
        Catch ex As Exception
            subWriteLog("Gateway", "GetRelation_no_orgGW2Reply", ex.Message)
            Throw ex
        Finally
            If Not objDAL Is Nothing Then objDAL.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Same two-step lookup, returning the original RELATION_NO directly. Because the return type
    ''' is String, the -1 and 0 sentinels reach the caller as the text "-1" and "0".
    ''' </summary>
    Private Function GetRelno_orgReply(ByVal sO_CI_ID As String, ByVal sTrx_Date As String, ByVal sSerialNo As String, ByVal sTrxType As String) As String
        Dim myLetterdtb As DataTable
        Dim myTransactiondtb As DataTable
        Dim objDAL As DBTools.DAL = Nothing
        Try
            subConnectDB(C_CICONFIGFILE, objDAL)
            myLetterdtb = Me.DB2Table("TBLLETTER_MSG", "TRX_DATE='" & EscapeSqlLiteral(sTrx_Date.Trim) & "' and O_CI_ID = '" & EscapeSqlLiteral(sO_CI_ID.Trim) & "' and Serial_no = '" & EscapeSqlLiteral(sSerialNo) & "' and trx_type = '" & EscapeSqlLiteral(sTrxType) & "'", objDAL)

            ' No letter row matched the given key, so the original transaction is never queried.
            If myLetterdtb Is Nothing Then Return -1
            If myLetterdtb.Rows.Count = 0 Then Return 0

            myTransactiondtb = Me.DB2Table("tbltransactionmsg_org", "TRX_DATE='" & EscapeSqlLiteral(obj2String(myLetterdtb.Rows(0)("TRX_DATE_ORG"))) & "' and O_CI_ID = '" & EscapeSqlLiteral(obj2String(myLetterdtb.Rows(0)("O_CI_ID_ORG"))) & "' and Serial_no = '" & EscapeSqlLiteral(obj2String(myLetterdtb.Rows(0)("SERIAL_NO_ORG"))) & "' and trx_type = '" & EscapeSqlLiteral(obj2String(myLetterdtb.Rows(0)("TRX_TYPE_ORG"))) & "'", objDAL)

            If myTransactiondtb Is Nothing Then Return -1
            If myTransactiondtb.Rows.Count = 0 Then Return 0
            Return obj2String(myTransactiondtb.Rows(0)("RELATION_NO"))

        Catch ex As Exception
            subWriteLog("Gateway", "GetRelno_orgReply", ex.Message)
            Throw ex
        Finally
            If Not objDAL Is Nothing Then objDAL.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Same two-step lookup as GetRelno_orgReply, returning the original AMOUNT as text, or "-1" or
    ''' "0" when a step fails or finds nothing.
    ''' </summary>
    Private Function GetAmount_orgReply(ByVal sO_CI_ID As String, ByVal sTrx_Date As String, ByVal sSerialNo As String, ByVal sTrxType As String) As String
        Dim myLetterdtb As DataTable
        Dim myTransactiondtb As DataTable
        Dim objDAL As DBTools.DAL = Nothing
        Try
            subConnectDB(C_CICONFIGFILE, objDAL)
            myLetterdtb = Me.DB2Table("TBLLETTER_MSG", "TRX_DATE='" & EscapeSqlLiteral(sTrx_Date.Trim) & "' and O_CI_ID = '" & EscapeSqlLiteral(sO_CI_ID.Trim) & "' and Serial_no = '" & EscapeSqlLiteral(sSerialNo) & "' and trx_type = '" & EscapeSqlLiteral(sTrxType) & "'", objDAL)
            If myLetterdtb Is Nothing Then Return -1
            If myLetterdtb.Rows.Count = 0 Then Return 0

            myTransactiondtb = Me.DB2Table("tbltransactionmsg_org", "TRX_DATE='" & EscapeSqlLiteral(obj2String(myLetterdtb.Rows(0)("TRX_DATE_ORG"))) & "' and O_CI_ID = '" & EscapeSqlLiteral(obj2String(myLetterdtb.Rows(0)("O_CI_ID_ORG"))) & "' and Serial_no = '" & EscapeSqlLiteral(obj2String(myLetterdtb.Rows(0)("SERIAL_NO_ORG"))) & "' and trx_type = '" & EscapeSqlLiteral(obj2String(myLetterdtb.Rows(0)("TRX_TYPE_ORG"))) & "'", objDAL)

            If myTransactiondtb Is Nothing Then Return -1
            If myTransactiondtb.Rows.Count = 0 Then Return 0
            Return obj2String(myTransactiondtb.Rows(0)("AMOUNT"))

        Catch ex As Exception
            subWriteLog("Gateway", "GetRelno_orgReply", ex.Message)
            Throw ex
        Finally
            If Not objDAL Is Nothing Then objDAL.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Entry point for letter transfer using the shared letter DAL fields. Exceptions are logged
    ''' here and not rethrown, so one failing pass does not stop the caller.
    ''' </summary>
    Public Sub LetterCI2Core()
        Try
            ' In package mode the CITAD-to-gateway copy is skipped, and export to file runs only
            ' when the import type is file-based. Otherwise letters and then replies are copied
            ' into the gateway tables, and the export type decides whether files are written.
            If gALLOW_PACKAGE Then
                If _IMPORTTYPE = ImportExportType.FileBased Then
                    If bWRITE_LOG Then subWriteLog("LetterGateway2File begin")
                    LetterGateway2File(_objDALCi2Core_Letter, _objDALGWCi2Core_Letter)
                    ' Letters are exported before replies in both branches.
                    If bWRITE_LOG Then subWriteLog("LetterGateway2File end")
                    If bWRITE_LOG Then subWriteLog("ReplyGateway2File begin")
                    ReplyGateway2File(_objDALCi2Core_Letter, _objDALGWCi2Core_Letter)
                    If bWRITE_LOG Then subWriteLog("ReplyGateway2File end")
                End If
            Else
                LetterCITAD2Gateway(_objDALCi2Core_Letter, _objDALGWCi2Core_Letter)
                ReplyLetterCITAD2Gateway(_objDALCi2Core_Letter, _objDALGWCi2Core_Letter)
                If _EXPORTTYPE = ImportExportType.FileBased Then
                    LetterGateway2File(_objDALCi2Core_Letter, _objDALGWCi2Core_Letter)
                    ReplyGateway2File(_objDALCi2Core_Letter, _objDALGWCi2Core_Letter)
                End If
            End If
        Catch ex As Exception
            subWriteLog("Gateway", "LetterCI2Core", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies accepted letter replies for this bank from TBLLETTER_MSGX into TBLLETTERMSGX_GTW by
    ''' passing tables, filters, validators, update arrays and SQL delegates to DB2DB_LETTERX2GW.
    ''' MSG_KEY and MAC are listed as source fields to ignore.
    ''' </summary>
    Private Sub ReplyLetterCITAD2Gateway(ByVal objDAL As DBTools.DAL, ByVal objDALGW As DBTools.DAL)
        Dim SrcTable As String = "TBLLETTER_MSGX"
        Dim MsgArray(1) As String
        MsgArray(0) = "MSG_KEY"
        MsgArray(1) = "MAC"

        Dim SrcFieldArrayIgnore() As String = MsgArray
        ' Selects replies dated on or after BackDate(_TRX_DATE, iBackDate) and received by
        ' _BANK_ID that are not yet flagged. Response_code like '_000' needs four characters
        ' ending in 000. TRX_STATUS like '_____1%' needs a 1 in the sixth position. Process must
        ' be 7 or 11.
        Dim SrcCondition As String = " TRX_DATE >= '" & BackDate(_TRX_DATE, iBackDate) & "' AND R_CI_ID = '" & _BANK_ID & "'  AND (GTW_FLAG = '0' or GTW_FLAG is null) AND Response_code like '_000' AND TRX_STATUS like '_____1%' AND Process in ('7','11') "
        Dim fcnIsvalidateObj As fcnIsvalidate = New fcnIsvalidate(AddressOf ValidateLetterReplyCI2GW)

        ' Field and value array for updating back after having been put information
        Dim UpdateSrcFieldArray() As String = {"GTW_FLAG"}
        ' Since the filter takes only rows whose GTW_FLAG is '0' or null, setting it to '1' keeps
        ' a row from being selected on the next pass.
        Dim UpdateSrcFieldValueArray() As String = {"1"}

        Dim ExecuteSQLCI2GWObj As ExecuteSQLDelegate = AddressOf ExecuteSQLCI_NOSERIAL_REPLY_CITAD2Gateway
        Dim DesTable As String = "TBLLETTERMSGX_GTW"
        ' Reply destination rows are keyed on the letter fields (date, sending bank code, serial,
        ' type) rather than the original transaction fields.
        Dim DesFieldArray() As String = {"TRX_DATE_LET", "O_CI_CODE_LET", "SERIAL_NO_LET", "TRX_TYPE_LET"}
        Dim DesCondition As String = ""
        Dim fcnIsvalidateGW2CIObj As fcnIsvalidate = New fcnIsvalidate(AddressOf ValidateReplyGWFromCI)

        ' Field and value array for updating back after having been put information
        Dim UpdateDesFieldArray() As String = {"CHECK_CODE", "CREATE_FILE_RESULT_FLAG"}
        ' Destination rows get CHECK_CODE 05 and CREATE_FILE_RESULT_FLAG 0.
        Dim UpdateDesFieldValueArray() As String = {"05", "0"}
        Dim ExecuteSQLGW2CIObj As ExecuteSQLDelegate = AddressOf ExecuteSQL_LETTER
        Dim objMapTable1 As MapTable = _MapReplyGW2CITable
        Try
            ' objDAL is passed both as the source connection and again as the last argument, so
            ' both roles use the same CITAD connection.
            DB2DB_LETTERX2GW(SrcTable, SrcFieldArrayIgnore, SrcCondition, fcnIsvalidateObj, UpdateSrcFieldArray, UpdateSrcFieldValueArray, objDAL, ExecuteSQLCI2GWObj, DesTable, DesFieldArray, DesCondition, fcnIsvalidateGW2CIObj, UpdateDesFieldArray, UpdateDesFieldValueArray, objDALGW, ExecuteSQLGW2CIObj, objMapTable1, MapTable.MapType.B, objDAL) 'CITAD 2 GATEWAY
        Catch ex As Exception
            subWriteLog("Gateway", "ReplyLetterCITAD2Gateway", ex.Message)
        Finally
            ' Runs after every pass, whether or not the copy threw, and any exception is only
            ' logged.
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Copies letters for this bank from TBLLETTER_MSG into TBLLETTERMSG_GTW through
    ''' DB2DB_LETTER2GW, using the letter validators, map table and SQL delegates in place of the
    ''' reply ones.
    ''' </summary>
    Private Sub LetterCITAD2Gateway(ByVal objDAL As DBTools.DAL, ByVal objDALGW As DBTools.DAL)
        Dim SrcTable As String = "TBLLETTER_MSG"
        Dim MsgArray(1) As String
        MsgArray(0) = "MSG_KEY"
        MsgArray(1) = "MAC"

        Dim SrcFieldArrayIgnore() As String = MsgArray
        ' Same date, bank, flag, status and process filter as the reply pass, but with no response
        ' code condition.
        Dim SrcCondition As String = " TRX_DATE >= '" & BackDate(_TRX_DATE, iBackDate) & "' AND R_CI_ID = '" & _BANK_ID & "'  AND (GTW_FLAG = '0' or GTW_FLAG is null) AND TRX_STATUS like '_____1%' AND Process in ('7','11') "
        Dim fcnIsvalidateObj As fcnIsvalidate = New fcnIsvalidate(AddressOf ValidateLetterCI2GW)

        ' Field and value array for updating back after having been put information
        Dim UpdateSrcFieldArray() As String = {"GTW_FLAG"}
        Dim UpdateSrcFieldValueArray() As String = {"1"}

        Dim ExecuteSQLCI2GWObj As ExecuteSQLDelegate = AddressOf ExecuteSQLCI_NOSERIAL_LETTER_CITAD2Gateway
        Dim DesTable As String = "TBLLETTERMSG_GTW"
        ' The destination is keyed on sending and receiving bank codes, date, serial, type and
        ' create time.
        Dim DesFieldArray() As String = {"O_CI_CODE", "R_CI_CODE", "TRX_DATE", "SERIAL_NO", "TRX_TYPE", "CREATE_TIME"}
        Dim DesCondition As String = ""
        Dim fcnIsvalidateGW2CIObj As fcnIsvalidate = New fcnIsvalidate(AddressOf ValidateLetterGWFromCI)

        ' Field and value array for updating back after having been put information
        Dim UpdateDesFieldArray() As String = {"CHECK_CODE", "CREATE_FILE_RESULT_FLAG"}
        Dim UpdateDesFieldValueArray() As String = {"05", "0"}
        Dim ExecuteSQLGW2CIObj As ExecuteSQLDelegate = AddressOf ExecuteSQL_LETTER
        Dim objMapTable1 As MapTable = _MapLetterGW2CITable
        Try
            ' The mapping uses _MapLetterGW2CITable with MapType.B, and objDAL fills both the
            ' source and last-argument positions.
            DB2DB_LETTER2GW(SrcTable, SrcFieldArrayIgnore, SrcCondition, fcnIsvalidateObj, UpdateSrcFieldArray, UpdateSrcFieldValueArray, objDAL, ExecuteSQLCI2GWObj, DesTable, DesFieldArray, DesCondition, fcnIsvalidateGW2CIObj, UpdateDesFieldArray, UpdateDesFieldValueArray, objDALGW, ExecuteSQLGW2CIObj, objMapTable1, MapTable.MapType.B, objDAL) 'CITAD 2 GATEWAY
        Catch ex As Exception
            subWriteLog("Gateway", "LetterCITAD2Gateway", ex.Message)
        Finally
            GC.Collect()
        End Try
    End Sub
End Class
