' Validates letter and reply rows imported into the gateway tables, and writes gateway reply rows
' into TBLLETTER_MSGX. Both validators run the same ordered checks: the sending and receiving CI
' must differ, then format, then general validation, then the trx type, then a duplicate lookup,
' and only then a MAC is stored on the row. The two writers run once per row: on insert they
' create MSG_KEY and SERIAL_NO, copy the related letter's key and amount to the gateway table,
' insert the row, and then write a MAC for it. ReplyGateway2CITAD ties one of these writers and
' the validators together through DB2DB_LETTER.
Imports Common.CommonUsing
Imports DBTools

Partial Public Class clsGWCITAD
#Region "Class Variables"

#End Region
#Region "Validation definition"

#End Region


#Region "Function 1Check Letter"

    ''' <summary>
    ''' Returns False at the first failed check, with rescode, sErrorMsg and the field name
    ''' describing the failure. On True, dr carries CHECK_CODE "00", CREATE_FILE_RESULT_FLAG "0" and
    ''' a fresh MAC. After a same-file duplicate, rescode also holds that row's RESPONSE_CODE.
    ''' </summary>
    Private Function ValidateLetterGWFromImport(ByVal dr As DataRow, ByRef rescode As String, ByRef sErrorMsg As String, ByVal objDALTable As DAL, ByVal objDALValidate As DAL) As Boolean
        Dim drDuplicate As DataRow
        Dim strLogCI As String
        Dim strField As String
        Dim strMAC As String = ""
        Dim strMessageError As String
        Dim strPK() As String = {"SERIAL_NO_ORG", "O_CI_CODE_ORG", "TRX_DATE_ORG", "TRX_TYPE_ORG", "CREATE_TIME"}
        Dim strTrxTypeList() As String = {"101001", "105001", "201001", "205001"}

        strLogCI = "CI:[" & obj2String(dr("O_CI_CODE")) & "] TRX_DATE: [" & obj2String(dr("TRX_DATE"))
        strLogCI &= "]SERIAL_NO_ORG: [" & obj2String(dr("SERIAL_NO_ORG")) & "] Error Field: "

        strField = ""
        ' This renames the whole DataTable, not just this row. Code that builds SQL from
        ' dr.Table.TableName, such as the writers below, then targets this table.
        dr.Table.TableName = "TBLLETTERMSG_GTW"
        dr("CHECK_CODE") = "00"
        dr("CREATE_FILE_RESULT_FLAG") = "0"

        ' The check is a plain string comparison, so an empty sender and an empty receiver also
        ' count as equal and are rejected with 1111.
        If obj2String(dr("O_CI_CODE")) = obj2String(dr("R_CI_CODE")) Then ' C/K khac Pelroro vi
            rescode = "1111"
            strField = "O_CI_CODE"
            sErrorMsg = strLogCI & "O_CI_CODE[" & obj2String(dr("O_CI_CODE")) & "] R_CI_CODE[" & obj2String(dr("R_CI_CODE")) & "]"
            Return False
        End If

        ' On failure the callee sets rescode and the failing column name. The log then reads that
        ' column back from dr, so strField must name a real column.
        If Not (fcnCheckLetterDataFormat(OriginMessage.LetterGW, objDALValidate, dr, rescode, strField)) Then ' Checkformat cua cac truong pelroro ki tu
            sErrorMsg = strLogCI & strField & "[" & obj2String(dr(strField)) & "]"
            Return False
        End If

        If Not (fcnValidateLetter(dr, rescode, strField, objDALValidate)) Then 'Check validate
            sErrorMsg = strLogCI & strField & "[" & obj2String(dr(strField)) & "]"
            Return False
        End If

        ' The trx type must exactly equal one of the four listed codes. Any other value is
        ' rejected with 1315, and that code is also written to the row's RESPONSE_CODE.
        If Array.IndexOf(strTrxTypeList, dr("TRX_TYPE_ORG")) < 0 Then 'check trx_type khong hop le thi bo qua
            rescode = "1315"
            dr("RESPONSE_CODE") = rescode

            strField = "TRX_TYPE_ORG"
            sErrorMsg = strLogCI & strField & "[" & obj2String(dr(strField)) & "]"
            Return False
        End If

        ' The duplicate lookup uses the five strPK columns, CREATE_TIME among them, so two rows
        ' that differ only in CREATE_TIME are not treated as duplicates.
        drDuplicate = subCheckExistedData("TBLLETTERMSG_GTW", dr, strPK, objDALTable, "")

        If Not drDuplicate Is Nothing Then
            ' A duplicate that came from another file is rejected with 1514.
            If obj2String(dr("FILE_NAME")) <> obj2String(drDuplicate.Item("FILE_NAME")) Then  'So sanh masegkey
                rescode = "1514"
                strField = "FILE_NAME"
                sErrorMsg = strLogCI & " Trùng giao dịch " & strField & "[" & obj2String(dr(strField)) & "]"
                Return False
            Else
                ' A duplicate from the same file inherits the stored RESPONSE_CODE. It passes only
                ' when its stored CHECK_CODE is "01", so the import can carry on with that row.
                rescode = obj2String(drDuplicate("RESPONSE_CODE"))
                strField = "CHECK_CODE"
                If obj2String(drDuplicate("CHECK_CODE")) <> "01" And obj2String(drDuplicate("CHECK_CODE")) <> "01" Then
                    rescode = obj2String(drDuplicate("RESPONSE_CODE"))
                    strField = "CHECK_CODE"
                    sErrorMsg = strLogCI & strField & " is already [" & obj2String(drDuplicate(strField)) & "]"
                    Return False
                End If
            End If
        End If

        ' The MAC text is built from dr using the _MACFORLETTERGW setting. It runs after every
        ' check, so changes made to the row after this point are not covered by the stored MAC.
        strMessageError = fcnCreateMessage(dr, _MACFORLETTERGW, True) 'Xu ly Pub ra file

        strMAC = fcnCreateMAC(strMessageError)

        dr("MAC") = strMAC

        ' Nothing on the success path writes sErrorMsg, so this logs only text that was already in
        ' it when the call began.
        If sErrorMsg.Trim <> "" Then
            subWriteLog("ValidateLetterGWFromImport", sErrorMsg)
        End If

        Return True
    End Function
#End Region

#Region "Function 2Check Reply"
    ''' <summary>
    ''' Works like ValidateLetterGWFromImport, but for replies. It uses the TBLLETTERMSGX_GTW table,
    ''' the *_LET key columns without CREATE_TIME, and the trx types 106001 and 206001. Its
    ''' same-key, other-file message also omits the duplicate wording.
    ''' </summary>
    Private Function ValidateReplyGWFromImport(ByVal dr As DataRow, ByRef rescode As String, ByRef sErrorMsg As String, ByVal objDALTable As DAL, ByVal objDALValidate As DAL) As Boolean
        Dim drDuplicate As DataRow
        Dim strLogCI As String
        Dim strField As String
        Dim strMAC As String = ""
        Dim strMessageError As String
        Dim strPK() As String = {"SERIAL_NO_LET", "O_CI_CODE_LET", "TRX_DATE_LET", "TRX_TYPE_LET"}
        Dim strTrxTypeList() As String = {"106001", "206001"}

        strLogCI = "CI:[" & obj2String(dr("O_CI_CODE")) & "] TRX_DATE: [" & obj2String(dr("TRX_DATE"))
        strLogCI &= "]SERIAL_NO_LET: [" & obj2String(dr("SERIAL_NO_LET")) & "] Error Field: "

        strField = ""
        ' The row's table name set here is the same table that ReplyGateway2CITAD later reads with
        ' CHECK_CODE '00'.
        dr.Table.TableName = "TBLLETTERMSGX_GTW"
        dr("CHECK_CODE") = "00"
        dr("CREATE_FILE_RESULT_FLAG") = "0"

        If obj2String(dr("O_CI_CODE")) = obj2String(dr("R_CI_CODE")) Then ' C/K khac Pelroro vi
            rescode = "1111"
            strField = "O_CI_CODE"
            sErrorMsg = strLogCI & "O_CI_CODE[" & obj2String(dr("O_CI_CODE")) & "] R_CI_CODE[" & obj2String(dr("R_CI_CODE")) & "]"
            Return False
        End If

        If Not (fcnCheckLetterDataFormat(OriginMessage.ReplyGW, objDALValidate, dr, rescode, strField)) Then ' Checkformat cua cac truong pelroro ki tu
            sErrorMsg = strLogCI & strField & "[" & obj2String(dr(strField)) & "]"
            Return False
        End If

        If Not (fcnValidateLetter(dr, rescode, strField, objDALValidate)) Then 'Check validate
            sErrorMsg = strLogCI & strField & "[" & obj2String(dr(strField)) & "]"
            Return False
        End If

        ' For example, a reply whose TRX_TYPE_LET is "101001" is a letter type, not a reply type,
        ' so it fails here with 1315.
        If Array.IndexOf(strTrxTypeList, dr("TRX_TYPE_LET")) < 0 Then 'check trx_type khong hop le thi bo qua
            rescode = "1315"
            dr("RESPONSE_CODE") = rescode

            strField = "TRX_TYPE_LET"
            sErrorMsg = strLogCI & strField & "[" & obj2String(dr(strField)) & "]"
            Return False
        End If

        drDuplicate = subCheckExistedData("TBLLETTERMSGX_GTW", dr, strPK, objDALTable, "")

        If Not drDuplicate Is Nothing Then
            If obj2String(dr("FILE_NAME")) <> obj2String(drDuplicate.Item("FILE_NAME")) Then  'So sanh masegkey
                rescode = "1514"
                strField = "FILE_NAME"
                sErrorMsg = strLogCI & strField & "[" & obj2String(dr(strField)) & "]"
                Return False
            Else
                rescode = obj2String(drDuplicate("RESPONSE_CODE"))
                strField = "CHECK_CODE"
                ' Both operands test for "01", so only a stored CHECK_CODE of exactly "01" lets a
                ' same-file duplicate through.
                If obj2String(drDuplicate("CHECK_CODE")) <> "01" And obj2String(drDuplicate("CHECK_CODE")) <> "01" Then
                    rescode = obj2String(drDuplicate("RESPONSE_CODE"))
                    strField = "CHECK_CODE"
                    sErrorMsg = strLogCI & strField & " is already [" & obj2String(drDuplicate(strField)) & "]"
                    Return False
                End If
            End If
        End If

        ' The reply MAC uses the _MACFORREPLYGW setting in place of the letter setting.
        strMessageError = fcnCreateMessage(dr, _MACFORREPLYGW, True) 'Xu ly Pub ra file

        strMAC = fcnCreateMAC(strMessageError)

        dr("MAC") = strMAC

        If sErrorMsg.Trim <> "" Then
            subWriteLog("ValidateReplyGWFromImport", sErrorMsg)
        End If

        Return True
    End Function
