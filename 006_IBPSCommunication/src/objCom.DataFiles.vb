Imports Common.mdlIBPS_Tux
Imports System.IO
Imports DBTools
Imports System.Data
Imports Common.CommonUsing
Imports CICompress.SevenZip
Imports Common

Partial Public Class objCom

    ''' <summary>
    ''' Loads one received data file into its transaction table inside a single database transaction
    ''' named T1, then processes the header file, every content line and the trailer file. Each
    ''' content line is a fixed-width record. Its layout comes from the field list for the service
    ''' code, and each stored column is matched by field name. The method returns True only when
    ''' every recorded step succeeded and the transaction was committed. In every other case it
    ''' rolls back and returns False, so a file is stored either completely or not at all.
    ''' </summary>
    Private Shared Function fcnUpdateDataFileBackUp2DB(ByVal strFileName As String, ByVal strHeaderFile As String, ByVal strTrailerFile As String, ByVal iContentFile() As String, ByVal strYear As String, ByVal objDAL As DBTools.DAL) As Boolean
        Try
            Dim bIsExcute As Boolean = True
            Dim arrIsExecute As New ArrayList()

            ' An empty content array returns before a connection or transaction is opened, so
            ' nothing needs rolling back here.
            If iContentFile.Length = 0 Then
                Return False
            End If
            ' The header ID is the six characters starting at index 8 of the first content line,
            ' that is, characters 9 to 14. The first line must therefore be at least 14 characters
            ' long; otherwise Substring throws and the outer Catch handles it.
            Dim strHeaderID As String = iContentFile(0).Substring(8, 6)
            'Mở kết nối
            If objDAL.isConnected = False Then
                objDAL.Connect()
            End If
            ' Every write below uses this transaction. The results are collected in arrIsExecute
            ' and decided together at the end, so a failure on one line also undoes the header and
            ' all earlier lines.
            objDAL.StartTransaction("T1")

            Dim strTableName As String = ""
            Dim strServCode As String = ""
            'Xác định tên bảng thông tin giao dịch theo quy giao dịch
            If strFileName.Substring(3, 3) = "121" Then
                'Nó là file giao dich APP ben kia tự sinh -> end file HV
                strServCode = strFileName.Substring(1, 2)
                ' For file names whose characters 4 to 6 are "121", the service code is taken from
                ' characters 2 and 3 of the file name itself, and the header ID is fixed instead
                ' of being read from the content.
                strHeaderID = "501001"
            Else
                ' For all other files the service code is looked up from the header ID read out of
                ' the first content line, and the header ID is then set again from that same line.
                strServCode = fcnGetServ_Code2(strHeaderID)
                strHeaderID = iContentFile(0).Substring(8, 6)
            End If
            ' A missing service code means the record layout cannot be determined. The transaction
            ' is rolled back before returning.
            If strServCode Is Nothing Then
                Call subWriteLog(New String() {"objCom.fcnUpdateDataFileBackUp2DB", "Không lấy được SERV_CODE, để lấy cấu trúc tin điện trong quá trình bóc tách dữ liệu "})
                objDAL.RollbackTransaction("T1")
                Return False
            End If
            'Lại phải truy vấn để lấy tên bảng
            strTableName = fcnGetTable_Name2(strHeaderID, strFileName)


            ' The table name comes from the header ID together with the file name. Without it no
            ' INSERT or UPDATE can be built, so the method stops here.
            If strTableName Is Nothing Then
                Call subWriteLog(New String() {"objCom.fcnUpdateDataFileBackUp2DB", "Không lấy được tên bảng, để lấy cấu trúc tin điện trong quá trình bóc tách dữ liệu "})
                objDAL.RollbackTransaction("T1")
                Return False
            End If


            'Xác định danh sách trường hiếu và trường bảng
            Dim lstFieldMsg, lstFieldTable As String
            Dim lstFD As List(Of clsField) = New List(Of clsField)
            Dim lstFD_Tbl As List(Of clsField) = New List(Of clsField)
            ' fcn_GetFieldName fills lstFD with the message layout for the service code and
            ' lstFD_Tbl with the table's columns. lstFD's order and FieldSize values fix the
            ' character offset of every field in a content line.
            lstFieldMsg = fcn_GetFieldName(strServCode, lstFD, objDAL)
            lstFieldTable = fcn_GetFieldName(strTableName, lstFD_Tbl, objDAL)
            'Bổ xung trường CONTENT_EX vào lstFieldTable & lstFD_Tbl 
            If strServCode = "HV" Or strServCode = "LV" Then
                ' For HV and LV files CONTENT_EX is added to the table-side lists, so that the
                ' variable-length tail of each line has a column to match in the loops below.
                lstFieldTable += lstFieldTable & ",CONTENT_EX"
                lstFD_Tbl.Add(New clsField("CONTENT_EX", "AN", 3000, "F"))
            End If
            Dim lstField_Cfg As List(Of clsField) = New List(Of clsField)
            ' lstField_Cfg is the list that message fields are matched against by name. A message
            ' field with no entry here is skipped when building SQL, but its width still advances
            ' the read position. The entry's MoneyField flag controls the amount conversion.
            lstField_Cfg = fcnOrderMsgByFile(lstFD, lstFD_Tbl)

            ' The header file is processed inside the same transaction before any content line,
            ' and its result counts toward the final commit or rollback.
            bIsExcute = fcnUpdateHeaderFile(strHeaderFile, objDAL, False)
            arrIsExecute.Add(bIsExcute)
            'Tien hanh phan tich file noi dung 
            For index As Integer = 0 To iContentFile.Length - 1
                Dim strI_CI_ID As String = ""
                Dim strSerialNo As String = ""
                Dim strTRX_DATE As String = ""
                Dim intCount As Integer = 0
                Dim iPos As Integer = 0
                ' The key fields are located by summing the widths of the fields before them. For
                ' example, with preceding fields of sizes 4 and 12, TRX_DATE is read at offset 16.
                ' The scan stops as soon as all three keys are found, so fields after them are not
                ' walked here.
                For Each fCon As clsField In lstFD
                    If fCon.FieldName.ToUpper = "SERIAL_NO" Then
                        strSerialNo = iContentFile(index).Substring(iPos, fCon.FieldSize)
                        intCount += 1
                    ElseIf fCon.FieldName.ToUpper = "O_CI_ID" Then
                        strI_CI_ID = iContentFile(index).Substring(iPos, fCon.FieldSize)
                        intCount += 1
                    ElseIf fCon.FieldName.ToUpper = "TRX_DATE" Then
                        strTRX_DATE = iContentFile(index).Substring(iPos, fCon.FieldSize)
                        intCount += 1
                    End If
                    iPos += fCon.FieldSize
                    If intCount = 3 Then
                        Exit For
                    End If
                Next
                ' The O_CI_ID read from the record decides the direction. Records whose sender
                ' differs from gBANK_ID take the incoming path ("I"); records sent by this bank
                ' take the else path ("O").
                If strI_CI_ID <> gBANK_ID Then
                    Dim strTransType As String = ""
                    Dim bIsExist As Boolean

                    Dim strStatReq As String = ""
                    ' The transaction type is passed to fcnCreateKey when a new MSG_KEY is
                    ' generated for an inserted row.
                    strTransType = "I"

                    ' TBLCANCEL_TRX rows are identified by TRX_DATE and SERIAL_NO only. Every
                    ' other table also uses O_CI_ID, which is why each query in this method has
                    ' two WHERE variants.
                    If strTableName.ToUpper = "TBLCANCEL_TRX" Then
                        bIsExist = fcnExist_Trx(strTableName, strSerialNo, strTRX_DATE, strStatReq, objDAL)

                    Else
                        bIsExist = fcnExist_Trx(strTableName, strI_CI_ID, strSerialNo, strTRX_DATE, strStatReq, objDAL)
                    End If
                    ' An existing row is only overwritten when strStatReq is "0" after the
                    ' existence check. Any other value leaves the stored row untouched and records
                    ' no result for this line.
                    If bIsExist Then
                        'Neu chi tiet GD da co thi cap nhat lai noi dung
                        If strStatReq = "0" Then
                            ' The SET clause is built by walking the message layout in order.
                            ' intPos is the start of the current field and advances by its
                            ' FieldSize after each field.
                            Dim strLinkUpdate As String = ""
                            Dim intPos As Integer = 0
                            For Each fitemMsg As clsField In lstFD
                                Dim strValue As String
                                If fitemMsg.FieldName = "CONTENT_EX" Then
                                    ' CONTENT_EX has no fixed width here; it takes everything from
                                    ' the current offset to the end of the line.
                                    strValue = iContentFile(index).Substring(intPos)
                                Else
                                    strValue = iContentFile(index).Substring(intPos, fitemMsg.FieldSize)
                                End If
                                ' Only the first table entry with the same name is used (Exit
                                ' For). Message fields with no matching entry add nothing to the
                                ' SET clause.
                                For Each fitemTbl As clsField In lstField_Cfg

                                    If fitemTbl.FieldName = fitemMsg.FieldName Then
                                        'Kiem tra neu la truong tien thi bo 2 ky tu cuoi va conver ve dang decimal
                                        If fitemTbl.MoneyField = "T" Then
                                            ' Amount fields lose their last two characters before
                                            ' conversion. For example, "000000012345" becomes
                                            ' "0000000123", which converts to 123 and is stored
                                            ' back as the string "123". A value that is too short
                                            ' or not numeric throws, and the outer Catch rolls
                                            ' everything back.
                                            strValue = Convert.ToDecimal(strValue.Substring(0, strValue.Length - 2))
                                        End If
                                        ' Single quotes are doubled for the SQL literal before the
                                        ' UTF-8 conversion. E_SIGN alone is not trimmed, so its
                                        ' padding is kept as received.
                                        If fitemTbl.FieldName = "E_SIGN" Then
                                            strValue = ibps_StringToUTF8(strValue.Replace("'", "''"))
                                        Else
                                            strValue = ibps_StringToUTF8(strValue.Replace("'", "''")).Trim
                                        End If
                                        'Xu ly truong Relation_No
                                        If fitemTbl.FieldName = "RELATION_NO" And (strI_CI_ID <> gBANK_ID) Then
                                            ' In this branch O_CI_ID always differs from gBANK_ID,
                                            ' so RELATION_NO is always replaced by a newly created
                                            ' relation number instead of the value in the file.
                                            strValue = fcnCreateRelationB(strTRX_DATE, objDAL, False)
                                        End If
                                        If (fitemTbl.FieldName = "CONTENT" And objDAL.DBType = "SQL") Then
                                            ' On SQL databases, CONTENT is written as an N
                                            ' literal, and each carriage return splits the literal
                                            ' around char(13). For example, "A", CR, "B" becomes
                                            ' N'A' + char(13) + N'B'.
                                            strLinkUpdate &= "," & fitemTbl.FieldName & "=N'" & strValue.Replace(vbCr, "' + char(13) + N'") & "'"
                                        Else
                                            strLinkUpdate &= "," & fitemTbl.FieldName & "='" & strValue & "'"
                                        End If

                                        Exit For
                                    End If
                                Next
                                intPos += fitemMsg.FieldSize
                            Next
                            ' Substring(1) drops the leading comma added before the first
                            ' assignment, and the file name is recorded on the row. If no field
                            ' matched, the SET clause stays empty.
                            If strLinkUpdate <> "" Then
                                strLinkUpdate = strLinkUpdate.Substring(1) & ", TRX_FILE_NAME='" & fcnSqlText(strFileName) & "'"
                            End If
                            ' The WHERE clause repeats the same key columns used by the existence
                            ' check, so the row that was found is the row that gets updated.
                            strLinkUpdate = "UPDATE " & strTableName & " SET " & strLinkUpdate
                            If strTableName.ToUpper = "TBLCANCEL_TRX" Then
                                strLinkUpdate += " WHERE  TRX_DATE ='" & fcnSqlText(strTRX_DATE) & "' AND SERIAL_NO ='" & fcnSqlText(strSerialNo) & "'"
                            Else
                                strLinkUpdate += " WHERE TRX_DATE ='" & fcnSqlText(strTRX_DATE) & "' AND SERIAL_NO ='" & fcnSqlText(strSerialNo) & "' and O_CI_ID ='" & fcnSqlText(strI_CI_ID) & "' "
                            End If

                            ' The update result is recorded. The MAC is only recomputed when the
                            ' update succeeded.
                            bIsExcute = objDAL.ExecNonQuery(strLinkUpdate, False)
                            arrIsExecute.Add(bIsExcute)
                            If bIsExcute Then
                                'Kiem tra truong MAC
                                Dim strLink As String = "SELECT * FROM " & strTableName & " WHERE TRX_DATE = '" & fcnSqlText(strTRX_DATE) & "' AND O_CI_ID = '" & fcnSqlText(strI_CI_ID) & "' AND  SERIAL_NO = '" & fcnSqlText(strSerialNo) & "'"
                                If strTableName.ToUpper = "TBLCANCEL_TRX" Then
                                    strLink = "SELECT * FROM " & strTableName & " WHERE TRX_DATE = '" & fcnSqlText(strTRX_DATE) & "' AND SERIAL_NO = '" & fcnSqlText(strSerialNo) & "'"
                                End If
                                Dim strMactype As String = ""
                                Dim strMsgKey As String = ""
                                Dim strMac As String = ""
                                Dim strMsgType As String = ""
                                Dim strStatus As String = ""
                                Dim strXmlMsg As String = ""
                                Dim strinput As String = ""
                                Dim strAppr_In_Id As String = ""
                                Dim strAppr_In_Time As String = ""
                                Dim dtb As DataTable = objDAL.ExecQuery(strLink, "tbl")
                                ' MAC maintenance only runs on tables that have a MAC column.
                                ' APPR_IN_ID and APPR_IN_TIME join the MAC input only when that
                                ' column exists; otherwise both stay empty strings.
                                If dtb.Rows.Count > 0 Then
                                    If dtb.Columns.Contains("MAC") Then
                                        strMac = dtb.Rows(0)("MAC").ToString.Trim()
                                        strMsgKey = dtb.Rows(0)("MSG_KEY").ToString.Trim()
                                        strStatus = dtb.Rows(0)("TRX_STATUS").ToString.Trim()
                                        strMsgType = dtb.Rows(0)("PROCESS").ToString.Trim()
                                        If dtb.Columns.Contains("APPR_IN_ID") Then
                                            strAppr_In_Time = dtb.Rows(0)("APPR_IN_TIME").ToString.Trim()
                                            strAppr_In_Id = dtb.Rows(0)("APPR_IN_ID").ToString.Trim()
                                        End If
                                        ' The MAC input is the message rebuilt from MSG_KEY,
                                        ' followed by the status, the process code, the approver
                                        ' ID and the approval time, in that order. Changing this
                                        ' order changes every MAC produced.
                                        strXmlMsg = fcnMakeMessage(strMsgKey, objDAL)
                                        strMactype = fcnCreateMAC(strXmlMsg & strStatus & strMsgType & strAppr_In_Id & strAppr_In_Time)
                                        If strTableName.ToUpper = "TBLCANCEL_TRX" Then
                                            strLink = "UPDATE " & strTableName & " SET MAC='" & strMactype & "' WHERE TRX_DATE = '" & fcnSqlText(strTRX_DATE) & "' AND SERIAL_NO = '" & fcnSqlText(strSerialNo) & "'"
                                        Else
                                            strLink = "UPDATE " & strTableName & " SET MAC='" & strMactype & "' WHERE TRX_DATE = '" & fcnSqlText(strTRX_DATE) & "' AND O_CI_ID = '" & fcnSqlText(strI_CI_ID) & "' AND SERIAL_NO = '" & fcnSqlText(strSerialNo) & "'"
                                        End If

                                        bIsExcute = objDAL.ExecNonQuery(strLink, False)
                                        arrIsExecute.Add(bIsExcute)
                                    End If
                                End If
                            End If
                        End If

                    Else
                        ' There is no existing row for this incoming record, so a new row is
                        ' inserted. The column list and the value list are built in parallel, so
                        ' they stay aligned position by position.
                        Dim strField As String = ""
                        Dim strValueInsert As String = ""
                        Dim intPos As Integer = 0
                        Dim strValue As String = ""
                        Dim intLenContentEx As Integer = 0
                        ' This Try catches any parsing failure in the field loop, such as a line
                        ' shorter than the layout or a non-numeric amount. It logs the exception,
                        ' rolls back the whole file and returns False.
                        Try
                            For Each fitemMsg As clsField In lstFD

                                ' CONTENT_EX takes the rest of the line and is trimmed at both
                                ' ends, unlike the update path.
                                If fitemMsg.FieldName = "CONTENT_EX" Then
                                    intLenContentEx = iContentFile(index).Length - intPos
                                    strValue = iContentFile(index).Substring(intPos, intLenContentEx)
                                    'Luu y: Doan nay trim dau va cuoi chuoi vi khi trong so truong co dau cong ma bat loi.
                                    strValue = strValue.Trim()
                                Else
                                    strValue = iContentFile(index).Substring(intPos, fitemMsg.FieldSize)
                                End If
                                For Each fitemTbl As clsField In lstField_Cfg
                                    If fitemTbl.FieldName = fitemMsg.FieldName Then
                                        'Kiem tra neu la truong tien thi bo 2 ky tu cuoi va conver ve dang decimal
                                        If fitemTbl.MoneyField = "T" Then
                                            strValue = Convert.ToDecimal(strValue.Substring(0, strValue.Length - 2))
                                        End If
                                        If fitemTbl.FieldName = "E_SIGN" Then
                                            strValue = ibps_StringToUTF8(strValue.Replace("'", "''"))
                                        Else
                                            strValue = ibps_StringToUTF8(strValue.Replace("'", "''")).Trim
                                        End If

                                        'Xu ly truong Relation_No
                                        If fitemTbl.FieldName = "RELATION_NO" And (strI_CI_ID <> gBANK_ID) Then
                                            ' As in the update path, O_CI_ID always differs from
                                            ' gBANK_ID here, so RELATION_NO is always generated
                                            ' instead of copied from the file.
                                            strValue = fcnCreateRelationB(strTRX_DATE, objDAL, False)
                                        End If
                                        strField &= "," & fitemTbl.FieldName
                                        If objDAL.DBType = "SQL" Then
                                            If fitemTbl.FieldName = "CONTENT" Then
                                                ' On SQL databases every value is inserted as an N
                                                ' literal. CONTENT also splits on carriage returns
                                                ' into char(13) pieces so that they survive inside
                                                ' the statement.
                                                strValueInsert &= ",N'" & strValue.Replace(vbCr, "' + char(13) + N'") & "'"
                                            Else
                                                strValueInsert &= ",N'" & strValue & "'"
                                            End If
                                        Else
                                            strValueInsert &= ",'" & strValue & "'"
                                        End If

                                        Exit For
                                    End If
                                Next
                                intPos += fitemMsg.FieldSize
                            Next

                        Catch ex As Exception
                            ' The exception text is logged before the rollback. Returning here
                            ' skips the trailer file entirely.
                            Call subWriteLog(New String() {"objCom.fcnUpdateDataFileBackUp2DB", ex.ToString()})
                            objDAL.RollbackTransaction("T1")
                            Return False
                        End Try

                        strField = "(MSG_KEY" & strField & ",Trx_File_Name,TRX_STATUS,Process)"

                        ' The service code is derived again from the first content line for files
                        ' not named with "121", so the generated key uses that line's service
                        ' code.
                        If strFileName.Substring(3, 3) <> "121" Then
                            strHeaderID = iContentFile(0).Substring(8, 6)
                            strServCode = fcnGetServ_Code2(strHeaderID)
                        End If
                        ' strYear.Substring(2, 2) passes the third and fourth characters of the
                        ' year, so a four-character year contributes its last two digits. A
                        ' shorter strYear throws and is handled by the outer Catch.
                        Dim strKey As String = fcnCreateKey(strTransType, strServCode, strYear.Substring(2, 2), objDAL, False)

                        ' New incoming rows start with TRX_STATUS of fifteen zeros and Process
                        ' "8", placed after the file name to line up with the column list.
                        strValueInsert = "('" & strKey & "'" & strValueInsert & ",'" & fcnSqlText(strFileName) & "','000000000000000','8' )"
                        Dim strLinkInsert As String = "INSERT INTO " & strTableName & strField & " VALUES " & strValueInsert

                        bIsExcute = objDAL.ExecNonQuery(strLinkInsert, False)
                        arrIsExecute.Add(bIsExcute)
                        ' The inserted row is read back so that its generated MSG_KEY and its
                        ' initial status feed the MAC, which is then written onto the same row.
                        If bIsExcute Then
                            Dim strLink As String
                            If strTableName.ToUpper = "TBLCANCEL_TRX" Then
                                strLink = "SELECT * FROM " & strTableName & " WHERE TRX_DATE = '" & fcnSqlText(strTRX_DATE) & "' AND SERIAL_NO = '" & fcnSqlText(strSerialNo) & "'"
                            Else
                                strLink = "SELECT * FROM " & strTableName & " WHERE  TRX_DATE = '" & fcnSqlText(strTRX_DATE) & "' AND O_CI_ID = '" & fcnSqlText(strI_CI_ID) & "' AND SERIAL_NO = '" & fcnSqlText(strSerialNo) & "'"

                            End If
                            Dim strAppr_In_Id As String = ""
                            Dim strAppr_In_Time As String = ""
                            Dim dtb As DataTable = objDAL.ExecQuery(strLink, "tbl")
                            If dtb.Rows.Count > 0 Then
                                If dtb.Columns.Contains("MAC") Then
                                    Dim strMac As String = ""
                                    Dim strMsgKey As String = ""
                                    Dim strMsgType As String = ""
                                    Dim strStatus As String = ""
                                    Dim strXmlMsg As String = ""
                                    Dim strMactype As String = ""

                                    strMac = dtb.Rows(0)("MAC").ToString.Trim()
                                    strMsgKey = dtb.Rows(0)("MSG_KEY").ToString.Trim()
                                    strStatus = dtb.Rows(0)("TRX_STATUS").ToString.Trim()
                                    strMsgType = dtb.Rows(0)("PROCESS").ToString.Trim()
                                    If dtb.Columns.Contains("APPR_IN_ID") Then
                                        strAppr_In_Time = dtb.Rows(0)("APPR_IN_TIME").ToString.Trim()
                                        strAppr_In_Id = dtb.Rows(0)("APPR_IN_ID").ToString.Trim()
                                    End If
                                    strXmlMsg = fcnMakeMessage(strMsgKey, objDAL)
                                    ' The MAC input has the same composition and order as in the
                                    ' update path, so a row gets the same MAC whether it was
                                    ' inserted or updated.
                                    strMactype = fcnCreateMAC(strXmlMsg & strStatus & strMsgType & strAppr_In_Id & strAppr_In_Time)
                                    'Cap nhat lai truong mactype:
                                    If strTableName.ToUpper = "TBLCANCEL_TRX" Then
                                        strLink = "UPDATE " & strTableName & " SET MAC='" & strMactype & "' WHERE  TRX_DATE = '" & fcnSqlText(strTRX_DATE) & "' AND SERIAL_NO = '" & fcnSqlText(strSerialNo) & "'"
                                    Else
                                        strLink = "UPDATE " & strTableName & " SET MAC='" & strMactype & "' WHERE TRX_DATE = '" & fcnSqlText(strTRX_DATE) & "' AND O_CI_ID = '" & fcnSqlText(strI_CI_ID) & "' AND SERIAL_NO = '" & fcnSqlText(strSerialNo) & "'"
                                    End If

                                    bIsExcute = objDAL.ExecNonQuery(strLink, False)
                                    arrIsExecute.Add(bIsExcute)
                                End If
                            End If

                        End If
                    End If
                Else
                    ' This is the outgoing path, for records whose O_CI_ID equals this bank's ID.
                    ' "O" is used as the transaction type when the key is generated.
                    Dim strTransType As String = "O"
                    Dim strLinkCheck As String
                    ' The row count uses the same key columns as the incoming checks, with
                    ' TBLCANCEL_TRX again omitting O_CI_ID.
                    If strTableName.ToUpper = "TBLCANCEL_TRX" Then
                        strLinkCheck = "SELECT  COUNT(*) FROM " & strTableName & " WHERE TRX_DATE ='" & fcnSqlText(strTRX_DATE) & "' AND SERIAL_NO='" & fcnSqlText(strSerialNo) & "'"
                    Else
                        strLinkCheck = "SELECT COUNT(*) FROM " & strTableName & " WHERE TRX_DATE ='" & fcnSqlText(strTRX_DATE) & "' AND  O_CI_ID ='" & fcnSqlText(strI_CI_ID) & "' AND SERIAL_NO='" & fcnSqlText(strSerialNo) & "'"
                    End If

                    Dim dtb As DataTable = objDAL.ExecQuery(strLinkCheck, "tbl")
                    ' An outgoing record is inserted only when no row with its keys exists yet.
                    ' Existing rows are left unchanged and record no result.
                    If dtb.Rows(0)(0) = "0" Then
                        Dim strField As String = ""
                        Dim strValueInsert As String = ""
                        Dim intPos As Integer = 0
                        Dim strValue As String = ""
                        Dim intLenContentEx As Integer = 0
                        For Each fitemMsg As clsField In lstFD
                            If fitemMsg.FieldName = "CONTENT_EX" Then
                                intLenContentEx = iContentFile(index).Length - intPos
                                strValue = iContentFile(index).Substring(intPos, intLenContentEx)
                            Else
                                strValue = iContentFile(index).Substring(intPos, fitemMsg.FieldSize)
                            End If
                            For Each fitemTbl As clsField In lstField_Cfg
                                If fitemTbl.FieldName = fitemMsg.FieldName Then
                                    'Kiem tra neu la truong tien thi bo 2 ky tu cuoi va conver ve dang decimal
                                    If fitemTbl.MoneyField = "T" Then
                                        strValue = Convert.ToDecimal(strValue.Substring(0, strValue.Length - 2))
                                    End If
                                    If fitemTbl.FieldName = "E_SIGN" Then
                                        strValue = ibps_StringToUTF8(strValue.Replace("'", "''"))
                                    Else
                                        strValue = ibps_StringToUTF8(strValue.Replace("'", "''")).Trim
                                    End If

                                    'Xu ly truong Relation_No
                                    If fitemTbl.FieldName = "RELATION_NO" And (strI_CI_ID <> gBANK_ID) Then
                                        strValue = fcnCreateRelationB(strTRX_DATE, objDAL, False)
                                    End If
                                    strField &= "," & fitemTbl.FieldName
                                    If objDAL.DBType = "SQL" Then
                                        If fitemTbl.FieldName = "CONTENT" Then
                                            strValueInsert &= ",N'" & strValue.Replace(vbCr, "' + char(13) + N'") & "'"
                                        Else
                                            strValueInsert &= ",N'" & strValue & "'"
                                        End If
                                    Else
                                        strValueInsert &= ",'" & strValue & "'"
                                    End If
                                    Exit For
                                End If
                            Next
                            If fitemMsg.FieldName = "CONTENT_EX" Then
                                intPos += intLenContentEx
                            Else
                                intPos += fitemMsg.FieldSize
                            End If
                        Next
                        ' Outgoing inserts list only MSG_KEY and the matched fields. The status
                        ' and process values are set by a separate UPDATE afterwards.
                        strField = "(MSG_KEY" & strField & ")"
                        If strFileName.Substring(3, 3) <> "121" Then
                            strHeaderID = iContentFile(0).Substring(8, 6)
                            strServCode = fcnGetServ_Code2(strHeaderID)
                        End If

                        ' The key is generated with type "O" and placed first in the value list,
                        ' matching the MSG_KEY column that opens the field list.
                        strValueInsert = "('" & fcnCreateKey(strTransType, strServCode, strYear.Substring(2, 2), objDAL, False) & "'" & strValueInsert & ")"
                        Dim strLinkInsert As String = "INSERT INTO " & strTableName & strField & " VALUES " & strValueInsert

                        bIsExcute = objDAL.ExecNonQuery(strLinkInsert, False)
                        arrIsExecute.Add(bIsExcute)

                        ' After the insert, the row's TRX_STATUS and Process are set to fixed
                        ' values ("9" for Process). This runs even if the insert failed, but both
                        ' results are recorded, so either failure leads to a rollback.
                        If strTableName.ToUpper = "TBLCANCEL_TRX" Then
                            strLinkCheck = "UPDATE " & strTableName & " SET TRX_STATUS='110100010000101',Process = '9' WHERE  TRX_DATE ='" & fcnSqlText(strTRX_DATE) & "'AND SERIAL_NO='" & fcnSqlText(strSerialNo) & "'"
                        Else
                            strLinkCheck = "UPDATE " & strTableName & " SET TRX_STATUS='110100010000101',Process = '9' WHERE TRX_DATE ='" & fcnSqlText(strTRX_DATE) & "' AND  O_CI_ID ='" & fcnSqlText(strI_CI_ID) & "' AND SERIAL_NO='" & fcnSqlText(strSerialNo) & "'"
                        End If
                        bIsExcute = objDAL.ExecNonQuery(strLinkCheck, False)
                        arrIsExecute.Add(bIsExcute)

                        ' The MAC is recomputed only after the status update succeeds, because
                        ' TRX_STATUS and PROCESS are part of the MAC input.
                        If bIsExcute Then
                            Dim strLink As String
                            If strTableName.ToUpper = "TBLCANCEL_TRX" Then
                                strLink = "SELECT * FROM " & strTableName & " WHERE  TRX_DATE = '" & fcnSqlText(strTRX_DATE) & "' AND SERIAL_NO = '" & fcnSqlText(strSerialNo) & "'"
                            Else
                                strLink = "SELECT * FROM " & strTableName & " WHERE  TRX_DATE = '" & fcnSqlText(strTRX_DATE) & "' AND O_CI_ID = '" & fcnSqlText(strI_CI_ID) & "' AND SERIAL_NO = '" & fcnSqlText(strSerialNo) & "'"
                            End If

                            Dim strAppr_In_Id As String = ""
                            Dim strAppr_In_Time As String = ""
                            Dim dtbMac As DataTable = objDAL.ExecQuery(strLink, "tbl")
                            If dtbMac.Rows.Count > 0 Then
                                If dtbMac.Columns.Contains("MAC") Then
                                    Dim strMac As String = ""
                                    Dim strMsgKey As String = ""
                                    Dim strMsgType As String = ""
                                    Dim strStatus As String = ""
                                    Dim strXmlMsg As String = ""
                                    Dim strMactype As String = ""

                                    strMac = dtbMac.Rows(0)("MAC").ToString.Trim()
                                    strMsgKey = dtbMac.Rows(0)("MSG_KEY").ToString.Trim()
                                    strStatus = dtbMac.Rows(0)("TRX_STATUS").ToString.Trim()
                                    strMsgType = dtbMac.Rows(0)("PROCESS").ToString.Trim()
                                    strXmlMsg = fcnMakeMessage(strMsgKey, objDAL)
                                    If dtbMac.Columns.Contains("APPR_IN_ID") Then
                                        strAppr_In_Time = dtbMac.Rows(0)("APPR_IN_TIME").ToString.Trim()
                                        strAppr_In_Id = dtbMac.Rows(0)("APPR_IN_ID").ToString.Trim()
                                    End If
                                    ' The MAC input matches the incoming paths: the rebuilt
                                    ' message, the status, the process code, the approver ID and
                                    ' the approval time, in that order.
                                    strMactype = fcnCreateMAC(strXmlMsg & strStatus & strMsgType & strAppr_In_Id & strAppr_In_Time)

                                    'Cap nhat lai truong mactype:
                                    If strTableName.ToUpper = "TBLCANCEL_TRX" Then
                                        strLink = "UPDATE " & strTableName & " SET MAC='" & strMactype & "' WHERE TRX_DATE = '" & fcnSqlText(strTRX_DATE) & "' AND SERIAL_NO = '" & fcnSqlText(strSerialNo) & "' "
                                    Else
                                        strLink = "UPDATE " & strTableName & " SET MAC='" & strMactype & "' WHERE TRX_DATE = '" & fcnSqlText(strTRX_DATE) & "' AND O_CI_ID = '" & fcnSqlText(strI_CI_ID) & "' AND SERIAL_NO = '" & fcnSqlText(strSerialNo) & "'"
                                    End If
                                    bIsExcute = objDAL.ExecNonQuery(strLink, False)
                                    arrIsExecute.Add(bIsExcute)
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' The trailer file is processed last, inside the same transaction, and its result is
            ' recorded like every other step.
            bIsExcute = fcnUpdateTrailerFile(strTrailerFile, objDAL, False)
            arrIsExecute.Add(bIsExcute)
            ' A single False anywhere (header, any line's insert, update or MAC write, or the
            ' trailer) rolls back the entire file. Only when every recorded step succeeded is the
            ' transaction committed.
            If arrIsExecute.Contains(False) Then
                objDAL.RollbackTransaction("T1")
                Return False
            Else
                objDAL.CommitTransaction()
                Return True
            End If

        Catch ex As Exception
            ' Any exception not caught earlier, including Substring or conversion errors, rolls
            ' back T1, logs the file name with the message, and returns False.
            objDAL.RollbackTransaction("T1")
            Call subWriteLog(New String() {"objCom.fcnUpdateDataFileBackUp2DB2", strFileName, ex.Message})
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Doubles single quotes so that the value can be placed inside a quoted SQL literal; for
    ''' example, O'B becomes O''B. Nothing becomes an empty string, so callers can concatenate the
    ''' result without a null check.
    ''' </summary>
    Private Shared Function fcnSqlText(ByVal strValue As String) As String
        If strValue Is Nothing Then
            Return ""
        End If
        Return strValue.Replace("'", "''")
    End Function

End Class
