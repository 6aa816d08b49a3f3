Imports Common
Imports Common.CommonUsing
Imports DBTools
Partial Public Class objCom
    ''' <summary>
    ''' Loads one fixed-width comparison file into the compare table named for its sender type, and
    ''' reconciles each line with tblTRANSACTIONMSG_ORG, either adjusting the stored transaction and
    ''' its MAC or creating a missing one. It then stores debit and credit totals for the date in
    ''' tblProgress. The caller must pass the data lines with their leading record character still
    ''' in place, because each line loses its first character here. It returns False on empty input,
    ''' on any failed statement in the main transaction, or on an exception.
    ''' </summary>
    Private Shared Function fcnUpdateDataCompareFile05(ByVal strFileName As String, ByVal strHeaderFile As String, ByVal strTrailerFile As String, ByVal strFileType As String, ByVal iContentFile() As String, ByVal strYear As String, ByVal objDAL As DAL) As Boolean
        Dim blnResult As Boolean = False
        Dim blnCheckmore As Boolean = False
        Dim blnHVUpdate As Boolean = False
        Dim blnLVUpdate As Boolean = False
        ' Every ExecNonQuery result and the header and trailer results go into this list, so one
        ' final Contains(False) check decides commit or rollback for the whole transaction.
        Dim arrResult As New ArrayList
        Dim blnKQ As Boolean = False
        Dim dtMSG_HV As DataTable, dtMSG_ORG As DataTable
        Dim strSQL2 As String, strSQL3 As String, strAmount As String, strO_CI_ID As String
        Dim strTrxDate As String, strMac As String, strSerialNo As String, strCreateDate As String, strMsgKey As String
        Dim iStart As Integer, iLoop As Integer
        Dim clsServ_Code As clsField
        Dim strResponseCode_HV As String
        Dim clsFieldName As clsField, clsFieldName1 As clsField
        Dim tbName1 As String, strFieldName As String, strFieldValue As String, FieldValue As String
        Dim clsName As clsField, clsName1 As clsField
        Dim ex As Exception
        Dim strMac_Org As String, strMessage_Org As String
        Dim ArrField As List(Of clsField), ArrField1 As List(Of clsField), ArrField2 As List(Of clsField)
        Dim ArrMsg As List(Of clsField), ArrMsgOrder As List(Of clsField), ArrMsgTable As List(Of clsField)
        Dim strServCode As String, strTable As String, strKQ1 As String, strKQ2 As String, strSenderType As String
        Dim strFieldName1 As String, strArrField As String, strArrValue As String
        Dim exB As Exception
        Dim strMSGBalance As String
        Dim exO As Exception
        Dim dteSystemTime As Date
        Dim strRECU_F As String
        Dim strMSG_KEY As String
        Dim strAppr_In_Id_MAC As String
        Dim strAppr_In_Time_MAC As String
        Dim strPROCESS_ORG As String
        Dim strTRX_STATUS_ORG As String
        Dim strResponseCode_ORG_MSG As String
        Dim strErr_Status_MSG As String
        Dim strMac_Org_Msg As String

        ''khai bao bien cho lv_compare, hv_compare
        Dim dt_Compare As DataTable
        Dim strProgress_Compare As String
        Dim strDR_IN As String
        Dim strCR_OUT As String
        Dim strCR_IN As String
        Dim strDR_OUT As String
        Dim dtProgress As DataTable
        Dim strProgress_CR As String
        Dim blnKT_Tudong As Boolean

        ' An empty content array returns False before any connection is opened or any row is
        ' touched.
        If iContentFile.Length < 1 Then
            fcnUpdateDataCompareFile05 = False
            Exit Function
        End If
        strTrxDate = ""
        strSenderType = ""
        strO_CI_ID = ""
        strSerialNo = ""
        strResponseCode_HV = ""
        strTable = ""
        strSQL2 = ""

        dtMSG_HV = Nothing

        'Adding System time 
        If objDAL.isConnected = False Then objDAL.Connect()

        ' One timestamp serves the whole file, so every BALANCE_TIME written in this call shares
        ' it; the format gives 14 digits, year first down to seconds.
        dteSystemTime = Now()
        strCreateDate = dteSystemTime.ToString("yyyyMMddHHmmss")

        strRECU_F = ""
        ' The first character of each data line is removed in place, so every offset below counts
        ' from the second character of the raw line and the caller's array is changed too.
        For iLoop = 0 To iContentFile.Length - 1
            iContentFile(iLoop) = iContentFile(iLoop).Substring(1)
        Next
        'xac pelroro loai file

        strSenderType = iContentFile(0).Substring(8, 6)
        strTable = fcnGetTable_Name2(strSenderType, strFileName).ToUpper
        strServCode = fcnGetServ_Code2(strSenderType)
        ArrField1 = New List(Of clsField)
        ArrField = New List(Of clsField)
        ' fcn_GetFieldName fills the list it is given. ArrField holds the file layout for the
        ' service code, in file order, with the field sizes that drive every Substring offset.
        ' ArrField1 is filled from the target table's name.
        strKQ1 = fcn_GetFieldName(strServCode, ArrField, objDAL)
        strKQ2 = fcn_GetFieldName(strTable, ArrField1, objDAL)

        ArrField2 = New List(Of clsField)
        'lay danh sach truong theo thu tu trong file
        ArrField2 = fcnOrderMsgByFile(ArrField, ArrField1)
        Try
            ' The header, every data line and the trailer share transaction T1, so a failure
            ' anywhere undoes the whole file.
            objDAL.StartTransaction("T1")
            blnKQ = fcnUpdateHeaderFile(strHeaderFile, objDAL, False)
            arrResult.Add(blnKQ)
            For iLoop = 0 To iContentFile.Length - 1
                Dim strConditionOrg As String = ""
                Dim intFiledCheck As Integer = 0
                Dim intLengthFieldCheck As Integer = 0
                ' The offset builds up from the sizes of the fields in file order. For sizes 6, 8
                ' and 10, the third field starts at 14. Key values are declared outside the line
                ' loop, so a key missing from a line keeps the value from the line before.
                For Each clsServ_Code In ArrField
                    If clsServ_Code.FieldName.ToUpper = "O_CI_ID" Then
                        strO_CI_ID = iContentFile(iLoop).Substring(intLengthFieldCheck, clsServ_Code.FieldSize).Trim.Replace("'", "''")
                        intFiledCheck = intFiledCheck + 1
                    ElseIf clsServ_Code.FieldName.ToUpper = "TRX_DATE" Then
                        strTrxDate = iContentFile(iLoop).Substring(intLengthFieldCheck, clsServ_Code.FieldSize).Trim.Replace("'", "''")
                        intFiledCheck = intFiledCheck + 1
                    ElseIf clsServ_Code.FieldName.ToUpper = "SERIAL_NO" Then
                        strSerialNo = iContentFile(iLoop).Substring(intLengthFieldCheck, clsServ_Code.FieldSize).Trim.Replace("'", "''")
                        intFiledCheck = intFiledCheck + 1
                    ElseIf clsServ_Code.FieldName.ToUpper = "RESPONSE_CODE" Then
                        strResponseCode_HV = iContentFile(iLoop).Substring(intLengthFieldCheck, clsServ_Code.FieldSize).Trim.Replace("'", "''")
                        intFiledCheck = intFiledCheck + 1
                    ElseIf clsServ_Code.FieldName.ToUpper = "SD_TIME" Then
                        strRECU_F = iContentFile(iLoop).Substring(intLengthFieldCheck, clsServ_Code.FieldSize).Trim.Replace("'", "''")
                        intFiledCheck = intFiledCheck + 1
                    End If
                    intLengthFieldCheck = intLengthFieldCheck + clsServ_Code.FieldSize
                    ' The scan stops once all five key fields have been read. It is not enough for
                    ' five of the fields checked to be present, because each match adds one to the
                    ' count.
                    If intFiledCheck = 5 Then
                        Exit For
                    End If
                Next

                ' The line's identity is the triple O_CI_ID, SERIAL_NO and TRX_DATE. That triple
                ' is the WHERE clause for every later update of this line's rows.
                strConditionOrg = "O_CI_ID='" & strO_CI_ID & "' AND SERIAL_NO ='" & strSerialNo & "' AND TRX_DATE='" & strTrxDate & "'"
                ' The compare rows are loaded only once, on the first line, and only for that
                ' line's TRX_DATE. Later lines with a different date are checked against this same
                ' snapshot.
                If iLoop = 0 Then
                    strSQL2 = "SELECT * FROM " & strTable & " WHERE TRX_DATE='" & strTrxDate & "'"
                    dtMSG_HV = objDAL.ExecQuery(strSQL2, "tbl")
                End If
                ' When the triple is already in the snapshot, the line overwrites the existing
                ' compare row. When it is not, a new row is inserted and also added to the
                ' snapshot.
                If fcnIsExistRecordDatatable(dtMSG_HV, strConditionOrg) = True Then
                    'Lam xu ly cap nhat tung truong thong tin tu file vao DB
                    strSQL2 = ""
                    iStart = 0
                    For Each clsFieldName In ArrField
                        ' The slice is taken before the name match, so iStart moves past every
                        ' field in the layout, including fields that are not written.
                        strFieldValue = iContentFile(iLoop).Substring(iStart, clsFieldName.FieldSize)
                        For Each clsFieldName1 In ArrField2
                            If clsFieldName1.FieldName = clsFieldName.FieldName Then
                                ' A money field loses its last two characters before conversion.
                                ' For example, "00000012345600" becomes "000000123456", which
                                ' Convert.ToDecimal turns into 123456. A blank or non-numeric
                                ' slice throws, and the outer Catch then rolls the file back.
                                If clsFieldName1.MoneyField = "T" Then
                                    Dim dblData As Decimal
                                    dblData = Convert.ToDecimal(strFieldValue.Substring(0, strFieldValue.Length - 2))
                                    strFieldValue = dblData.ToString
                                End If
                                ' Quotes are doubled before the value is placed in the SQL
                                ' literal, and the value is passed through ibps_StringToUTF8 and
                                ' then trimmed.
                                strFieldValue = ibps_StringToUTF8(strFieldValue.Replace("'", "''")).Trim
                                ' On SQL Server, the N prefix makes the literal Unicode, so
                                ' converted text is not narrowed to the column's code page.
                                If CommonUsing.DBType.ToUpper = "SQL" Then
                                    strSQL2 = strSQL2 & "," & clsFieldName1.FieldName & "=N'" & strFieldValue & "'"
                                Else
                                    strSQL2 = strSQL2 & "," & clsFieldName1.FieldName & "='" & strFieldValue & "'"
                                End If

                                Exit For
                            End If
                        Next
                        iStart = iStart + clsFieldName.FieldSize
                    Next
                    ' Each field adds a leading comma, so the first one is removed here to form a
                    ' valid SET list.
                    If Not strSQL2 = "" Then
                        strSQL2 = strSQL2.Substring(1)
                    End If

                    'thuchien cap nhat lai ban ghi
                    strSQL3 = "UPDATE " & strTable & " SET " & strSQL2 & ",  TRX_FILE_NAME = '" & strFileName.Replace("'", "''") & "'"
                    strSQL3 = strSQL3 & " WHERE " & strConditionOrg
                    ' The UPDATE also stamps TRX_FILE_NAME with this file's name, so the row
                    ' records which file last wrote it.
                    blnKQ = objDAL.ExecNonQuery(strSQL3, False)
                    arrResult.Add(blnKQ)
                Else
                    ' The new key triple is added to the in-memory snapshot. A later line in the
                    ' same file with the same triple then takes the UPDATE path instead of
                    ' inserting a duplicate.
                    Dim drAdd As DataRow = dtMSG_HV.NewRow
                    drAdd("TRX_DATE") = strTrxDate
                    drAdd("O_CI_ID") = strO_CI_ID
                    drAdd("SERIAL_NO") = strSerialNo
                    dtMSG_HV.Rows.Add(drAdd)
                    strFieldName = ""
                    strArrValue = ""
                    iStart = 0
                    For Each clsFieldName In ArrField
                        ' Each field has its own Try. A failed slice or amount conversion rolls
                        ' back T1, logs the field name and returns False. The Finally below still
                        ' releases the snapshot.
                        Try
                            strFieldValue = iContentFile(iLoop).Substring(iStart, clsFieldName.FieldSize)
                            For Each clsFieldName1 In ArrField2
                                If clsFieldName1.FieldName = clsFieldName.FieldName Then
                                    If clsFieldName1.MoneyField = "T" Then
                                        ' Unlike the update path, this path trims the amount
                                        ' digits before conversion, and the Decimal result is
                                        ' stored back into the string variable through implicit
                                        ' conversion.
                                        strFieldValue = Convert.ToDecimal(strFieldValue.Substring(0, strFieldValue.Length - 2).Trim)
                                    End If
                                    strFieldValue = ibps_StringToUTF8(strFieldValue.Replace("'", "''")).Trim
                                    strFieldName = strFieldName & "," & clsFieldName1.FieldName
                                    If CommonUsing.DBType.ToUpper = "SQL" Then
                                        strArrValue = strArrValue & ",N'" & strFieldValue & "'"
                                    Else
                                        strArrValue = strArrValue & ",'" & strFieldValue & "'"
                                    End If

                                    Exit For
                                End If
                            Next
                            iStart = iStart + clsFieldName.FieldSize
                        Catch ex
                            objDAL.RollbackTransaction("T1")
                            Call subWriteLog("DevUser.fcnUpdateDataCompareFile05", strFileName, clsFieldName.FieldName, ex.ToString)
                            fcnUpdateDataCompareFile05 = False
                            Exit Function
                        End Try

                    Next
                    ' TRX_FILE_NAME leads both the column list and the value list, so the two stay
                    ' aligned with the fields appended in the same order.
                    strFieldName = "(TRX_FILE_NAME" & strFieldName & ")"
                    strArrValue = "('" & strFileName.Replace("'", "''") & "'" & strArrValue & ")"
                    strSQL3 = "INSERT INTO " & strTable & strFieldName & " VALUES " & strArrValue

                    'thuc hien insert ban ghi vao table ket qua
                    blnKQ = objDAL.ExecNonQuery(strSQL3, False)
                    arrResult.Add(blnKQ)
                End If
                ' strTable is fixed for the whole file, so every line takes the same branch. Only
                ' the two compare tables set blnCheckmore and the HV or LV flag. Those flags are
                ' never reset, and they later decide whether the totals phase runs and which one.
                Select Case strTable.ToUpper
                    Case "TBLHV_COMPARE"
                        strSQL2 = "SELECT T.MSG_KEY as MSG_KEY_ORG, T.TRX_STATUS as TRX_STATUS_ORG, T.PROCESS as PROCESS_ORG, T.APPR_IN_ID as APPR_IN_ID_ORG, T.APPR_IN_TIME as APPR_IN_TIME_ORG, T.RESPONSE_CODE as RESPONSE_CODE, HC.ERR_STATUS "
                        strSQL2 &= " FROM tblTRANSACTIONMSG_ORG T INNER JOIN tblHV_COMPARE HC "
                        strSQL2 &= " ON T.O_CI_ID = HC.O_CI_ID AND T.TRX_DATE = HC.TRX_DATE AND T.SERIAL_NO= HC.SERIAL_NO"
                        strSQL2 = strSQL2 & " WHERE HC.TRX_DATE='" & strTrxDate & "' AND HC.O_CI_ID='" & strO_CI_ID & "' AND HC.SERIAL_NO='" & strSerialNo & "'"
                        blnCheckmore = True
                        blnHVUpdate = True
                    Case "TBLLV_COMPARE"
                        strSQL2 = "SELECT T.MSG_KEY as MSG_KEY_ORG, T.TRX_STATUS as TRX_STATUS_ORG, T.PROCESS as PROCESS_ORG, T.APPR_IN_ID as APPR_IN_ID_ORG, T.APPR_IN_TIME as APPR_IN_TIME_ORG, T.RESPONSE_CODE as RESPONSE_CODE, LC.ERR_STATUS "
                        strSQL2 &= " FROM tblTRANSACTIONMSG_ORG T INNER JOIN tblLV_COMPARE LC "
                        strSQL2 &= " ON T.O_CI_ID = LC.O_CI_ID AND T.TRX_DATE = LC.TRX_DATE AND T.SERIAL_NO= LC.SERIAL_NO"
                        strSQL2 = strSQL2 & " WHERE LC.TRX_DATE='" & strTrxDate & "' AND LC.O_CI_ID='" & strO_CI_ID & "' AND LC.SERIAL_NO='" & strSerialNo & "'"
                        blnCheckmore = True
                        blnLVUpdate = True
                End Select
                ' strSQL2 joins the original transaction to the compare row just written, on the
                ' same triple. The ERR_STATUS it returns therefore comes from the compare table.
                If blnCheckmore Then


                    dtMSG_ORG = objDAL.ExecQuery(strSQL2, "tbl")
                    ' When no original transaction matches, the Else branch below creates one from
                    ' this line. When one matches, its status is reconciled instead.
                    If dtMSG_ORG.Rows.Count > 0 Then
                        'Xu ly tiep voi cac giao dich tu dong
                        ' Tam thoi chia bank de kiem tra        
                        If Mid(gBank_ID, 3, 3) = 204 Then
                            Continue For
                        End If

                        ' These values are cleared before being read from the first joined row, so
                        ' nothing from the previous line carries into this reconciliation.
                        strMSG_KEY = ""
                        strMSGBalance = ""
                        strErr_Status_MSG = ""
                        strMac_Org_Msg = ""
                        strTRX_STATUS_ORG = ""
                        strResponseCode_ORG_MSG = ""
                        strPROCESS_ORG = ""
                        strAppr_In_Time_MAC = ""
                        strAppr_In_Id_MAC = ""

                        strMSG_KEY = dtMSG_ORG.Rows(0).Item("MSG_KEY_ORG").ToString()
                        strTRX_STATUS_ORG = dtMSG_ORG.Rows(0).Item("TRX_STATUS_ORG").ToString()
                        strPROCESS_ORG = dtMSG_ORG.Rows(0).Item("PROCESS_ORG").ToString()
                        strResponseCode_ORG_MSG = dtMSG_ORG.Rows(0).Item("RESPONSE_CODE").ToString()
                        strErr_Status_MSG = dtMSG_ORG.Rows(0).Item("ERR_STATUS").ToString()
                        strAppr_In_Time_MAC = dtMSG_ORG.Rows(0).Item("APPR_IN_TIME_ORG").ToString()
                        strAppr_In_Id_MAC = dtMSG_ORG.Rows(0).Item("APPR_IN_ID_ORG").ToString()
                        ' The original transaction is reconciled only when it already has a
                        ' response code. An empty code leaves it unchanged.
                        If strResponseCode_ORG_MSG.Length > 0 Then
                            Dim blnConditionFileKT As Boolean

                            blnConditionFileKT = True
                            ' blnConditionFileKT is always True, so each branch runs when its own
                            ' expression is True, and only the first true branch runs. The first
                            ' branch covers lines whose O_CI_ID is not gBank_ID. The later
                            ' branches see only lines where O_CI_ID equals gBank_ID.
                            If blnConditionFileKT = (Not (strO_CI_ID = gBank_ID)) Then
                                Dim blnCondition As Boolean
                                ' The original is left alone when the sixth character of
                                ' TRX_STATUS is "1" and PROCESS is not "13". A status shorter than
                                ' six characters throws here, and the outer Catch rolls back the
                                ' file.
                                blnCondition = (strTRX_STATUS_ORG.Substring(5, 1) = "1" And (Not strPROCESS_ORG = "13"))
                                If blnCondition Then

                                Else
                                    ' The original takes the file's response code and the compare
                                    ' row's ERR_STATUS, and its TRX_STATUS, PROCESS, GTW_FLAG and
                                    ' BALANCE_TIME are reset.
                                    strSQL2 = "UPDATE tblTRANSACTIONMSG_ORG SET RESPONSE_CODE ='" & strResponseCode_HV & "', ERR_STATUS='" & strErr_Status_MSG & "',GTW_FLAG='0'"
                                    strSQL2 = strSQL2 & ",TRX_STATUS='000000000000000',PROCESS='8',BALANCE_TIME ='" & strCreateDate & "'"
                                    strSQL2 = strSQL2 & " WHERE TRX_DATE='" & strTrxDate & "' AND O_CI_ID='" & strO_CI_ID & "' AND SERIAL_NO='" & strSerialNo & "'"
                                    blnKQ = objDAL.ExecNonQuery(strSQL2, False)
                                    arrResult.Add(blnKQ)


                                    strMSGBalance = fcnMakeMessage(strMSG_KEY, objDAL)
                                    ' The MAC input uses the same fifteen-zero status and process
                                    ' "8" just written, followed by the original APPR_IN_ID and
                                    ' APPR_IN_TIME. The stored MAC therefore covers the row's new
                                    ' values. It is written by a second UPDATE after the message
                                    ' is rebuilt.
                                    strMac_Org_Msg = fcnCreateMAC(strMSGBalance & "000000000000000" & "8" & strAppr_In_Id_MAC & strAppr_In_Time_MAC)

                                    strSQL2 = "UPDATE tblTRANSACTIONMSG_ORG SET MAC ='" & strMac_Org_Msg & "' "
                                    strSQL2 = strSQL2 & " WHERE TRX_DATE='" & strTrxDate & "' AND O_CI_ID='" & strO_CI_ID & "' AND SERIAL_NO='" & strSerialNo & "'"
                                    blnKQ = objDAL.ExecNonQuery(strSQL2, False)
                                    arrResult.Add(blnKQ)

                                End If

                            ElseIf blnConditionFileKT = (Mid(strResponseCode_ORG_MSG, 2) = "000" And Mid(strResponseCode_HV, 1, 1) = "7") Then

                            ElseIf blnConditionFileKT = (Mid(strResponseCode_ORG_MSG, 1, 1) = "8" And Mid(strResponseCode_HV, 2) = "000") Then

                            ElseIf blnConditionFileKT = ((Not (Mid(strResponseCode_ORG_MSG, 2) = "000")) And Mid(strResponseCode_HV, 2) = "000") Then
                                ' This branch runs when the original code does not end in "000"
                                ' but the file's code does. Mid from position 2 gives "000" for
                                ' "1000" and "0000" for "10000". Only the response code,
                                ' ERR_STATUS and GTW_FLAG change. The MAC is rebuilt over the
                                ' original TRX_STATUS and PROCESS. The two earlier empty branches
                                ' leave these combinations unchanged: an original ending in "000"
                                ' against a file code starting with "7", and an original starting
                                ' with "8" against a file code ending in "000".
                                strSQL2 = "UPDATE tblTRANSACTIONMSG_ORG SET RESPONSE_CODE ='" & strResponseCode_HV & "', ERR_STATUS='" & strErr_Status_MSG & "',GTW_FLAG='0'"
                                strSQL2 = strSQL2 & " WHERE TRX_DATE='" & strTrxDate & "' AND O_CI_ID='" & strO_CI_ID & "' AND SERIAL_NO='" & strSerialNo & "'"
                                blnKQ = objDAL.ExecNonQuery(strSQL2, False)
                                arrResult.Add(blnKQ)


                                strMSGBalance = fcnMakeMessage(strMSG_KEY, objDAL)
                                strMac_Org_Msg = fcnCreateMAC(strMSGBalance & strTRX_STATUS_ORG & strPROCESS_ORG & strAppr_In_Id_MAC & strAppr_In_Time_MAC)

                                strSQL2 = "UPDATE tblTRANSACTIONMSG_ORG SET MAC ='" & strMac_Org_Msg & "' "
                                strSQL2 = strSQL2 & " WHERE TRX_DATE='" & strTrxDate & "' AND O_CI_ID='" & strO_CI_ID & "' AND SERIAL_NO='" & strSerialNo & "'"
                                blnKQ = objDAL.ExecNonQuery(strSQL2, False)
                                arrResult.Add(blnKQ)
                            ElseIf blnConditionFileKT = ((Not (Mid(strResponseCode_ORG_MSG, 2) = "000")) And Mid(strResponseCode_HV, 1, 1) = "7") Then
                                strSQL2 = "UPDATE tblTRANSACTIONMSG_ORG SET RESPONSE_CODE ='" & strResponseCode_HV & "', ERR_STATUS='" & strErr_Status_MSG & "',GTW_FLAG='0'"
                                strSQL2 = strSQL2 & " WHERE TRX_DATE='" & strTrxDate & "' AND O_CI_ID='" & strO_CI_ID & "' AND SERIAL_NO='" & strSerialNo & "'"

                                blnKQ = objDAL.ExecNonQuery(strSQL2, False)
                                arrResult.Add(blnKQ)


                                strMSGBalance = fcnMakeMessage(strMSG_KEY, objDAL)
                                strMac_Org_Msg = fcnCreateMAC(strMSGBalance & strTRX_STATUS_ORG & strPROCESS_ORG & strAppr_In_Id_MAC & strAppr_In_Time_MAC)

                                strSQL2 = "UPDATE tblTRANSACTIONMSG_ORG SET MAC ='" & strMac_Org_Msg & "' "
                                strSQL2 = strSQL2 & " WHERE TRX_DATE='" & strTrxDate & "' AND O_CI_ID='" & strO_CI_ID & "' AND SERIAL_NO='" & strSerialNo & "'"
                                blnKQ = objDAL.ExecNonQuery(strSQL2, False)
                                arrResult.Add(blnKQ)
                            End If

                        End If
                        ' The joined table is emptied and disposed after each reconciled line.
                        ' Lines skipped by Continue For do not reach this point.
                        dtMSG_ORG.Rows.Clear()
                        dtMSG_ORG.Dispose()
                    Else
                        ' No original transaction matched this line, so a new row is built in
                        ' tblTRANSACTIONMSG_ORG from the same file line.
                        tbName1 = "TBLTRANSACTIONMSG_ORG"

                        ' The service code is worked out again from this line's own sender type,
                        ' not from the first line's.
                        strSenderType = iContentFile(iLoop).Substring(8, 6)

                        strServCode = fcnGetServ_Code2(strSenderType)

                        ArrMsgTable = New List(Of clsField)
                        ArrMsg = New List(Of clsField)
                        strFieldName1 = fcn_GetFieldName(strServCode, ArrMsg, objDAL)
                        strArrField = fcn_GetFieldName(tbName1, ArrMsg, objDAL)

                        ArrMsgOrder = New List(Of clsField)
                        'lay danh sach truong theo thu tu trong file
                        strFieldName1 = fcn_GetFieldName(strServCode, ArrMsg, objDAL)
                        strArrField = fcn_GetFieldName(tbName1, ArrMsgTable, objDAL)
                        ' ArrMsgOrder is built from the service layout and the columns of
                        ' tblTRANSACTIONMSG_ORG. It decides which file fields are copied in the
                        ' branch for lines that do not belong to gBank_ID.
                        ArrMsgOrder = fcnOrderMsgByFile(ArrMsg, ArrMsgTable)


                        ' A line whose O_CI_ID is not gBank_ID gets a key with prefix "I" and
                        ' fixed status values. A line whose O_CI_ID equals gBank_ID takes the Else
                        ' branch with prefix "O".
                        If Not strO_CI_ID = gBank_ID Then

                            'Import du lieu tu File ket qua vao DB
                            strAmount = ""
                            strArrValue = ""
                            iStart = 0
                            strMsgKey = "I"
                            Try
                                For Each clsName In ArrField
                                    ' The offset walks the full service layout, the same way as in
                                    ' the compare insert, so field positions match those used
                                    ' earlier for this line.
                                    FieldValue = iContentFile(iLoop).Substring(iStart, clsName.FieldSize)
                                    For Each clsName1 In ArrMsgOrder
                                        If clsName1.FieldName = clsName.FieldName Then
                                            If clsName1.MoneyField = "T" Then
                                                FieldValue = Convert.ToDecimal(FieldValue.Substring(0, FieldValue.Length - 2))
                                            End If
                                            ' E_SIGN keeps its padding, because only this field
                                            ' skips the Trim applied to every other value.
                                            If clsName1.FieldName = "E_SIGN" Then
                                                FieldValue = ibps_StringToUTF8(FieldValue.Replace("'", "''"))
                                            Else
                                                FieldValue = ibps_StringToUTF8(FieldValue.Replace("'", "''")).Trim
                                            End If
                                            ' RELATION_NO from the file is replaced by a value
                                            ' from fcnCreateRelationB for the transaction date. In
                                            ' this branch the bank test is always true, because it
                                            ' repeats the enclosing If.
                                            If clsName1.FieldName = "RELATION_NO" And Not strO_CI_ID = gBank_ID Then
                                                FieldValue = fcnCreateRelationB(strTrxDate, objDAL, False)
                                            End If
                                            strAmount = strAmount & "," & clsName1.FieldName

                                            ' BALANCE_TIME from the file is replaced by the call's
                                            ' shared timestamp.
                                            If clsName1.FieldName.ToUpper = "BALANCE_TIME" Then
                                                FieldValue = strCreateDate
                                            End If
                                            ' On SQL Server, each carriage return in CONTENT
                                            ' splits the literal and is rejoined with char(13).
                                            ' The SQL expression then rebuilds the original line
                                            ' breaks.
                                            If clsName1.FieldName = "CONTENT" And objDAL.DBType = "SQL" Then
                                                strArrValue = strArrValue & ",N'" & FieldValue.Replace(vbCr, "' + char(13) + N'") & "'"
                                            Else
                                                strArrValue = strArrValue & ",'" & FieldValue & "'"
                                            End If

                                            Exit For
                                        End If
                                    Next

                                    iStart = iStart + clsName.FieldSize
                                Next
                            Catch exB
                                ' A failure while building values rolls back T1 and returns False.
                                ' The log entry carries a different function name from the one
                                ' written by the outer Catch.
                                Call subWriteLog("objCom.fcnUpdateDataFileBackUp2DB", strFileName, exB.ToString)
                                objDAL.RollbackTransaction("T1")
                                fcnUpdateDataCompareFile05 = False
                                Exit Function
                            End Try
                            ' The fixed columns after the file fields are set by the value list
                            ' below: the file name, a fifteen-zero status, process "8", GTW_FLAG
                            ' "0" and the shared timestamp.
                            strAmount = "(MSG_KEY" & strAmount & ",Trx_File_Name,TRX_STATUS,Process,GTW_FLAG,BALANCE_TIME)"
                            ' The year passed to fcnCreateKey is the third and fourth characters
                            ' of strYear. strYear must therefore be at least four characters long,
                            ' or Substring throws and the file rolls back.
                            strMsgKey = fcnCreateKey(strMsgKey, strServCode, strYear.Substring(2, 2), objDAL, False)
                            strArrValue = "('" & strMsgKey & "'" & strArrValue & ",'" & strFileName.Replace("'", "''") & "','000000000000000','8','0','" & strCreateDate & "')"
                            strSQL2 = "INSERT INTO " & tbName1 & strAmount & " VALUES " & strArrValue
                            blnResult = objDAL.ExecNonQuery(strSQL2, False)
                            arrResult.Add(blnResult)
                            ' The MAC is computed only after the insert succeeds, by reading the
                            ' stored row back, so its input reflects what the database actually
                            ' holds.
                            If blnResult Then
                                strSQL2 = "SELECT * FROM " & tbName1 & " WHERE  TRX_DATE = '" & strTrxDate & "' AND O_CI_ID = '" & strO_CI_ID & "' AND SERIAL_NO = '" & strSerialNo & "'"
                                Dim strAPPR_IN_ID As String
                                Dim strAPPR_IN_TIME As String
                                Dim dtMSG As DataTable
                                'thanh cong


                                strAPPR_IN_ID = ""
                                strAPPR_IN_TIME = ""

                                dtMSG = objDAL.ExecQuery(strSQL2, "tbl")
                                If dtMSG.Rows.Count > 0 Then
                                    If dtMSG.Columns.Contains("MAC") Then
                                        strMac_Org = dtMSG.Rows(0).Item("MAC").ToString.Trim
                                        strMsgKey = dtMSG.Rows(0).Item("MSG_KEY").ToString.Trim
                                        ' The row's TRX_STATUS goes into strPROCESS_ORG and
                                        ' PROCESS into strTRX_STATUS_ORG. The MAC input is
                                        ' therefore message, TRX_STATUS, PROCESS, APPR_IN_ID and
                                        ' APPR_IN_TIME, the same order used in the reconciliation
                                        ' branches.
                                        strPROCESS_ORG = dtMSG.Rows(0).Item("TRX_STATUS").ToString.Trim
                                        strTRX_STATUS_ORG = dtMSG.Rows(0).Item("PROCESS").ToString.Trim

                                        If dtMSG.Columns.Contains("APPR_IN_ID") = True Then
                                            strAPPR_IN_TIME = dtMSG.Rows(0).Item("APPR_IN_TIME").ToString.Trim
                                            strAPPR_IN_ID = dtMSG.Rows(0).Item("APPR_IN_ID").ToString.Trim

                                        End If

                                        strMessage_Org = fcnMakeMessage(strMsgKey, objDAL)
                                        ' APPR_IN_ID and APPR_IN_TIME are empty when the table has
                                        ' no APPR_IN_ID column, so the MAC then covers only the
                                        ' message, status and process.
                                        strMac = fcnCreateMAC(strMessage_Org & strPROCESS_ORG & strTRX_STATUS_ORG & strAPPR_IN_ID & strAPPR_IN_TIME)

                                        strSQL2 = "UPDATE " & tbName1 & " SET MAC='" & strMac & "' WHERE TRX_DATE = '" & strTrxDate & "' AND O_CI_ID = '" & strO_CI_ID & "' AND SERIAL_NO = '" & strSerialNo & "'"

                                        blnResult = objDAL.ExecNonQuery(strSQL2, False)
                                        arrResult.Add(blnResult)

                                    End If
                                End If
                            End If
                        Else

                            strAmount = ""
                            strArrValue = ""
                            iStart = 0
                            ' This branch matches fields against ArrField2, the compare-table
                            ' ordering, instead of ArrMsgOrder. Only fields known to the compare
                            ' table are copied.
                            strMsgKey = "O"
                            For Each clsName In ArrField
                                FieldValue = iContentFile(iLoop).Substring(iStart, clsName.FieldSize)
                                For Each clsName1 In ArrField2
                                    If clsName1.FieldName = clsName.FieldName Then
                                        If clsName1.MoneyField = "T" Then
                                            FieldValue = Convert.ToDecimal(FieldValue.Substring(0, FieldValue.Length - 2))
                                        End If
                                        If clsName1.FieldName = "E_SIGN" Then
                                            FieldValue = ibps_StringToUTF8(FieldValue.Replace("'", "''"))
                                        Else
                                            FieldValue = ibps_StringToUTF8(FieldValue.Replace("'", "''")).Trim
                                        End If
                                        If clsName1.FieldName = "RELATION_NO" And Not strO_CI_ID = gBank_ID Then
                                            FieldValue = fcnCreateRelationB(strTrxDate, objDAL, False)
                                        End If

                                        strAmount = strAmount & "," & clsName1.FieldName

                                        If clsName1.FieldName = "CONTENT" And objDAL.DBType = "SQL" Then
                                            strArrValue = strArrValue & ",N'" & FieldValue.Replace(vbCr, "' + char(13) + N'") & "'"
                                        Else
                                            strArrValue = strArrValue & ",'" & FieldValue & "'"
                                        End If

                                        Exit For
                                    End If
                                Next

                                iStart = iStart + clsName.FieldSize
                            Next
                            ' SD_TIME takes strRECU_F, the value read from the SD_TIME field of
                            ' this line during the key scan. When the layout has no such field, it
                            ' holds the value from an earlier line, or an empty string.
                            strAmount = "(MSG_KEY" & strAmount & ",SD_TIME)"
                            strArrValue = "('" & fcnCreateKey(strMsgKey, strServCode, strYear.Substring(2, 2), objDAL, False) & "'" & strArrValue & ",'" & strRECU_F & "')"
                            strSQL3 = "INSERT INTO " & tbName1 & strAmount & " VALUES " & strArrValue


                            blnResult = objDAL.ExecNonQuery(strSQL3, False)

                            arrResult.Add(blnResult)

                            ' The fixed status and process "9" are set by a second statement after
                            ' the insert, on the same key triple. The MAC below is computed from
                            ' these values.
                            strSQL3 = "UPDATE " & tbName1 & " SET TRX_STATUS='110100010000101',Process = '9' WHERE TRX_DATE ='" & strTrxDate & "' AND  O_CI_ID ='" & strO_CI_ID & "' AND SERIAL_NO='" & strSerialNo & "'"
                            blnResult = objDAL.ExecNonQuery(strSQL3, False)
                            arrResult.Add(blnResult)

                            ' The MAC is rebuilt only when the status update succeeds. It is read
                            ' back the same way as in the branch above, so the stored values and
                            ' the MAC input stay consistent.
                            If blnResult Then
                                strSQL3 = "SELECT * FROM " & tbName1 & " WHERE  TRX_DATE = '" & strTrxDate & "' AND O_CI_ID = '" & strO_CI_ID & "' AND SERIAL_NO = '" & strSerialNo & "'"
                                Dim strAPPR_IN_ID As String
                                Dim strAPPR_IN_TIME As String
                                Dim dtMSG As DataTable
                                'thanh cong


                                strAPPR_IN_TIME = ""
                                strAPPR_IN_ID = ""

                                dtMSG = objDAL.ExecQuery(strSQL3, "tbl")
                                If dtMSG.Rows.Count > 0 Then
                                    If dtMSG.Columns.Contains("MAC") Then
                                        strMac_Org = dtMSG.Rows(0).Item("MAC").ToString.Trim
                                        strMsgKey = dtMSG.Rows(0).Item("MSG_KEY").ToString.Trim
                                        strPROCESS_ORG = dtMSG.Rows(0).Item("TRX_STATUS").ToString.Trim
                                        strTRX_STATUS_ORG = dtMSG.Rows(0).Item("PROCESS").ToString.Trim

                                        strMessage_Org = fcnMakeMessage(strMsgKey, objDAL)
                                        If dtMSG.Columns.Contains("APPR_IN_ID") = True Then
                                            strAPPR_IN_TIME = dtMSG.Rows(0).Item("APPR_IN_TIME").ToString.Trim
                                            strAPPR_IN_ID = dtMSG.Rows(0).Item("APPR_IN_ID").ToString.Trim

                                        End If
                                        strMac = fcnCreateMAC(strMessage_Org & strPROCESS_ORG & strTRX_STATUS_ORG & strAPPR_IN_ID & strAPPR_IN_TIME)

                                        strSQL3 = "UPDATE " & tbName1 & " SET MAC='" & strMac & "' WHERE TRX_DATE = '" & strTrxDate & "' AND O_CI_ID = '" & strO_CI_ID & "' AND SERIAL_NO = '" & strSerialNo & "'"

                                        blnResult = objDAL.ExecNonQuery(strSQL3, False)
                                        arrResult.Add(blnResult)

                                    End If
                                End If
                            End If

                            ' The per-line field lists are released before the next line, which
                            ' builds new ones.
                            ArrMsg = Nothing
                            ArrMsgTable = Nothing
                            ArrMsgTable = Nothing
                        End If
                    End If

                End If
            Next
            ' The trailer result joins the others. Any False, from header, trailer or any
            ' statement, rolls back the entire file and returns False.
            blnKQ = fcnUpdateTrailerFile(strTrailerFile, objDAL, False)
            arrResult.Add(blnKQ)
            If arrResult.Contains(False) Then
                objDAL.RollbackTransaction("T1")
                fcnUpdateDataCompareFile05 = False
                Exit Function
            End If
            ' blnResult becomes True only here. Failures in the totals phase below that do not
            ' throw leave this True result unchanged.
            objDAL.CommitTransaction()
            blnResult = True
            arrResult.Clear()

        Catch exO
            ' Any unexpected exception in the main phase rolls back T1, logs and returns False.
            ' The Finally still releases the snapshot table.
            objDAL.RollbackTransaction("T1")
            Call subWriteLog("objCom.fcnUpdateDataCompareFile05", strFileName, exO.ToString)
            fcnUpdateDataCompareFile05 = False
            Exit Function
        Finally
            If Not dtMSG_HV Is Nothing Then
                dtMSG_HV.Rows.Clear()
                dtMSG_HV.Dispose()
                dtMSG_HV = Nothing
            End If
        End Try

        Try
            ' The totals phase runs only when the file targeted one of the two compare tables. It
            ' uses a fresh transaction with the same name, after T1 has already been committed.
            If blnCheckmore Then
                objDAL.StartTransaction("T1")
                strSQL2 = ""
                strProgress_Compare = ""
                strDR_IN = ""
                strDR_OUT = ""
                strCR_IN = ""
                strCR_OUT = ""
                dt_Compare = Nothing
                dtProgress = Nothing
                ' blnKT_Tudong is always True, so the HV totals run when the file fed
                ' tblHV_COMPARE, and the LV totals run otherwise when it fed tblLV_COMPARE.
                blnKT_Tudong = True

                If blnKT_Tudong = blnHVUpdate Then
                    ' The totals cover strTrxDate, which holds the date from the last line
                    ' processed. Only response codes matching '_000' count, meaning four
                    ' characters ending in "000".
                    If CommonUsing.DBType = "SQL" Then
                        strSQL2 = strSQL2 & " SELECT  "
                        strSQL2 = strSQL2 & " 	SUM(O_HV_CR_TOTAL) AS O_HV_CR_TOTAL ,SUM(O_HV_DR_TOTAL) AS O_HV_DR_TOTAL, SUM(R_HV_CR_TOTAL) AS R_HV_CR_TOTAL, SUM(R_HV_DR_TOTAL) AS R_HV_DR_TOTAL "
                        strSQL2 = strSQL2 & " FROM"
                        strSQL2 = strSQL2 & " (	"
                        strSQL2 = strSQL2 & "  	SELECT  "
                        strSQL2 = strSQL2 & " 		ISNULL(SUM(CAST(AMOUNT AS DECIMAL(22))),0) AS O_HV_CR_TOTAL ,0 as O_HV_DR_TOTAL, 0 AS R_HV_CR_TOTAL, 0 as R_HV_DR_TOTAL "
                        strSQL2 = strSQL2 & " 	FROM "
                        strSQL2 = strSQL2 & " 		tblHV_COMPARE "
                        strSQL2 = strSQL2 & " 	WHERE "
                        strSQL2 = strSQL2 & " 		TRX_DATE='" & strTrxDate & "'"
                        strSQL2 = strSQL2 & " 		AND RESPONSE_CODE LIKE '_000'"
                        strSQL2 = strSQL2 & " 		AND TRX_TYPE IN ('201001','302007')"
                        strSQL2 = strSQL2 & " 		AND TBLHV_COMPARE.O_CI_ID ='" & gBank_ID & "'"
                        ' Each subquery fills one of the four columns and zeros the rest. Two of
                        ' its rows can be identical only when all four values are zero. UNION can
                        ' therefore drop only all-zero rows, and the outer SUMs are not affected.
                        strSQL2 = strSQL2 & " 	UNION  	 "
                        strSQL2 = strSQL2 & " 	SELECT  "
                        strSQL2 = strSQL2 & " 		0 AS O_HV_CR_TOTAL ,ISNULL(SUM(CAST(AMOUNT AS DECIMAL(22))),0) AS O_HV_DR_TOTAL  ,0 AS R_HV_CR_TOTAL, 0 as R_HV_DR_TOTAL "
                        strSQL2 = strSQL2 & " 	FROM "
                        strSQL2 = strSQL2 & " 		tblHV_COMPARE "
                        strSQL2 = strSQL2 & " 	WHERE "
                        strSQL2 = strSQL2 & " 		TRX_DATE='" & strTrxDate & "'"
                        strSQL2 = strSQL2 & " 		AND RESPONSE_CODE LIKE '_000'"
                        strSQL2 = strSQL2 & " 		AND TRX_TYPE IN ('205001','302009')"
                        strSQL2 = strSQL2 & " 		AND TBLHV_COMPARE.O_CI_ID ='" & gBank_ID & "'"
                        strSQL2 = strSQL2 & " 	UNION   	"
                        strSQL2 = strSQL2 & "  "
                        strSQL2 = strSQL2 & " 	SELECT  "
                        strSQL2 = strSQL2 & " 		0 AS O_HV_CR_TOTAL ,0 as O_HV_DR_TOTAL, ISNULL(SUM(CAST(AMOUNT AS DECIMAL(22))),0) AS R_HV_CR_TOTAL, 0 as R_HV_DR_TOTAL   "
                        strSQL2 = strSQL2 & " 	FROM "
                        strSQL2 = strSQL2 & " 		tblHV_COMPARE "
                        strSQL2 = strSQL2 & " 	WHERE "
                        strSQL2 = strSQL2 & " 		TRX_DATE='" & strTrxDate & "'"
                        strSQL2 = strSQL2 & " 		AND RESPONSE_CODE LIKE '_000'"
                        strSQL2 = strSQL2 & " 		AND TRX_TYPE IN ('205001','302009')"
                        strSQL2 = strSQL2 & " 		AND TBLHV_COMPARE.R_CI_ID ='" & gBank_ID & "'"
                        strSQL2 = strSQL2 & " 	UNION  	 "
                        strSQL2 = strSQL2 & " 	SELECT  "
                        strSQL2 = strSQL2 & " 		0 AS O_HV_CR_TOTAL ,0 as O_HV_DR_TOTAL,0 AS R_HV_CR_TOTAL, ISNULL(SUM(CAST(AMOUNT AS DECIMAL(22))),0) AS R_HV_DR_TOTAL   "
                        strSQL2 = strSQL2 & " 	FROM "
                        strSQL2 = strSQL2 & " 		tblHV_COMPARE "
                        strSQL2 = strSQL2 & " 	WHERE "
                        strSQL2 = strSQL2 & " 		TRX_DATE='" & strTrxDate & "'"
                        strSQL2 = strSQL2 & " 		AND RESPONSE_CODE LIKE '_000'"
                        strSQL2 = strSQL2 & " 		AND TRX_TYPE IN ('201001','302007')"
                        strSQL2 = strSQL2 & " 		AND TBLHV_COMPARE.R_CI_ID ='" & gBank_ID & "'"
                        strSQL2 = strSQL2 & " ) C"
                    Else
                        ' This is the same query in non-SQL-Server syntax. DECODE turns a null sum
                        ' into 0, as ISNULL does above, and AMOUNT is summed without a cast.
                        strSQL2 = strSQL2 & " SELECT  "
                        strSQL2 = strSQL2 & " 	SUM(O_HV_CR_TOTAL) AS O_HV_CR_TOTAL ,SUM(O_HV_DR_TOTAL) AS O_HV_DR_TOTAL, SUM(R_HV_CR_TOTAL) AS R_HV_CR_TOTAL, SUM(R_HV_DR_TOTAL) AS R_HV_DR_TOTAL "
                        strSQL2 = strSQL2 & " FROM"
                        strSQL2 = strSQL2 & " (	"
                        strSQL2 = strSQL2 & "  	SELECT  "
                        strSQL2 = strSQL2 & " 		 DECODE(SUM(AMOUNT),NULL,0,SUM(AMOUNT)) AS O_HV_CR_TOTAL ,0 as O_HV_DR_TOTAL, 0 AS R_HV_CR_TOTAL, 0 as R_HV_DR_TOTAL "
                        strSQL2 = strSQL2 & " 	FROM "
                        strSQL2 = strSQL2 & " 		tblHV_COMPARE "
                        strSQL2 = strSQL2 & " 	WHERE "
                        strSQL2 = strSQL2 & " 		TRX_DATE='" & strTrxDate & "'"
                        strSQL2 = strSQL2 & " 		AND RESPONSE_CODE LIKE '_000'"
                        strSQL2 = strSQL2 & " 		AND TRX_TYPE IN ('201001','302007')"
                        strSQL2 = strSQL2 & " 		AND TBLHV_COMPARE.O_CI_ID ='" & gBank_ID & "'"
                        strSQL2 = strSQL2 & " 	UNION  	 "
                        strSQL2 = strSQL2 & " 	SELECT  "
                        strSQL2 = strSQL2 & " 		0 AS O_HV_CR_TOTAL ,DECODE(SUM(AMOUNT),NULL,0,SUM(AMOUNT)) AS O_HV_DR_TOTAL  ,0 AS R_HV_CR_TOTAL, 0 as R_HV_DR_TOTAL "
                        strSQL2 = strSQL2 & " 	FROM "
                        strSQL2 = strSQL2 & " 		tblHV_COMPARE "
                        strSQL2 = strSQL2 & " 	WHERE "
                        strSQL2 = strSQL2 & " 		TRX_DATE='" & strTrxDate & "'"
                        strSQL2 = strSQL2 & " 		AND RESPONSE_CODE LIKE '_000'"
                        strSQL2 = strSQL2 & " 		AND TRX_TYPE IN ('205001','302009')"
                        strSQL2 = strSQL2 & " 		AND TBLHV_COMPARE.O_CI_ID ='" & gBank_ID & "'"
                        strSQL2 = strSQL2 & " 	UNION   	"
                        strSQL2 = strSQL2 & "  "
                        strSQL2 = strSQL2 & " 	SELECT  "
                        strSQL2 = strSQL2 & " 		0 AS O_HV_CR_TOTAL ,0 as O_HV_DR_TOTAL, DECODE(SUM(AMOUNT),NULL,0,SUM(AMOUNT)) AS R_HV_CR_TOTAL, 0 as R_HV_DR_TOTAL   "
                        strSQL2 = strSQL2 & " 	FROM "
                        strSQL2 = strSQL2 & " 		tblHV_COMPARE "
                        strSQL2 = strSQL2 & " 	WHERE "
                        strSQL2 = strSQL2 & " 		TRX_DATE='" & strTrxDate & "'"
                        strSQL2 = strSQL2 & " 		AND RESPONSE_CODE LIKE '_000'"
                        strSQL2 = strSQL2 & " 		AND TRX_TYPE IN ('205001','302009')"
                        strSQL2 = strSQL2 & " 		AND TBLHV_COMPARE.R_CI_ID ='" & gBank_ID & "'"
                        strSQL2 = strSQL2 & " 	UNION  	 "
                        strSQL2 = strSQL2 & " 	SELECT  "
                        strSQL2 = strSQL2 & " 		0 AS O_HV_CR_TOTAL ,0 as O_HV_DR_TOTAL,0 AS R_HV_CR_TOTAL, DECODE(SUM(AMOUNT),NULL,0,SUM(AMOUNT)) AS R_HV_DR_TOTAL   "
                        strSQL2 = strSQL2 & " 	FROM "
                        strSQL2 = strSQL2 & " 		tblHV_COMPARE "
                        strSQL2 = strSQL2 & " 	WHERE "
                        strSQL2 = strSQL2 & " 		TRX_DATE='" & strTrxDate & "'"
                        strSQL2 = strSQL2 & " 		AND RESPONSE_CODE LIKE '_000'"
                        strSQL2 = strSQL2 & " 		AND TRX_TYPE IN ('201001','302007')"
                        strSQL2 = strSQL2 & " 		AND TBLHV_COMPARE.R_CI_ID ='" & gBank_ID & "'"
                        strSQL2 = strSQL2 & " ) C"
                    End If


                    ' The outer SUM returns exactly one row. The four totals are read as strings
                    ' and written into tblProgress as quoted literals.
                    dt_Compare = objDAL.ExecQuery(strSQL2, "tbl")
                    If dt_Compare.Rows.Count > 0 Then
                        strDR_IN = dt_Compare.Rows(0).Item("R_HV_DR_TOTAL").ToString
                        strDR_OUT = dt_Compare.Rows(0).Item("O_HV_DR_TOTAL").ToString
                        strCR_IN = dt_Compare.Rows(0).Item("R_HV_CR_TOTAL").ToString
                        strCR_OUT = dt_Compare.Rows(0).Item("O_HV_CR_TOTAL").ToString
                    End If

                    strProgress_Compare = "SELECT * FROM tblProgress WHERE TODATE='" & strTrxDate & "' AND SERVICE='HF'"
                    dtProgress = objDAL.ExecQuery(strProgress_Compare, "tbl")
                    ' tblProgress holds one row per date and service code. It is inserted when
                    ' missing and overwritten otherwise, so loading the same date again replaces
                    ' the earlier totals.
                    If dtProgress.Rows.Count = 0 Then
                        ''thuc hien INSERT
                        strProgress_CR = "INSERT INTO tblProgress(TODATE,SERVICE,DR_OUT,CR_OUT,DR_IN,CR_IN) VALUES ('" & strTrxDate & "','HF','" & strDR_OUT & "','" & strCR_OUT & "','" & strDR_IN & "','" & strCR_IN & "')"
                    Else
                        ''thuc hien UPDATE
                        strProgress_CR = "UPDATE tblProgress SET DR_OUT ='" & strDR_OUT & "',CR_OUT='" & strCR_OUT & "',DR_IN='" & strDR_IN & "',CR_IN='" & strCR_IN & "' WHERE TODATE='" & strTrxDate & "' AND SERVICE='HF'"

                    End If
                    blnKQ = objDAL.ExecNonQuery(strProgress_CR, False)
                    arrResult.Add(blnKQ)
                ElseIf blnKT_Tudong = blnLVUpdate Then
                    If CommonUsing.DBType = "SQL" Then
                        strSQL2 = strSQL2 & " SELECT  "
                        strSQL2 = strSQL2 & " 	SUM(O_LV_CR_TOTAL) AS O_LV_CR_TOTAL ,SUM(O_LV_DR_TOTAL) AS O_LV_DR_TOTAL, SUM(R_LV_CR_TOTAL) AS R_LV_CR_TOTAL, SUM(R_LV_DR_TOTAL) AS R_LV_DR_TOTAL "
                        strSQL2 = strSQL2 & " FROM"
                        strSQL2 = strSQL2 & " (	"
                        strSQL2 = strSQL2 & "  	SELECT  "
                        strSQL2 = strSQL2 & " 		ISNULL(SUM(CAST(AMOUNT AS DECIMAL(22))),0) AS O_LV_CR_TOTAL ,0 as O_LV_DR_TOTAL, 0 AS R_LV_CR_TOTAL, 0 as R_LV_DR_TOTAL "
                        strSQL2 = strSQL2 & " 	FROM "
                        strSQL2 = strSQL2 & " 		tblLV_COMPARE "
                        strSQL2 = strSQL2 & " 	WHERE "
                        strSQL2 = strSQL2 & " 		TRX_DATE='" & strTrxDate & "'"
                        strSQL2 = strSQL2 & " 		AND RESPONSE_CODE LIKE '_000'"
                        strSQL2 = strSQL2 & " 		AND TRX_TYPE IN ('101001')"
                        strSQL2 = strSQL2 & " 		AND tblLV_COMPARE.O_CI_ID ='" & gBank_ID & "'"
                        strSQL2 = strSQL2 & " 	UNION  	 "
                        strSQL2 = strSQL2 & " 	SELECT  "
                        strSQL2 = strSQL2 & " 		0 AS O_LV_CR_TOTAL ,ISNULL(SUM(CAST(AMOUNT AS DECIMAL(22))),0) AS O_LV_DR_TOTAL  ,0 AS R_LV_CR_TOTAL, 0 as R_LV_DR_TOTAL "
                        strSQL2 = strSQL2 & " 	FROM "
                        strSQL2 = strSQL2 & " 		tblLV_COMPARE "
                        strSQL2 = strSQL2 & " 	WHERE "
                        strSQL2 = strSQL2 & " 		TRX_DATE='" & strTrxDate & "'"
                        strSQL2 = strSQL2 & " 		AND RESPONSE_CODE LIKE '_000'"
                        strSQL2 = strSQL2 & " 		AND TRX_TYPE IN ('105001')"
                        strSQL2 = strSQL2 & " 		AND tblLV_COMPARE.O_CI_ID ='" & gBank_ID & "'"
                        strSQL2 = strSQL2 & " 	UNION   	"
                        strSQL2 = strSQL2 & " 	SELECT  "
                        strSQL2 = strSQL2 & " 		0 AS O_LV_CR_TOTAL ,0 as O_LV_DR_TOTAL, ISNULL(SUM(CAST(AMOUNT AS DECIMAL(22))),0) AS R_LV_CR_TOTAL, 0 as R_LV_DR_TOTAL   "
                        strSQL2 = strSQL2 & " 	FROM "
                        strSQL2 = strSQL2 & " 		tblLV_COMPARE "
                        strSQL2 = strSQL2 & " 	WHERE "
                        strSQL2 = strSQL2 & " 		TRX_DATE='" & strTrxDate & "'"
                        strSQL2 = strSQL2 & " 		AND RESPONSE_CODE LIKE '_000'"
                        strSQL2 = strSQL2 & " 		AND TRX_TYPE IN ('105001')"
                        strSQL2 = strSQL2 & " 		AND tblLV_COMPARE.R_CI_ID ='" & gBank_ID & "'"
                        strSQL2 = strSQL2 & " 	UNION  	 "
                        strSQL2 = strSQL2 & " 	SELECT  "
                        strSQL2 = strSQL2 & " 		0 AS O_LV_CR_TOTAL ,0 as O_LV_DR_TOTAL,0 AS R_LV_CR_TOTAL, ISNULL(SUM(CAST(AMOUNT AS DECIMAL(22))),0) AS R_LV_DR_TOTAL   "
                        strSQL2 = strSQL2 & " 	FROM "
                        strSQL2 = strSQL2 & " 		tblLV_COMPARE "
                        strSQL2 = strSQL2 & " 	WHERE "
                        strSQL2 = strSQL2 & " 		TRX_DATE='" & strTrxDate & "'"
                        strSQL2 = strSQL2 & " 		AND RESPONSE_CODE LIKE '_000'"
                        strSQL2 = strSQL2 & " 		AND TRX_TYPE IN ('101001')"
                        strSQL2 = strSQL2 & " 		AND tblLV_COMPARE.R_CI_ID ='" & gBank_ID & "'"
                        strSQL2 = strSQL2 & " ) C"
                    Else
                        strSQL2 = strSQL2 & " SELECT  "
                        strSQL2 = strSQL2 & " 	SUM(O_LV_CR_TOTAL) AS O_LV_CR_TOTAL ,SUM(O_LV_DR_TOTAL) AS O_LV_DR_TOTAL, SUM(R_LV_CR_TOTAL) AS R_LV_CR_TOTAL, SUM(R_LV_DR_TOTAL) AS R_LV_DR_TOTAL "
                        strSQL2 = strSQL2 & " FROM"
                        strSQL2 = strSQL2 & " (	"
                        strSQL2 = strSQL2 & "  	SELECT  "
                        strSQL2 = strSQL2 & " 		DECODE(SUM(AMOUNT),NULL,0,SUM(AMOUNT)) AS O_LV_CR_TOTAL ,0 as O_LV_DR_TOTAL, 0 AS R_LV_CR_TOTAL, 0 as R_LV_DR_TOTAL "
                        strSQL2 = strSQL2 & " 	FROM "
                        strSQL2 = strSQL2 & " 		tblLV_COMPARE "
                        strSQL2 = strSQL2 & " 	WHERE "
                        strSQL2 = strSQL2 & " 		TRX_DATE='" & strTrxDate & "'"
                        strSQL2 = strSQL2 & " 		AND RESPONSE_CODE LIKE '_000'"
                        strSQL2 = strSQL2 & " 		AND TRX_TYPE IN ('101001')"
                        strSQL2 = strSQL2 & " 		AND tblLV_COMPARE.O_CI_ID ='" & gBank_ID & "'"
                        strSQL2 = strSQL2 & " 	UNION  	 "
                        strSQL2 = strSQL2 & " 	SELECT  "
                        strSQL2 = strSQL2 & " 		0 AS O_LV_CR_TOTAL ,DECODE(SUM(AMOUNT),NULL,0,SUM(AMOUNT)) AS O_LV_DR_TOTAL  ,0 AS R_LV_CR_TOTAL, 0 as R_LV_DR_TOTAL "
                        strSQL2 = strSQL2 & " 	FROM "
                        strSQL2 = strSQL2 & " 		tblLV_COMPARE "
                        strSQL2 = strSQL2 & " 	WHERE "
                        strSQL2 = strSQL2 & " 		TRX_DATE='" & strTrxDate & "'"
                        strSQL2 = strSQL2 & " 		AND RESPONSE_CODE LIKE '_000'"
                        strSQL2 = strSQL2 & " 		AND TRX_TYPE IN ('105001')"
                        strSQL2 = strSQL2 & " 		AND tblLV_COMPARE.O_CI_ID ='" & gBank_ID & "'"
                        strSQL2 = strSQL2 & " 	UNION   	"
                        strSQL2 = strSQL2 & " 	SELECT  "
                        strSQL2 = strSQL2 & " 		0 AS O_LV_CR_TOTAL ,0 as O_LV_DR_TOTAL, DECODE(SUM(AMOUNT),NULL,0,SUM(AMOUNT)) AS R_LV_CR_TOTAL, 0 as R_LV_DR_TOTAL   "
                        strSQL2 = strSQL2 & " 	FROM "
                        strSQL2 = strSQL2 & " 		tblLV_COMPARE "
                        strSQL2 = strSQL2 & " 	WHERE "
                        strSQL2 = strSQL2 & " 		TRX_DATE='" & strTrxDate & "'"
                        strSQL2 = strSQL2 & " 		AND RESPONSE_CODE LIKE '_000'"
                        strSQL2 = strSQL2 & " 		AND TRX_TYPE IN ('105001')"
                        strSQL2 = strSQL2 & " 		AND tblLV_COMPARE.R_CI_ID ='" & gBank_ID & "'"
                        strSQL2 = strSQL2 & " 	UNION  	 "
                        strSQL2 = strSQL2 & " 	SELECT  "
                        strSQL2 = strSQL2 & " 		0 AS O_LV_CR_TOTAL ,0 as O_LV_DR_TOTAL,0 AS R_LV_CR_TOTAL, DECODE(SUM(AMOUNT),NULL,0,SUM(AMOUNT)) AS R_LV_DR_TOTAL   "
                        strSQL2 = strSQL2 & " 	FROM "
                        strSQL2 = strSQL2 & " 		tblLV_COMPARE "
                        strSQL2 = strSQL2 & " 	WHERE "
                        strSQL2 = strSQL2 & " 		TRX_DATE='" & strTrxDate & "'"
                        strSQL2 = strSQL2 & " 		AND RESPONSE_CODE LIKE '_000'"
                        strSQL2 = strSQL2 & " 		AND TRX_TYPE IN ('101001')"
                        strSQL2 = strSQL2 & " 		AND tblLV_COMPARE.R_CI_ID ='" & gBank_ID & "'"
                        strSQL2 = strSQL2 & " ) C"
                    End If
                    ' strSQL2 was cleared at the start of this phase, so this query is not
                    ' appended to anything left over from the main loop.
                    dt_Compare = objDAL.ExecQuery(strSQL2, "tbl")
                    If dt_Compare.Rows.Count > 0 Then
                        strDR_IN = dt_Compare.Rows(0).Item("R_LV_DR_TOTAL").ToString
                        strDR_OUT = dt_Compare.Rows(0).Item("O_LV_DR_TOTAL").ToString
                        strCR_IN = dt_Compare.Rows(0).Item("R_LV_CR_TOTAL").ToString
                        strCR_OUT = dt_Compare.Rows(0).Item("O_LV_CR_TOTAL").ToString
                    End If

                    strProgress_Compare = "SELECT * FROM tblProgress WHERE TODATE='" & strTrxDate & "' AND SERVICE='LF'"
                    dtProgress = objDAL.ExecQuery(strProgress_Compare, "tbl")
                    If dtProgress.Rows.Count = 0 Then
                        ''thuc hien INSERT
                        strProgress_CR = "INSERT INTO tblProgress(TODATE,SERVICE,DR_OUT,CR_OUT,DR_IN,CR_IN) VALUES ('" & strTrxDate & "','LF','" & strDR_OUT & "','" & strCR_OUT & "','" & strDR_IN & "','" & strCR_IN & "')"
                    Else
                        ''thuc hien UPDATE
                        strProgress_CR = "UPDATE tblProgress SET DR_OUT ='" & strDR_OUT & "',CR_OUT='" & strCR_OUT & "',DR_IN='" & strDR_IN & "',CR_IN='" & strCR_IN & "' WHERE TODATE='" & strTrxDate & "' AND SERVICE='LF'"
                    End If
                    blnKQ = objDAL.ExecNonQuery(strProgress_CR, False)
                    arrResult.Add(blnKQ)
                End If
                ' A False result here rolls back only the totals transaction. The function still
                ' returns the True set by the committed main phase.
                If arrResult.Contains(False) Then
                    objDAL.RollbackTransaction("T1")
                Else
                    objDAL.CommitTransaction()

                End If
                arrResult.Clear()
            End If
        Catch exC As Exception
            ' An exception in the totals phase returns False, even though the main file data was
            ' already committed.
            objDAL.RollbackTransaction("T1")
            Call subWriteLog("objCom.fcnUpdateDataCompareFile05", strFileName, exC.ToString)
            fcnUpdateDataCompareFile05 = False
            Exit Function
        End Try

        ' blnResult is True only after the main transaction committed without any False result.
        fcnUpdateDataCompareFile05 = blnResult
    End Function

End Class
