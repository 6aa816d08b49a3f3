' Copies rows out of the gateway transaction table, brings reconciliation rows back into it, and
' writes export files. Each step method fills a fixed set of arguments and hands them to one of
' three shared routines: DB2DB, DB2DB_Recon2GatewayNEW or DB2File. The arguments are a row filter,
' a validator delegate, column/value arrays for the source update, a destination table, key
' columns, a map and the two DAL connections. All steps read the shared _TRX_DATE, iBackDate and
' bWRITE_LOG fields. Step failures are logged by message and not rethrown, so a caller running
' several steps in sequence continues past a failed one.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports DBTools.DAL
Imports Common.CommonFuncs
Imports Common.CommonProcs
Imports Common.CommonUsing
Imports FormCommon.FormsUsing
Imports System.IO
Imports CICompression
Imports libwscdnet

Partial Public Class clsGWCITAD

    ''' <summary>
    ''' When _CONVERT_INCOMING_UNICODE is on, rewrites every column of the row in place, including
    ''' non-string columns. Each value is turned into a string by obj2String and passed through
    ''' ABC2Unicode. When the flag is off, the row is left untouched.
    ''' </summary>
    Private Sub convertABC2Unicode(ByVal dr As DataRow)
        Dim i As Integer
        If CBool(_CONVERT_INCOMING_UNICODE) Then
            For i = 0 To dr.Table.Columns.Count - 1
                ' The converted string is assigned back into the same column, so the column's
                ' DataType must accept a string value.
                dr(i) = ABC2Unicode(obj2String(dr(i)))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Reverse of convertABC2Unicode, gated by _CONVERT_OUTGOING_UNICODE. Every column is converted
    ''' to a string and passed through Unicode2ABC. An empty result is stored as DBNull rather than
    ''' as an empty string.
    ''' </summary>
    Private Sub convertUnicode2ABC(ByVal dr As DataRow)
        Dim i As Integer
        Dim value As String
        If CBool(_CONVERT_OUTGOING_UNICODE) Then
            For i = 0 To dr.Table.Columns.Count - 1
                value = Unicode2ABC(obj2String(dr(i)))
                ' Empty conversion results become DBNull, so an empty or null input column ends up
                ' null after conversion.
                If value = "" Then
                    dr(i) = DBNull.Value
                Else
                    dr(i) = value
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Moves TYPE_FLAG '2' gateway rows whose TRX_TYPE starts with '10' into TBLHLV11D. Both the
    ''' source and the destination use objDALGW. objDAL is passed through only as DB2DB's last
    ''' argument.
    ''' </summary>
    Private Sub Gateway2HLV11D(ByVal objDAL As DBTools.DAL, ByVal objDALGW As DBTools.DAL)

        ' Key columns of the source row, passed to DB2DB alongside the filter.
        Dim DstArr As String() = {"TRX_DATE", "O_CI_CODE", "RELATION_NO", "TYPE_FLAG"}
        Dim SRCTABLE As String = "TBLTRANSACTIONMSG_GTW"

        ' Only rows for exactly _TRX_DATE with CHECK_CODE '05' and CREATE_FILE_RESULT_FLAG 0 or
        ' null qualify. Of the four Gateway2*11D steps, TYPE_FLAG '2' with TRX_TYPE '10%' picks
        ' this one.
        Dim WHERE As String = " TRX_DATE = '" & _TRX_DATE & "' AND CHECK_CODE ='05' AND TYPE_FLAG='2' AND (CREATE_FILE_RESULT_FLAG = 0 OR CREATE_FILE_RESULT_FLAG is null) And TRX_TYPE LIKE '10%' "
        Dim fcn As fcnIsvalidate = AddressOf ValidateGW211D

        ' Paired by position with SRCUPDATEVALUE, giving CHECK_CODE '06' and
        ' CREATE_FILE_RESULT_FLAG '1'. If DB2DB applies these to the copied rows, those rows no
        ' longer match the WHERE above and are not picked again on the next run.
        Dim SRCUPDATEARR As String() = {"CHECK_CODE", "CREATE_FILE_RESULT_FLAG"}
        Dim SRCUPDATEVALUE As String() = {"06", "1"}
        Dim objDALSrc As DBTools.DAL = objDALGW
        Dim funSrc As ExecuteSQLDelegate = AddressOf ExecuteSQL
        Dim DESTABLE As String = "TBLHLV11D"

        ' Destination key columns. The TYPE_FLAG '2' steps use F21 where the TYPE_FLAG '1' steps
        ' use F84.
        Dim DESTARR As String() = {"F11", "F21", "F102"}
        Dim EXTWHERE As String = ""
        ' No destination-side validator is supplied for this step.
        Dim FcnGW2HV11D As fcnIsvalidate = Nothing
        Dim SRCEXTARR As String() = Nothing
        Dim SRCEXTVALUE As String() = Nothing
        Dim objDALDest As DBTools.DAL = objDALGW
        Dim funDest As ExecuteSQLDelegate = AddressOf ExecuteSQL
        Dim Map As MapTable = _MapGW2HLV11D
        Try
            If bWRITE_LOG Then Call subWriteLog("Gateway2HLV11D begin")
            ' MapType.A is the mapping mode used by every step in this class.
            Call DB2DB(SRCTABLE, DstArr, WHERE, fcn, SRCUPDATEARR, SRCUPDATEVALUE, objDALSrc, funSrc, DESTABLE, DESTARR, EXTWHERE, FcnGW2HV11D, SRCEXTARR, SRCEXTVALUE, objDALDest, funDest, Map, MapTable.MapType.A, objDAL)
            If bWRITE_LOG Then Call subWriteLog("Gateway2HLV11D end")
        Catch ex As Exception
            Call subWriteLog("Gateway", "GW2HLV11D", ex.Message)
        Finally
            ' Runs on success, on exception and after any early exit from the Try block.
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Same as Gateway2HLV11D but for TRX_TYPE starting with '20' or '30', writing into TBLHHV11D.
    ''' Unlike Gateway2HLV11D, it writes no begin/end log lines.
    ''' </summary>
    Private Sub Gateway2HHV11D(ByVal objDAL As DBTools.DAL, ByVal objDALGW As DBTools.DAL)
        Dim DstArr As String() = {"TRX_DATE", "O_CI_CODE", "RELATION_NO", "TYPE_FLAG"}
        Dim SRCTABLE As String = "TBLTRANSACTIONMSG_GTW"

        ' The two TRX_TYPE prefixes are grouped in parentheses so the OR does not escape the
        ' preceding AND conditions.
        Dim WHERE As String = " TRX_DATE = '" & _TRX_DATE & "' AND CHECK_CODE ='05' AND TYPE_FLAG='2' AND (CREATE_FILE_RESULT_FLAG = 0 OR CREATE_FILE_RESULT_FLAG IS NULL) AND (TRX_TYPE like '20%' OR TRX_TYPE LIKE '30%')"
        Dim fcn As fcnIsvalidate = AddressOf ValidateGW211D

        Dim SRCUPDATEARR As String() = {"CHECK_CODE", "CREATE_FILE_RESULT_FLAG"}
        Dim SRCUPDATEVALUE As String() = {"06", "1"}
        Dim objDALSrc As DBTools.DAL = objDALGW
        Dim funSrc As ExecuteSQLDelegate = AddressOf ExecuteSQL
        Dim DESTABLE As String = "TBLHHV11D"

        Dim DESTARR As String() = {"F11", "F21", "F102"}
        Dim EXTWHERE As String = ""
        Dim FcnGW2HV11D As fcnIsvalidate = Nothing
        Dim SRCEXTARR As String() = Nothing
        Dim SRCEXTVALUE As String() = Nothing
        Dim objDALDest As DBTools.DAL = objDALGW
        Dim funDest As ExecuteSQLDelegate = AddressOf ExecuteSQL
        Dim Map As MapTable = _MapGW2HHV11D
        Try
            Call DB2DB(SRCTABLE, DstArr, WHERE, fcn, SRCUPDATEARR, SRCUPDATEVALUE, objDALSrc, funSrc, DESTABLE, DESTARR, EXTWHERE, FcnGW2HV11D, SRCEXTARR, SRCEXTVALUE, objDALDest, funDest, Map, MapTable.MapType.A, objDAL)
        Catch ex As Exception
            Call subWriteLog("Gateway", "GW2HHV11D", ex.Message)
        Finally
            GC.Collect()
        End Try
    End Sub


    ''' <summary>
    ''' TYPE_FLAG '1' counterpart of Gateway2HLV11D: rows with TRX_TYPE '10%' go to TBLLV11D.
    ''' </summary>
    Private Sub Gateway2LV11D(ByVal objDAL As DBTools.DAL, ByVal objDALGW As DBTools.DAL)

        Dim DstArr As String() = {"TRX_DATE", "O_CI_CODE", "RELATION_NO", "TYPE_FLAG"}
        Dim SRCTABLE As String = "TBLTRANSACTIONMSG_GTW"

        Dim WHERE As String = " TRX_DATE = '" & _TRX_DATE & "' AND CHECK_CODE ='05' and TYPE_FLAG='1' and (CREATE_FILE_RESULT_FLAG = 0 or CREATE_FILE_RESULT_FLAG is null) And TRX_TYPE like '10%' "
        Dim fcn As fcnIsvalidate = AddressOf ValidateGW211D

        Dim SRCUPDATEARR As String() = {"CHECK_CODE", "CREATE_FILE_RESULT_FLAG"}
        Dim SRCUPDATEVALUE As String() = {"06", "1"}
        Dim objDALSrc As DBTools.DAL = objDALGW
        Dim funSrc As ExecuteSQLDelegate = AddressOf ExecuteSQL
        Dim DESTABLE As String = "TBLLV11D"

        ' TYPE_FLAG '1' destinations are keyed on F84 in place of F21.
        Dim DESTARR As String() = {"F11", "F84", "F102"}
        Dim EXTWHERE As String = ""
        Dim FcnGW2HV11D As fcnIsvalidate = Nothing
        Dim SRCEXTARR As String() = Nothing
        Dim SRCEXTVALUE As String() = Nothing
        Dim objDALDest As DBTools.DAL = objDALGW
        Dim funDest As ExecuteSQLDelegate = AddressOf ExecuteSQL
        Dim Map As MapTable = _MapGW2LV11D
        Try
            Call DB2DB(SRCTABLE, DstArr, WHERE, fcn, SRCUPDATEARR, SRCUPDATEVALUE, objDALSrc, funSrc, DESTABLE, DESTARR, EXTWHERE, FcnGW2HV11D, SRCEXTARR, SRCEXTVALUE, objDALDest, funDest, Map, MapTable.MapType.A, objDAL)
        Catch ex As Exception
            Call subWriteLog("Gateway", "GW2LV11D", ex.Message)
        Finally
            GC.Collect()
        End Try
    End Sub


    ''' <summary>
    ''' TYPE_FLAG '1' rows with TRX_TYPE '20%' or '30%' go to TBLHV11D. This completes the four
    ''' combinations of TYPE_FLAG 1/2 and TRX_TYPE 10 versus 20/30.
    ''' </summary>
    Private Sub Gateway2HV11D(ByVal objDAL As DBTools.DAL, ByVal objDALGW As DBTools.DAL)

        Dim DstArr As String() = {"TRX_DATE", "O_CI_CODE", "RELATION_NO", "TYPE_FLAG"}
        Dim SRCTABLE As String = "TBLTRANSACTIONMSG_GTW"

        ' Differs from the other three 11D filters only in the TYPE_FLAG and TRX_TYPE conditions.
        Dim WHERE As String = "TRX_DATE = '" & _TRX_DATE & "' AND  CHECK_CODE ='05' AND TYPE_FLAG='1' AND (CREATE_FILE_RESULT_FLAG = 0 OR CREATE_FILE_RESULT_FLAG IS NULL) AND (TRX_TYPE like '20%' or TRX_TYPE like '30%')"
        Dim fcn As fcnIsvalidate = AddressOf ValidateGW211D

        Dim SRCUPDATEARR As String() = {"CHECK_CODE", "CREATE_FILE_RESULT_FLAG"}
        Dim SRCUPDATEVALUE As String() = {"06", "1"}
        Dim objDALSrc As DBTools.DAL = objDALGW
        Dim funSrc As ExecuteSQLDelegate = AddressOf ExecuteSQL
        Dim DESTABLE As String = "TBLHV11D"

        Dim DESTARR As String() = {"F11", "F84", "F102"}
        Dim EXTWHERE As String = ""
        Dim FcnGW2HV11D As fcnIsvalidate = Nothing
        Dim SRCEXTARR As String() = Nothing
        Dim SRCEXTVALUE As String() = Nothing
        Dim objDALDest As DBTools.DAL = objDALGW
        Dim funDest As ExecuteSQLDelegate = AddressOf ExecuteSQL
        Dim Map As MapTable = _MapGW2HV11D
        Try
            Call DB2DB(SRCTABLE, DstArr, WHERE, fcn, SRCUPDATEARR, SRCUPDATEVALUE, objDALSrc, funSrc, DESTABLE, DESTARR, EXTWHERE, FcnGW2HV11D, SRCEXTARR, SRCEXTVALUE, objDALDest, funDest, Map, MapTable.MapType.A, objDAL)
        Catch ex As Exception
            Call subWriteLog("Gateway", "GW2HV11D", ex.Message)
        Finally
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Moves TYPE_FLAG '0' gateway rows into TBLEXPORT. This step checks rows on both sides:
    ''' ValidateGW2Export on the source and ValidateExportFromGW on the destination.
    ''' </summary>
    Private Sub Gateway2Export(ByVal objDAL As DBTools.DAL, ByVal objDALGW As DBTools.DAL)
        ' Here the source key uses SERIAL_NO instead of RELATION_NO, unlike the 11D steps.
        Dim DstArr As String() = {"TRX_DATE", "SERIAL_NO", "O_CI_CODE", "TYPE_FLAG"}
        Dim SRCTABLE As String = "TBLTRANSACTIONMSG_GTW"

        ' Uses a date range instead of a single day. Every TRX_DATE from BackDate(_TRX_DATE,
        ' iBackDate) onward qualifies, so rows left unprocessed on earlier days are still
        ' collected.
        Dim WHERE As String = "  TRX_DATE >= '" & BackDate(_TRX_DATE, iBackDate) & "' " & "AND CHECK_CODE = '05' " & _
                                "AND TYPE_FLAG='0' AND (CREATE_FILE_RESULT_FLAG = 0 OR CREATE_FILE_RESULT_FLAG IS NULL) "
        Dim fcn As fcnIsvalidate = AddressOf ValidateGW2Export

        Dim SRCUPDATEARR As String() = {"CHECK_CODE", "CREATE_FILE_RESULT_FLAG"}
        Dim SRCUPDATEVALUE As String() = {"06", "1"}
        Dim objDALSrc As DBTools.DAL = objDALGW
        Dim funSrc As ExecuteSQLDelegate = AddressOf ExecuteSQL
        Dim DESTABLE As String = "TBLEXPORT"

        ' Destination key columns in TBLEXPORT.
        Dim DESTARR As String() = {"F110", "F21", "F12"}
        Dim EXTWHERE As String = ""
        ' Destination-side validator handed to DB2DB in the slot left Nothing by the 11D steps.
        Dim FcnExportFromGW As fcnIsvalidate = AddressOf ValidateExportFromGW
        Dim SRCEXTARR As String() = Nothing
        Dim SRCEXTVALUE As String() = Nothing
        Dim objDALDest As DBTools.DAL = objDALGW
        Dim funDest As ExecuteSQLDelegate = AddressOf ExecuteSQL
        Dim Map As MapTable = _MapGWTable2EXPORT
        Try
            If bWRITE_LOG Then Call subWriteLog("Gateway2Export begin")
            Call DB2DB(SRCTABLE, DstArr, WHERE, fcn, SRCUPDATEARR, SRCUPDATEVALUE, objDALSrc, funSrc, DESTABLE, DESTARR, EXTWHERE, FcnExportFromGW, SRCEXTARR, SRCEXTVALUE, objDALDest, funDest, Map, MapTable.MapType.A, objDAL)

            If bWRITE_LOG Then Call subWriteLog("Gateway2Export end")
        Catch ex As Exception
            ' Uses the two-argument subWriteLog form, unlike the other steps.
            Call subWriteLog("Gateway2Export Exception", ex.Message)
        Finally
            GC.Collect()
        End Try
    End Sub


    ''' <summary>
    ''' Reverse direction: reads reconciliation rows from TBLHV_COMPARE through objDAL and inserts
    ''' them into the gateway table through objDALGW. It runs only after both the file check and the
    ''' compare check succeed.
    ''' </summary>
    Private Sub CITADHVRecon2Gateway(ByVal objDAL As DBTools.DAL, ByVal objDALGW As DBTools.DAL)
        Dim DstArr As String() = {"O_CI_ID", "SERIAL_NO", "TRX_DATE"}
        Dim SRCTABLE As String = "TBLHV_COMPARE"

        ' TRX_DATE is compared as a string, so the lower bound from BackDate must have the same
        ' text format as the stored dates.
        Dim WHERE As String = " TRX_DATE >= '" & BackDate(_TRX_DATE, iBackDate) & "' AND (GTW_FLAG = '0' OR GTW_FLAG IS NULL) " & _
                              " AND rownum <= 1000 "
        ' On a SQL DBType no row limit is applied. For any other DBType the Oracle rownum
        ' pseudo-column caps a single pass at 5000 rows, and the remaining rows wait for later
        ' runs.
        If Common.CommonUsing.DBType.ToUpper = "SQL" Then
            WHERE = " TRX_DATE >= '" & BackDate(_TRX_DATE, iBackDate) & "' AND (GTW_FLAG = '0' OR GTW_FLAG IS NULL) "
        Else
            WHERE = " TRX_DATE >= '" & BackDate(_TRX_DATE, iBackDate) & "' AND (GTW_FLAG = '0' OR GTW_FLAG IS NULL) " & _
                    " AND rownum <= 5000 "
        End If
        ' No source-side validator: every row matching the WHERE is handed on.
        Dim fcn As fcnIsvalidate = Nothing

        ' Sets GTW_FLAG to '1' on the source row, which takes it out of the GTW_FLAG '0'/null
        ' filter for later runs.
        Dim SRCUPDATEARR As String() = {"GTW_FLAG"}
        Dim SRCUPDATEVALUE As String() = {"1"}
        Dim objDALSrc As DBTools.DAL = objDAL
        Dim funSrc As ExecuteSQLDelegate = AddressOf ExecuteSQL
        Dim DESTABLE As String = "TBLTRANSACTIONMSG_GTW"

        Dim DESTARR As String() = {"O_CI_CODE", "TRX_DATE", "RELATION_NO", "TYPE_FLAG"}
        Dim EXTWHERE As String = ""
        ' Destination-side validator applied by DB2DB_Recon2GatewayNEW before inserting into the
        ' gateway table.
        Dim FcnCITADFromCompare As fcnIsvalidate = AddressOf ValidateGWFrom_VCompare

        ' Extra column/value pair for the destination. HV and LV reconciliation rows are tagged
        ' TYPE_FLAG '1', while the HO variants use '2'.
        Dim SRCEXTARR As String() = {"TYPE_FLAG"}
        Dim SRCEXTVALUE As String() = {"1"}
        Dim objDALDest As DBTools.DAL = objDALGW
        Dim funDest As ExecuteSQLDelegate = AddressOf ExecuteSQL
        Dim Map As MapTable = _MapCOMPARE2GW
        Try
            ' Both checks are date-bound to _TRX_DATE. If either returns False, the step exits
            ' without logging, and Finally still runs.
            If Not fcnCheckExistFile(_TRX_DATE, "RHV_CR") Then
                Exit Sub
            End If
            ' The "HV"/"ALL" arguments select which comparison is checked. The LV step passes "LV"
            ' instead.
            If Not fcnCheckCompare(_TRX_DATE, gBANK_ID, "HV", "ALL") Then
                Exit Sub
            End If
            If bWRITE_LOG Then Call subWriteLog("Chuyển dữ liệu đối chiếu HV từ CI sang GW begin")
            ' Uses the reconciliation-specific transfer routine rather than DB2DB.
            Call DB2DB_Recon2GatewayNEW(SRCTABLE, DstArr, WHERE, fcn, SRCUPDATEARR, SRCUPDATEVALUE, objDALSrc, funSrc, DESTABLE, DESTARR, EXTWHERE, FcnCITADFromCompare, SRCEXTARR, SRCEXTVALUE, objDALDest, funDest, Map, MapTable.MapType.A, objDAL)
            If bWRITE_LOG Then Call subWriteLog("Chuyển dữ liệu đối chiếu HV từ CI sang GW end")
        Catch ex As Exception
            Call subWriteLog("Gateway", "CIHVRecon2GW", ex.Message)
        Finally
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' LV counterpart of CITADHVRecon2Gateway. It reads TBLLV_COMPARE and requires the "RLV_CR"
    ''' file and an "LV" compare check.
    ''' </summary>
    Private Sub CITADLVRecon2Gateway(ByVal objDAL As DBTools.DAL, ByVal objDALGW As DBTools.DAL)
        Dim DstArr As String() = {"O_CI_ID", "SERIAL_NO", "TRX_DATE"}
        Dim SRCTABLE As String = "TBLLV_COMPARE"

        ' Replaced by one of the branches below, which apply the same SQL/non-SQL rule as the HV
        ' step.
        Dim WHERE As String = " TRX_DATE >= '" & BackDate(_TRX_DATE, iBackDate) & "' AND (GTW_FLAG = '0' OR GTW_FLAG IS NULL)"
        If Common.CommonUsing.DBType.ToUpper = "SQL" Then
            WHERE = " TRX_DATE >= '" & BackDate(_TRX_DATE, iBackDate) & "' AND (GTW_FLAG = '0' OR GTW_FLAG IS NULL) "
        Else
            WHERE = " TRX_DATE >= '" & BackDate(_TRX_DATE, iBackDate) & "' AND (GTW_FLAG = '0' OR GTW_FLAG IS NULL) " & _
                      " AND rownum <= 5000 "
        End If
        Dim fcn As fcnIsvalidate = Nothing

        Dim SRCUPDATEARR As String() = {"GTW_FLAG"}
        Dim SRCUPDATEVALUE As String() = {"1"}
        Dim objDALSrc As DBTools.DAL = objDAL
        Dim funSrc As ExecuteSQLDelegate = AddressOf ExecuteSQL
        Dim DESTABLE As String = "TBLTRANSACTIONMSG_GTW"

        Dim DESTARR As String() = {"O_CI_CODE", "TRX_DATE", "RELATION_NO", "TYPE_FLAG"}
        Dim EXTWHERE As String = ""
        Dim FcnCITADFromCompare As fcnIsvalidate = AddressOf ValidateGWFrom_VCompare

        ' Tagged TYPE_FLAG '1', the same as the HV reconciliation rows.
        Dim SRCEXTARR As String() = {"TYPE_FLAG"}
        Dim SRCEXTVALUE As String() = {"1"}
        Dim objDALDest As DBTools.DAL = objDALGW
        Dim funDest As ExecuteSQLDelegate = AddressOf ExecuteSQL
        Dim Map As MapTable = _MapCOMPARE2GW
        Try
            ' Exits silently when the LV reconciliation file check fails.
            If Not fcnCheckExistFile(_TRX_DATE, "RLV_CR") Then
                Exit Sub
            End If
            If Not fcnCheckCompare(_TRX_DATE, gBANK_ID, "LV", "ALL") Then
                Exit Sub
            End If
            If bWRITE_LOG Then Call subWriteLog("Chuyển dữ liệu đối chiếu LV từ CI sang GW begin")
            Call DB2DB_Recon2GatewayNEW(SRCTABLE, DstArr, WHERE, fcn, SRCUPDATEARR, SRCUPDATEVALUE, objDALSrc, funSrc, DESTABLE, DESTARR, EXTWHERE, FcnCITADFromCompare, SRCEXTARR, SRCEXTVALUE, objDALDest, funDest, Map, MapTable.MapType.A, objDAL)
            If bWRITE_LOG Then Call subWriteLog("Chuyển dữ liệu đối chiếu LV từ CI sang GW end")

        Catch ex As Exception
            Call subWriteLog("Gateway", "CILVRecon2GW", ex.Message)
        Finally
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' HO variant for HV. It reads TBLHHV_COMPARE, validates with ValidateGWFromH_VCompare and
    ''' inserts rows tagged TYPE_FLAG '2'.
    ''' </summary>
    Private Sub CITADHHVRecon2Gateway(ByVal objDAL As DBTools.DAL, ByVal objDALGW As DBTools.DAL)
        Dim DstArr As String() = {"O_CI_ID", "SERIAL_NO", "TRX_DATE"}
        Dim SRCTABLE As String = "TBLHHV_COMPARE"

        Dim WHERE As String = " TRX_DATE >= '" & BackDate(_TRX_DATE, iBackDate) & "' AND (GTW_FLAG = '0' OR GTW_FLAG IS NULL) "
        If Common.CommonUsing.DBType.ToUpper = "SQL" Then
            WHERE = " TRX_DATE >= '" & BackDate(_TRX_DATE, iBackDate) & "' AND (GTW_FLAG = '0' OR GTW_FLAG IS NULL) "
        Else
            WHERE = " TRX_DATE >= '" & BackDate(_TRX_DATE, iBackDate) & "' AND (GTW_FLAG = '0' OR GTW_FLAG IS NULL) " & _
                    " AND rownum <= 5000 "
        End If
        Dim fcn As fcnIsvalidate = Nothing

        Dim SRCUPDATEARR As String() = {"GTW_FLAG"}
        Dim SRCUPDATEVALUE As String() = {"1"}
        Dim objDALSrc As DBTools.DAL = objDAL
        Dim funSrc As ExecuteSQLDelegate = AddressOf ExecuteSQL
        Dim DESTABLE As String = "TBLTRANSACTIONMSG_GTW"

        Dim DESTARR As String() = {"O_CI_CODE", "TRX_DATE", "RELATION_NO", "TYPE_FLAG"}
        Dim EXTWHERE As String = ""
        Dim FcnCITADFromCompare As fcnIsvalidate = AddressOf ValidateGWFromH_VCompare

        Dim SRCEXTARR As String() = {"TYPE_FLAG"}
        ' TYPE_FLAG '2' marks these gateway rows as HO reconciliation rows, distinct from the '1'
        ' rows of the ordinary HV/LV steps.
        Dim SRCEXTVALUE As String() = {"2"}
        Dim objDALDest As DBTools.DAL = objDALGW
        Dim funDest As ExecuteSQLDelegate = AddressOf ExecuteSQL
        Dim Map As MapTable = _MapCOMPARE2GW
        Try
            ' Requires the "RHV_HR" file, where the non-HO HV step checks "RHV_CR".
            If Not fcnCheckExistFile(_TRX_DATE, "RHV_HR") Then
                Exit Sub
            End If
            ' fcnCheckCompareHO replaces fcnCheckCompare, so the HO step depends on a separate
            ' condition from the non-HO step.
            If Not fcnCheckCompareHO(_TRX_DATE, gBANK_ID, "HV", "ALL") Then 'Bổ xung kiểm tra file đối chiếu chi nhánh gửi lên trước khi đưa đối chiếu Hội sở
                Exit Sub
            End If
            If bWRITE_LOG Then Call subWriteLog("Chuyển dữ liệu đối chiếu HO-HV từ CI sang GW begin")
            Call DB2DB_Recon2GatewayNEW(SRCTABLE, DstArr, WHERE, fcn, SRCUPDATEARR, SRCUPDATEVALUE, objDALSrc, funSrc, DESTABLE, DESTARR, EXTWHERE, FcnCITADFromCompare, SRCEXTARR, SRCEXTVALUE, objDALDest, funDest, Map, MapTable.MapType.A, objDAL)
            If bWRITE_LOG Then Call subWriteLog("Chuyển dữ liệu đối chiếu HO-HV từ CI sang GW end")
        Catch ex As Exception
            Call subWriteLog("Gateway", "CIHHVRecon2GW", ex.Message)
        Finally
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' HO variant for LV: TBLHLV_COMPARE into the gateway table with TYPE_FLAG '2', gated on
    ''' "RLV_HR" and fcnCheckCompareHO for "LV".
    ''' </summary>
    Private Sub CITADHLVRecon2Gateway(ByVal objDAL As DBTools.DAL, ByVal objDALGW As DBTools.DAL)
        Dim DstArr As String() = {"O_CI_ID", "SERIAL_NO", "TRX_DATE"}
        Dim SRCTABLE As String = "TBLHLV_COMPARE"

        Dim WHERE As String = " TRX_DATE >= '" & BackDate(_TRX_DATE, iBackDate) & "' AND (GTW_FLAG = '0' OR GTW_FLAG IS NULL) "
        If Common.CommonUsing.DBType.ToUpper = "SQL" Then
            WHERE = " TRX_DATE >= '" & BackDate(_TRX_DATE, iBackDate) & "' AND (GTW_FLAG = '0' OR GTW_FLAG IS NULL) "
        Else
            WHERE = " TRX_DATE >= '" & BackDate(_TRX_DATE, iBackDate) & "' AND (GTW_FLAG = '0' OR GTW_FLAG IS NULL) " & _
                        " AND rownum <= 5000 "
        End If

        Dim fcn As fcnIsvalidate = Nothing

        Dim SRCUPDATEARR As String() = {"GTW_FLAG"}
        Dim SRCUPDATEVALUE As String() = {"1"}
        Dim objDALSrc As DBTools.DAL = objDAL
        Dim funSrc As ExecuteSQLDelegate = AddressOf ExecuteSQL
        Dim DESTABLE As String = "TBLTRANSACTIONMSG_GTW"

        Dim DESTARR As String() = {"O_CI_CODE", "TRX_DATE", "RELATION_NO", "TYPE_FLAG"}
        Dim EXTWHERE As String = ""
        ' Shares the HO validator with CITADHHVRecon2Gateway.
        Dim FcnCITADFromCompare As fcnIsvalidate = AddressOf ValidateGWFromH_VCompare

        Dim SRCEXTARR As String() = {"TYPE_FLAG"}
        Dim SRCEXTVALUE As String() = {"2"}
        Dim objDALDest As DBTools.DAL = objDALGW
        Dim funDest As ExecuteSQLDelegate = AddressOf ExecuteSQL
        Dim Map As MapTable = _MapCOMPARE2GW
        Try
            ' If the HO LV file check fails, the step stops before any row is read.
            If Not fcnCheckExistFile(_TRX_DATE, "RLV_HR") Then
                Exit Sub
            End If
            If Not fcnCheckCompareHO(_TRX_DATE, gBANK_ID, "LV", "ALL") Then 'Bổ xung kiểm tra file đối chiếu chi nhánh gửi lên trước khi đưa đối chiếu Hội sở
                Exit Sub
            End If
            If bWRITE_LOG Then Call subWriteLog("Chuyển dữ liệu đối chiếu HO-LV từ CI sang GW begin")
            Call DB2DB_Recon2GatewayNEW(SRCTABLE, DstArr, WHERE, fcn, SRCUPDATEARR, SRCUPDATEVALUE, objDALSrc, funSrc, DESTABLE, DESTARR, EXTWHERE, FcnCITADFromCompare, SRCEXTARR, SRCEXTVALUE, objDALDest, funDest, Map, MapTable.MapType.A, objDAL)
            If bWRITE_LOG Then Call subWriteLog("Chuyển dữ liệu đối chiếu HO-LV từ CI sang GW end")
        Catch ex As Exception
            Call subWriteLog("Gateway", "CIHLVRecon2GW", ex.Message)
        Finally
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Writes qualifying TYPE_FLAG '0' gateway rows to a file through DB2File, but only when
    ''' _EXPORTTYPE is FileBased. For any other export type it does nothing. The file name prefix
    ''' depends on _EXPORTSTYLE.
    ''' </summary>
    Private Sub Gateway2File(ByVal objDAL As DBTools.DAL, ByVal objDALGW As DBTools.DAL)
        Dim fileName As String
        Dim SRCTABLE As String = "TBLTRANSACTIONMSG_GTW"

        Dim DstArr As String() = {"TRX_DATE", "SERIAL_NO", "O_CI_CODE", "TYPE_FLAG"}

        ' Same selection as Gateway2Export, except CREATE_FILE_RESULT_FLAG is compared with the
        ' string '0' instead of the number 0.
        Dim WHERE As String = " CHECK_CODE = '05' and TYPE_FLAG='0' and (CREATE_FILE_RESULT_FLAG = '0' or CREATE_FILE_RESULT_FLAG is null) and trx_date >= '" & BackDate(_TRX_DATE, iBackDate) & "'"
        Dim fcn As fcnIsvalidate = AddressOf ValidateGW2Export

        ' Unlike the other export steps, CHECK_CODE is not updated. Only CREATE_FILE_RESULT_FLAG
        ' and FILE_NAME are set, and CREATE_FILE_RESULT_FLAG '1' is enough to drop the row out of
        ' the filter above.
        Dim SRCUPDATEARR As String() = {"CREATE_FILE_RESULT_FLAG", "FILE_NAME"}
        Dim SRCUPDATEVALUE As String() = {"1", ""}

        ' objDALDest is declared here but only funDest is passed to DB2File. Both DAL objects are
        ' passed directly.
        Dim objDALDest As DBTools.DAL = objDALGW
        Dim funDest As ExecuteSQLDelegate = AddressOf ExecuteSQL

        Try
            ' When the export type is not FileBased, the whole block is skipped and no log line is
            ' written.
            If _EXPORTTYPE = ImportExportType.FileBased Then
                ' Style-to-prefix mapping: NewStyle21 gives 00GWIVS, NewStyle gives 01GWINC,
                ' OldStyle gives 02CIINC, and any other style falls through to 03CIINC.
                If _EXPORTSTYLE = ImportExportStyle.NewStyle21 Then
                    fileName = "00GWIVS"
                ElseIf _EXPORTSTYLE = ImportExportStyle.NewStyle Then
                    fileName = "01GWINC"
                ElseIf _EXPORTSTYLE = ImportExportStyle.OldStyle Then
                    fileName = "02CIINC"
                Else
                    fileName = "03CIINC"
                End If

                If bWRITE_LOG Then Call subWriteLog("Gateway2File begin")
                ' _BANK_CODE and the "RELATION_NO" column name are passed to DB2File together with
                ' the name prefix. RELATION_NO is passed separately from DstArr, which holds
                ' SERIAL_NO.
                Call DB2File(SRCTABLE, DstArr, WHERE, fcn, SRCUPDATEARR, SRCUPDATEVALUE, objDALGW, objDAL, funDest, fileName, _BANK_CODE, "RELATION_NO")
                If bWRITE_LOG Then Call subWriteLog("Gateway2File end")
            End If
        Catch ex As Exception
            ' This step has no Finally block, so GC.Collect is not called here.
            Call subWriteLog("Gateway 2 File Exception", ex.Message)
        End Try

    End Sub
End Class
