' Generates date- and year-scoped serial numbers and message keys. Each generator reads the
' current maximum from a counter table, then inserts the next value, moving to a higher number
' until an insert succeeds. The SQL text uses ISNULL when Common.CommonUsing.DBType is "SQL" and
' DECODE otherwise, single quotes in inputs are doubled, and every insert passes the caller's
' commit flag to the supplied DAL. Serial numbers and Relation B values share TBLGEN, letter
' serials use TBLGEN_LETTER, and message keys use one of three key tables chosen by service code
' and direction. fcnIsHighService separately classifies a service code by its category.
Imports DBTools
Imports Common.CommonUsing
Imports System.Data

Partial Public Class objCom

    ''' <summary>
    ''' Check service code is high service(3LS)
    ''' </summary>
    Public Shared Function fcnIsHighService(ByVal strServ_Code As String, ByVal objDAL As DAL) As Boolean
        ' Returns True only when the code's CAT_ID is "2". If no table comes back, the function
        ' falls through to its end and returns False. An empty table makes Rows(0) throw, which is
        ' logged and also ends in False.
        Try
            Dim sSql As String = "SELECT CAT_ID FROM TBLSERVICE_LIST WHERE SERV_CODE='" & Replace(strServ_Code, "'", "''") & "'"
            Dim dt As DataTable = objDAL.ExecQuery(sSql, "tbl")
            If Not dt Is Nothing Then
                Return dt.Rows(0).Item(0).ToString.Trim = "2"
            End If
        Catch ex As Exception
            subWriteLog("objCom.fcnIsHighService", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Đánh số hiệu giao dịch trong ngày
    ''' Theo sTRX_DATE (yyyyMMdd): ngày tham chiếu 
    ''' </summary>
    ''' <param name="objDAL">DataAccessLayer</param>
    ''' <param name="flagCommit">True: Commit là nhảy số tiếp tục. False: Commit đồng thời với commit giao dịch gốc</param>
    ''' <returns>return number as string   </returns>
    Public Shared Function fcnCreateSerialNo(ByVal sTRX_DATE As String, ByVal objDAL As DAL, Optional ByVal flagCommit As Boolean = True) As String
        Dim flagOK As Boolean = False
        Dim tbl As DataTable
        Dim currFound As Integer
        Dim strExe As String
        Dim strSql As String
        Dim i As Integer
        Dim strSerial As String = "10000001"
        Try
            ' Any DBType other than "SQL" gets the DECODE form. Both forms turn a date with no
            ' rows into 0, so the first serial of a date is 1.
            If Common.CommonUsing.DBType = "SQL" Then
                strSql = "SELECT " & "ISNULL(MAX(TRX_SERIAL),0)" & " as TRX_SERIAL FROM TBLGEN WHERE TRX_DATE = '" & Replace(sTRX_DATE, "'", "''") & "'"
            Else
                strSql = "SELECT " & "DECODE(MAX(TRX_SERIAL),null,0 ,MAX(TRX_SERIAL)) " & " as TRX_SERIAL FROM TBLGEN WHERE TRX_DATE = '" & Replace(sTRX_DATE, "'", "''") & "'"
            End If
            tbl = objDAL.ExecQuery(strSql, "tbl")
            If tbl.Rows.Count > 0 Then
                ' The maximum is read only once, before inserting. If a row with the next value
                ' already exists, the insert loop below steps past it.
                currFound = Convert.ToInt64(tbl.Rows(0).Item("TRX_SERIAL").ToString)
                tbl.Dispose()
            Else
                currFound = 0
            End If

            ' A failed insert is taken to mean the number is already reserved, so the next number
            ' is tried. After 100 failed attempts an exception is thrown.
            While Not flagOK
                currFound = currFound + 1
                i = i + 1
                strExe = "INSERT INTO tblGEN(TRX_DATE,TRX_SERIAL,RELATION_B) VALUES('" & Replace(sTRX_DATE, "'", "''") & "','" & currFound.ToString & "','0')"
                flagOK = objDAL.ExecNonQuery(strExe, flagCommit)
                If i = 100 Then
                    subWriteLog("fcnCreateSerialNo fail", strExe)
                    Throw New Exception("fcnCreateSerialNo fail")
                End If
            End While
            ' Builds the serial by right-filling a leading "1" with zeros up to the counter's
            ' width. For 42 that is "100000" & "42" = "10000042", and for 1 it is "10000001". An
            ' eight-digit counter yields nine characters. A longer counter gives PadRight a
            ' negative width, which throws and is then logged and rethrown.
            strSerial = "1".PadRight(8 - currFound.ToString.Length, "0") & currFound.ToString
            Return strSerial
        Catch ex As Exception
            ' The log shows strSerial, which is still its initial default at any point where this
            ' catch can be reached, not the number being attempted. The exception is then rethrown
            ' to the caller.
            subWriteLog("objCom.fcnCreateSerialNo Exception", strSerial, ex.Message)
            Throw
        Finally
            ' Runs a full garbage collection on every call, whether the method returns or throws.
            GC.Collect()
        End Try
    End Function
    ''' <summary>
    ''' Chuyen di
    ''' </summary>
    ''' <param name="sTRX_DATE">ngày giao dịch</param>
    ''' <param name="objDAL">Doi tuong thao tac DB</param>
    ''' <param name="flagCommit">kiem tra de commit</param>
    ''' <returns>So giao dich letter</returns>
    Public Shared Function fcnCreateSerialNoLetter(ByVal sTRX_DATE As String, ByVal objDAL As DAL, Optional ByVal flagCommit As Boolean = True) As String
        Dim flagOK As Boolean = False
        Dim tbl As DataTable
        Dim currFound As Integer
        Dim strExe As String
        Dim strSql As String
        Dim i As Integer
        ' This default is nine characters, but it only ever reaches the log. The returned serial
        ' uses the same formula as fcnCreateSerialNo, so it is eight characters for counters up to
        ' seven digits.
        Dim strSerial As String = "100000001"
        Try
            If Common.CommonUsing.DBType = "SQL" Then
                strSql = "SELECT " & "ISNULL(MAX(TRX_SERIAL),0)" & " as TRX_SERIAL FROM TBLGEN_LETTER WHERE TRX_DATE = '" & Replace(sTRX_DATE, "'", "''") & "'"
            Else
                strSql = "SELECT " & "DECODE(MAX(TRX_SERIAL),null,0 ,MAX(TRX_SERIAL))" & " as TRX_SERIAL FROM TBLGEN_LETTER WHERE TRX_DATE = '" & Replace(sTRX_DATE, "'", "''") & "'"
            End If
            tbl = objDAL.ExecQuery(strSql, "tbl")
            If tbl.Rows.Count > 0 Then
                currFound = Convert.ToInt64(tbl.Rows(0).Item("TRX_SERIAL").ToString)
                tbl.Dispose()
            Else
                currFound = 0
            End If

            ' Same retry pattern as fcnCreateSerialNo, but against TBLGEN_LETTER, so letter
            ' serials for a date are numbered independently of TBLGEN.
            While Not flagOK
                currFound = currFound + 1
                i = i + 1
                strExe = "INSERT INTO TBLGEN_LETTER(TRX_DATE,TRX_SERIAL,RELATION_B) VALUES('" & Replace(sTRX_DATE, "'", "''") & "','" & currFound.ToString & "','0')"
                flagOK = objDAL.ExecNonQuery(strExe, flagCommit)
                If i = 100 Then
                    subWriteLog("fcnCreateSerialNoLetter false", strExe)
                    Throw New Exception("fcnCreateSerialNoLetter fail")
                End If
            End While
            strSerial = "1".PadRight(8 - currFound.ToString.Length, "0") & currFound.ToString
            Return strSerial
        Catch ex As Exception
            subWriteLog("fcnCreateSerialNoLetter Exception", strSerial, ex.Message)
            Throw
        Finally
            GC.Collect()
        End Try
    End Function


    ''' <summary>
    ''' Đánh số hiệu msg
    ''' Theo sYear (cố định theo 4 số năm)
    ''' </summary>
    ''' <param name="objDAL">DataAccessLayer</param>
    ''' <param name="flagCommit">True: Commit là nhảy số tiếp tục. False: Commit đồng thời với commit giao dịch gốc</param>
    ''' <returns>return detail with format CCIIYDDDDDDDD</returns>
    Public Shared Function fcnCreateKey(ByVal sIO As String, ByVal sSERV_CODE As String, ByVal sYear As String, ByVal objDAL As DAL, Optional ByVal flagCommit As Boolean = True) As String
        Dim flagOK As Boolean = False
        Dim tbl As DataTable
        Dim sKeyCurrent As String = ""
        Dim currFound As Integer = 0
        Dim sKey_PadRight As String = ""
        Dim strExe As String
        Dim strSql As String
        Dim i, j As Integer
        Dim tb_Name As String
        ' Takes the second character of sYear. This runs before the Try, so a year shorter than
        ' two characters throws without being logged.
        Dim lastDigitYear As String = sYear.Substring(1, 1) 'Mỗi servicecode 1 tháng lấy cuối năm 
        Try
            '20180227 - tach tbl IBPS_GenKey
            If sSERV_CODE.ToUpper.Trim = "HM" _
           Or sSERV_CODE.ToUpper.Trim = "HS" _
           Or sSERV_CODE.ToUpper.Trim = "LM" _
           Or sSERV_CODE.ToUpper.Trim = "LS" Then
                'Kiem tra loai thanh toan Ngay/letter 
                tb_Name = " tblgenkey_letter "
            Else
                ' For service codes other than HM, HS, LM and LS (compared trimmed and
                ' upper-cased), direction is cut to its upper-cased first letter. "I" selects
                ' tblgenkey_new and any other letter selects tblgenkey. For the four letter codes,
                ' sIO stays exactly as passed and is copied whole into the key. An empty sIO makes
                ' Substring throw, which is logged and rethrown.
                sIO = sIO.ToUpper.Substring(0, 1)
                If sIO = "I" Then
                    tb_Name = " tblgenkey_new "
                Else
                    tb_Name = " tblgenkey "
                End If
            End If

            ' The table names carry leading and trailing spaces so they can be spliced directly
            ' into both the SELECT and the INSERT text.
            If Common.CommonUsing.DBType = "SQL" Then
                strSql = "SELECT " & "ISNULL(MAX(CURRENTKEY),0)" & " as CURRENTKEY FROM " & tb_Name & " WHERE SERV_CODE='" & Replace(sSERV_CODE, "'", "''") & "' AND CURRENYEAR='" & Replace(sYear, "'", "''") & "'"
            Else
                strSql = "SELECT " & "DECODE( MAX(CURRENTKEY),null,0 ,MAX(CURRENTKEY)) " & " as CURRENTKEY FROM " & tb_Name & " WHERE SERV_CODE='" & Replace(sSERV_CODE, "'", "''") & "' AND CURRENYEAR='" & Replace(sYear, "'", "''") & "'"
            End If
            tbl = objDAL.ExecQuery(strSql, "tbl")
            If tbl.Rows.Count > 0 Then
                ' The maximum is taken per service code and year value, so each code starts again
                ' at 1 under a new year.
                currFound = Convert.ToInt64(tbl.Rows(0).Item("CURRENTKEY").ToString)
                tbl.Dispose()
            Else
                currFound = 0
            End If

            ' Allows up to 1000 insert attempts here, against 100 in the other generators. On
            ' reaching the limit it throws an exception.
            While Not flagOK
                currFound = currFound + 1
                i = i + 1
                strExe = "INSERT INTO " & tb_Name & "(SERV_CODE,CURRENTKEY,CURRENYEAR) VALUES('" & Replace(sSERV_CODE, "'", "''") & "','" & currFound.ToString & "','" & Replace(sYear, "'", "''") & "')"
                flagOK = objDAL.ExecNonQuery(strExe, flagCommit)
                If i = 1000 Then
                    subWriteLog("objCom.fcnCreateKey", "Create MsgKey fail")
                    Throw New Exception("Create MsgKey fail")
                End If
            End While

            ' Pads the counter to eight digits with a loop. A counter of eight or more digits runs
            ' the loop zero times and is used unpadded, with no exception.
            For j = 1 To 8 - currFound.ToString.Length Step 1
                sKey_PadRight += "0"
            Next
            ' The key is the service code as passed (untrimmed), then the direction, the year
            ' character and the padded counter. For example, code "AB", direction "O", year
            ' character "5" and counter 57 give "ABO500000057".
            sKeyCurrent = sSERV_CODE & sIO & lastDigitYear & sKey_PadRight & currFound.ToString
            Return sKeyCurrent

        Catch ex As Exception
            subWriteLog("fcnCreateKey Exception:", sKeyCurrent, ex.Message)
            Throw
        Finally
            GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Đánh số hiệu msg
    ''' Theo sYear (cố định theo 4 số năm)
    ''' </summary>
    ''' <param name="objDAL">DataAccessLayer</param>
    ''' <param name="flagCommit">True: Commit là nhảy số tiếp tục. False: Commit đồng thời với commit giao dịch gốc</param>
    ''' <returns>return detail with format CCIIYDDDDDDDD</returns>
    Public Shared Function fcnCreateKeyLetter(ByVal sSERV_CODE As String, ByVal sYear As String, ByVal objDAL As DAL, Optional ByVal flagCommit As Boolean = True) As String
        Dim flagOK As Boolean = False
        Dim tbl As DataTable
        Dim sKeyCurrent As String = ""
        Dim currFound As Integer = 0
        Dim sKey_PadRight As String = ""
        Dim strExe As String
        Dim strSql As String
        Dim i, j As Integer
        Try
            ' This reads the same table fcnCreateKey uses for HM, HS, LM and LS. For those codes,
            ' both methods advance one shared sequence per code and year.
            If Common.CommonUsing.DBType = "SQL" Then
                strSql = "SELECT " & "ISNULL(MAX(CURRENTKEY),0)" & " as CURRENTKEY FROM TBLGENKEY_LETTER WHERE SERV_CODE='" & Replace(sSERV_CODE, "'", "''") & "' AND CURRENYEAR='" & Replace(sYear, "'", "''") & "'"
            Else
                strSql = "SELECT " & "DECODE( MAX(CURRENTKEY),null,0 ,MAX(CURRENTKEY)) " & " as CURRENTKEY FROM TBLGENKEY_LETTER WHERE SERV_CODE='" & Replace(sSERV_CODE, "'", "''") & "' AND CURRENYEAR='" & Replace(sYear, "'", "''") & "'"
            End If
            tbl = objDAL.ExecQuery(strSql, "tbl")
            If tbl.Rows.Count > 0 Then
                currFound = Convert.ToInt64(tbl.Rows(0).Item("CURRENTKEY").ToString)
                tbl.Dispose()
            Else
                currFound = 0
            End If

            ' After 100 failed inserts an exception is thrown.
            While Not flagOK
                currFound = currFound + 1
                i = i + 1
                strExe = "INSERT INTO TBLGENKEY_LETTER(SERV_CODE,CURRENTKEY,CURRENYEAR) VALUES('" & Replace(sSERV_CODE, "'", "''") & "','" & currFound.ToString & "','" & Replace(sYear, "'", "''") & "')"
                flagOK = objDAL.ExecNonQuery(strExe, flagCommit)
                If i = 100 Then
                    subWriteLog("fcnCreateKeyLetter fail", strExe)
                    Throw New Exception("fcnCreateKeyLetter fail")
                End If
            End While

            For j = 1 To 8 - currFound.ToString.Length Step 1
                sKey_PadRight &= "0"
            Next
            ' Unlike fcnCreateKey, the key carries the whole sYear and no direction. For example,
            ' code "HM", a four-character year and counter 7 give "HM", the year, then "00000007".
            sKeyCurrent = sSERV_CODE & sYear & sKey_PadRight & currFound.ToString
            Return sKeyCurrent

        Catch ex As Exception
            subWriteLog("fcnCreateKeyLetter Exception", sKeyCurrent, ex.Message)
            Throw
        Finally
            GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Phát sinh Relation B
    ''' Chỉ tự tăng theo thời gian
    ''' </summary>
    ''' <param name="i_strDate">Inputdate</param>
    ''' <param name="objDAL">DAL để xữ lý DB</param>
    ''' <param name="isFlagCommit">Trạng thái commit </param>
    ''' <returns>String</returns>
    Public Shared Function fcnCreateRelationB(ByVal i_strDate As String, ByVal objDAL As DAL, ByVal isFlagCommit As Boolean) As String

        Dim flagOK As Boolean = False
        Dim tbl As DataTable
        Dim strExe As String
        Dim strSql As String
        Dim i As Integer
        ' This value is returned both when the retry limit is reached and when any exception
        ' occurs. The method therefore reports failures only through the log, and its callers
        ' receive "00000001" instead of an exception.
        Dim strRelationB As String = "00000001"
        Dim intCurrRelationB As Integer = 0
        Try
            If Common.CommonUsing.DBType = "SQL" Then
                ' Relation B shares TBLGEN with serial numbers. Rows inserted here store
                ' TRX_SERIAL as 0, and serial rows store RELATION_B as 0, so neither generator's
                ' MAX is raised by the other's rows.
                strSql = "SELECT " & "ISNULL(MAX(RELATION_B),0)" & " as RELATION_B FROM TBLGEN WHERE TRX_DATE = '" & Replace(i_strDate, "'", "''") & "'"
            Else
                strSql = "SELECT " & "DECODE( MAX(RELATION_B),null,0 ,MAX(RELATION_B)) " & " as RELATION_B FROM TBLGEN WHERE TRX_DATE = '" & Replace(i_strDate, "'", "''") & "'"
            End If
            tbl = objDAL.ExecQuery(strSql, "tbl")
            If tbl.Rows.Count > 0 Then
                intCurrRelationB = Convert.ToInt64(tbl.Rows(0).Item("RELATION_B").ToString)
                tbl.Dispose()
            Else
                intCurrRelationB = 0
            End If

            While Not flagOK
                intCurrRelationB = intCurrRelationB + 1
                i = i + 1
                ' The commit flag here is a required parameter, unlike the optional flagCommit of
                ' the other generators.
                strExe = "INSERT INTO tblGEN(TRX_DATE,TRX_SERIAL,RELATION_B) VALUES('" & Replace(i_strDate, "'", "''") & "','0','" & intCurrRelationB.ToString & "')"
                flagOK = objDAL.ExecNonQuery(strExe, isFlagCommit)
                If i = 100 Then
                    subWriteLog("fcnCreateRelationB fail", strExe)
                    Return strRelationB
                End If
            End While
            ' Pads on the left with zeros to eight characters, so 42 becomes "00000042". Values
            ' longer than eight digits are returned unchanged.
            strRelationB = intCurrRelationB.ToString.PadLeft(8, "0")
            Return strRelationB
        Catch ex As Exception
            subWriteLog("Create RelationB Exception:", strRelationB, ex.Message)
            Return strRelationB
        Finally
            GC.Collect()
        End Try
    End Function
End Class
