Imports System.IO
Imports Common.CommonUsing
Imports DBTools

Partial Public Class clsGWCITAD

#Region "Types"
    ''' <summary>
    ''' How the gateway exchanges data with the core: files in folders or rows in tables
    ''' (tblCI_PARA_GTW IMPORT_TYPE/EXPORT_TYPE "01" = files).
    ''' </summary>
    Public Enum ImportExportType
        FileBased
        TableBased
    End Enum

    ''' <summary>
    ''' Layout version of the exchanged data (tblCI_PARA_GTW IMPORT_STYLE/EXPORT_STYLE "00".."03").
    ''' </summary>
    Public Enum ImportExportStyle
        OldStyle
        NewStyle
        NewStyle21
        IBPS1
    End Enum

    ''' <summary>
    ''' Which layout fcnCheckLetterDataFormat checks: 0 the letter, 1 the reply.
    ''' </summary>
    Public Enum OriginMessage
        LetterGW = 0
        ReplyGW = 1
    End Enum

    ''' <summary>
    ''' Checks (and may rewrite) one row; returns False with the response code and message set.
    ''' </summary>
    Public Delegate Function fcnIsvalidate(ByVal dr As DataRow, ByRef rescode As String, ByRef sErrorMsg As String, ByVal objDALTable As DAL, ByVal objDALValidate As DAL) As Boolean

    ''' <summary>
    ''' Writes one row: iInsert 0 nothing, 1 insert, other values update. Returns the rows written,
    ''' -1 on failure.
    ''' </summary>
    Public Delegate Function ExecuteSQLDelegate(ByVal dr As DataRow, ByVal PK() As String, ByVal iInsert As Integer, ByVal sWhere As String, ByVal objDAL As DAL, ByVal sUpdateFields() As String) As Integer
#End Region

    ''' <summary>
    ''' Letter counterpart of fcnCreateResponseFile: appends [name][content][error] to
    ''' _PATH_LETTER_RESPONSE\trx date.log; bOverwrite starts that log anew.
    ''' </summary>
    Public Function fcnLetterCreateResponseFile(ByVal sTrx_date As String, ByVal bOverwrite As Boolean, ByVal strReFileName As String, _
                        ByVal strContent As String, ByVal strError As String) As Boolean
        Try
            Dim strDestinationPath As String = _PATH_LETTER_RESPONSE
            If strReFileName.Trim() = "" Then
                Return True
            End If
            If strDestinationPath Is Nothing OrElse strDestinationPath.Trim() = "" Then
                strDestinationPath = System.AppDomain.CurrentDomain.BaseDirectory.ToString() & "\gPATH_LETTER_RESPONSE_Default"
            End If
            If (Not Directory.Exists(strDestinationPath)) Then
                Directory.CreateDirectory(strDestinationPath)
            End If
            Using srSW As New StreamWriter(strDestinationPath + "\" + sTrx_date + ".log", Not bOverwrite)
                srSW.WriteLine("[" + strReFileName + "]" + "[" + strContent + "]" + "[" + strError + "]")
            End Using
            Return True
        Catch ex As Exception
            subWriteLog(New String() {"fcnLetterCreateResponseFile Exception", ex.Message})
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The letter (TBLLETTER_MSG) sent by sO_CI_ID on that date with that serial and type, or
    ''' Nothing.
    ''' </summary>
    Private Function CheckLetterExist2dr(ByVal sO_CI_ID As String, ByVal sTrx_Date As String, ByVal sSerialNo As String, ByVal sTrxType As String) As DataRow
        Dim objDAL As DBTools.DAL = Nothing
        Dim strKey() As String = {"O_CI_ID", "TRX_DATE", "SERIAL_NO", "TRX_TYPE"}
        Dim dtKey As New DataTable("TBLLETTER_MSG")
        Dim drLetter As DataRow
        Try
            For Each sCol As String In strKey
                dtKey.Columns.Add(sCol, GetType(String))
            Next
            ' The lookup goes through subCheckExistedData, which quotes the key values.
            Dim drKey As DataRow = dtKey.Rows.Add(sO_CI_ID.Trim, sTrx_Date.Trim, sSerialNo, sTrxType)
            subConnectDB(C_CICONFIGFILE, objDAL)
            drLetter = subCheckExistedData("TBLLETTER_MSG", drKey, strKey, objDAL, "")
            If Not objDAL Is Nothing Then objDAL.Dispose()
            Return drLetter
        Catch ex As Exception
            subWriteLog("Gateway", "CheckLetterExist2dr", ex.Message)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reply counterpart of ValidateLetterCIfromGW: bank codes become bank IDs, the letter the
    ''' reply answers must exist (1423), and a reply already held for that letter passes its
    ''' RESPONSE_CODE on.
    ''' </summary>
    Private Function ValidateReplyCIfromGW(ByVal dr As DataRow, ByRef rescode As String, ByRef sErrorMsg As String, ByVal objDALTable As DBTools.DAL, ByVal objDALValidate As DBTools.DAL) As Boolean
        Dim drLetter As DataRow
        Dim iMsg As String = ""
        Dim strExistedKey() As String = {"LET_O_CI_ID", "LET_TRX_DATE", "LET_SERIAL_NO", "LET_TRX_TYPE"}

        Dim sModule As String = "CI:[" & obj2String(dr("O_CI_ID")) & "] TRX_DATE: [" & obj2String(dr("TRX_DATE")) & "]LET_SERIAL_NO: [" & obj2String(dr("LET_SERIAL_NO")) & "] Error Field: "

        'Set Bank ID
        dr("O_CI_ID") = ConvertDBnullData(BankCode2BankID(obj2String(dr("O_CI_ID")), objDALTable))
        dr("R_CI_ID") = ConvertDBnullData(BankCode2BankID(obj2String(dr("R_CI_ID")), objDALTable))
        dr("LET_O_CI_ID") = ConvertDBnullData(BankCode2BankID(obj2String(dr("LET_O_CI_ID")), objDALTable))

        For Each iMsg In New String() {"O_CI_ID", "R_CI_ID", "LET_O_CI_ID"}
            If obj2String(dr(iMsg)) = "" Then
                rescode = "1XXX"
                sErrorMsg = sModule + iMsg
                Return False
            End If
        Next

        If obj2String(dr("CREATE_TIME")) = "" Then
            dr("CREATE_TIME") = System.DateTime.Now.ToString(C_DATETIMEFORMAT)
        End If

        dr("LETTER_CONTENT") = obj2String(dr("LETTER_CONTENT")).Replace(vbLf, "")

        drLetter = CheckLetterExist2dr(obj2String(dr("LET_O_CI_ID")), obj2String(dr("LET_TRX_DATE")), obj2String(dr("LET_SERIAL_NO")), obj2String(dr("LET_TRX_TYPE")))

        If drLetter Is Nothing Then
            rescode = "1423"
            iMsg = "LET_SERIAL_NO"
            sErrorMsg = sModule & "Không tìm thấy lệnh tra soát gốc " & iMsg & "[" & obj2String(dr(iMsg)) & "]"
            Return False
        End If

        dr("PROCESS") = "3"
        dr("TRX_STATUS") = "110000000000100"

        ' A reply keeps the direction of the letter it answers: 206001 -> 206002, else 106002.
        If obj2String(dr("LET_TRX_TYPE")).StartsWith("20") Then
            dr("TRX_TYPE") = "206002"
        Else
            dr("TRX_TYPE") = "106002"
        End If

        Dim drReply As DataRow = subCheckExistedData("TBLLETTER_MSGX", dr, strExistedKey, objDALTable, "")
        If Not drReply Is Nothing Then
            rescode = obj2String(drReply("RESPONSE_CODE"))
            dr("RESPONSE_CODE") = rescode
        End If

        Return True
    End Function

    ''' <summary>
    ''' Letter counterpart of ExecuteSQLCI_NOSERIAL_REPLY_CITAD2Gateway: on insert the letter gets
    ''' its key and serial, the gateway row learns them with the original payment's relation number
    ''' and amount, and the MAC of TBLLETTER_MSG is written after the insert.
    ''' </summary>
    Private Function ExecuteSQLCI_NOSERIAL_LETTER_CITAD2Gateway(ByVal dr As DataRow, ByVal PK As String(), ByVal iInsert As Integer, ByVal sWhere As String, ByVal objDAL As DAL, ByVal sUpdateFields() As String) As Integer
        Return ExecuteSQLCI_NOSERIAL_LETTER(dr, PK, iInsert, sWhere, objDAL, sUpdateFields, "ExecuteSQLCI_NOSERIAL_LETTER_CITAD2Gateway")
    End Function

    ''' <summary>
    ''' The writer that LetterGateway2CITAD passes to DB2DB_LETTER; same steps as the CITAD2Gateway
    ''' one.
    ''' </summary>
    Private Function ExecuteSQLCI_NOSERIAL_LETTER_Gateway2CITAD(ByVal dr As DataRow, ByVal PK As String(), ByVal iInsert As Integer, ByVal sWhere As String, ByVal objDAL As DAL, ByVal sUpdateFields() As String) As Integer
        Return ExecuteSQLCI_NOSERIAL_LETTER(dr, PK, iInsert, sWhere, objDAL, sUpdateFields, "ExecuteSQLCI_NOSERIAL_LETTER_Gateway2CITAD")
    End Function

    Private Function ExecuteSQLCI_NOSERIAL_LETTER(ByVal dr As DataRow, ByVal PK As String(), ByVal iInsert As Integer, ByVal sWhere As String, ByVal objDAL As DAL, ByVal sUpdateFields() As String, ByVal sName As String) As Integer
        Dim returnValue As Integer = 0
        Dim strSQL As String
        Dim strKey As String = ""
        Dim strAmount As String = ""
        Dim strMacMessage As String
        Dim strMACKey As String
        Dim drOrg As DataRow
        Try
            If iInsert = 0 Then
                Return 0
            ElseIf iInsert = 1 Then
                dr("MSG_KEY") = objCom.fcnCreateKeyLetter(fcnGetServiceCode(objDAL, dr("Trx_Type")).ToString.Trim.Substring(0, 2).Trim, Now.Year.ToString.Substring(2, 2).Trim, objDAL, False)   'Cap nhat key bat dau giao dich
                dr("SERIAL_NO") = objCom.fcnCreateSerialNoLetter(_TRX_DATE, objDAL, False) 'Cap nhat SERIAL_NO bat dau giao dich
                If obj2String(dr("MSG_KEY")).Trim = "" Or obj2String(dr("SERIAL_NO")).Trim = "" Then
                    subWriteLog(sName & " 1 MSG_KEY:", dr("MSG_KEY"), "SERIAL_NO : " & dr("SERIAL_NO"))
                    Return -1
                End If

                'paymentkey and amount of the original payment
                drOrg = Serial2dr(obj2String(dr("O_CI_ID_ORG")), obj2String(dr("TRX_DATE_ORG")), obj2String(dr("SERIAL_NO_ORG")), obj2String(dr("TRX_TYPE_ORG")))
                If Not drOrg Is Nothing Then
                    strKey = obj2String(drOrg("RELATION_NO"))
                    strAmount = obj2String(drOrg("AMOUNT"))
                End If

                subUpdateValue2GW("tbllettermsg_gtw", obj2String(dr("SERIAL_NO")), obj2String(dr("TRX_TYPE")), BankID2BankCode(obj2String(dr("O_CI_ID_ORG"))), obj2String(dr("TRX_DATE_ORG")), obj2String(dr("SERIAL_NO_ORG")), obj2String(dr("TRX_TYPE_ORG")), obj2String(dr("CREATE_TIME")), strKey, strAmount)

                strSQL = subDataRow2InsertSql(dr.Table.TableName, dr)
            Else
                strSQL = subDataRow2UpdateSql(dr.Table.TableName, dr, PK, sWhere, sUpdateFields)
            End If
            returnValue = objDAL.ExecNonQueryRecord(strSQL, False)
            If returnValue < 0 Then
                subWriteLog(sName & " False :", strSQL)
                Return -1
            End If
            If iInsert = 1 Then
                strMacMessage = objCom.fcnMakeMessage(obj2String(dr("MSG_KEY")), objDAL)

                strMacMessage = strMacMessage & obj2String(dr("TRX_STATUS")) & obj2String(dr("PROCESS")) & obj2String(dr("APPR_IN_ID")) & obj2String(dr("APPR_IN_TIME"))

                strMACKey = fcnCreateMAC(strMacMessage)

                dr("MAC") = strMACKey
                strSQL = subDataRow2UpdateSql("TBLLETTER_MSG", dr, New String() {"MSG_KEY"}, "", New String() {"MAC"})

                If objDAL.ExecNonQuery(strSQL, False) = False Then
                    subWriteLog(sName & " 2", strSQL)
                    Return -1
                End If
            End If
        Catch ex As Exception
            subWriteLog(sName & " Exception", returnValue, ex.Message)
            returnValue = -1
        End Try
        Return returnValue
    End Function

End Class
