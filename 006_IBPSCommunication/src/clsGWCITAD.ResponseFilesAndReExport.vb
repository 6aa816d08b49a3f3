' Exports gateway transaction rows to files, marks gateway rows for re-export, and supplies lookup
' helpers and field maps for the partial clsGWCITAD class. Each Gateway2* routine builds a filter
' over TBLTRANSACTIONMSG_GTW from the shared _TRX_DATE, _EXPORTTYPE and _EXPORTSTYLE fields. It
' passes that filter to DB2File together with a row validator, a file prefix and a flag update.
' The ReExport* routines set CREATE_FILE_RESULT_FLAG back to 0 (and, for transactions, CHECK_CODE
' to 05), so the rows again carry the values the transaction export filters test for. subConnectDB
' is given C_CIGWCONFIGFILE for the DAL that works on the *_gtw tables and C_CICONFIGFILE for the
' one that reads TBLTRANSACTIONMSG_ORG.
Imports System.IO

Imports DBTools
Imports Common.IBPSCryptography
Imports System.Data
Imports System.Diagnostics
Imports FormCommon
Partial Public Class clsGWCITAD
    ''' <summary>
    ''' Passed to subConnectDB to open the DAL that reads and updates TBLTRANSACTIONMSG_ORG, as in
    ''' Test and Serial2Relation.
    ''' </summary>
    Private Const C_CICONFIGFILE As String = "DBConfig.ini"
    ''' <summary>
    ''' Passed to subConnectDB to open the DAL used against the *_gtw tables, as in Test and the
    ''' three ReExport routines.
    ''' </summary>
    Private Const C_CIGWCONFIGFILE As String = "DBConfigGW.ini"

    ''' <summary>
    ''' Selects gateway rows with CHECK_CODE 02, 03 or 04 and TYPE_FLAG 0 that have no file flag
    ''' yet. The lower date bound reaches back iBackDate days, so with _TRX_DATE 20081118 and
    ''' iBackDate 3 the filter keeps rows dated 20081115 or later. The comparison is on text, which
    ''' matches date order for equal-length yyyyMMdd values.
    ''' </summary>
    Private Sub Gateway2ResponseFile(ByVal objDAL As DAL, ByVal objDALGW As DAL)
        Const sMapName As String = "TBLTRANSACTIONMSG_GTW"
        Dim arrColumnNames() As String = {"TRX_DATE", "RELATION_NO", "O_CI_CODE", "TYPE_FLAG"}
        Dim sMyExtractCondition As String = " CHECK_CODE in ('02','03','04') and TYPE_FLAG='0' and (CREATE_FILE_RESULT_FLAG = 0 or CREATE_FILE_RESULT_FLAG is null) and trx_date >= '" & BackDate(_TRX_DATE, iBackDate) & "'"
        Dim sFilePrefix As String
        Dim fcnValidate As New fcnIsvalidate(AddressOf ValidateGW2Export)
        ' The update pair sets CREATE_FILE_RESULT_FLAG to 1; because the filter only takes rows
        ' where that flag is 0 or null, any row carrying 1 is skipped by later runs.
        Dim arrUpdateColumns() As String = {"CREATE_FILE_RESULT_FLAG"}
        Dim arrUpdateValues() As String = {"1"}
        Dim rsDB As DAL = objDALGW
        Dim execSQL As New ExecuteSQLDelegate(AddressOf ExecuteSQL)
        Try
            ' Only the file-based, new-style combination exports here; every other mode returns
            ' without touching any rows.
            If _EXPORTTYPE = ImportExportType.FileBased Then
                If _EXPORTSTYLE = ImportExportStyle.NewStyle Then
                    sFilePrefix = "01GTWOCR"
                    DB2File(sMapName, arrColumnNames, sMyExtractCondition, fcnValidate, arrUpdateColumns, arrUpdateValues, objDALGW, objDAL, execSQL, sFilePrefix, "", Nothing)
                End If
            End If
        Catch ex As Exception
            ' Errors are logged under the GW2ResponseFile tag and not rethrown, so the caller
            ' carries on with its next step.
            Common.CommonUsing.subWriteLog("Gateway", "GW2ResponseFile", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Exports CHECK_CODE 05, TYPE_FLAG 1 rows whose trx_type starts with 20 or 30 (for example
    ''' 201001) through DB2File. Unlike the response export, it matches _TRX_DATE exactly, with any
    ''' quote doubled, instead of a back-dated range.
    ''' </summary>
    Private Sub Gateway2HV11DFile(ByVal objDAL As DAL, ByVal objDALGW As DAL)
        Const sMapName As String = "TBLTRANSACTIONMSG_GTW"
        Dim arrColumnNames() As String = {"RELATION_NO", "O_CI_CODE", "TRX_DATE", "TYPE_FLAG"}
        Dim sMyExtractCondition As String = " CHECK_CODE ='05' and TYPE_FLAG='1' and (CREATE_FILE_RESULT_FLAG = 0 or CREATE_FILE_RESULT_FLAG is null) And (trx_type like '20%' or trx_type like '30%')and trx_date = '" & Replace(_TRX_DATE, "'", "''") & "'"
        Dim sFilePrefix As String
        Dim fcnValidate As New fcnIsvalidate(AddressOf ValidateGW211D)
        ' CREATE_FILE_RESULT_FLAG 1 takes a row out of this filter. ReExportData later puts such
        ' rows back by setting CHECK_CODE to 05 and the flag to 0.
        Dim arrUpdateColumns() As String = {"CREATE_FILE_RESULT_FLAG"}
        Dim arrUpdateValues() As String = {"1"}
        Dim rsDB As DAL = objDALGW
        Dim execSQL As New ExecuteSQLDelegate(AddressOf ExecuteSQL)

        Try
            ' In file-based mode both styles export and differ only in the file prefix; any other
            ' export type does nothing.
            If _EXPORTTYPE = ImportExportType.FileBased Then
                If _EXPORTSTYLE = ImportExportStyle.NewStyle Then
                    sFilePrefix = "01GWICH"
                Else
                    sFilePrefix = "02HV11"
                End If
                DB2File(sMapName, arrColumnNames, sMyExtractCondition, fcnValidate, arrUpdateColumns, arrUpdateValues, objDALGW, objDAL, execSQL, sFilePrefix, "", Nothing)
            End If
        Catch ex As Exception
            Common.CommonUsing.subWriteLog("Gateway", "GW2HV11DFile", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same as Gateway2HV11DFile but for trx_type starting with 10. For TYPE_FLAG 1 the two
    ''' routines split the CHECK_CODE 05 rows: 101002 lands here and 201001 there.
    ''' </summary>
    Private Sub Gateway2LV11DFile(ByVal objDAL As DAL, ByVal objDALGW As DAL)
        Const sMapName As String = "TBLTRANSACTIONMSG_GTW"
        Dim arrColumnNames() As String = {"RELATION_NO", "O_CI_CODE", "TRX_DATE", "TYPE_FLAG"}
        Dim sMyExtractCondition As String = " CHECK_CODE ='05' and TYPE_FLAG='1' and (CREATE_FILE_RESULT_FLAG = 0 or CREATE_FILE_RESULT_FLAG is null) And trx_type like '10%' and trx_date = '" & Replace(_TRX_DATE, "'", "''") & "'"
        Dim sFilePrefix As String
        Dim fcnValidate As New fcnIsvalidate(AddressOf ValidateGW211D)
        Dim arrUpdateColumns() As String = {"CREATE_FILE_RESULT_FLAG"}
        Dim arrUpdateValues() As String = {"1"}
        Dim rsDB As DAL = objDALGW
        Dim execSQL As New ExecuteSQLDelegate(AddressOf ExecuteSQL)
        Try
            If _EXPORTTYPE = ImportExportType.FileBased Then
                If _EXPORTSTYLE = ImportExportStyle.NewStyle Then
                    sFilePrefix = "01GWICL"
                Else
                    sFilePrefix = "02LV11"
                End If
                DB2File(sMapName, arrColumnNames, sMyExtractCondition, fcnValidate, arrUpdateColumns, arrUpdateValues, objDALGW, objDAL, execSQL, sFilePrefix, "", Nothing)
            End If
        Catch ex As Exception
            Common.CommonUsing.subWriteLog("Gateway", "GW2LV11DFile", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same selection as Gateway2HV11DFile except for TYPE_FLAG 2, so a row with a 20 or 30
    ''' trx_type goes to one routine or the other depending only on its type flag.
    ''' </summary>
    Private Sub Gateway2HHV11DFile(ByVal objDAL As DAL, ByVal objDALGW As DAL)
        Const sMapName As String = "TBLTRANSACTIONMSG_GTW"
        Dim arrColumnNames() As String = {"RELATION_NO", "O_CI_CODE", "TRX_DATE", "TYPE_FLAG"}
        Dim sMyExtractCondition As String = " CHECK_CODE ='05' and TYPE_FLAG='2' and (CREATE_FILE_RESULT_FLAG = 0 or CREATE_FILE_RESULT_FLAG is null) And (trx_type like '20%' or trx_type like '30%') and trx_date = '" & Replace(_TRX_DATE, "'", "''") & "'"
        Dim sFilePrefix As String
        Dim fcnValidate As New fcnIsvalidate(AddressOf ValidateGW211D)
        Dim arrUpdateColumns() As String = {"CREATE_FILE_RESULT_FLAG"}
        Dim arrUpdateValues() As String = {"1"}
        Dim rsDB As DAL = objDALGW
        Dim execSQL As New ExecuteSQLDelegate(AddressOf ExecuteSQL)
        Try
            If _EXPORTTYPE = ImportExportType.FileBased Then
                If _EXPORTSTYLE = ImportExportStyle.NewStyle Then
                    sFilePrefix = "01GWIHH"
                Else
                    sFilePrefix = "02HHV11"
                End If
                DB2File(sMapName, arrColumnNames, sMyExtractCondition, fcnValidate, arrUpdateColumns, arrUpdateValues, objDALGW, objDAL, execSQL, sFilePrefix, "", Nothing)
            End If
        Catch ex As Exception
            Common.CommonUsing.subWriteLog("Gateway", "GW2HHV11DFile", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Covers TYPE_FLAG 2 with a trx_type starting with 10. Across the four 11D exports, each
    ''' same-day CHECK_CODE 05 row with flag 1 or 2 and a 10, 20 or 30 prefix matches exactly one
    ''' filter. A row with any other prefix matches none of them.
    ''' </summary>
    Private Sub Gateway2HLV11DFile(ByVal objDAL As DAL, ByVal objDALGW As DAL)
        Const sMapName As String = "TBLTRANSACTIONMSG_GTW"
        Dim arrColumnNames() As String = {"RELATION_NO", "O_CI_CODE", "TRX_DATE", "TYPE_FLAG"}
        Dim sMyExtractCondition As String = " CHECK_CODE ='05' and TYPE_FLAG='2' and (CREATE_FILE_RESULT_FLAG = 0 or CREATE_FILE_RESULT_FLAG is null) And trx_type like '10%' and trx_date = '" & Replace(_TRX_DATE, "'", "''") & "'"
        Dim sFilePrefix As String
        Dim fcnValidate As New fcnIsvalidate(AddressOf ValidateGW211D)
        Dim arrUpdateColumns() As String = {"CREATE_FILE_RESULT_FLAG"}
        Dim arrUpdateValues() As String = {"1"}
        Dim rsDB As DAL = objDALGW
        Dim execSQL As New ExecuteSQLDelegate(AddressOf ExecuteSQL)
        Try
            If _EXPORTTYPE = ImportExportType.FileBased Then
                If _EXPORTSTYLE = ImportExportStyle.NewStyle Then
                    sFilePrefix = "01GWIHL"
                Else
                    sFilePrefix = "02HLV11"
                End If
                DB2File(sMapName, arrColumnNames, sMyExtractCondition, fcnValidate, arrUpdateColumns, arrUpdateValues, objDALGW, objDAL, execSQL, sFilePrefix, "", Nothing)
            End If
        Catch ex As Exception
            Common.CommonUsing.subWriteLog("Gateway", "GW2HLV11DFile", ex.Message)
        End Try
    End Sub
    ' 1.0 Gateway-As400--------------------------------------------------------------------------------------------------
    ' 1.1 Export file
    Public Sub export_file()

    End Sub
    ' 1.1.1 Verify electronic signature

    Private Function verifyEsign(ByVal sEsign As Object, ByVal sMsg As Object) As Boolean

    End Function

    ''' <summary>
    ''' Checks a row's FEE_CI_CODE against the bank type of _BANK_ID. On failure it returns False
    ''' with sRescode 1XXX and sFieldName FEE_CI_CODE; on success both ByRef outputs keep whatever
    ''' the caller passed in.
    ''' </summary>
    Private Function fcnCheckFEE_CI_CODE(ByVal objdal As DAL, ByVal dr As DataRow, ByRef sRescode As String, ByRef sFieldName As String) As Boolean
        With dr
            ' For any bank type other than S, the fee code must equal O_CI_CODE after obj2String
            ' conversion, so FEE_CI_CODE A with O_CI_CODE B fails.
            If fcnBankType(_BANK_ID) <> "S" Then
                If obj2String(.Item("FEE_CI_CODE")) <> obj2String(.Item("O_CI_CODE")) Then
                    sRescode = "1XXX"
                    sFieldName = "FEE_CI_CODE"
                    Return False
                End If
            Else
                ' For type S, the fee code need not equal O_CI_CODE but must resolve through
                ' BankCode2BankID to a non-blank ID; a result of only spaces counts as blank after
                ' Trim.
                Dim sBankID As String = BankCode2BankID(.Item("FEE_CI_CODE"), objdal).ToString.Trim
                If sBankID = "" Then
                    sRescode = "1XXX"
                    sFieldName = "FEE_CI_CODE"
                    Return False
                End If
            End If
        End With
        Return True

    End Function
    ''' <summary>
    ''' Recomputes the MAC column of selected TBLTRANSACTIONMSG_ORG rows inside one transaction on
    ''' objDAL. The Finally block disconnects and disposes both connections whether or not the loop
    ''' succeeds.
    ''' </summary>
    Public Sub Test(Optional ByVal sBankCode As String = "%")

        Dim objDAL As New DAL("SQL")
        Dim objDALGW As New DAL("SQL")
        Try
        subConnectDB(C_CIGWCONFIGFILE, objDALGW)
        subConnectDB(C_CICONFIGFILE, objDAL)
        ' The transaction is committed only after the loop finishes; an exception skips the commit
        ' and goes straight to Finally.
        objDAL.StartTransaction("T1")
        Dim dt As DataTable = DB2Table("tbltransactionmsg_org", "trx_date = '20081118' and o_ci_id='97101100' and serial_no in ('10001583','10001602','10001603','10001587','10001592','10001593','10001601','10001604','10000018','10001558','10001582','10001560','10001562','10001564','10001566','10001569','10001574','10001575','10001576','10001568','10001588','10001589','10001590','10001591','10001594','10001595','10001596','10001600','10001605','10001607','10001567','10001568','10001577','10001581','10001585','10001597','10001599','10001563','10001598','10001571')", objDAL)
        Dim iTy As Integer
        For iTy = 0 To dt.Rows.Count - 1
            Dim dr As DataRow = dt.Rows(iTy)
            Dim s As String = objCom.fcnMakeMessage(obj2String(dr("MSG_KEY")), objDAL)
            ' The MAC input is the message built from MSG_KEY, followed by TRX_STATUS, PROCESS,
            ' APPR_IN_ID and APPR_IN_TIME in that order; changing the order or any of these fields
            ' changes the resulting MAC.
            s = s & obj2String(dr("TRX_STATUS")) & obj2String(dr("PROCESS")) & obj2String(dr("APPR_IN_ID")) & obj2String(dr("APPR_IN_TIME"))
            Dim sMAC As String = objCom.fcnCreateMAC(s)
            ' Each row is updated by its MSG_KEY, with single quotes doubled in both the key and
            ' the MAC.
            Dim sSQl As String = "UPDATE TBLTRANSACTIONMSG_ORG SET MAC = '" & Replace(sMAC, "'", "''") & "' WHERE MSG_KEY = '" & Replace(obj2String(dr("MSG_KEY")), "'", "''") & "'"
            If objDAL.ExecNonQuery(sSQl, False) = True Then

            Else

            End If
        Next
        objDAL.CommitTransaction()
        Finally
            If objDAL.isConnected Then objDAL.Disconnect()
            objDAL.Dispose()
            If objDALGW.isConnected Then objDALGW.Disconnect()
            objDALGW.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Subtracts the days as calendar days from the yyyyMMdd date. For example, "20081118" minus
    ''' 3 gives "20081115". A date not in yyyyMMdd form makes ParseExact throw.
    ''' </summary>
    Private Function BackDate(ByVal sTr_date As String, ByVal iBDate As Integer) As String
        ' InvariantCulture fixes the Gregorian calendar for both parsing and formatting. A
        ' negative iBDate moves the date forward, so 20081118 with -2 gives 20081120.
        Return DateTime.ParseExact(sTr_date, C_DATEFORMAT, System.Globalization.CultureInfo.InvariantCulture).AddDays(-iBDate).ToString(C_DATEFORMAT, System.Globalization.CultureInfo.InvariantCulture)

    End Function
    ''' <summary>
    ''' thực hiện export lại dữ liệu điện không hủy
    ''' update check_code='05' NonPost trong TBLTRANSACTIONMSG_GTW
    ''' </summary>
    Public Sub ReExportData(ByVal sTrxDate As String, ByVal sTypeFlag As String)
        ' Checks that rows with CHECK_CODE 05 or 06 exist for the given type flag and date, then
        ' sets all of them to CHECK_CODE 05 and CREATE_FILE_RESULT_FLAG 0. For TYPE_FLAG 1 or 2
        ' these are the values the 11D exports select, so the rows qualify again when their
        ' trx_type and date fit one of those filters.
        Dim objDALGW As New DAL("SQL")
        Dim sSQl As String = ""
        Dim sSQlUpdate As String = ""
        Try
            ' The existence query and the update share one WHERE clause, so the update targets the
            ' same set of rows the check counted.
            sSQl = "select 1 from tbltransactionmsg_gtw  " & _
                    " where check_code in ('05','06') and type_flag='" & Replace(sTypeFlag, "'", "''") & "'" & _
                    " and trx_date ='" & Replace(sTrxDate, "'", "''") & "'"
            sSQlUpdate = "update tbltransactionmsg_gtw set check_code ='05', create_file_result_flag='0' " & _
                    " where check_code in ('05','06') and type_flag='" & Replace(sTypeFlag, "'", "''") & "'" & _
                    " and trx_date ='" & Replace(sTrxDate, "'", "''") & "'"
            subConnectDB(C_CIGWCONFIGFILE, objDALGW)
            Dim dtQuery As DataTable = objDALGW.ExecQuery(sSQl, "tbl")
            ' When no rows are found the connection is closed here, because Exit Sub bypasses the
            ' cleanup that follows the update.
            If dtQuery.Rows.Count = 0 Then
                ' Only type flag 0 gets an information box; flags 1 and 2 return silently.
                Select Case sTypeFlag
                    Case "0"
                        MsgBox("Không có dữ liệu Export tại GW", MsgBoxStyle.Information, "Export")
                    Case "1"
                    Case "2"
                End Select

                If objDALGW.isConnected Then objDALGW.Disconnect()
                objDALGW.Dispose()
                Exit Sub
            End If
            ' A False result raises a warning only for type flag 0; in every case the method goes
            ' on to close the connection.
            If objDALGW.ExecNonQuery(sSQlUpdate, True) = False Then
                Select Case sTypeFlag
                    Case "0"
                        MsgBox("Export dữ liệu không thành công", MsgBoxStyle.Exclamation, "Export")
                    Case "1"
                    Case "2"
                End Select
            End If
            If Not objDALGW Is Nothing Then
                If objDALGW.isConnected Then objDALGW.Disconnect()
                objDALGW.Dispose()
            End If
        Catch ex As Exception
            ' Errors from connecting, querying or updating are shown with the exception text
            ' appended, logged under ReExportData, and not rethrown.
            MsgBox("Export dữ liệu không thành công" & ex.Message, MsgBoxStyle.Exclamation, "Export")
            Common.CommonUsing.subWriteLog("Gateway", "ReExportData", ex.Message)
            If Not objDALGW Is Nothing Then
                If objDALGW.isConnected Then objDALGW.Disconnect()
                objDALGW.Dispose()
            End If

        End Try

    End Sub
    ''' <summary>
    ''' Thực hiện export lại dữ liệu Thư Điện
    ''' </summary>
    Public Sub ReExportDataLM(ByVal sTrxDate As String)
        ' Re-export for tbllettermsg_gtw rows dated sTrxDate. Only CHECK_CODE 05 rows are counted,
        ' and only their CREATE_FILE_RESULT_FLAG is reset to 0, leaving CHECK_CODE as it is.
        ' Unlike ReExportData, the messages appear for every call, since there is no type flag.
        Dim objDALGW As New DAL("SQL")
        Dim sSQl As String = ""
        Dim sSQlUpdate As String = ""
        Try
            sSQl = "select 1 from tbllettermsg_gtw" & _
                    " where check_code ='05'" & _
                    " and trx_date ='" & Replace(sTrxDate, "'", "''") & "'"
            sSQlUpdate = "update tbllettermsg_gtw set create_file_result_flag='0'" & _
                    " where check_code ='05' and trx_date ='" & Replace(sTrxDate, "'", "''") & "'"
            subConnectDB(C_CIGWCONFIGFILE, objDALGW)
            Dim dtQuery As DataTable = objDALGW.ExecQuery(sSQl, "tbl")
            ' The early exit closes and disposes the connection itself, because the cleanup below
            ' is skipped.
            If dtQuery.Rows.Count = 0 Then
                MsgBox("Không có dữ liệu tra soát Export tại GW", MsgBoxStyle.Information, "Export")
                If objDALGW.isConnected Then objDALGW.Disconnect()
                objDALGW.Dispose()
                Exit Sub
            End If
            ' A failed update is reported but the method still reaches the cleanup below.
            If objDALGW.ExecNonQuery(sSQlUpdate, True) = False Then
                MsgBox("Export dữ liệu tra soát không thành công", MsgBoxStyle.Exclamation, "Export")
            End If
            If Not objDALGW Is Nothing Then
                If objDALGW.isConnected Then objDALGW.Disconnect()
                objDALGW.Dispose()
            End If
        Catch ex As Exception
            MsgBox("Export dữ liệu không thành công" & ex.Message, MsgBoxStyle.Exclamation, "Export tbllettermsg_gtw")
            Common.CommonUsing.subWriteLog("Gateway", "ReExportDataLM", ex.Message)
            If Not objDALGW Is Nothing Then
                If objDALGW.isConnected Then objDALGW.Disconnect()
                objDALGW.Dispose()
            End If

        End Try

    End Sub
    ''' <summary>
    ''' Thực hiện export lại dữ liệu Thư trả lời tra soát
    ''' </summary>
    Public Sub ReExportDataLMX(ByVal sTrxDate As String)
        ' Same steps as ReExportDataLM, applied to tbllettermsgx_gtw, with its own message texts
        ' and log tag.
        Dim objDALGW As New DAL("SQL")
        Dim sSQl As String = ""
        Dim sSQlUpdate As String = ""
        Try
            sSQl = "select 1 from tbllettermsgx_gtw" & _
                    " where check_code ='05'" & _
                    " and trx_date ='" & Replace(sTrxDate, "'", "''") & "'"
            sSQlUpdate = "update tbllettermsgx_gtw set create_file_result_flag='0'" & _
                    " where check_code ='05' and trx_date ='" & Replace(sTrxDate, "'", "''") & "'"
            subConnectDB(C_CIGWCONFIGFILE, objDALGW)
            Dim dtQuery As DataTable = objDALGW.ExecQuery(sSQl, "tbl")
            ' No matching rows means a message and an early return, with the connection closed
            ' first.
            If dtQuery.Rows.Count = 0 Then
                MsgBox("Không có dữ liệu trả lời tra soát Export tại GW", MsgBoxStyle.Information, "Export")
                If objDALGW.isConnected Then objDALGW.Disconnect()
                objDALGW.Dispose()
                Exit Sub
            End If
            If objDALGW.ExecNonQuery(sSQlUpdate, True) = False Then
                MsgBox("Export dữ liệu trả lời tra soát không thành công", MsgBoxStyle.Exclamation, "Export")
            End If
            If Not objDALGW Is Nothing Then
                If objDALGW.isConnected Then objDALGW.Disconnect()
                objDALGW.Dispose()
            End If
        Catch ex As Exception
            MsgBox("Export dữ liệu trả lời tra soát không thành công" & ex.Message, MsgBoxStyle.Exclamation, "Export tbllettermsgx_gtw")
            Common.CommonUsing.subWriteLog("Gateway", "ReExportDataLMX", ex.Message)
            If Not objDALGW Is Nothing Then
                If objDALGW.isConnected Then objDALGW.Disconnect()
                objDALGW.Dispose()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Writes strSerialNo into SERIAL_NO of every tbltransactionmsg_gtw row whose O_CI_CODE,
    ''' TRX_DATE and RELATION_NO all match. It uses the class field _objDALGWCore2Ci, which must
    ''' already hold an open connection; this method neither opens nor closes it.
    ''' </summary>
    Private Sub subUpdateSerialNo2TRX(ByVal strRelationNo As String, ByVal strOCICode As String, ByVal strTrxDate As String, ByVal strSerialNo As String)
        Dim strSQL As String = ""
        strSQL = strSQL & " UPDATE tbltransactionmsg_gtw SET SERIAL_NO='" & Replace(strSerialNo, "'", "''") & "' " & _
        " WHERE O_CI_CODE='" & Replace(strOCICode, "'", "''") & "' AND TRX_DATE='" & Replace(strTrxDate, "'", "''") & "'" & _
        " AND  RELATION_NO = '" & Replace(strRelationNo, "'", "''") & "' "
        _objDALGWCore2Ci.ExecNonQuery(strSQL, False)
    End Sub
    ''' <summary>
    ''' Fills the shared _MapReplyGW2CITable with one RegisterMap call per column: a gateway-side
    ''' name, a CI-side name, the type, a length and a default. Gateway *_CI_CODE names pair with CI
    ''' *_CI_ID names (O_CI_CODE with O_CI_ID), the same split seen between the gateway filters and
    ''' the TBLTRANSACTIONMSG_ORG query in Serial2Relation.
    ''' </summary>
    Private Sub DefineMapReplyGW2CITable()
        With _MapReplyGW2CITable
            .RegisterMap("TRX_TYPE", "TRX_TYPE", GetType(String), 6, "")
            .RegisterMap("SD_TIME", "SD_TIME", GetType(String), 14, "")
            .RegisterMap("RESPONSE_CODE", "RESPONSE_CODE", GetType(String), 4, DBNull.Value)
            .RegisterMap("SERIAL_NO", "SERIAL_NO", GetType(String), 8, "")
            .RegisterMap("O_CI_CODE", "O_CI_ID", GetType(String), 12, "")
            .RegisterMap("R_CI_CODE", "R_CI_ID", GetType(String), 12, "")
            .RegisterMap("TRX_DATE", "TRX_DATE", GetType(String), 8, "")
            ' The reply content is stored in the CI LETTER_CONTENT column, with length 210.
            .RegisterMap("REPLY_CONTENT", "LETTER_CONTENT", GetType(String), 210, "")
            .RegisterMap("RELATION_NO_ORG", "1", GetType(String), 40, "")
            .RegisterMap("O_CI_CODE_ORG", "1", GetType(String), 12, "")
            .RegisterMap("R_CI_CODE_ORG", "1", GetType(String), 12, "")
            .RegisterMap("TRX_DATE_ORG", "1", GetType(String), 8, "")
            .RegisterMap("SERIAL_NO_ORG", "1", GetType(String), 8, "")
            .RegisterMap("CURRENCY_ORG", "1", GetType(String), 3, "")
            .RegisterMap("AMOUNT_ORG", "1", GetType(String), 22, DBNull.Value)
            ' The *_LET entries pair with the LET_ prefixed CI columns, except R_CI_CODE_LET.
            .RegisterMap("O_CI_CODE_LET", "LET_O_CI_ID", GetType(String), 12, "")
            .RegisterMap("R_CI_CODE_LET", "1", GetType(String), 12, "")
            .RegisterMap("TRX_DATE_LET", "LET_TRX_DATE", GetType(String), 8, "")
            .RegisterMap("SERIAL_NO_LET", "LET_SERIAL_NO", GetType(String), 8, "")
            .RegisterMap("TRX_TYPE_LET", "LET_TRX_TYPE", GetType(String), 6, "")
            .RegisterMap("EX_E_SIGN", "1", GetType(String), 200, "")
            .RegisterMap("MAC", "MAC", GetType(String), 28, "")
            .RegisterMap("APPR_ID", "APPR_ID", GetType(String), 16, "")
            .RegisterMap("APPR_TIME", "APPR_TIME", GetType(String), 14, "")
            .RegisterMap("CREATE_TIME", "CREATE_TIME", GetType(String), 14, "")
            .RegisterMap("E_SIGN", "E_SIGN", GetType(String), 200, DBNull.Value)
            ' From here on the gateway name is "1" and the CI name carries the default, such as
            ' MSG_TYPE 0200, PROCESS 1, GTW_FLAG 0 and INPUT_TYPE H.
            .RegisterMap("1", "MSG_KEY", GetType(String), 12, "")
            .RegisterMap("1", "MSG_TYPE", GetType(String), 4, "0200")
            .RegisterMap("1", "ERR_STATUS", GetType(String), 4, "")
            .RegisterMap("1", "TRX_STATUS", GetType(String), 15, "")
            .RegisterMap("1", "PROCESS", GetType(String), 1, "1")
            .RegisterMap("1", "TRX_FILE_NAME", GetType(String), 25, "")
            .RegisterMap("1", "ORIG_ID", GetType(String), 16, "")
            .RegisterMap("1", "MSG_REASON", GetType(String), 210, "")
            .RegisterMap("1", "APPR_IN_TIME", GetType(String), 14, "")
            .RegisterMap("1", "APPR_IN_ID", GetType(String), 16, "")
            .RegisterMap("1", "GTW_FLAG", GetType(String), 1, "0")
            .RegisterMap("1", "INPUT_TYPE", GetType(String), 1, "H")
            ' CHECK_CODE defaults to 05 and CREATE_FILE_RESULT_FLAG to 0, the same values the
            ' letter re-export routines count and reset to.
            .RegisterMap("CHECK_CODE", "1", GetType(String), 2, "05")
            .RegisterMap("CREATE_FILE_RESULT_FLAG", "1", GetType(String), 1, "0")
            .RegisterMap("FILE_NAME", "1", GetType(String), 25, "")
        End With
    End Sub
    ''' <summary>
    ''' Fills _MapLetterGW2CITable with the same layout as the reply map. It drops the LET_ fields
    ''' and instead pairs the *_ORG entries with named CI columns: TRX_TYPE_ORG, O_CI_ID_ORG,
    ''' O_INDIRECT_ORG, R_INDIRECT_ORG, TRX_DATE_ORG and SERIAL_NO_ORG.
    ''' </summary>
    Private Sub DefineMapLetterGW2CITable()
        With _MapLetterGW2CITable
            .RegisterMap("TRX_TYPE", "TRX_TYPE", GetType(String), 6, "")
            .RegisterMap("SD_TIME", "SD_TIME", GetType(String), 14, "")
            .RegisterMap("RESPONSE_CODE", "RESPONSE_CODE", GetType(String), 4, DBNull.Value)
            .RegisterMap("SERIAL_NO", "SERIAL_NO", GetType(String), 8, "")
            .RegisterMap("O_CI_CODE", "O_CI_ID", GetType(String), 12, "")
            .RegisterMap("R_CI_CODE", "R_CI_ID", GetType(String), 12, "")
            .RegisterMap("TRX_DATE", "TRX_DATE", GetType(String), 8, "")
            ' Unlike the reply map, the gateway content column here is itself named
            ' LETTER_CONTENT.
            .RegisterMap("LETTER_CONTENT", "LETTER_CONTENT", GetType(String), 210, "")
            .RegisterMap("TRX_TYPE_ORG", "TRX_TYPE_ORG", GetType(String), 6, "")
            .RegisterMap("RELATION_NO_ORG", "1", GetType(String), 40, "")
            .RegisterMap("O_CI_CODE_ORG", "O_CI_ID_ORG", GetType(String), 12, "")
            .RegisterMap("R_CI_CODE_ORG", "1", GetType(String), 12, "")
            .RegisterMap("O_INDIRECT_ORG", "O_INDIRECT_ORG", GetType(String), 12, "")
            .RegisterMap("R_INDIRECT_ORG", "R_INDIRECT_ORG", GetType(String), 12, "")
            .RegisterMap("TRX_DATE_ORG", "TRX_DATE_ORG", GetType(String), 8, "")
            .RegisterMap("SERIAL_NO_ORG", "SERIAL_NO_ORG", GetType(String), 8, "")
            .RegisterMap("CURRENCY_ORG", "1", GetType(String), 3, "")
            .RegisterMap("AMOUNT_ORG", "1", GetType(String), 22, DBNull.Value)
            .RegisterMap("EX_E_SIGN", "1", GetType(String), 200, "")
            .RegisterMap("MAC", "MAC", GetType(String), 28, "")
            .RegisterMap("APPR_ID", "APPR_ID", GetType(String), 16, "")
            .RegisterMap("APPR_TIME", "APPR_TIME", GetType(String), 14, "")
            .RegisterMap("CREATE_TIME", "CREATE_TIME", GetType(String), 14, "")
            .RegisterMap("E_SIGN", "E_SIGN", GetType(String), 200, DBNull.Value)
            .RegisterMap("1", "MSG_KEY", GetType(String), 12, "")
            .RegisterMap("1", "MSG_TYPE", GetType(String), 4, "0200")
            .RegisterMap("1", "ERR_STATUS", GetType(String), 4, "")
            .RegisterMap("1", "TRX_STATUS", GetType(String), 15, "")
            .RegisterMap("1", "PROCESS", GetType(String), 1, "1")
            .RegisterMap("1", "TRX_FILE_NAME", GetType(String), 25, "")
            .RegisterMap("1", "ORIG_ID", GetType(String), 16, "")
            .RegisterMap("1", "MSG_REASON", GetType(String), 210, "")
            .RegisterMap("1", "APPR_IN_TIME", GetType(String), 14, "")
            .RegisterMap("1", "APPR_IN_ID", GetType(String), 16, "")
            .RegisterMap("1", "GTW_FLAG", GetType(String), 1, "0")
            .RegisterMap("1", "INPUT_TYPE", GetType(String), 1, "H")
            ' These defaults match the CHECK_CODE 05 and flag 0 values that ReExportDataLM tests
            ' and resets.
            .RegisterMap("CHECK_CODE", "1", GetType(String), 2, "05")
            .RegisterMap("CREATE_FILE_RESULT_FLAG", "1", GetType(String), 1, "0")
            .RegisterMap("FILE_NAME", "1", GetType(String), 25, "")
        End With
    End Sub
    ''' <summary>
    ''' Looks up TBLTRANSACTIONMSG_ORG by date, O_CI_ID and serial number. Returns -1 when DB2Table
    ''' gives Nothing and 0 when no row matches; otherwise returns the match count and sets
    ''' sRelationNo from the first row. A result above 1 means duplicates, and sRelationNo then
    ''' depends on the order of the rows; for -1 and 0 it is left untouched.
    ''' </summary>
    Private Function Serial2Relation(ByVal sO_CI_ID As String, ByVal sTrx_Date As String, ByVal sSerialNo As String, ByRef sRelationNo As Object) As Integer
        Dim objDAL As DAL = Nothing
        Try
            ' objDAL starts as Nothing and is handed to subConnectDB; the Finally block disposes
            ' it only if it is no longer Nothing by then.
            subConnectDB(C_CICONFIGFILE, objDAL)
            ' The date and the ID are trimmed before matching, while the serial number is used as
            ' given, with only its quotes doubled.
            Dim dt As DataTable = DB2Table("TBLTRANSACTIONMSG_ORG", "TRX_DATE='" & Replace(sTrx_Date.Trim, "'", "''") & "' and O_CI_ID = '" & Replace(sO_CI_ID.Trim, "'", "''") & "' and Serial_no = '" & Replace(sSerialNo, "'", "''") & "'", objDAL)
            If dt Is Nothing Then
                Return -1
            End If
            If dt.Rows.Count = 0 Then
                Return 0
            End If
            sRelationNo = obj2String(dt.Rows(0)("RELATION_NO"))
            Return dt.Rows.Count
        Catch ex As Exception
            Common.CommonUsing.subWriteLog("Gateway", "Serial2Relation", ex.Message)
            ' The error is logged and then rethrown, so unlike the export routines the caller sees
            ' the failure; Finally still runs first.
            Throw ex
        Finally
            If Not objDAL Is Nothing Then objDAL.Dispose()
        End Try

    End Function
End Class
