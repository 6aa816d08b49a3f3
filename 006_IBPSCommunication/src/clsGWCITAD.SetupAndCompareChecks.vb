' Sets up the gateway's database connections and runtime settings, then provides helpers that
' build message strings and check daily reconciliation data. subInitGW opens a set of DAL objects
' through subConnectDB and fills the class's path, flag and format fields from control parameters,
' so callers need it to succeed before relying on those fields. fcnCheckExistFile and the two
' compare functions each open their own DAL from C_CICONFIGFILE and close it in Finally. Both
' compare functions read stored summary rows, compute matching totals from the detail rows, and
' return True only when the two sets of rows agree exactly.
Imports DBTools
Imports Common
Imports System.IO
Imports System.Data
Imports System.Security.Cryptography
Imports Common.CommonMath.HashFunctions

Partial Public Class clsGWCITAD

#Region "Khoi tao he thong"
    ''' <summary>
    ''' Returns False on any failure in the Try, whether a connection or a parameter read; fields
    ''' assigned before the failure keep their new values, and the rest keep whatever they held
    ''' before.
    ''' </summary>
    Public Function subInitGW() As Boolean
        Try
            ' Each DAL field is bound to one of two config files, _sCIConfigFile or
            ' _sCIGWConfigFile, so several connections can point at the same database but stay
            ' separate objects. A connection failure shows a message inside subConnectDB, is
            ' rethrown, and then shows a second message from the Catch below.
            Call subConnectDB(_sCIConfigFile, _objDALCore2Ci) 'Core-IBPS
            Call subConnectDB(_sCIGWConfigFile, _objDALGWCore2Ci) 'Core-GW
            Call subConnectDB(_sCIConfigFile, _objDALCi2Core) 'IBPS-Core
            Call subConnectDB(_sCIGWConfigFile, _objDALGWCi2Core) 'GW-IBPS

            Call subConnectDB(_sCIConfigFile, _objDALCore2Ci_Letter) 'Core-IBPS
            Call subConnectDB(_sCIGWConfigFile, _objDALGWCore2Ci_Letter) 'Core-GW
            Call subConnectDB(_sCIConfigFile, _objDALCi2Core_Letter) 'IBPS-Core
            Call subConnectDB(_sCIGWConfigFile, _objDALGWCi2Core_Letter) 'GW-IBPS

            Call subConnectDB(_sCIConfigFile, _objDALCiRecon2Core) 'IBPS-Core
            Call subConnectDB(_sCIGWConfigFile, _objDALGWCiRecon2Core) 'GW-IBPS

            Call subConnectDB(_sCIConfigFile, _objDALCiRescode2Core) 'IBPS-Core
            Call subConnectDB(_sCIGWConfigFile, _objDALGWCiRescode2Core) 'GW-IBPS

            Call subConnectDB(_sCIConfigFile, _objDALCiExport2Core) 'IBPS-Core
            Call subConnectDB(_sCIGWConfigFile, _objDALGWCiExport2Core) 'GW-IBPS

            'thu muc File
            _PATH_FILE_INCOMING = objCom.fcnGetPARA_VALUE_ControlGW("PATH_FILE_INCOMING", _objDALGWCi2Core)
            ' The BACKUP, ERROR and RESPONSE folders are built by appending a backslash and a
            ' subfolder name. For example, a parameter of "D:\OUT" gives "D:\OUT\BACKUP"; a
            ' parameter that already ends in a backslash gives a doubled separator.
            _PATH_FILE_OUTGOING_APP = objCom.fcnGetPARA_VALUE_ControlGW("PATH_FILE_OUTGOING_APP", _objDALGWCi2Core)
            _PATH_FILE_OUTGOING_APP_BACKUP = _PATH_FILE_OUTGOING_APP + "\BACKUP"
            _PATH_FILE_OUTGOING_APP_ERR = _PATH_FILE_OUTGOING_APP + "\ERROR"
            _PATH_FILE_OUTGOING_APP_RESPONSE = _PATH_FILE_OUTGOING_APP + "\RESPONSE"

            _PATH_FILE_OUTGOING = objCom.fcnGetPARA_VALUE_ControlGW("PATH_FILE_OUTGOING", _objDALGWCi2Core)
            _PATH_FILE_OUTGOING_BACKUP = _PATH_FILE_OUTGOING + "\BACKUP"
            _PATH_FILE_OUTGOING_ERR = _PATH_FILE_OUTGOING + "\ERROR"
            _PATH_FILE_OUTGOING_RESPONSE = _PATH_FILE_OUTGOING + "\RESPONSE"

            'Thu muc mail/thu
            _PATH_LETTER_OUTGOING = objCom.fcnGetPARA_VALUE_ControlGW("PATH_LETTER_OUTGOING", _objDALGWCi2Core)
            _PATH_LETTER_OUTGOING_BACKUP = _PATH_LETTER_OUTGOING + "\BACKUP"
            ' The letter folders follow the same pattern, with the ERROR subfolder assigned to
            ' _PATH_LETTER_RESPONSE.
            _PATH_LETTER_RESPONSE = _PATH_LETTER_OUTGOING + "\ERROR"
            _PATH_LETTER_INCOMING = _PATH_LETTER_OUTGOING + "\RESPONSE"
            ' This replaces the value set on the line above, so the incoming letter folder always
            ' comes from its own PATH_LETTER_INCOMING parameter.
            _PATH_LETTER_INCOMING = objCom.fcnGetPARA_VALUE_ControlGW("PATH_LETTER_INCOMING", _objDALGWCi2Core)
            ' Unlike the other settings, this one is read through fcnGetENVControl on the
            ' IBPS-side connection rather than from the gateway parameters.
            _IMP_LETTER = objCom.fcnGetENVControl("IMP_LETTER", _objDALCi2Core)

            _PRIV_KEY = objCom.fcnGetPARA_VALUE_ControlGW("PRIV_KEY", _objDALGWCi2Core)

            ' These are copied from globals, so the globals must already be set when subInitGW
            ' runs; later changes to the globals do not reach these fields.
            _TRX_DATE = gTRX_DATE
            _BANK_CODE = gBANK_CODE
            _BANK_ID = gBANK_ID
            _TAD_ID = gTAD_ID

            _TRX_STEP = gTRX_STEP

            ' Kept as the raw parameter string. It is read through _objDALGWCore2Ci, which uses
            ' the same gateway config file as _objDALGWCi2Core.
            _ALLOW_PASS_1_STEP = objCom.fcnGetPARA_VALUE_ControlGW("ALLOW_PASS_1_STEP", _objDALGWCore2Ci) 'cho phep qua 1 giai doan tu dong (Check, Sign)
            ' Only the exact string "1" turns the check on; "0", an empty value or any other text
            ' leaves it off.
            If objCom.fcnGetPARA_VALUE_ControlGW("ALLOW_CHECK_ESIGN", _objDALGWCore2Ci) = "1" Then
                _ALLOW_CHECK_ESIGN = True 'cho phep check chu ky dien tu
            Else
                _ALLOW_CHECK_ESIGN = False 'khong cho phep check chu ky dien tu
            End If

            ' Same rule as the e-signature flag: only "1" enables the MAC check.
            If objCom.fcnGetPARA_VALUE_ControlGW("ALLOW_CHECK_MAC", _objDALGWCore2Ci) = "1" Then
                _ALLOW_CHECK_MAC = True 'cho phep check MAC
            Else
                _ALLOW_CHECK_MAC = False 'khong cho phep check MAC
            End If
            'Cho phep dong goi ho so
            gALLOW_PACKAGE = False

            'Xac pelroro loai giao tiep lay du lieu nhan (file hay bang)
            If objCom.fcnGetPARA_VALUE_ControlGW("IMPORT_TYPE", _objDALGWCi2Core) = "01" Then
                ' "01" selects file-based import; any other value, including an empty one, falls
                ' back to table-based.
                _IMPORTTYPE = ImportExportType.FileBased
            Else
                _IMPORTTYPE = ImportExportType.TableBased
            End If
            'Xac pelroro loai giao tiep chuyen du lieu gui di (file hay bang)
            If objCom.fcnGetPARA_VALUE_ControlGW("EXPORT_TYPE", _objDALGWCi2Core) = "01" Then
                _EXPORTTYPE = ImportExportType.FileBased
            Else
                _EXPORTTYPE = ImportExportType.TableBased
            End If

            'Xac pelroro pelroro dang du lieu nhan
            If objCom.fcnGetPARA_VALUE_ControlGW("IMPORT_STYLE", _objDALGWCi2Core) = "00" Then
                ' Maps the style codes as follows: "00" gives NewStyle21, "01" gives NewStyle,
                ' "02" gives OldStyle, and anything else gives IBPS1. The parameter is fetched
                ' again for each branch it reaches, so up to three reads are made.
                _IMPORTSTYLE = ImportExportStyle.NewStyle21
            ElseIf objCom.fcnGetPARA_VALUE_ControlGW("IMPORT_STYLE", _objDALGWCi2Core) = "01" Then 'IBPS v21
                _IMPORTSTYLE = ImportExportStyle.NewStyle 'IBPS V31
            ElseIf objCom.fcnGetPARA_VALUE_ControlGW("IMPORT_STYLE", _objDALGWCi2Core) = "02" Then
                _IMPORTSTYLE = ImportExportStyle.OldStyle 'IBPS V1.3
            Else
                _IMPORTSTYLE = ImportExportStyle.IBPS1 'IBPS V1.2
            End If
            'Xac pelroro pelroro dang du lieu gui di
            If objCom.fcnGetPARA_VALUE_ControlGW("EXPORT_STYLE", _objDALGWCi2Core) = "00" Then
                ' Uses the same code-to-style mapping as the import style, with the same IBPS1
                ' fallback for unknown codes.
                _EXPORTSTYLE = ImportExportStyle.NewStyle21
            ElseIf (objCom.fcnGetPARA_VALUE_ControlGW("EXPORT_STYLE", _objDALGWCi2Core) = "01") Then 'IBPS v21
                _EXPORTSTYLE = ImportExportStyle.NewStyle 'IBPS V31
            ElseIf (objCom.fcnGetPARA_VALUE_ControlGW("EXPORT_STYLE", _objDALGWCi2Core) = "02") Then
                _EXPORTSTYLE = ImportExportStyle.OldStyle 'IBPS V1.3
            Else
                _EXPORTSTYLE = ImportExportStyle.IBPS1 'IBPS V1.2
            End If
            ' Both conversion settings are stored as raw strings; their meaning is decided
            ' wherever they are read.
            _CONVERT_OUTGOING_UNICODE = objCom.fcnGetPARA_VALUE_ControlGW("CONVERT_OUTGOING_UNICODE", _objDALGWCi2Core) 'Chuyen tu unicode sang login khi gui cho IBPS
            _CONVERT_INCOMING_UNICODE = objCom.fcnGetPARA_VALUE_ControlGW("CONVERT_INCOMING_UNICODE", _objDALGWCi2Core) 'Chuyen tu login sang unicode khi nhan tu IBPS

        Catch ex As Exception
            ' The message language depends on gLang: "VN" gives Vietnamese and any other value
            ' gives English. subConnectDB uses the opposite test, checking for "EN".
            If gLang = "VN" Then
                MsgBox("Không kết nối được cơ sở dữ liệu", MsgBoxStyle.Exclamation)
            Else
                MsgBox("Can't connect DB", MsgBoxStyle.Exclamation)
            End If
            Call subWriteLog("subInitGW", ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Reads five connection settings from the config file into the DAL, then connects. Because
    ''' objDal is ByRef, a DAL created here replaces the caller's Nothing variable, which is how the
    ''' DAL fields and the local DALs in this class receive their instances.
    ''' </summary>
    Public Sub subConnectDB(ByVal sConfigFile As String, ByRef objDal As DAL)
        Dim sDBType As String = ""
        Dim sServerName As String = ""
        Dim sDatabaseName As String = ""
        Dim sUserName As String = ""
        Dim sPassword As String = ""

        Call subReadConfigDB(sConfigFile, sDBType, sServerName, sDatabaseName, sUserName, sPassword)
        ' A new DAL is created only when none exists. An existing DAL is reused and has its
        ' settings overwritten, and DBType is always replaced by the value from the config file.
        If (objDal Is Nothing) Then
            objDal = New DAL("ORA")
        End If
        objDal.DBType = sDBType
        objDal.ServerName = sServerName
        objDal.DatabaseName = sDatabaseName
        objDal.UserName = sUserName
        objDal.Password = sPassword

        Try
            ' An object that is already connected is not reconnected, so the newly assigned
            ' settings take effect only on a later connect.
            If Not objDal.isConnected Then
                objDal.Connect()
            End If
        Catch ex As Exception
            If gLang = "EN" Then
                MsgBox("Can't connect Database", MsgBoxStyle.Exclamation)
                Call subWriteLog("user-a", "subConnectDB", ex.Message)
            Else
                MsgBox("Không kết nối được với Cơ sở dữ liệu", MsgBoxStyle.Exclamation)
                Call subWriteLog("user-a", "subConnectDB", ex.Message)
            End If
            ' Rethrowing after the message and log lets subInitGW and the fcnCheck functions treat
            ' the failure as their own error and return False.
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Builds a DataColumn and adds it to the table. Any error, such as a duplicate column name, is
    ''' shown in a message box and swallowed, so the caller cannot tell that the column is missing.
    ''' </summary>
    Private Sub TableAddColumn(ByVal tMyTable As DataTable, ByVal sColumnName As String, ByVal ColumnType As System.Type, Optional ByVal ColumnLength As Integer = 0, Optional ByVal is_NULL As Boolean = True, Optional ByVal sColumnTitle As String = "")
        Dim ColumnMyColumn As New DataColumn

        Try
            With ColumnMyColumn
                .ColumnName = sColumnName
                .DataType = ColumnType
                .Caption = sColumnName

                ' MaxLength is applied only when the column type is String; for other types
                ' ColumnLength is ignored.
                If ColumnType.ToString = "System.String" Then
                    .MaxLength = ColumnLength
                End If
                If is_NULL = True Then
                    .AllowDBNull = True
                Else
                    .AllowDBNull = False
                End If
                ' The caption defaults to the column name and is replaced only by a title that is
                ' not blank after trimming.
                If Trim(sColumnTitle) <> "" Then
                    .Caption = sColumnTitle
                End If
            End With
            tMyTable.Columns.Add(ColumnMyColumn)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ColumnMyColumn.Dispose()
    End Sub

    ''' <summary>
    ''' Passes straight through to objCom.fcnCreateMAC, so the MAC format is decided there.
    ''' </summary>
    Private Function fcnCreateMAC(ByVal sInput As String) As String
        Return objCom.fcnCreateMAC(sInput)
    End Function

    ''' <summary>
    ''' Concatenates trimmed field values with no separator, so a value boundary cannot be recovered
    ''' from the result. For example, the pairs ("1","23") and ("12","3") both produce "123".
    ''' </summary>
    Private Function fcnCreateMessage(ByVal dr As DataRow, ByVal sFields() As String, Optional ByVal bInclude As Boolean = True) As String
        Dim i As Integer
        Dim sMessage As String = ""

        ' In exclude mode, every column is used in table order unless its upper-cased name appears
        ' in sFields. Array.IndexOf compares exactly, so sFields must hold upper-case names for
        ' the exclusion to work.
        If bInclude = False Then
            ' Example: with columns A="1 ", B=" x", C="2" and sFields {"B"}, exclude mode gives
            ' "12" and include mode gives "x".
            For i = 0 To dr.Table.Columns.Count - 1
                'Neu ten cot khong thuoc trong danh sach loai tru
                If Array.IndexOf(sFields, dr.Table.Columns(i).ColumnName.ToUpper) < 0 Then
                    sMessage += CStr(obj2String(dr(i))).Trim
                End If
            Next
        Else
            ' In include mode, the order of sFields sets the order of the output, and names the
            ' row lacks are skipped without error.
            For i = 0 To sFields.Length - 1
                If dr.Table.Columns.Contains(sFields(i)) Then
                    sMessage += CStr(obj2String(dr(sFields(i)))).Trim
                End If
            Next
        End If
        Return sMessage
    End Function

    ''' <summary>
    ''' Counts TBLFILE_LIST rows for the date whose file name starts with str_FileName and whose
    ''' status is '01', and returns True when the count is not zero.
    ''' </summary>
    Public Function fcnCheckExistFile(ByVal str_Date As String, ByVal str_FileName As String) As Boolean
        Dim str_SQL As Object
        str_SQL = ""
        str_SQL += " SELECT COUNT(*) "
        str_SQL += " FROM TBLFILE_LIST "
        str_SQL += " WHERE TRX_DATE = '" & Replace(str_Date, "'", "''") & "' "
        ' Quotes are doubled to keep the literal intact. Percent and underscore characters in the
        ' name still act as LIKE wildcards, and the trailing % makes this a prefix match.
        str_SQL += "     AND TRX_FILE_NAME LIKE '" & Replace(str_FileName, "'", "''") & "%' "
        str_SQL += "     AND FILE_STATUS = '01' "
        Dim objDAL As DAL = Nothing
        Try
            If (objDAL Is Nothing) Then
                subConnectDB(C_CICONFIGFILE, objDAL)
            End If
            Dim dt As DataTable = objDAL.ExecQuery(str_SQL, "tbl")
            ' COUNT(*) always returns exactly one row, so Rows(0) exists whenever the query
            ' succeeds.
            Return Not (dt.Rows(0).Item(0).ToString() = "0")
        Catch ex As Exception
            ' Any failure, including a failed connection, is logged and reported as "not found".
            Call subWriteLog("clsGWCITAD.fcnCheckExistFile", ex.Message)
            Return False
        Finally
            ' The connection is opened for this call only and is closed on every path, including
            ' early returns and exceptions.
            If objDAL IsNot Nothing AndAlso objDAL.isConnected Then
                objDAL.Disconnect()
            End If
        End Try
    End Function

    'str_IN_OUT In: Du lieu val gui ve; Out hoac ALL: Du lieu val gui di
    Public Function fcnCheckCompare(ByVal str_Date As String, ByVal str_CI_ID As String, ByVal str_SERV_CODE As String, ByVal str_IN_OUT As String) As Boolean
        ' Compares one day's stored totals against totals computed from the detail rows.
        ' str_SERV_CODE is "LV", "HV" or "ALL" and picks the tables; str_IN_OUT is "IN", "OUT" or
        ' "ALL" and picks the direction. Any other code leaves the corresponding query string
        ' empty.
        Dim objDAL As DAL = Nothing
        Dim dt, dt2 As DataTable
        Dim str_Select As String
        Dim str_Select_And, str_Select_Condition As String
        Dim str_In_Date, str_In_Select, str_In_Condition As String
        Dim str_Out_Date, str_Out_Select, str_Out_Condition As String
        Dim str_Sum_Amount, str_Break_Char As String
        Dim str_All_Date As String
        Dim str_Collect_CI_ID As String
        Dim str_Collect_Case As String

        Try
            If objDAL Is Nothing Then
                subConnectDB(C_CICONFIGFILE, objDAL)
            End If
            'Lay gia tri ben GW
            str_All_Date = ""
            str_Select = ""
            str_Select_Condition = ""

            str_Select = " SELECT TRX_TYPE, TRX_COUNT, AMOUNT, SD_RV "
            ' The date is embedded as a quoted literal with its quotes doubled. Rows with
            ' TRX_COUNT 0 are left out here, so empty types need no matching row on the detail
            ' side.
            str_Select_Condition = " WHERE TRX_DATE = '" & Replace(str_Date, "'", "''") & "' "
            str_Select_Condition += " AND TRX_COUNT <> 0 "
            ' "IN" keeps only 'R' rows, "OUT" keeps only 'O' rows, and "ALL" adds no direction
            ' filter.
            Select Case str_IN_OUT
                Case "IN"
                    str_Select_Condition += " AND SD_RV = 'R' "
                Case "OUT"
                    str_Select_Condition += " AND SD_RV = 'O' "
                Case "ALL"

            End Select

            ' For "ALL", UNION merges the LV and HV results and drops rows that are identical in
            ' all four columns.
            Select Case str_SERV_CODE
                Case "LV"
                    str_All_Date = str_Select + " FROM TBLLV_COMPARE_COLLECT " & str_Select_Condition
                Case "HV"
                    str_All_Date = str_Select + " FROM TBLHV_COMPARE_COLLECT " & str_Select_Condition
                Case "ALL"
                    str_All_Date = str_Select + " FROM TBLLV_COMPARE_COLLECT " & str_Select_Condition
                    str_All_Date += " UNION " & str_Select & " FROM TBLHV_COMPARE_COLLECT " & str_Select_Condition
            End Select

            ' Returns False when there are no stored totals, so a day with nothing collected never
            ' counts as matching.
            dt = objDAL.ExecQuery(str_All_Date, "tbl")
            If dt Is Nothing Then
                Return False
            Else
                If dt.Rows.Count = 0 Then
                    Return False
                End If
            End If

            'Lay gia tri ben IBPS
            str_Sum_Amount = "SUM(TO_NUMBER(AMOUNT)) AS AMOUNT"
            ' The default SQL is for Oracle (TO_NUMBER, SUBSTR). When the DAL's DBType, taken from
            ' the config file, is "SQL", the sum and substring are switched to CONVERT(BIGINT) and
            ' SUBSTRING.
            str_Break_Char = "SUBSTR"
            If objDAL.DBType = "SQL" Then
                str_Sum_Amount = "SUM(CONVERT(BIGINT,AMOUNT)) AS AMOUNT"
                str_Break_Char = "SUBSTRING"
            End If

            str_In_Date = ""
            str_Out_Date = ""
            str_In_Select = ""
            str_In_Condition = ""
            str_Out_Select = ""
            str_Out_Condition = ""

            str_Collect_Case = "O"
            str_Collect_CI_ID = "O_CI_ID"
            If str_IN_OUT = "IN" Then
                str_Collect_Case = "R"
                str_Collect_CI_ID = "R_CI_ID"
            End If

            ' Groups detail rows by TRX_TYPE, counting serial numbers and summing amounts. Rows
            ' where this CI is the receiver are tagged 'R' and rows where it is the sender are
            ' tagged 'O', matching the SD_RV values in the stored totals.
            str_In_Select &= " SELECT TRX_TYPE, COUNT(SERIAL_NO) AS TRX_COUNT, " & str_Sum_Amount & ", 'R' AS SD_RV "
            str_In_Condition &= " WHERE TRX_DATE = '" & Replace(str_Date, "'", "''") & "' "
            str_In_Condition &= " AND R_CI_ID = '" & Replace(str_CI_ID, "'", "''") & "' "
            ' Keeps rows whose response code has "000" in characters 2 to 4, except the code
            ' "0000". For example, "1000" is kept, while "0000" and "1001" are dropped.
            str_In_Condition &= " AND " & str_Break_Char & "(RESPONSE_CODE,2,3) = '000' AND RESPONSE_CODE <> '0000' "
            str_In_Condition &= " GROUP BY TRX_TYPE "

            str_Out_Select &= " SELECT TRX_TYPE, COUNT(SERIAL_NO) AS TRX_COUNT, " & str_Sum_Amount & ", 'O' AS SD_RV "
            str_Out_Condition &= " WHERE TRX_DATE = '" & Replace(str_Date, "'", "''") & "' "
            str_Out_Condition &= " AND O_CI_ID = '" & Replace(str_CI_ID, "'", "''") & "' "
            str_Out_Condition &= " AND " & str_Break_Char & "(RESPONSE_CODE,2,3) = '000' AND RESPONSE_CODE <> '0000' "
            str_Out_Condition &= " GROUP BY TRX_TYPE "

            ' As on the stored side, "ALL" unions the LV and HV results. Each table is grouped
            ' separately, so one TRX_TYPE can give two rows unless they are identical.
            Select Case str_SERV_CODE
                Case "LV"
                    str_In_Date = str_In_Select + " FROM TBLLV_COMPARE " & str_In_Condition
                    str_Out_Date = str_Out_Select + " FROM TBLLV_COMPARE " & str_Out_Condition
                Case "HV"
                    str_In_Date = str_In_Select + " FROM TBLHV_COMPARE " & str_In_Condition
                    str_Out_Date = str_Out_Select + " FROM TBLHV_COMPARE " & str_Out_Condition
                Case "ALL"
                    str_In_Date = str_In_Select + " FROM TBLLV_COMPARE " & str_In_Condition
                    str_In_Date += " UNION " & str_In_Select & " FROM TBLHV_COMPARE " & str_In_Condition
                    str_Out_Date = str_Out_Select + " FROM TBLLV_COMPARE " & str_Out_Condition
                    str_Out_Date += " UNION " & str_Out_Select & " FROM TBLHV_COMPARE " & str_Out_Condition
            End Select

            ' "ALL" unions the receive and send sets, which are already kept apart by their SD_RV
            ' tags.
            Select Case str_IN_OUT
                Case "IN"
                    str_All_Date = str_In_Date
                Case "OUT"
                    str_All_Date = str_Out_Date
                Case "ALL"
                    str_All_Date = str_In_Date & " UNION " & str_Out_Date
            End Select

            ' An empty computed set gives False even when the stored side has rows.
            dt2 = objDAL.ExecQuery(str_All_Date, "tbl")
            If dt2 Is Nothing Then
                Return False
            Else
                If dt2.Rows.Count = 0 Then
                    Return False
                End If
            End If

            ' Requiring equal row counts, together with the per-row lookup below, makes the match
            ' hold in both directions when the rows are distinct.
            If dt.Rows.Count <> dt2.Rows.Count Then
                Return False
            End If

            str_Select_And = ""
            ' Each stored row must find a computed row with equal TRX_TYPE, TRX_COUNT, AMOUNT and
            ' SD_RV. For example, stored (100, 5, 2500, 'R') against computed (100, 5, 2400, 'R')
            ' finds nothing, and the method returns False.
            For Each dr As DataRow In dt.Rows
                str_Select_And = " TRX_TYPE = " + dr("TRX_TYPE").ToString
                str_Select_And += " AND TRX_COUNT = " + dr("TRX_COUNT").ToString
                str_Select_And += " AND AMOUNT = " + dr("AMOUNT").ToString
                ' Only SD_RV is quoted in the DataTable.Select filter; the other three values are
                ' inserted as written by ToString.
                str_Select_And += " AND SD_RV = '" + dr("SD_RV") + "'"

                ' The filter is run in memory on the computed table; no further database call is
                ' made.
                Dim drArr As DataRow() = dt2.Select(str_Select_And)
                If drArr.Length = 0 Then
                    Return False
                End If
            Next

            ' Reached only after the counts agree and every stored row has found a match.
            Return True
        Catch ex As Exception
            ' Errors are logged and returned as False, so a failure looks the same to the caller
            ' as a mismatch.
            Call subWriteLog("clsGWCITAD.fcnCheckCompare", ex.Message)
            Return False
        Finally
            ' Closes the connection opened by this call on every exit path.
            If objDAL IsNot Nothing AndAlso objDAL.isConnected Then
                objDAL.Disconnect()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Runs the same comparison as fcnCheckCompare, but against the TBLHLV/TBLHHV tables and for
    ''' every CI that shares the given CI's CI_SYSTEM_ID.
    ''' </summary>
    Public Function fcnCheckCompareHO(ByVal str_Date As String, ByVal str_CI_ID As String, ByVal str_SERV_CODE As String, ByVal str_IN_OUT As String) As Boolean
        Dim objDAL As DAL = Nothing
        Dim dt, dt2 As DataTable
        Dim str_Select As String
        Dim str_Select_And, str_Select_Condition As String
        Dim str_In_Date, str_In_Select, str_In_Condition As String
        Dim str_Out_Date, str_Out_Select, str_Out_Condition As String
        Dim str_Sum_Amount, str_Break_Char As String
        Dim str_All_Date As String
        Dim str_Collect_CI_ID As String
        Dim str_Collect_Case As String

        Try
            If objDAL Is Nothing Then
                subConnectDB(C_CICONFIGFILE, objDAL)
            End If
            'Lay gia tri ben GW
            str_All_Date = ""
            str_Select = ""
            str_Select_Condition = ""

            str_Select = " SELECT TRX_TYPE, TRX_COUNT, AMOUNT, SD_RV "
            str_Select_Condition = " WHERE TRX_DATE = '" & Replace(str_Date, "'", "''") & "' "
            str_Select_Condition += " AND TRX_COUNT <> 0 "
            Select Case str_IN_OUT
                Case "IN"
                    str_Select_Condition += " AND SD_RV = 'R' "
                Case "OUT"
                    str_Select_Condition += " AND SD_RV = 'O' "
                Case "ALL"

            End Select

            ' Stored totals come from the TBLH* collect tables; the direction filter and the "ALL"
            ' union behave as in fcnCheckCompare.
            Select Case str_SERV_CODE
                Case "LV"
                    str_All_Date = str_Select + " FROM TBLHLV_COMPARE_COLLECT " & str_Select_Condition
                Case "HV"
                    str_All_Date = str_Select + " FROM TBLHHV_COMPARE_COLLECT " & str_Select_Condition
                Case "ALL"
                    str_All_Date = str_Select + " FROM TBLHLV_COMPARE_COLLECT " & str_Select_Condition
                    str_All_Date += " UNION " & str_Select & " FROM TBLHHV_COMPARE_COLLECT " & str_Select_Condition
            End Select

            ' Returns False when there are no stored totals, the same as in fcnCheckCompare.
            dt = objDAL.ExecQuery(str_All_Date, "tbl")
            If dt Is Nothing Then
                Return False
            Else
                If dt.Rows.Count = 0 Then
                    Return False
                End If
            End If

            'Lay gia tri ben IBPS
            str_Sum_Amount = "SUM(TO_NUMBER(AMOUNT)) AS AMOUNT"
            str_Break_Char = "SUBSTR"
            If objDAL.DBType = "SQL" Then
                str_Sum_Amount = "SUM(CONVERT(BIGINT,AMOUNT)) AS AMOUNT"
                str_Break_Char = "SUBSTRING"
            End If

            str_In_Date = ""
            str_Out_Date = ""
            str_In_Select = ""
            str_In_Condition = ""
            str_Out_Select = ""
            str_Out_Condition = ""

            str_Collect_Case = "O"
            str_Collect_CI_ID = "O_CI_ID"
            If str_IN_OUT = "IN" Then
                str_Collect_Case = "R"
                str_Collect_CI_ID = "R_CI_ID"
            End If

            str_In_Select &= " SELECT TRX_TYPE, COUNT(SERIAL_NO) AS TRX_COUNT, " & str_Sum_Amount & ", 'R' AS SD_RV "
            str_In_Condition &= " WHERE TRX_DATE = '" & Replace(str_Date, "'", "''") & "' "
            ' The CI filter widens to all CI_IDs in TBLCI_LIST with the same CI_SYSTEM_ID as
            ' str_CI_ID. If str_CI_ID is not listed, the inner query returns no row, nothing
            ' matches, and the result is False.
            str_In_Condition &= " AND R_CI_ID IN (SELECT CI_ID FROM TBLCI_LIST WHERE CI_SYSTEM_ID = (SELECT CI_SYSTEM_ID FROM TBLCI_LIST WHERE CI_ID = '" & Replace(str_CI_ID, "'", "''") & "')) "
            str_In_Condition &= " AND " & str_Break_Char & "(RESPONSE_CODE,2,3) = '000' AND RESPONSE_CODE <> '0000' "
            str_In_Condition &= " GROUP BY TRX_TYPE "

            str_Out_Select &= " SELECT TRX_TYPE, COUNT(SERIAL_NO) AS TRX_COUNT, " & str_Sum_Amount & ", 'O' AS SD_RV "
            str_Out_Condition &= " WHERE TRX_DATE = '" & Replace(str_Date, "'", "''") & "' "
            str_Out_Condition &= " AND O_CI_ID IN (SELECT CI_ID FROM TBLCI_LIST WHERE CI_SYSTEM_ID = (SELECT CI_SYSTEM_ID FROM TBLCI_LIST WHERE CI_ID = '" & Replace(str_CI_ID, "'", "''") & "')) "
            str_Out_Condition &= " AND " & str_Break_Char & "(RESPONSE_CODE,2,3) = '000' AND RESPONSE_CODE <> '0000' "
            str_Out_Condition &= " GROUP BY TRX_TYPE "

            Select Case str_SERV_CODE
                Case "LV"
                    str_In_Date = str_In_Select + " FROM TBLHLV_COMPARE " & str_In_Condition
                    str_Out_Date = str_Out_Select + " FROM TBLHLV_COMPARE " & str_Out_Condition
                Case "HV"
                    str_In_Date = str_In_Select + " FROM TBLHHV_COMPARE " & str_In_Condition
                    str_Out_Date = str_Out_Select + " FROM TBLHHV_COMPARE " & str_Out_Condition
                Case "ALL"
                    str_In_Date = str_In_Select + " FROM TBLHLV_COMPARE " & str_In_Condition
                    str_In_Date += " UNION " & str_In_Select & " FROM TBLHHV_COMPARE " & str_In_Condition
                    str_Out_Date = str_Out_Select + " FROM TBLHLV_COMPARE " & str_Out_Condition
                    str_Out_Date += " UNION " & str_Out_Select & " FROM TBLHHV_COMPARE " & str_Out_Condition
            End Select

            Select Case str_IN_OUT
                Case "IN"
                    str_All_Date = str_In_Date
                Case "OUT"
                    str_All_Date = str_Out_Date
                Case "ALL"
                    str_All_Date = str_In_Date & " UNION " & str_Out_Date
            End Select

            ' From here on, the empty check, row-count check and per-row lookup are the same as in
            ' fcnCheckCompare.
            dt2 = objDAL.ExecQuery(str_All_Date, "tbl")
            If dt2 Is Nothing Then
                Return False
            Else
                If dt2.Rows.Count = 0 Then
                    Return False
                End If
            End If

            ' Different numbers of rows give False before any row is looked up.
            If dt.Rows.Count <> dt2.Rows.Count Then
                Return False
            End If

            str_Select_And = ""
            ' Each stored row must match one computed row on all four columns; the first row
            ' without a match ends the check with False.
            For Each dr As DataRow In dt.Rows
                str_Select_And = " TRX_TYPE = " + dr("TRX_TYPE").ToString
                str_Select_And += " AND TRX_COUNT = " + dr("TRX_COUNT").ToString
                str_Select_And += " AND AMOUNT = " + dr("AMOUNT").ToString
                str_Select_And += " AND SD_RV = '" + dr("SD_RV") + "'"

                Dim drArr As DataRow() = dt2.Select(str_Select_And)
                If drArr.Length = 0 Then
                    Return False
                End If
            Next

            Return True
        Catch ex As Exception
            ' Logs under this method's own name, so log entries tell the two compare functions
            ' apart.
            Call subWriteLog("clsGWCITAD.fcnCheckCompareHO", ex.Message)
            Return False
        Finally
            If objDAL IsNot Nothing AndAlso objDAL.isConnected Then
                objDAL.Disconnect()
            End If
        End Try

    End Function
#End Region


End Class