#End Region

    ''' <summary>
    ''' iInsert 0 writes nothing and returns 0. iInsert 1 inserts the row, and any other value
    ''' updates it using PK, sWhere and sUpdateFields. The result is the affected-record count, or
    ''' -1 on a failed step. An exception is logged, and the function then returns whatever
    ''' returnValue held at that moment: 0 before the execute, or the count after it.
    ''' </summary>
    Private Function ExecuteSQLCI_NOSERIAL_REPLY_CITAD2Gateway(ByVal dr As DataRow, ByVal PK As String(), ByVal iInsert As Integer, ByVal sWhere As String, ByVal objDAL As DAL, ByVal sUpdateFields() As String) As Integer
        Dim returnValue As Integer = 0
        Dim strSQL As String
        Dim strKey As String = ""
        Dim strAmount As String = ""
        Dim strMacMessage As String
        Dim strMACKey As String
        Try
            If iInsert = 0 Then
                Return 0
            ElseIf iInsert = 1 Then
                ' The key prefix is the first two characters of the service code for the row's
                ' Trx_Type, followed by the two-digit current year. For example, the year 2024
                ' gives "24". A service code shorter than two characters throws and ends in the
                ' Catch.
                dr("MSG_KEY") = objCom.fcnCreateKeyLetter(fcnGetServiceCode(objDAL, dr("Trx_Type")).ToString.Trim.Substring(0, 2).Trim, Now.Year.ToString.Substring(2, 2).Trim, objDAL, False)   'Cap nhat key bat dau giao dich
                ' The serial is drawn for the class-level _TRX_DATE, not for the row's own date.
                dr("SERIAL_NO") = objCom.fcnCreateSerialNoLetter(_TRX_DATE, objDAL, False) 'Cap nhat SERIAL_NO bat dau giao dich
                ' If either generated value is blank, the function stops before any database
                ' write.
                If obj2String(dr("MSG_KEY")).Trim = "" Or obj2String(dr("SERIAL_NO")).Trim = "" Then
                    subWriteLog("ExecuteSQLCI_NOSERIAL_REPLY_CITAD2Gateway 1 MSG_KEY:", dr("MSG_KEY"), "SERIAL_NO : " & dr("SERIAL_NO"))
                    Return -1
                End If

                ' The key and the amount are both looked up from the replied-to letter, identified
                ' by its four LET_* columns.
                strKey = GetRelno_orgReply(obj2String(dr("LET_O_CI_ID")), dr("LET_TRX_DATE"), dr("LET_SERIAL_NO"), dr("LET_TRX_TYPE"))
                strAmount = GetAmount_orgReply(obj2String(dr("LET_O_CI_ID")), dr("LET_TRX_DATE"), dr("LET_SERIAL_NO"), dr("LET_TRX_TYPE"))

                ' These values are written back to the gateway reply table, with LET_O_CI_ID
                ' converted to a bank code. This happens before the insert, so it is not undone if
                ' the insert later fails.
                subUpdateValue2GW("tbllettermsgx_gtw", obj2String(dr("SERIAL_NO")), obj2String(dr("TRX_TYPE")), BankID2BankCode(obj2String(dr("LET_O_CI_ID"))), obj2String(dr("LET_TRX_DATE")), obj2String(dr("LET_SERIAL_NO")), obj2String(dr("LET_TRX_TYPE")), "", strKey, strAmount)

                strSQL = subDataRow2InsertSql(dr.Table.TableName, dr)
            Else
                strSQL = subDataRow2UpdateSql(dr.Table.TableName, dr, PK, sWhere, sUpdateFields)
            End If
            ' A negative record count aborts the call before any MAC is written.
            returnValue = objDAL.ExecNonQueryRecord(strSQL, False)
            If returnValue < 0 Then
                subWriteLog("ExecuteSQLCI_NOSERIAL_REPLY_CITAD2Gateway False :", strSQL)
                Return -1
            End If
            ' The MAC is written only after a successful insert. fcnMakeMessage receives just the
            ' new MSG_KEY and the connection, and four status fields from the row are appended to
            ' its text.
            If iInsert = 1 Then
                strMacMessage = objCom.fcnMakeMessage(obj2String(dr("MSG_KEY")), objDAL)

                strMacMessage = strMacMessage & obj2String(dr("TRX_STATUS")) & obj2String(dr("PROCESS")) & obj2String(dr("APPR_IN_ID")) & obj2String(dr("APPR_IN_TIME"))

                strMACKey = fcnCreateMAC(strMacMessage)

                ' The target table here is fixed as TBLLETTER_MSGX, whatever dr.Table.TableName
                ' is. Quotes are doubled in both the MAC and the key.
                strSQL = "UPDATE TBLLETTER_MSGX SET MAC = '" & Replace(strMACKey, "'", "''") & "' WHERE MSG_KEY = '" & Replace(obj2String(dr("MSG_KEY")), "'", "''") & "'"

                If objDAL.ExecNonQuery(strSQL, False) = False Then
                    subWriteLog("ExecuteSQLCI_NOSERIAL_REPLY_CITAD2Gateway 2", strSQL)
                    Return -1
                End If
            End If
        Catch ex As Exception
            subWriteLog("ExecuteSQLCI_NOSERIAL_REPLY_CITAD2Gateway Exception", returnValue, ex.Message)
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' This does the same steps as ExecuteSQLCI_NOSERIAL_REPLY_CITAD2Gateway, except that an exception
    ''' returns -1. It is the writer that ReplyGateway2CITAD passes to DB2DB_LETTER.
    ''' </summary>
    Private Function ExecuteSQLCI_NOSERIAL_REPLY_Gateway2CITAD(ByVal dr As DataRow, ByVal PK As String(), ByVal iInsert As Integer, ByVal sWhere As String, ByVal objDAL As DAL, ByVal sUpdateFields() As String) As Integer
        Dim returnValue As Integer = 0
        Dim strSQL As String
        Dim strKey As String = ""
        Dim strAmount As String = ""
        Dim strMacMessage As String
        Dim strMACKey As String
        Try
            If iInsert = 0 Then
                Return 0
            ElseIf iInsert = 1 Then
                ' This uses the same key-prefix and year construction as the CITAD2Gateway writer,
                ' with the same risk of throwing on a service code shorter than two characters.
                dr("MSG_KEY") = objCom.fcnCreateKeyLetter(fcnGetServiceCode(objDAL, dr("Trx_Type")).ToString.Trim.Substring(0, 2).Trim, Now.Year.ToString.Substring(2, 2).Trim, objDAL, False)   'Cap nhat key bat dau giao dich
                dr("SERIAL_NO") = objCom.fcnCreateSerialNoLetter(_TRX_DATE, objDAL, False) 'Cap nhat SERIAL_NO bat dau giao dich

                If obj2String(dr("MSG_KEY")).Trim = "" Or obj2String(dr("SERIAL_NO")).Trim = "" Then
                    subWriteLog("ExecuteSQLCI_NOSERIAL_REPLY_Gateway2CITAD 1 MSG_KEY:", dr("MSG_KEY"), "SERIAL_NO : " & dr("SERIAL_NO"))
                    Return -1
                End If

                'define paymentkey and amount for later use
                strKey = GetRelno_orgReply(obj2String(dr("LET_O_CI_ID")), dr("LET_TRX_DATE"), dr("LET_SERIAL_NO"), dr("LET_TRX_TYPE"))
                strAmount = GetAmount_orgReply(obj2String(dr("LET_O_CI_ID")), dr("LET_TRX_DATE"), dr("LET_SERIAL_NO"), dr("LET_TRX_TYPE"))
                'end define paymentkey and amount

                subUpdateValue2GW("tbllettermsgx_gtw", obj2String(dr("SERIAL_NO")), obj2String(dr("TRX_TYPE")), BankID2BankCode(obj2String(dr("LET_O_CI_ID"))), obj2String(dr("LET_TRX_DATE")), obj2String(dr("LET_SERIAL_NO")), obj2String(dr("LET_TRX_TYPE")), "", strKey, strAmount)

                strSQL = subDataRow2InsertSql(dr.Table.TableName, dr)
            Else
                strSQL = subDataRow2UpdateSql(dr.Table.TableName, dr, PK, sWhere, sUpdateFields)
            End If
            ' On the update path, iInsert other than 0 or 1 skips the key, serial and MAC steps
            ' entirely.
            returnValue = objDAL.ExecNonQueryRecord(strSQL, False)
            If returnValue < 0 Then
                subWriteLog("ExecuteSQLCI_NOSERIAL_REPLY_Gateway2CITAD False:", strSQL)
                Return -1
            End If
            If iInsert = 1 Then
                strMacMessage = objCom.fcnMakeMessage(obj2String(dr("MSG_KEY")), objDAL)

                strMacMessage = strMacMessage & obj2String(dr("TRX_STATUS")) & obj2String(dr("PROCESS")) & obj2String(dr("APPR_IN_ID")) & obj2String(dr("APPR_IN_TIME"))

                strMACKey = fcnCreateMAC(strMacMessage)

                strSQL = "UPDATE TBLLETTER_MSGX SET MAC = '" & Replace(strMACKey, "'", "''") & "' WHERE MSG_KEY = '" & Replace(obj2String(dr("MSG_KEY")), "'", "''") & "'"

                If objDAL.ExecNonQuery(strSQL, False) = False Then
                    subWriteLog("ExecuteSQLCI_NOSERIAL_REPLY_Gateway2CITAD 2", strSQL)
                    Return -1
                End If
            End If
        Catch ex As Exception
            subWriteLog("ExecuteSQLCI_NOSERIAL_REPLY_Gateway2CITAD Exception", returnValue, ex.Message)
            returnValue = -1
        End Try
        Return returnValue
    End Function
