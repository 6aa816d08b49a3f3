Imports System
Imports DBTools
Imports System.Data.SqlClient
Imports System.Text
Imports System.Data
Imports System.Security.Cryptography
Imports Common

Partial Public Class objCom
    ''' <summary>
    '''Y/c láº¥y cĂ c thĂ´ng Ä‘iáº¿p trong giao diá»‡n chĂ­nh
    ''' </summary>
    Public Shared Function fcnGetQueueData(ByVal i_strTrxDate As String, ByVal objDAL As DAL, ByRef iTotal As String) As DataTable
        Try
            Dim strSQLGet As String = "SELECT "
            ' Builds two queries over the message queue for one trade date: one counts the
            ' matching rows and one lists them. A row matches when PROCESS is 'F', or is 'P' with
            ' response code '????', and MSG_CONTENT is non-empty with no line feed. The list holds
            ' at most 200 rows, while iTotal receives the uncapped count. On any exception the
            ' method logs it and returns Nothing, and iTotal may then be left unset.
            If CommonUsing.DBType = "SQL" Then
                ' On SQL Server, TOP 200 caps the list. The Oracle branch below builds its own cap
                ' with rownum, because it replaces this select entirely.
                strSQLGet = strSQLGet & " TOP 200 "
            End If
            strSQLGet = strSQLGet & " Q.MSG_KEY AS MSG_KEY,Q.SERIAL_NO AS SERIAL_NO,Q.TRX_DATE AS TRX_DATE,Q.SD_TIME AS SD_TIME,Q.PROCESS AS PROCESS,Q.PRIORITY AS PRIORITY,"
            strSQLGet = strSQLGet & " Q.TRX_TYPE AS TRX_TYPE,Q.SQ AS SQ,Q.MSG_CONTENT AS MSG_CONTENT,SVRL.NAME_V AS TRX_TYPE_NAME,SVRL.NAME_E AS TRX_TYPE_NAME_EN,"
            strSQLGet = strSQLGet & " TBLCI_LIST.CI_CODE AS R_CI_CODE,"
            strSQLGet = strSQLGet & " TBLLISTRESPONSECODE.DESCRIPTION_V AS DESCRIPTION,0 AS No "
            Dim strFromTable As String = " FROM TBLMESSAGE_QUEUE Q "
            strFromTable = strFromTable & " LEFT JOIN TBLSERVICE_LIST SVRL ON Q.TRX_TYPE = SVRL.TRX_TYPE "
            strFromTable = strFromTable & " LEFT JOIN TBLCI_LIST ON Q.R_CI_ID = TBLCI_LIST.CI_ID "
            strFromTable = strFromTable & " LEFT JOIN TBLTRX_LOCK ON Q.MSG_KEY = TBLTRX_LOCK.MSG_KEY  "
            strFromTable = strFromTable & " LEFT JOIN TBLLISTRESPONSECODE ON Q.RESPONSE_CODE = TBLLISTRESPONSECODE.RESPONSE_CODE "

            ' The count query reuses the same FROM and joins as the list, so both see the same
            ' rows before the 200-row cap.
            Dim strSQLCount As String = "SELECT COUNT(*) as TOTAL "
            strSQLCount = strSQLCount & strFromTable

            strSQLGet = strSQLGet & strFromTable

            ' Only "SQL" and "ORA" add a WHERE clause and ordering. For any other DBType value,
            ' both queries run with no date or status filter.
            Select Case CommonUsing.DBType
                Case "SQL"
                    ' Doubling apostrophes lets the date sit inside a quoted literal. CHAR(10) is
                    ' the line feed, and content holding one is excluded. The list is ordered by
                    ' SQ ascending.
                    strSQLGet = strSQLGet & " WHERE Q.TRX_DATE = '" & Replace(i_strTrxDate, "'", "''") & "' AND (Q.PROCESS = 'F' OR (Q.PROCESS='P' AND Q.RESPONSE_CODE='????')) AND Q.MSG_CONTENT <> '' AND NOT (Q.MSG_CONTENT IS NULL) AND  NOT (Q.MSG_CONTENT LIKE '%'+ CHAR(10)+'%' ) ORDER BY Q.SQ ASC "
                    strSQLCount = strSQLCount & " WHERE Q.TRX_DATE = '" & Replace(i_strTrxDate, "'", "''") & "' AND (Q.PROCESS = 'F' OR (Q.PROCESS='P' AND Q.RESPONSE_CODE='????')) AND Q.MSG_CONTENT <> '' AND NOT (Q.MSG_CONTENT IS NULL) AND  NOT (Q.MSG_CONTENT LIKE '%'+ CHAR(10)+'%' ) "
                Case "ORA"
                    ' Oracle stores an empty string as NULL, so non-empty content is tested with
                    ' length(...) > 0 instead of <> ''. Only the count is finished here; the
                    ' Oracle list is built from the pieces that follow.
                    strSQLCount = strSQLCount & " WHERE Q.TRX_DATE = '" & Replace(i_strTrxDate, "'", "''") & "' AND (Q.PROCESS = 'F' OR (Q.PROCESS='P' AND Q.RESPONSE_CODE='????')) AND length(Q.MSG_CONTENT) > 0  AND NOT (Q.MSG_CONTENT IS NULL) AND  NOT (Q.MSG_CONTENT LIKE '%'|| CHR(10)||'%' )"

                    ' Bá» tá»‰ lá»‡ giao dá»‹ch cùng má»™t loại
                    Dim strSQLSubSelect As String = ""
                    Dim strSQLSubFrom As String = ""
                    strSQLSubSelect &= " select Q.MSG_KEY,Q.TRX_TYPE,Q.SERIAL_NO,Q.TRX_DATE,Q.SD_TIME,Q.PROCESS,Q.PRIORITY,Q.SQ ,Q.MSG_CONTENT "
                    strSQLSubSelect &= " , SVRL.NAME_V AS TRX_TYPE_NAME, SVRL.NAME_E AS TRX_TYPE_NAME_EN, TBLCI_LIST.CI_CODE AS R_CI_CODE, TBLLISTRESPONSECODE.DESCRIPTION_V AS DESCRIPTION, 0 AS No "
                    strSQLSubFrom &= " from TBLMESSAGE_QUEUE Q "
                    strSQLSubFrom &= " left join TBLSERVICE_LIST SVRL on Q.TRX_TYPE = SVRL.TRX_TYPE "
                    strSQLSubFrom &= " left join TBLCI_LIST on Q.R_CI_ID = TBLCI_LIST.CI_ID "
                    strSQLSubFrom &= " left join TBLTRX_LOCK on Q.MSG_KEY = TBLTRX_LOCK.MSG_KEY "
                    strSQLSubFrom &= " left join TBLLISTRESPONSECODE on Q.RESPONSE_CODE = TBLLISTRESPONSECODE.RESPONSE_CODE "
                    strSQLSubFrom &= " where Q.TRX_DATE = '" & Replace(i_strTrxDate, "'", "''") & "' AND (Q.PROCESS = 'F' OR (Q.PROCESS='P' AND Q.RESPONSE_CODE='????')) AND length(Q.MSG_CONTENT) > 0  AND NOT (Q.MSG_CONTENT IS NULL) AND  NOT (Q.MSG_CONTENT LIKE '%'|| CHR(10)||'%' ) "

                    ' The outer select names the same columns as the SQL Server list, so both
                    ' databases return the same shape. The PRIORITY_ORDER tag added in each branch
                    ' stays inside the subquery.
                    strSQLGet = "SELECT MSG_KEY,TRX_TYPE,SERIAL_NO,TRX_DATE,SD_TIME,PROCESS,PRIORITY,SQ ,MSG_CONTENT , TRX_TYPE_NAME, TRX_TYPE_NAME_EN,R_CI_CODE, DESCRIPTION, No FROM ( "
                    ' Nhá»¯ng giao dá»‹ch khĂ¡c 
                    strSQLGet &= strSQLSubSelect
                    strSQLGet &= " , 'A' AS PRIORITY_ORDER "
                    strSQLGet &= strSQLSubFrom
                    ' Branch 'A' takes every type outside the six listed in branches 'B' and 'C',
                    ' so each row falls in exactly one branch. A row with a NULL TRX_TYPE falls in
                    ' none of them, because NOT IN and IN are not true for NULL.
                    strSQLGet &= " and Q.TRX_TYPE NOT IN ('201001','205001','302007','302009','101001','105001') "
                    strSQLGet &= " UNION ALL "
                    ' Nhan tien, nhan TT 
                    strSQLGet &= strSQLSubSelect
                    strSQLGet &= " , 'B' AS PRIORITY_ORDER "
                    strSQLGet &= strSQLSubFrom
                    strSQLGet &= " and Q.TRX_TYPE IN ('201001','205001','302007','302009') "
                    ' Here rownum limits only this branch, to 200 rows, before the union. Branch
                    ' 'A' has no such limit of its own.
                    strSQLGet &= " and rownum <= 200 "
                    strSQLGet &= " UNION ALL "
                    ' Chuyen tien, chuyen TT
                    strSQLGet &= strSQLSubSelect
                    strSQLGet &= " , 'C' AS PRIORITY_ORDER "
                    strSQLGet &= strSQLSubFrom
                    strSQLGet &= " and Q.TRX_TYPE IN ('101001','105001') "
                    strSQLGet &= " and rownum <= 200 "
                    ' The inner ORDER BY puts 'A' rows first, then 'B', then 'C'. The outer rownum
                    ' <= 200 keeps the first 200 in that order, and only then are the kept rows
                    ' re-sorted by SQ.
                    strSQLGet &= " ORDER BY PRIORITY_ORDER "
                    strSQLGet &= " ) WHERE rownum <= 200 ORDER BY SQ ASC"  ' rownum = 200: tá»‰ lá»‡ giao dá»‹ch chuyá»ƒn tiá»n; Nhan tien, nhan TT, giao dich khac la 200/bang

            End Select

            Dim dtTemp As DataTable
            ' Connects only when needed, so an open connection supplied by the caller is reused.
            If Not objDAL.isConnected Then
                objDAL.Connect()
            End If
            dtTemp = objDAL.ExecQuery(strSQLCount, "tbl")
            ' COUNT(*) without GROUP BY always yields exactly one row, so Rows(0) exists.
            iTotal = dtTemp.Rows(0)("TOTAL").ToString

            Dim dtRETURN As DataTable = objDAL.ExecQuery(strSQLGet, "tbl")
            If dtRETURN.Rows.Count > 0 Then
                For i As Integer = 0 To dtRETURN.Rows.Count - 1
                    Dim row = dtRETURN.Rows(i)
                    ' When gOrder_Type is "01", No combines the row's position i with an offset
                    ' for its type group: 10000, 20000, or 1000 for all other types. Example: the
                    ' row at i = 2 with type 101001 gets 20002. Any other order type gives 1000 +
                    ' i for every row.
                    If gOrder_Type = "01" Then
                        Dim tempTrx_Type As String = row("TRX_TYPE").ToString
                        Select Case tempTrx_Type
                            Case "201001", "205001", "302007", "302009"
                                row("No") = i + 10000
                            Case "101001", "105001"
                                row("No") = i + 20000
                            Case Else  ' CĂ²n láº¡i lĂ  gdich khĂ¡c - Quá»‘c bá»™ + huỷ + chuyen goi - Ä‘Ă£ chá»n sáºµn trong select
                                row("No") = i + 1000
                        End Select
                    Else
                        row("No") = i + 1000
                    End If
                    Dim Trx_Year, Trx_Month, Trx_Day, Sq_Hh, Sq_Mm, Sq_Ss As String
                    ' TRX_DATE is read as four digits of year followed by two of month and two of
                    ' day. SQ must be at least 14 characters, with characters 8 to 13 taken as
                    ' hhmmss. Example: "xxxxxxxx093015" becomes "09:30:15". A shorter value
                    ' throws, and the whole call then returns Nothing.
                    Trx_Year = row("TRX_DATE").ToString.Substring(0, 4)
                    Trx_Month = row("TRX_DATE").ToString.Substring(4, 2)
                    Trx_Day = row("TRX_DATE").ToString.Substring(6, 2)
                    Sq_Hh = row("SQ").ToString.Substring(8, 2)
                    Sq_Mm = row("SQ").ToString.Substring(10, 2)
                    Sq_Ss = row("SQ").ToString.Substring(12, 2)
                    row("TRX_DATE") = Trx_Day & "/" & Trx_Month & "/" & Trx_Year
                    row("SQ") = Sq_Hh & ":" & Sq_Mm & ":" & Sq_Ss
                Next
            End If
            ' The columns are removed only after the loop, because the loop still reads them. The
            ' returned table keeps MSG_KEY, SERIAL_NO, TRX_TYPE, SQ, MSG_CONTENT, TRX_TYPE_NAME,
            ' TRX_TYPE_NAME_EN, R_CI_CODE and No.
            dtRETURN.Columns.Remove("SD_TIME")
            dtRETURN.Columns.Remove("PROCESS")
            dtRETURN.Columns.Remove("PRIORITY")
            dtRETURN.Columns.Remove("TRX_DATE")
            dtRETURN.Columns.Remove("DESCRIPTION")
            Return dtRETURN
        Catch ex As Exception
            CommonUsing.subWriteLog(New String() {"objCom.fcnGetQueueData", ex.Message})
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Y/c lĂ´ láº¥y thĂ´ng tin ra Ä‘á»ƒ hiá»ƒn thá»‹ ra tab ÄĂ£ xá»­ lĂ½
    ''' </summary>
    Public Shared Function fcnGetMsgSent(ByVal sTrx_Date As String, ByVal objDAL As DAL) As DataTable
        ' Lists every queue row of the given date whose PROCESS is 'P' or 'R', newest SD_TIME
        ' first, with no row cap. On any exception it logs and returns Nothing.
        Try
            Dim strSQLGet As String = ""

            strSQLGet = ""
            strSQLGet = strSQLGet & "SELECT "
            strSQLGet = strSQLGet & " Q.MSG_KEY AS MSG_KEY,"
            strSQLGet = strSQLGet & " Q.SERIAL_NO AS SERIAL_NO,"
            strSQLGet = strSQLGet & " Q.TRX_DATE AS TRX_DATE, "
            strSQLGet = strSQLGet & " Q.SD_TIME AS SD_TIME,"
            strSQLGet = strSQLGet & " Q.PROCESS AS PROCESS, "
            strSQLGet = strSQLGet & " Q.PRIORITY AS PRIORITY, "
            strSQLGet = strSQLGet & " Q.TRX_TYPE AS TRX_TYPE, "
            strSQLGet = strSQLGet & " Q.SQ AS SQ, "

            strSQLGet = strSQLGet & " SVRL.NAME_V AS TRX_TYPE_NAME, "
            strSQLGet = strSQLGet & " SVRL.NAME_E AS TRX_TYPE_NAME_EN, "
            strSQLGet = strSQLGet & " TBLCI_LIST.CI_CODE AS R_CI_CODE,"
            If CommonUsing.DBType = "SQL" Then
                ' SQL Server joins the response code and its description with +, so a missing
                ' description normally makes the whole value NULL. Oracle's || treats NULL as
                ' empty, giving just "code:".
                strSQLGet = strSQLGet & " Q.RESPONSE_CODE +':'+ TBLLISTRESPONSECODE.DESCRIPTION_V AS DESCRIPTION, "
                strSQLGet = strSQLGet & " Q.RESPONSE_CODE +':'+ TBLLISTRESPONSECODE.DESCRIPTION_E AS DESCRIPTION_EN, "
            Else
                strSQLGet = strSQLGet & " Q.RESPONSE_CODE ||':'|| TBLLISTRESPONSECODE.DESCRIPTION_V AS DESCRIPTION, "
                strSQLGet = strSQLGet & " Q.RESPONSE_CODE ||':'|| TBLLISTRESPONSECODE.DESCRIPTION_E AS DESCRIPTION_EN, "
            End If
            strSQLGet = strSQLGet & " 0 AS NO "

            strSQLGet = strSQLGet & " FROM TBLMESSAGE_QUEUE Q "
            strSQLGet = strSQLGet & " LEFT JOIN TBLSERVICE_LIST SVRL ON Q.TRX_TYPE = SVRL.TRX_TYPE "
            strSQLGet = strSQLGet & " LEFT JOIN TBLCI_LIST ON Q.R_CI_ID = TBLCI_LIST.CI_ID "
            strSQLGet = strSQLGet & " LEFT JOIN TBLLISTRESPONSECODE ON Q.RESPONSE_CODE = TBLLISTRESPONSECODE.RESPONSE_CODE "
            strSQLGet = strSQLGet & " WHERE Q.TRX_DATE='" & Replace(sTrx_Date, "'", "''") & "' AND (Q.PROCESS='P' OR Q.PROCESS='R') ORDER BY Q.SD_TIME DESC"

            If Not objDAL.isConnected Then
                objDAL.Connect()
            End If
            Dim dt As DataTable = objDAL.ExecQuery(strSQLGet, "tbl")

            If dt.Rows.Count > 0 Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    ' NO is set to the 0-based position in SD_TIME-descending order.
                    dt.Rows(i)("NO") = i
                    Dim Hour, minute, second As String

                    ' SQ and SD_TIME are cut from characters 8 to 13 into hh:mm:ss, as in the
                    ' queue list. SD_TIME is converted only when it is not DBNull, so unsent rows
                    ' keep a null there.
                    Hour = dt.Rows(i)("SQ").ToString.Substring(8, 2)
                    minute = dt.Rows(i)("SQ").ToString.Substring(10, 2)
                    second = dt.Rows(i)("SQ").ToString.Substring(12, 2)
                    dt.Rows(i)("SQ") = Hour & ":" & minute & ":" & second
                    If dt.Rows(i)("SD_TIME") IsNot DBNull.Value Then
                        Hour = dt.Rows(i)("SD_TIME").ToString.Substring(8, 2)
                        minute = dt.Rows(i)("SD_TIME").ToString.Substring(10, 2)
                        second = dt.Rows(i)("SD_TIME").ToString.Substring(12, 2)
                        dt.Rows(i)("SD_TIME") = Hour & ":" & minute & ":" & second
                    End If
                Next
            End If

            ' SD_TIME stays in this result, unlike the queue list, because it is shown here as the
            ' time the message was sent.
            dt.Columns.Remove("PROCESS")
            dt.Columns.Remove("PRIORITY")
            dt.Columns.Remove("TRX_DATE")
            Return dt

        Catch ex As Exception
            CommonUsing.subWriteLog(New String() {"objCom.fcnGetMsgSent", ex.Message})
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Looks up the RESPONSE_CODE of the first queue row that matches both the key and the type. It
    ''' hands that code to subGetResCodeDescription, which fills Desc and Desc_EN. With no matching
    ''' row, both are set to empty. An exception is only logged, and Desc and Desc_EN then keep
    ''' whatever the caller passed in.
    ''' </summary>
    Public Shared Sub subGetDescription_of_ResponseCode(ByVal i_strMsgKey As String, ByVal i_strTRX_TYPE As String, ByRef Desc As String, ByRef Desc_EN As String, ByVal objDAL As DAL)

        Dim dtRETURNNEW As DataTable
        Dim strQueryDT As String
        Dim strResponseCode As String
        strQueryDT = "SELECT Q.RESPONSE_CODE " & _
            " FROM TBLMESSAGE_QUEUE Q " & _
            " WHERE Q.MSG_KEY = '" & Replace(i_strMsgKey, "'", "''") & "' AND TRX_TYPE = '" & Replace(i_strTRX_TYPE, "'", "''") & "'"
        Try
            If Not objDAL.isConnected Then
                objDAL.Connect()
            End If
            dtRETURNNEW = objDAL.ExecQuery(strQueryDT, "tbl")
            If dtRETURNNEW.Rows.Count > 0 Then
                ' A NULL response code reaches subGetResCodeDescription as an empty string,
                ' because DBNull.ToString returns "".
                strResponseCode = dtRETURNNEW.Rows(0).Item(0).ToString
                subGetResCodeDescription(strResponseCode, Desc, Desc_EN)
                dtRETURNNEW.Dispose()
            Else
                Desc = ""
                Desc_EN = ""
            End If

        Catch ex As Exception
            CommonUsing.subWriteLog(New String() {"subGetDescription of ResponseCode Exception", ex.Message})
        End Try

    End Sub
    ''' <summary>
    ''' Returns the SD_TIME of the matching queue row as hh:mm:ss. It returns an empty string when
    ''' there is no row or the value is NULL or empty. There is no Try, so a value shorter than 14
    ''' characters, or a query failure, throws to the caller.
    ''' </summary>
    Public Shared Function fcnGetSD_TIME(ByVal sMSG_KEY As String, ByVal sTRX_TYPE As String, ByVal objDAL As DAL) As String
        Dim sSD_TIME As String = ""
        Dim strQueryString As String = "SELECT SD_TIME FROM TBLMESSAGE_QUEUE WHERE MSG_KEY  = '" & Replace(sMSG_KEY, "'", "''") & "' AND TRX_TYPE = '" & Replace(sTRX_TYPE, "'", "''") & "'"
        Dim dtTemp As DataTable
        Dim sYear, sMonth, sDay, sHH, sMM, sSS As String
        dtTemp = objDAL.ExecQuery(strQueryString, "tbl")
        If dtTemp.Rows.Count > 0 Then
            If Not dtTemp.Rows(0).IsNull(0) Then
                If dtTemp.Rows(0)(0).ToString <> "" Then
                    sYear = dtTemp.Rows(0)("SD_TIME").ToString.Substring(0, 4)
                    sMonth = dtTemp.Rows(0)("SD_TIME").ToString.Substring(4, 2)
                    sDay = dtTemp.Rows(0)("SD_TIME").ToString.Substring(6, 2)
                    sHH = dtTemp.Rows(0)("SD_TIME").ToString.Substring(8, 2)
                    sMM = dtTemp.Rows(0)("SD_TIME").ToString.Substring(10, 2)
                    sSS = dtTemp.Rows(0)("SD_TIME").ToString.Substring(12, 2)
                    sSD_TIME = sHH & ":" & sMM & ":" & sSS
                End If
            End If
            dtTemp.Dispose()
            dtTemp = Nothing
        End If
        Return sSD_TIME

    End Function

    ''' <summary>
    ''' Encodes the text as UTF-16 little-endian, hashes it with SHA-1, and returns the 20-byte hash
    ''' as a 28-character Base64 string. Both sides must use the same text encoding to get a
    ''' matching value.
    ''' </summary>
    Public Shared Function fcnCreateMAC(ByVal sContentMsg As String) As String
        Dim ByteSourceText As Byte()
        Dim ByteHash As Byte()
        Dim objEncode As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
        ByteSourceText = objEncode.GetBytes(sContentMsg)
        Dim Md5 As SHA1CryptoServiceProvider = New SHA1CryptoServiceProvider
        ByteHash = Md5.ComputeHash(ByteSourceText)
        'Encode chuá»—i thĂ nh 64 bit tráº£ vá»
        Return Convert.ToBase64String(ByteHash)
    End Function

    ''' <summary>
    ''' Returns VALUE from the first tblENV_CONTROL row with the given TYPE. When no row matches,
    ''' Rows(0) throws; the exception is logged and an empty string is returned.
    ''' </summary>
    Public Shared Function fcnGetENVControl(ByVal strType As String, ByVal objDAL As DAL) As String
        Dim sValue As String = ""
        Dim dt As DataTable
        Dim strSQL As String
        Try
            strSQL = "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE='" & Replace(strType, "'", "''") & "'"
            dt = objDAL.ExecQuery(strSQL, "tbl")
            If Not (dt Is Nothing) Then
                sValue = dt.Rows(0)(0).ToString
                dt.Dispose()
            Else
                sValue = ""
            End If
        Catch ex As Exception
            CommonUsing.subWriteLog(New String() {"objCom.fcnGetENVControl", ex.Message})
            GC.Collect()
        End Try
        Return sValue
    End Function

    ''' <summary>
    ''' Left-pads the trimmed text with zeros up to iLength characters, and keeps longer text whole.
    ''' Example: "12" with length 5 gives "00012". Unlike fcnInsertSpace, it counts characters, not
    ''' bytes. On an exception, such as a Nothing input, it returns an empty string.
    ''' </summary>
    Public Shared Function fcnInsertZero(ByVal sOriginal As String, ByVal iLength As Integer) As String
        Dim j As Integer
        Dim sTemp As String
        Try
            sTemp = sOriginal.Trim

            If sTemp.Length < iLength Then
                For j = 1 To iLength - sTemp.Length
                    sTemp = "0" & sTemp
                Next
            End If
        Catch ex As Exception
            CommonUsing.subWriteLog(New String() {"objCom.fcnInsertSpace", ex.Message})
            sTemp = ""
        Finally
            GC.Collect()
        End Try

        Return sTemp
    End Function
    ''' <summary>
    ''' Right-pads the trimmed text with spaces so that its UTF-8 byte count reaches iLength.
    ''' Example: "AB" with length 5 gets three spaces. Math.Max stops a negative pad from throwing,
    ''' so text longer than the field comes back trimmed but not cut.
    ''' </summary>
    Public Shared Function fcnInsertSpace(ByVal sOriginal As String, ByVal iLength As Integer) As String
        Dim iByteCount As Integer
        iByteCount = Text.Encoding.UTF8.GetByteCount(sOriginal.Trim) ' Chuyen sang kieu ma hoa UTF8
        Dim RightStr As String = ""
        Return sOriginal.Trim & RightStr.PadRight(Math.Max(0, iLength - iByteCount), " "c)
    End Function

    ''' <summary>
    ''' Builds a message from the transaction row for sMSG_KEY, using the layout rows whose HL value
    ''' is above zero, in HL order. It returns an empty string when the transaction or the layout is
    ''' missing. Padding goes through fcnInsertSpace and fcnInsertZero, so an over-long value is
    ''' kept rather than throwing. Errors are logged and rethrown as a plain Exception carrying only
    ''' the message.
    ''' </summary>
    Public Shared Function fcnMakeMessageMLNS(ByVal sMSG_KEY As String, ByVal objDAL As DAL) As String
        Dim sResult As String = ""

        Try

            Dim dtRETURN As DataTable
            Dim drTrx As DataRow
            Dim strSql As String
            Dim iHeaderLength As Integer
            Dim i As Integer
            Dim sFieldCode As String
            Dim sFieldType As String
            Dim sMoneyField As String
            Dim sValue As String

            drTrx = fcnGetDataTrx(sMSG_KEY, objDAL) ' Láº¥y thĂ´ng tin cá»§a gdich
            If drTrx Is Nothing Then
                Return ""
            End If


            Dim sBankID, sSystemCode, sTAD As String
            ' The bank, system and terminal identifiers are read once from the shared globals
            ' before the loop.
            sBankID = gBANK_ID
            sSystemCode = gSYSTEM_CODE
            sTAD = gTAD_ID
            sFieldCode = ""
            sFieldType = ""
            sMoneyField = ""
            sValue = ""
            iHeaderLength = 0
            '--LĂ¢y header thĂ´ng Ä‘iệp mlns-------------------------

            dtRETURN = New DataTable
            ' The HL column both selects the header fields and orders them. Rows where HL is zero
            ' or NULL are left out by > 0.
            strSql = "SELECT FIELD_CODE,FIELD_TYPE,FIELD_SIZE,MONEYFIELD FROM TBLTRANSACTIONMESSAGEFORMAT WHERE (HL > 0) ORDER BY HL "
            dtRETURN = objDAL.ExecQuery(strSql, "tbl")
            If dtRETURN.Rows.Count <= 0 Then
                fcnMakeMessageMLNS = ""
                Exit Function
            End If

            If dtRETURN.Rows.Count <= 0 Then
                fcnMakeMessageMLNS = ""
                Exit Function
            End If
            For i = 0 To dtRETURN.Rows.Count - 1
                If IsDBNull(dtRETURN.Rows(i)("FIELD_CODE")) Then
                    sFieldCode = ""
                Else
                    sFieldCode = dtRETURN.Rows(i)("FIELD_CODE").ToString
                End If
                If IsDBNull(dtRETURN.Rows(i)("FIELD_TYPE")) Then
                    sFieldType = ""
                Else
                    sFieldType = dtRETURN.Rows(i)("FIELD_TYPE").ToString
                End If

                If IsDBNull(dtRETURN.Rows(i)("MONEYFIELD")) Then
                    sMoneyField = ""
                Else
                    sMoneyField = dtRETURN.Rows(i)("MONEYFIELD").ToString
                End If

                If IsDBNull(dtRETURN.Rows(i)("FIELD_SIZE")) Then
                    iHeaderLength = 0
                Else
                    iHeaderLength = Convert.ToInt32(dtRETURN.Rows(i)("FIELD_SIZE").ToString)
                End If

                ' Most field codes are compared after trimming and upper-casing, so layout rows
                ' with stray case or spaces still match.
                If sFieldCode.ToString.Trim.ToUpper = "SYSTEM_CODE" Then
                    sResult = sResult & fcnInsertSpace(sSystemCode.ToString(), iHeaderLength)

                ElseIf sFieldCode.ToString.Trim.ToUpper = "TAD_ID" Then
                    sResult = sResult & fcnInsertSpace(sTAD.ToString.Trim(), iHeaderLength)

                ElseIf sFieldCode.ToString.Trim.ToUpper = "RESPOND_TIME" Then '' nháº­n nullthĂ¬ tráº£ nullkhĂ´ng ná»•

                    sResult = sResult & fcnInsertSpace("", iHeaderLength)

                ElseIf sFieldCode.ToString.Trim.ToUpper = "PROCESS_TIME" Then '' nháº­n nullthĂ¬ tráº£ nullkhĂ´ng ná»•

                    sResult = sResult & fcnInsertSpace("", iHeaderLength)

                ElseIf sFieldCode.ToString.Trim.ToUpper = "O_RPC_ID" Then '' nháº­n nullthĂ¬ tráº£ nullkhĂ´ng ná»•

                    sResult = sResult & fcnInsertSpace("", iHeaderLength)

                ElseIf sFieldCode.ToString = "R_RPC_ID" Then '' nháº­n nullthĂ¬ tráº£ nullkhĂ´ng ná»•

                    sResult = sResult & fcnInsertSpace("", iHeaderLength)

                ElseIf sFieldCode.ToString.ToUpper() = "TRX_DATE" Then
                    ' Only the first eight characters of TRX_DATE are used. A shorter stored value
                    ' makes Substring throw, which ends the whole build.
                    sResult = sResult & fcnInsertSpace(drTrx("TRX_DATE").ToString.Substring(0, 8).ToString(), iHeaderLength)

                ElseIf sFieldCode.ToString.Trim.ToUpper = "TRX_TIME" Then

                    sResult = sResult & fcnInsertSpace(drTrx("TRX_DATE").ToString(), iHeaderLength)

                ElseIf sFieldCode.ToString.Trim.ToUpper = "TRX_TYPE" Then

                    ' TRX_TYPE is written as the fixed six characters "501001", and FIELD_SIZE is
                    ' not applied. The transaction's own type goes out through TRX_TYPE_ORG
                    ' instead.
                    sResult = sResult & "501001"

                ElseIf sFieldCode.ToString.Trim.ToUpper = "TRX_TYPE_ORG" Then

                    sResult = sResult & fcnInsertSpace(drTrx("TRX_TYPE").ToString, iHeaderLength)

                Else 'DATA

                    ' Every other field code must be a column of the transaction row, or the
                    ' lookup throws. Money fields are multiplied by 100 and truncated, so 12.345
                    ' becomes "1234", and an empty value becomes "0". A NULL column becomes an
                    ' empty value and is padded like any other.
                    If Not IsDBNull(drTrx(sFieldCode)) Then
                        If sMoneyField.Trim.ToUpper = "T" Then
                            If drTrx(sFieldCode).ToString = "" Then
                                sValue = "0"
                            Else
                                sValue = Convert.ToString(Decimal.Truncate(Convert.ToDecimal(drTrx(sFieldCode)) * 100D))
                            End If
                        Else
                            sValue = drTrx(sFieldCode).ToString
                        End If
                    Else
                        sValue = ""
                    End If

                    ' A type of "N" is zero-filled on the left to FIELD_SIZE characters. Every
                    ' other type is space-filled on the right by UTF-8 byte count.
                    If Not sFieldType.ToString = "N" Then
                        sResult = sResult & fcnInsertSpace(sValue.ToString(), iHeaderLength)
                    Else
                        sResult = sResult & fcnInsertZero(sValue.ToString(), iHeaderLength)
                    End If

                End If
            Next

            Return sResult
        Catch ex As Exception

            CommonUsing.subWriteLog(New String() {"fcnMakeMessageMLNS Exception", ex.Message})
            ' Only the message text passes on to the caller; the inner exception and its stack
            ' trace are not kept.
            Throw New Exception(ex.Message)

        Finally

            GC.Collect()

        End Try

    End Function


End Class
