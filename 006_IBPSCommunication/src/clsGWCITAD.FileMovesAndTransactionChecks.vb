' Supports a gateway that moves transaction files and checks transaction rows before they go on.
' It does this with file helpers, response-log writing, SQL cleanup and a set of row validators.
' Each member reports failure by returning False and writing to subWriteLog rather than throwing.
' The validators that take ByRef code and field-name parameters fill them in at their first failed
' rule, so the caller learns which rule stopped the row. The member _TRX_DATE is shared state: it
' names the dated backup subfolder and is the business date that each row's TRX_DATE must match.
' The format checks also trim values in the passed DataRow as they go.
Imports System.IO
Imports Common.CommonUsing

Partial Public Class clsGWCITAD

#Region "Function public"
    Private Function fcnCheckExitsFile(ByVal strFName As String) As Boolean
        Dim strRESCODE As String = ""
        Dim strErrMsg As String
        Try
            ' File.Exists returns False both for a missing file and for a path it cannot check, so
            ' either case takes this branch and logs the message text with the trimmed path.
            If File.Exists(strFName) = False Then
                strErrMsg = fcnGetMessage("MsgFileNotExist") + " " + strFName.Trim()
                subWriteLog(New String() {"Gateway", "fcnCheckExitsFile", strErrMsg})
                Return False
            End If
        Catch ex As Exception
            ' Any exception from building or logging the message is swallowed here, so the caller
            ' only ever sees a Boolean.
            subWriteLog(New String() {ex.Message, "ErrfcnCheckExitsFile"})
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Hàm tạo file Response
    ''' </summary>
    ''' <returns>True/False</returns>
    Public Function fcnCreateResponseFile(ByVal sTrx_date As String, ByVal strReFileName As String, ByVal strDestinationPath As String, _
                        ByVal strContent As String, ByVal strError As String) As Boolean
        Try
            Dim srSW As StreamWriter
            Dim intTemp As Integer
            Dim strFileName As String

            ' A blank response file name means nothing is written, but it still counts as success.
            If strReFileName.Trim() = "" Then
                Return True
            End If
            If strDestinationPath.Trim() = "" Then
                ' With no destination given, the log goes to a folder named
                ' gPATH_FILE_RESPONSE_Default under the application's base directory.
                strDestinationPath = System.AppDomain.CurrentDomain.BaseDirectory.ToString() & "\gPATH_FILE_RESPONSE_Default".ToString()
            End If
            ' Backslashes are converted to the platform separator so the existence check and
            ' directory creation work where the separator differs.
            Dim strNowPath As String = strDestinationPath.Replace("\"c, Path.DirectorySeparatorChar)
            If (Not Directory.Exists(strNowPath)) Then
                Directory.CreateDirectory(strNowPath)
            End If
            ' All responses for one transaction date go into a single file named after that date
            ' with a .log extension, for example 20240115 gives 20240115.log in the destination
            ' folder.
            strFileName = strNowPath + "\" + sTrx_date + ".log"
            If File.Exists(strFileName) Then
                intTemp = 1
            Else
                intTemp = 0
            End If
            ' Opening with append set to True adds to an existing file instead of replacing it,
            ' and creates the file when it is missing.
            srSW = New StreamWriter(strFileName, True)
            If intTemp = 1 Then
                srSW.BaseStream.Seek(0, SeekOrigin.End)
            End If
            ' Each call adds exactly one bracketed line, [name][content][error], so one date file
            ' gathers one line per response written.
            srSW.WriteLine("[" + strReFileName + "]" + "[" + strContent + "]" + "[" + strError + "]")
            srSW.Close()
            srSW.Dispose()
            Return True
        Catch ex As Exception
            ' Failures such as an unwritable folder are logged and turned into False, and the
            ' writer is not closed on this path.
            subWriteLog(New String() {"fcnCreateResponseFile Exception", ex.Message})
            Return False
        End Try
    End Function

    Public Function fcnDeleteFileErrorList(ByVal objDAL As DBTools.DAL, ByVal sTrx_date As String, ByVal strFileName As String) As Boolean
        Dim strSQL As String = ""
        Try
            ' Single quotes in the file name and date are doubled so each value stays inside its
            ' SQL string literal, and the file name is trimmed first to match how names are
            ' stored.
            strSQL = "Delete FILEERRORDETAIL WHERE FILE_NAME = '" & Replace(strFileName.Trim, "'", "''") & "' and trx_date = '" & Replace(sTrx_date, "'", "''") & "'"
            ' The result passes straight through from ExecNonQuery, so False means the DAL
            ' reported failure, not that no rows matched.
            If objDAL.ExecNonQuery(strSQL, True) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' The exception text itself is not logged here, only a fixed message looked up by key.
            subWriteLog(New String() {"fcnDeleteFileErrorList", fcnGetMessage("ErrfcnWriteLogProcessResult")})
            Return False
        End Try
    End Function


    Private Function fcnRemoveFileToBackUp(ByVal strFileName As String, ByVal strSourcePath As String, ByVal strDestinationPath As String) As Boolean
        Dim strFileError As String
        Dim strOldPath As String
        Try
            ' The source path is the folder plus file name, with separators normalised.
            strOldPath = (strSourcePath & "\" & strFileName).Replace("\"c, Path.DirectorySeparatorChar)
            ' Backups are grouped in a subfolder named by the current _TRX_DATE, so files from
            ' different business dates never overwrite each other.
            If Not Directory.Exists(strDestinationPath + "\" + Me._TRX_DATE) Then
                Directory.CreateDirectory((strDestinationPath + "\" + Me._TRX_DATE).Replace("\"c, Path.DirectorySeparatorChar))
            End If
            strFileError = strDestinationPath + "\" + Me._TRX_DATE + "\" + strFileName
            ' An existing copy in the backup folder has its attributes reset to Normal, so a
            ' read-only target does not block the overwrite below.
            If File.Exists(strFileError) Then
                File.SetAttributes(strFileError, FileAttribute.Normal)
            End If
            ' Copy with overwrite followed by Delete acts as a move. If the copy throws, the
            ' source file stays where it was because the delete is never reached.
            File.Copy(strOldPath, strFileError, True)
            File.Delete(strOldPath)
            Return True
        Catch ex As Exception
            subWriteLog(New String() {"fcnRemoveFileToBackUp Exception:" + ex.Message, fcnGetMessage("ErrfcnRemoveFileToBackUp")})
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses the same copy-then-delete steps as fcnRemoveFileToBackUp, under a date subfolder of the
    ''' given destination.
    ''' </summary>
    Private Function fcnRemoveFileError(ByVal strFileNameErr As String, ByVal strSourcePath As String, ByVal strDestinationPath As String) As Boolean
        Dim strFileError As String
        Dim strOldPath As String
        Try
            ' The source path is built and normalised in the same way as for backups.
            strOldPath = (strSourcePath & "\" & strFileNameErr).Replace("\"c, Path.DirectorySeparatorChar)
            If Not Directory.Exists(strDestinationPath + "\" + Me._TRX_DATE) Then
                Directory.CreateDirectory((strDestinationPath + "\" + Me._TRX_DATE).Replace("\"c, Path.DirectorySeparatorChar))
            End If
            strFileError = strDestinationPath + "\" + Me._TRX_DATE + "\" + strFileNameErr
            ' Clearing attributes lets an earlier error copy of the same name be replaced.
            If File.Exists(strFileError) Then
                File.SetAttributes(strFileError, FileAttribute.Normal)
            End If
            ' The overwrite flag means a second error file with the same name on the same date
            ' replaces the first.
            File.Copy(strOldPath, strFileError, True)
            File.Delete(strOldPath)
            Return True
        Catch ex As Exception
            ' The log uses the same message key as the backup move, so only the leading text tells
            ' the two apart in the log.
            subWriteLog(New String() {"fcnRemoveFileError Exception:" + ex.Message, fcnGetMessage("ErrfcnRemoveFileToBackUp")})
            Return False
        End Try
    End Function

#Region "Function check điện in"
    ''' <summary>
    ''' Kiểm tra định dạng các trường điện thông điệp
    ''' </summary>
    Private Function fcnCheckContentADDFormat(ByVal objDAL As DBTools.DAL, ByVal dtrTrx As DataRow, ByRef srescode As String, ByRef sFieldName As String) As Boolean
        Dim strSQL As String

        strSQL = ""
        '-----Check toan ven cac truong du lieu theo pelroro dang tu bang pelroro nghia cac truong du lieu-------------------
        Dim sRelationNo As String = dtrTrx("RELATION_NO").ToString.Trim
        ' These columns are read before the Try, so a row with no such column raises an error to
        ' the caller instead of returning False.
        Dim strContent_EX As String = dtrTrx.Item("CONTENT_EX").ToString().Trim()
        Dim sTrefence As String = dtrTrx.Item("REFERENCE").ToString.Trim

        Try
            ' The rules come from TBLTRXMSGFORMAT_GTW. Only rows with a positive
            ' TBLTRANSACTIONMSG_GTW position are used, and they are checked in that order, so the
            ' first failing field in message order is the one reported.
            strSQL = "SELECT FIELD_CODE,FIELD_TYPE,FIELD_SIZE FROM TBLTRXMSGFORMAT_GTW WHERE TBLTRANSACTIONMSG_GTW IS NOT NULL and TBLTRANSACTIONMSG_GTW > 0 ORDER BY TBLTRANSACTIONMSG_GTW "
            Dim dtbFormat As DataTable = objDAL.ExecQuery(strSQL, "tbl")
            For Each drTrans As DataRow In dtbFormat.Rows
                Dim sField As String = drTrans("FIELD_CODE").ToString.Trim
                Dim strFieldType As String = IIf(drTrans("FIELD_TYPE") Is DBNull.Value, "", drTrans("FIELD_TYPE").ToString().Trim())
                ' Rule fields that are not columns of the row's table are skipped, not treated as
                ' errors.
                If dtrTrx.Table.Columns.Contains(sField.Trim) Then
                    'Check định dạng trường THÔNG THƯỜNG
                    If dtrTrx(sField.Trim) IsNot DBNull.Value Then

                        'Nếu trường là kiều số đâu đấy phẩy (N) 
                        If strFieldType.Trim() = "N" Then
                            'kiem tra 1 la so 2 la khoang trang
                            'Message = "123.456 ; 123,456; 123 456; 123456"
                            If (Not IsNumeric(dtrTrx(sField.Trim)) And obj2String(dtrTrx(sField.Trim)).Trim() <> "") Then
                                ' A non-blank value that IsNumeric rejects fails here. Blank
                                ' numeric values pass this check and the size check below.
                                sFieldName = sField
                                srescode = "1XXX"
                                Return False
                            End If

                            'Nếu là trường số thì độ lớn và phương pháp loại 2 và 3 tính theo số nguyên được ngăn cách bởi khoảng trắng
                            'Nếu là trường số thì độ lớn và phương pháp loại 1 tính theo tất cả các chữ số được ngăn cách bởi dấu phẩy
                            If obj2String(dtrTrx(sField.Trim)).Trim() <> "" Then

                                'Check độ dài của trường số kiểu backoffice có dấu phẩy và dấu chấm thập phân 2 dấu
                                If sField = "AMOUNT" Then
                                    ' AMOUNT length is counted without two characters for the
                                    ' decimal part. For example, "1500000.00" has length 10 and is
                                    ' checked as 8 against FIELD_SIZE, and it must also convert to
                                    ' a value above zero.
                                    If obj2String(dtrTrx(sField.Trim)).ToString.Length - 2 > drTrans("FIELD_SIZE") Or Convert.ToDouble(dtrTrx(sField.Trim)) <= 0 Then
                                        sFieldName = sField
                                        srescode = "1XXX"
                                        Return False
                                    End If
                                Else
                                    ' Other numeric fields compare their full string length with
                                    ' FIELD_SIZE. For example, a seven-character value fails a
                                    ' size of 6.
                                    If obj2String(dtrTrx(sField.Trim)).ToString.Length > drTrans("FIELD_SIZE") Then
                                        sFieldName = sField
                                        srescode = "1XXX"
                                        Return False
                                    End If
                                End If

                            End If
                        End If
                    Else        'Check pelroro dang co dau (width fon non-proportional font)
                        Dim byRI As String = "#"
                        For index As Int16 = 0 To dtrTrx(sField.Trim).ToString.Trim.Length - 1
                            Dim sTemp As String = dtrTrx(sField.Trim).ToString.Trim.Substring(index, 1)
                            If InStr(byRI.Trim, sTemp) = -1 Then
                                sFieldName = sField
                                srescode = "1XXX"
                                Return False
                            End If
                        Next
                    End If

                    ' The trimmed string form is written back into the caller's row, so every
                    ' field checked before a failure stays trimmed even when the method returns
                    ' False.
                    dtrTrx(sField.Trim) = obj2String(dtrTrx(sField.Trim)).Trim
                End If

            Next

            Return True
        Catch ex As Exception
            subWriteLog(New String() {ex.Message, "fcnCheckTransactionDataFormat Exception strSQL"})
            Return False
        End Try
    End Function

    ''' <summary>
    ''' kiem tra cac truong bat buoc phai nhap cua tung giao dich
    ''' </summary>
    Private Function fcnCheckRequiredElements(ByVal objDAL As DBTools.DAL, ByVal dtrTrx As DataRow) As Boolean
        Dim strSQL As String = ""
        Dim dtbFiedCODE As DataTable
        Dim strFiedCODE As String
        Dim strRelation_no As String = ""
        ' A missing column and a null or blank value both fail straight away. The message lookup
        ' is never returned, so callers get only False.
        If dtrTrx.Table.Columns.Contains("RELATION_NO") Then
            If dtrTrx("RELATION_NO") Is DBNull.Value Or dtrTrx("RELATION_NO").ToString.Trim() = "" Then
                strRelation_no = fcnGetMessage("MsgNotFoundRelationNo")
                Return False
            Else
                strRelation_no = dtrTrx("RELATION_NO").ToString.Trim()
            End If
        Else
            strRelation_no = fcnGetMessage("MsgNotFoundRelationNo")
            Return False
        End If

        Try
            Dim strCols As String = ""
            Dim dtbCINo As New DataTable

            strSQL = ""
            strSQL = "SELECT   FIELD_HEADING, FIELD_HEADINGVN, FIELD_CODE "
            strSQL += " FROM TBLTRXMSGFORMAT_GTW "
            ' Required fields are chosen by Required = '1' and ordered by TBLTRANSACTIONMSG_ORG,
            ' which is a different position column from the one the format checks use.
            strSQL += " WHERE ( TBLTRANSACTIONMSG_ORG IS NOT NULL ) AND ( TBLTRANSACTIONMSG_ORG > 0 )AND ( Required = '1' ) "
            strSQL += " ORDER BY TBLTRANSACTIONMSG_ORG "
            dtbCINo = objDAL.ExecQuery(strSQL, "tbl")

            For i As Integer = 0 To dtbCINo.Rows.Count - 1
                With dtrTrx

                    strFiedCODE = dtbCINo.Rows(i)("FIELD_CODE").ToString().Trim()
                    'Kiem tra neu ten cot co trong file cap nhat
                    If .Table.Columns.Contains(strFiedCODE.Trim()) Then
                        If .Item(strFiedCODE.Trim()) Is DBNull.Value Then
                            ' Null and whitespace-only values both fail. No field name is
                            ' reported, so the caller learns only that some required field was
                            ' empty.
                            Return False
                        Else
                            If dtrTrx(strFiedCODE.Trim()).ToString.Trim() = "" Then
                                Return False
                            End If
                        End If
                    End If

                End With
            Next
            Return True
        Catch ex As Exception
            ' Exceptions, for example from the rules query, are logged and treated as a failed
            ' check.
            subWriteLog(New String() {"dev-user ", "Gateway.CheckRequiredElements.Exception", ex.Message})
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Kiếm tra định dạng các trường trên 1 giao dịch
    ''' </summary>
    Private Function fcnCheckTransactionDataFormat(ByVal objDAL As DBTools.DAL, ByVal dtrTrx As DataRow, ByRef srescode As String, ByRef sFieldName As String) As Boolean
        Dim strSQL As String

        strSQL = ""
        '-----Check toan ven cac truong du lieu theo pelroro dang tu bang pelroro nghia cac truong du lieu-------------------
        Dim sRelationNo As String = dtrTrx("RELATION_NO").ToString.Trim

        Try
            strSQL = "SELECT FIELD_CODE,FIELD_TYPE,FIELD_SIZE FROM TBLTRXMSGFORMAT_GTW WHERE TBLTRANSACTIONMSG_GTW IS NOT NULL and TBLTRANSACTIONMSG_GTW > 0 ORDER BY TBLTRANSACTIONMSG_GTW "
            Dim dtbFormat As DataTable = objDAL.ExecQuery(strSQL, "tbl")
            For Each drTrans As DataRow In dtbFormat.Rows
                Dim sField As String = drTrans("FIELD_CODE").ToString.Trim
                Dim strFieldType As String = IIf(drTrans("FIELD_TYPE") Is DBNull.Value, "", drTrans("FIELD_TYPE").ToString().Trim())
                If dtrTrx.Table.Columns.Contains(sField.Trim) Then
                    'Check định dạng trường THÔNG THƯỜNG
                    If dtrTrx(sField.Trim) IsNot DBNull.Value Then

                        'Nếu trường là kiều số đâu đấy phẩy (N) 
                        If strFieldType.Trim() = "N" Then
                            'kiem tra 1 la so 2 la khoang trang
                            'Message = "123.456 ; 123,456; 123 456; 123456"
                            If (Not IsNumeric(dtrTrx(sField.Trim)) And obj2String(dtrTrx(sField.Trim)).Trim() <> "") Then
                                sFieldName = sField
                                srescode = "1XXX"
                                Return False
                            End If

                            'Nếu là trường số thì độ lớn và phương pháp loại 2 và 3 tính theo số nguyên được ngăn cách bởi khoảng trắng
                            'Nếu là trường số thì độ lớn và phương pháp loại 1 tính theo tất cả các chữ số được ngăn cách bởi dấu phẩy
                            If obj2String(dtrTrx(sField.Trim)).Trim() <> "" Then

                                'Check độ dài của trường số kiểu backoffice có dấu phẩy và dấu chấm thập phân 2 dấu
                                If sField = "AMOUNT" Then
                                    If obj2String(dtrTrx(sField.Trim)).ToString.Length - 2 > drTrans("FIELD_SIZE") Or Convert.ToDouble(dtrTrx(sField.Trim)) <= 0 Then
                                        sFieldName = sField
                                        srescode = "1XXX"
                                        Return False
                                    End If
                                Else
                                    If obj2String(dtrTrx(sField.Trim)).ToString.Length > drTrans("FIELD_SIZE") Then
                                        sFieldName = sField
                                        srescode = "1XXX"
                                        Return False
                                    End If
                                End If

                            End If
                        End If
                    Else        'Check pelroro dang co dau (width fon non-proportional font)
                        Dim byRI As String = "#"
                        For index As Int16 = 0 To dtrTrx(sField.Trim).ToString.Trim.Length - 1
                            Dim sTemp As String = dtrTrx(sField.Trim).ToString.Trim.Substring(index, 1)
                            If InStr(byRI.Trim, sTemp) = -1 Then
                                sFieldName = sField
                                srescode = "1XXX"
                                Return False
                            End If
                        Next
                    End If

                    dtrTrx(sField.Trim) = obj2String(dtrTrx(sField.Trim)).Trim
                End If

            Next

            Return True
        Catch ex As Exception
            subWriteLog(New String() {ex.Message, "fcnCheckTransactionDataFormat Exception strSQL"})
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Hàm kiểm tra gói điện vừa insert database
    ''' </summary>
    ''' <returns>False: Sai; True: Đúng</returns>
    Private Function fcnValidateTransaction(ByVal dtr As DataRow, ByRef sRescode As String, ByRef sFieldName As String, ByVal objDAL As DBTools.DAL) As Boolean
        '----Check giơ truyen phai truoc gio truyen tron trong TBLControlTime theo ngan hang gui------
        Dim arrCMD As String() = {"101001", "105001", "201001", "205001", "302007", "302009"}
        ' The checks run in a fixed order and stop at the first failure. sRescode and sFieldName
        ' hold only that first problem. They are left unchanged when everything passes or when an
        ' exception occurs.
        Dim sCICode As String = ""
        Dim sTrxDate As String
        Dim sRelationNo As String = ""
        Dim sCI_ID As String = ""
        Dim sTrxType As String = ""
        Try

            With dtr

                sRelationNo = IIf(Not .Item("RELATION_NO") Is DBNull.Value, .Item("RELATION_NO").ToString.Trim(), "")
                sTrxDate = IIf(Not .Item("TRX_DATE") Is DBNull.Value, .Item("TRX_DATE").ToString.Trim(), "")
                sTrxType = IIf(Not .Item("TRX_Type") Is DBNull.Value, .Item("TRX_Type").ToString.Trim(), "")

                ' A blank TRX_Type is allowed. A non-blank one must be in arrCMD. BinarySearch
                ' works only because arrCMD is in ascending order, so any new code must keep that
                ' order. For example, "201001" is found at index 2, while "103001" gives a
                ' negative result and code 1315.
                If sTrxType.Trim() <> "" And Array.BinarySearch(arrCMD, sTrxType.ToString) < 0 Then
                    sRescode = "1315"
                    sFieldName = "TRX_TYPE"
                    subWriteLog(New String() {"fcnValidateTransaction Sai mã loại giao dịch TRX_TYPE=" + sTrxType})
                    Return False
                End If
                'Kiem tra ma ngan hang gui

                sCICode = obj2String(.Item("O_CI_CODE")).Trim
                ' The sending bank code is turned into an ID. An empty ID means the code is
                ' unknown, and both that and a bank that is not direct give 1309.
                sCI_ID = BankCode2BankID(sCICode, objDAL)


                If sCI_ID = "" Then
                    sRescode = "1309"
                    sFieldName = "O_CI_CODE"
                    subWriteLog(New String() {"fcnValidateTransaction Không tồn tại ID ngân hàng gửi O_CI_ID=" + sCI_ID})

                    Return False
                End If

                If mdlCommon.fcnIsDirectBank(sCI_ID) = False Then
                    sRescode = "1309"
                    sFieldName = "O_CI_CODE"
                    subWriteLog(New String() {"fcnValidateTransaction Không phải ngân hàng trực tiếp O_CI_ID=" + sCI_ID})

                    Return False
                End If

                'Kiem tra ma ngan hang nhan
                sCICode = ""
                sCICode = obj2String(.Item("R_CI_CODE")).Trim
                ' The receiving bank follows the same two rules, but reports 1312.
                sCI_ID = BankCode2BankID(sCICode, objDAL).ToString.Trim()
                If sCI_ID = "" Then
                    sRescode = "1312"
                    sFieldName = "R_CI_CODE"
                    subWriteLog(New String() {"fcnValidateTransaction Không tồn tại ID ngân hàng nhận R_CI_ID=NULL; R_CI_CODE=" + sCICode})
                    Return False
                End If
                If mdlCommon.fcnIsDirectBank(sCI_ID) = False Then
                    sRescode = "1312"
                    sFieldName = "R_CI_CODE"
                    subWriteLog(New String() {"fcnValidateTransaction Ngân hàng nhận không phải ngân hàng trực tiếp R_CI_ID=" + sCI_ID})

                    Return False
                End If

                'Kiem tra ma ngan hang gui gian tiep
                sCICode = ""
                sCICode = obj2String(.Item("O_INDIRECT_CODE")).Trim
                ' Indirect sending banks only need to resolve to an ID, with no direct-bank rule,
                ' and otherwise give 1316.
                sCI_ID = BankCode2BankID(sCICode, objDAL).ToString.Trim()
                If sCI_ID = "" Then
                    sRescode = "1316"
                    sFieldName = "O_INDIRECT_CODE"
                    subWriteLog(New String() {"fcnValidateTransaction Không tồn tại ID ngân hàng gửi gián tiếp O_INDIRECT_ID=" + sCI_ID})
                    Return False
                End If
                'Kiem tra ma ngan hang nhan gian tiep

                sCICode = ""
                sCICode = obj2String(.Item("R_INDIRECT_CODE")).Trim
                ' Indirect receiving banks likewise only need to resolve, and otherwise give 1317.
                sCI_ID = BankCode2BankID(sCICode, objDAL).ToString.Trim()
                If sCI_ID = "" Then
                    sRescode = "1317"
                    sFieldName = "R_INDIRECT_CODE"
                    subWriteLog(New String() {"fcnValidateTransaction Không tồn tại ID ngân hàng nhận gián tiếp R_INDIRECT_ID=NULL, R_INDIRECT_CODE=" + sCICode})
                    Return False
                End If

                'Kiem tra ngay lam viec

                If .Item("TRX_DATE").ToString.Trim() <> Me._TRX_DATE.Trim() Then
                    sRescode = "1313"
                    sFieldName = "TRX_DATE"
                    subWriteLog(New String() {"fcnValidateTransaction Ngay lam viec khong hop le TRX_DATE=" + .Item("TRX_DATE").ToString.Trim()})
                    Return False
                End If

                'Kiem tra so tien
                Dim strAmount As String = ""
                strAmount = .Item("AMOUNT").ToString()
                ' Val reads only the leading number in the string. "abc" gives 0 and fails, and
                ' "12,5" is read as 12 and passes, because Val stops at the comma.
                If Val(strAmount) <= 0 Then
                    sRescode = "1XXX"
                    sFieldName = "AMOUNT"
                    subWriteLog(New String() {"fcnValidateTransaction Sai định dạng so tien AMOUNT=" + strAmount})
                    Return False
                End If
                'Kiem tra so don vi tien te
                If .Item("CURRENCY").ToString.Trim().ToUpper() <> "VND" Then
                    sRescode = "1XXX"
                    sFieldName = "CURRENCY"
                    subWriteLog(New String() {"fcnValidateTransaction Sai định dạng loai tien te CURRENCY=" + .Item("CURRENCY").ToString})
                    Return False
                End If
                'Kiem tra Số tham chiếu
                If .Item("RELATION_NO") Is DBNull.Value Then
                    sRescode = "1XXX"
                    sFieldName = "RELATION_NO"
                    subWriteLog(New String() {"fcnValidateTransaction Sai định dạng RELATION_NO is null"})
                    Return False
                End If

                ' The fee-bank check sets sRescode and sFieldName itself, so this method only logs
                ' the failure and passes it on.
                If Not fcnCheckFEE_CI_CODE(objDAL, dtr, sRescode, sFieldName) Then
                    subWriteLog(New String() {"fcnValidateTransaction Sai định dạng FEE_CI_CODE", sFieldName})
                    Return False
                End If
            End With
            Return True

        Catch ex As Exception
            ' Exceptions, for example from a missing column such as CURRENCY, leave the result
            ' code and field name unchanged.
            subWriteLog(New String() {"fcnValidateTransaction Exception", ex.Message})
            Return False

        End Try
    End Function


    Private Function ValidateIMPORT2GW(ByVal dr As DataRow, ByRef rescode As String, ByRef sErrorMsg As String, ByVal objDALTable As DBTools.DAL, _
                                    ByVal objDALValidate As DBTools.DAL) As Boolean
        Dim sCode As String = "CI:[" & obj2String(dr("F21")) & "] TRX_DATE: [" & obj2String(dr("F12")) & "]RELATION_NO: [" & obj2String(dr("F110")) & "] Error Field: "
        Dim stringError As String = ""
        Dim sComment As String = ""
        Dim strswiftmsg As String

        ' An empty incoming rescode means no earlier failure. The row is marked ZZZZ in F10 and
        ' also returned as ZZZZ through the ByRef parameter.
        If rescode = "" Then
            dr("F10") = "ZZZZ"
            rescode = "ZZZZ"
        Else
            ' When a code is already present it is stored in F10 and IMPORT is set to "2", and no
            ' message or MAC is built for the row.
            dr("F10") = rescode
            dr("IMPORT") = "2"
            Return False

        End If
        ' The message text is built from the row with _MACFORGW. Its MAC is then stored in F187,
        ' so F10 must already be set, as the branch above does.
        strswiftmsg = fcnCreateMessage(dr, _MACFORGW, True)

        sComment = fcnCreateMAC(strswiftmsg)
        dr("F187") = sComment
        Return True

    End Function
    ''' <summary>
    ''' hàm kiểm tra ngày giá trị của giao dịch
    ''' </summary>
    Private Function fcnValidDate(ByVal v_strDATE As String) As Boolean
        Try
            ' The string must match ddMMyyyy exactly: two-digit day, two-digit month and
            ' four-digit year with no separators. A seven-character string or a day that does not
            ' exist in its month fails. A new DateTimeFormatInfo keeps parsing independent of the
            ' machine's culture.
            Dim dtValue As Date = Date.ParseExact(v_strDATE, "ddMMyyyy", New System.Globalization.DateTimeFormatInfo)
        Catch
            ' Any parse error, including a null input, counts as an invalid date rather than being
            ' raised.
            Return False
        End Try
        Return True
    End Function
#End Region
#End Region

End Class