#Region "Logic Gateway to CITAD"
    ''' <summary>
    ''' Copies the day's gateway reply rows into TBLLETTER_MSGX. The source side (B) reads
    ''' TBLLETTERMSGX_GTW, is validated by ValidateReplyGW2CI and is written by ExecuteSQL_LETTER.
    ''' The target side (A) is validated by ValidateReplyCIfromGW and is written by
    ''' ExecuteSQLCI_NOSERIAL_REPLY_Gateway2CITAD.
    ''' </summary>
    Private Sub ReplyGateway2CITAD(ByVal objDALGW As DAL, ByVal objDAL As DAL)
        Dim tblName As String = "TBLLETTERMSGX_GTW"
        Dim PKB() As String = {"TRX_DATE_LET", "O_CI_CODE_LET", "SERIAL_NO_LET", "TRX_TYPE_LET"}
        ' Only rows for the current _TRX_DATE whose CHECK_CODE is still "00", the value set by
        ' ValidateReplyGWFromImport, are picked up.
        Dim strWhereB As String = " TRX_DATE = '" & Replace(_TRX_DATE, "'", "''") & "' AND CHECK_CODE = '00'  "
        Dim fncValidateCallFuncB As New fcnIsvalidate(AddressOf ValidateReplyGW2CI)
        ' The field names are listed in parallel with objValueFieldB: CHECK_CODE goes with "02"
        ' and RESPONSE_CODE goes with Nothing.
        Dim objFieldPrimaryB() As String = {"CHECK_CODE", "RESPONSE_CODE"}
        Dim objValueFieldB() As String = {"02", Nothing}

        Dim tblNameA As String = "TBLLETTER_MSGX"
        Dim PKA() As String = {"TRX_DATE", "O_CI_ID", "SERIAL_NO", "TRX_TYPE"}
        ' The A side is given no extra filter, and GTW_FLAG is listed in parallel with the value
        ' "0".
        Dim strWhereA As String = ""
        Dim fncValidateCallFuncA As New fcnIsvalidate(AddressOf ValidateReplyCIfromGW)
        Dim objFieldPrimaryA() As String = {"GTW_FLAG"}
        Dim objValueFieldA() As String = {"0"}

        'Luu dong vao bang trung gian
        Try
            ' objDAL is passed twice, once as the A-side connection and once as the final argument
            ' after the mapping type.
            DB2DB_LETTER(tblName, PKB, strWhereB, fncValidateCallFuncB, objFieldPrimaryB, objValueFieldB, objDALGW, AddressOf ExecuteSQL_LETTER, tblNameA, PKA, strWhereA, fncValidateCallFuncA, objFieldPrimaryA, objValueFieldA, objDAL, AddressOf ExecuteSQLCI_NOSERIAL_REPLY_Gateway2CITAD, _MapReplyGW2CITable, MapTable.MapType.A, objDAL)
        Catch ex As Exception
            subWriteLog("Gateway", "ReplyGateway2CITAD", ex.Message)
        Finally
            ' Runs after success and after a logged exception alike.
            GC.Collect()
        End Try
    End Sub

#End Region
End Class
