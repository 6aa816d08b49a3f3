Imports System.Data.OracleClient
Imports System.IO
Imports System.Text
Imports Xunit
Imports IBPSCommunication

''' <summary>
''' The seeded message layouts and file kinds (TBLTRANSACTIONMESSAGEFORMAT, TBLFILE_INFO) as the
''' gateway program's jobs read them: a letter is sent with its content, the files the central
''' server offers (a day's data file, a compare file with its totals, a warning file) end as rows,
''' "Tạo lệnh" makes a citizen-budget message, a send result is stored with the MAC of its row,
''' and the Backup dialog backs up the kinds it lists and restores them.
''' </summary>
Partial Public Class GatewayProgramTests

    ''' <summary>One line of a received file: the values laid out by the layout column given.</summary>
    Private Function Line(ByVal sColumn As String, ByVal values As Dictionary(Of String, String)) As String
        Dim sb As New StringBuilder()
        ' Each field whose position in the chosen layout column (such as HF or WN) is above zero
        ' takes part, in the order of that position, so the line is the fields' values laid end to
        ' end with no separators.
        Using cmd As New OracleCommand("SELECT FIELD_CODE, FIELD_SIZE, FIELD_TYPE FROM TBLTRANSACTIONMESSAGEFORMAT WHERE " & sColumn & " > 0 ORDER BY " & sColumn, m_db)
            Using r = cmd.ExecuteReader()
                While r.Read()
                    ' A field the caller gives no value for still takes its full width as an empty
                    ' value, so the fields after it keep their offsets.
                    Dim v As String = If(values.ContainsKey(r.GetString(0)), values(r.GetString(0)), "")
                    ' Numeric fields (type N) are zero-filled on the left and all others are
                    ' space-filled on the right, so 9 digits in a field of 12 become three zeros
                    ' and the value. PadLeft and PadRight never cut a value longer than its size,
                    ' so such a value would shift every field after it.
                    sb.Append(If(r.GetString(2) = "N", v.PadLeft(r.GetInt32(1), "0"c), v.PadRight(r.GetInt32(1))))
                End While
            End Using
        End Using
        Return sb.ToString()
    End Function

    ''' <summary>Offers the file (header, lines, trailer as the server writes them) and receives it as the Receive tab does.</summary>
    Private Function Receive(ByVal sPrefix As String, ByVal lines() As String) As String
        Dim sDate As String = CStr(Field("gTRX_DATE"))
        ' The name is the prefix, the trade date and the time down to milliseconds, so files made
        ' by successive calls get different names and their rows can be told apart.
        Dim sName As String = sPrefix & sDate & Now.ToString("HHmmssfff")
        ' The header record is record type 01, the fixed fields shown, the file name in 25
        ' columns, the trade date, and the number of lines as eight digits, so one line gives
        ' 00000001.
        Dim sHead As String = "01" & "00000001" & Space(12) & "01202001" & sName.PadRight(25) & sDate & lines.Length.ToString("D8")
        ' The trailer repeats the header after its first two characters, with record type 09 in
        ' their place, so both carry the same name, date and count. The file key is KEY followed
        ' by the name.
        m_server.PutFile(sName, sHead, lines, "09" & sHead.Substring(2), "KEY" & sName)
        Connect()
        ' These four steps run in the order the Receive tab uses: list what the server offers,
        ' select every listed file, download them, then load each into its table.
        m_frm.subShowFileCanRecvFromRPC()
        m_frm.subSelectAllFile()
        m_frm.subDownloadFile()
        m_frm.subProcessFile()
        ' File status 01 in the file list marks the file as processed. The name is returned so the
        ' caller can find the file's rows and delete them.
        Assert.Equal("01", Sql("SELECT FILE_STATUS FROM TBLFILE_LIST WHERE TRX_FILE_NAME = :p0", sName))
        Return sName
    End Function

    ''' <summary>
    ''' Deletes the rows a received file left, by its file name. The tables the caller names go
    ''' first, then the file list, header and trailer rows.
    ''' </summary>
    Private Sub Forget(ByVal sName As String, ByVal ParamArray tables() As String)
        For Each t As String In tables.Concat(New String() {"TBLFILE_LIST", "TBLHEADERFILE", "TBLTRAILERFILE"})
            Sql("DELETE FROM " & t & " WHERE TRX_FILE_NAME = :p0", sName)
        Next
    End Sub

    ''' <summary>An incoming high-value order from another bank to this one.</summary>
    Private Function Order(ByVal sSerial As String) As Dictionary(Of String, String)
        ' The keys are field codes of the layout, so Line places each value at its column. AMOUNT
        ' is given in minor units, which is why the tests read it back as 2500000.
        Return New Dictionary(Of String, String) From {
            {"MSG_TYPE", "0200"}, {"TRX_TYPE", "201001"}, {"TRX_DATE", CStr(Field("gTRX_DATE"))}, {"O_CI_CODE", "01301001"},
            {"O_CI_ID", "1301001"}, {"RESPONSE_CODE", "1000"}, {"SERIAL_NO", sSerial}, {"R_CI_CODE", "01202001"}, {"R_CI_ID", "1202001"},
            {"CURRENCY", "VND"}, {"AMOUNT", "250000000"}, {"SD_NAME", "Nguyen Van C"}, {"RV_NAME", "Le Thi D"}, {"CONTENT", "Tra tien hang"}}
    End Function

    <Fact>
    Public Sub LetterIsSentWithItsContent()
        Dim sDate As String = CStr(Field("gTRX_DATE"))
        ' The time to hundredths of a second gives eight digits. It serves as the serial number
        ' and in the keys, so repeated runs do not collide with earlier rows.
        Dim sSerial As String = Now.ToString("HHmmssff")
        Dim sKey As String = "LMO6" & sSerial
        ' This is the original transfer the letter refers to, with the same date and serial, sent
        ' by 1202001.
        Sql("INSERT INTO TBLTRANSACTIONMSG_ORG (MSG_KEY, TRX_TYPE, TRX_DATE, SERIAL_NO, O_CI_ID, R_CI_ID, TRX_STATUS, PROCESS) VALUES (:p0, '101001', :p1, :p2, 1202001, 1101014, '000000000000000', '8')", "LFO4" & sSerial, sDate, sSerial)
        ' The letter row points to the original through TRX_TYPE_ORG, TRX_DATE_ORG, SERIAL_NO_ORG
        ' and O_CI_ID_ORG. It must exist before the queue row, because the queued content is built
        ' from it.
        Sql("INSERT INTO TBLLETTER_MSG (MSG_KEY, MSG_TYPE, TRX_TYPE, TRX_DATE, SERIAL_NO, O_CI_ID, R_CI_ID, TRX_TYPE_ORG, TRX_DATE_ORG, SERIAL_NO_ORG, O_CI_ID_ORG, LETTER_CONTENT, TRX_STATUS, PROCESS) " &
            "VALUES (:p0, '0200', '106001', :p1, :p2, 1202001, 1101014, '101001', :p1, :p2, 1202001, :p3, '110100000000100', 5)", sKey, sDate, sSerial, "Kiem tra lenh " & sSerial)
        ' The queued content is fcnMakeMessage over the letter row just inserted. SQ is the date
        ' followed by six zeros, and PROCESS F puts the row among those the Send tab loads.
        Sql("INSERT INTO TBLMESSAGE_QUEUE (MSG_KEY, TRX_TYPE, SERIAL_NO, TRX_DATE, MSG_CONTENT, PROCESS, PRIORITY, SQ, R_CI_ID) VALUES (:p0, '106001', :p1, :p2, :p3, 'F', 2, :p4, 1101014)",
            sKey, sSerial, sDate, objCom.fcnMakeMessage(sKey, CType(Field("clsDAL"), DBTools.DAL)), sDate & "000000")
        Try
            ' Open the session, load the queue into the window and send what it lists, as the Send
            ' tab does.
            Connect()
            m_frm.subViewMsgInQueue()
            m_frm.subSendMultiMsg()
            ' Each call the server received for a letter is kept in a file ending in _LM.call.
            ' Joining them finds the letter whichever file it went into.
            Dim sSent As String = String.Join("", Directory.GetFiles(Path.Combine(m_server.Dir, "received"), "*_LM.call").Select(Function(f) File.ReadAllText(f)))
            ' The sent letter carries the original's type, date, sender padded to eight columns
            ' and serial, followed by the letter content.
            Assert.Contains("101001" & sDate & "1202001 " & sSerial & "Kiem tra lenh " & sSerial, sSent)
            Assert.Equal("0000", Sql("SELECT RESPONSE_CODE FROM TBLLETTER_MSG WHERE MSG_KEY = :p0", sKey))
            ' The original's participant codes, each by its own bank.
            Dim row As DataRow = objCom.fcnGetDataTrx(sKey, CType(Field("clsDAL"), DBTools.DAL))
            Assert.Equal("01202001/01101014", row("O_CI_CODE_ORG").ToString() & "/" & row("R_CI_CODE_ORG").ToString())
        Finally
            ' Cleanup runs even when an assertion fails: the queue row first, then the letter,
            ' then the original.
            Sql("DELETE FROM TBLMESSAGE_QUEUE WHERE MSG_KEY = :p0", sKey)
            Sql("DELETE FROM TBLLETTER_MSG WHERE MSG_KEY = :p0", sKey)
            Sql("DELETE FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY = :p0", "LFO4" & sSerial)
        End Try
    End Sub

    <Fact>
    Public Sub ResultWithAQuoteInItsResponseCodeIsStoredAndSealed()
        Dim sDate As String = CStr(Field("gTRX_DATE"))
        Dim sSerial As String = Now.ToString("HHmmssff")
        Dim sKey As String = "LFO6" & sSerial
        ' This is the original row. Its TRX_STATUS and PROCESS values go into the MAC checked
        ' below.
        Sql("INSERT INTO TBLTRANSACTIONMSG_ORG (MSG_KEY, MSG_TYPE, TRX_TYPE, TRX_DATE, SERIAL_NO, O_CI_ID, R_CI_ID, TRX_STATUS, PROCESS) VALUES (:p0, '0200', '101001', :p1, :p2, 1202001, 1101014, '000000000000000', '8')", sKey, sDate, sSerial)
        Sql("INSERT INTO TBLMESSAGE_QUEUE (MSG_KEY, TRX_TYPE, SERIAL_NO, TRX_DATE, PROCESS, PRIORITY, SQ, R_CI_ID) VALUES (:p0, '101001', :p1, :p2, 'S', 2, :p3, 1101014)", sKey, sSerial, sDate, sDate & "000001")
        ' The reply as the central server returns it: type at 9, date at 19, sender at 53, response code at 66, serial at 84.
        Dim sData As New StringBuilder(Space(200))
        ' Positions are counted from 1, so each value goes in at its position less one. Remove
        ' followed by Insert keeps the reply at 200 characters. For example, type 101001 fills
        ' columns 9 to 14, and response code 1'00 fills columns 66 to 69.
        For Each f As Tuple(Of Integer, String) In {Tuple.Create(9, "101001"), Tuple.Create(19, sDate), Tuple.Create(53, "1202001 "), Tuple.Create(66, "1'00"), Tuple.Create(84, sSerial)}
            sData.Remove(f.Item1 - 1, f.Item2.Length).Insert(f.Item1 - 1, f.Item2)
        Next
        Dim dtRet As New DataTable
        ' subUpdateResultMsg reads the replies from a DATA column, one reply per row.
        dtRet.Columns.Add("DATA") : dtRet.Rows.Add(sData.ToString())
        Try
            objCom.subUpdateResultMsg(dtRet, CType(Field("clsDAL"), DBTools.DAL))
            ' The response code is stored exactly as given, single quote included.
            Assert.Equal("1'00", Sql("SELECT RESPONSE_CODE FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY = :p0", sKey))
            ' The stored MAC is that of the message rebuilt from the row, followed by TRX_STATUS
            ' and PROCESS, so a change to any of them changes the seal.
            Assert.Equal(objCom.fcnCreateMAC(objCom.fcnMakeMessage(sKey, CType(Field("clsDAL"), DBTools.DAL)) & "000000000000000" & "8"), Sql("SELECT MAC FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY = :p0", sKey))
        Finally
            Sql("DELETE FROM TBLMESSAGE_QUEUE WHERE MSG_KEY = :p0", sKey)
            Sql("DELETE FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY = :p0", sKey)
        End Try
    End Sub

    <Fact>
    Public Sub DataFileOrderWaitsForIncomingApproval()
        Dim sSerial As String = Now.ToString("HHmmssff")
        ' This is a day's data file holding one order laid out by the HF column.
        Dim sName As String = Receive("RHV120", New String() {Line("HF", Order(sSerial))})
        Try
            ' The file's amount 250000000 is read in minor units and stored as 2500000. The order
            ' is left with an all-zero status and process 8.
            Assert.Equal("201001/1202001/2500000/Le Thi D/000000000000000/8", Sql("SELECT TRX_TYPE || '/' || R_CI_ID || '/' || AMOUNT || '/' || RV_NAME || '/' || TRX_STATUS || '/' || PROCESS FROM TBLTRANSACTIONMSG_ORG WHERE TRX_FILE_NAME = :p0", sName))
        Finally
            Forget(sName, "TBLTRANSACTIONMSG_ORG")
        End Try
    End Sub

    <Fact>
    Public Sub CompareFileAndItsTotalsFillTheCompareTables()
        Dim sSerial As String = Now.ToString("HHmmssff")
        ' Each line of a compare file is the order in the HF layout after a leading 1.
        Dim sName As String = Receive("RHV_CR", New String() {"1" & Line("HF", Order(sSerial))})
        ' The totals line is the bank code, the transaction type, a count of 00000001, the amount
        ' zero-filled to 30 digits, and a closing R.
        Dim sTotals As String = Receive("RHL_CS", New String() {"01202001" & "201001" & "00000001" & "250000000".PadLeft(30, "0"c) & "R"})
        Try
            Assert.Equal("1202001/2500000/1000", Sql("SELECT R_CI_ID || '/' || AMOUNT || '/' || RESPONSE_CODE FROM TBLHV_COMPARE WHERE TRX_FILE_NAME = :p0", sName))
            ' The total of 250000000 minor units is stored as 2500000, the same as the order's
            ' amount.
            Assert.Equal("1/2500000", Sql("SELECT TRX_COUNT || '/' || AMOUNT FROM TBLHV_COMPARE_COLLECT WHERE TRX_FILE_NAME = :p0", sTotals))
            ' An order with no original here is added to the messages in their own columns.
            Assert.Equal("0200/201001", Sql("SELECT MSG_TYPE || '/' || TRX_TYPE FROM TBLTRANSACTIONMSG_ORG WHERE TRX_FILE_NAME = :p0", sName))
        Finally
            Forget(sName, "TBLHV_COMPARE", "TBLTRANSACTIONMSG_ORG")
            Forget(sTotals, "TBLHV_COMPARE_COLLECT")
        End Try
    End Sub

    <Fact>
    Public Sub WarningFileIsStored()
        Dim sSerial As String = Now.ToString("HHmmssff")
        ' This is a warning line in the WN layout for bank 1202001. Fields it does not give are
        ' left blank by Line.
        Dim sName As String = Receive("RHV_WN", New String() {Line("WN", New Dictionary(Of String, String) From {
            {"MSG_TYPE", "0200"}, {"TRX_TYPE", "202002"}, {"TRX_DATE", CStr(Field("gTRX_DATE"))}, {"SERIAL_NO", sSerial}, {"R_CI_ID", "1202001"},
            {"BALANCE_AMT", "90000000"}, {"WARNING_TIME", CStr(Field("gTRX_DATE")) & "103000"}, {"WARNING_AMT", "100000000"}, {"WARNING_LEVEL", "1"}})})
        Try
            ' Both amounts are in minor units: 90000000 becomes 900000 and 100000000 becomes
            ' 1000000.
            Assert.Equal("900000/1000000/1", Sql("SELECT BALANCE_AMT || '/' || WARNING_AMT || '/' || WARNING_LEVEL FROM TBLWARNING_BALANCE WHERE TRX_FILE_NAME = :p0", sName))
        Finally
            Forget(sName, "TBLWARNING_BALANCE")
        End Try
    End Sub

    <Fact>
    Public Sub CreateButtonQueuesTheCitizenBudgetMessage()
        Dim sDate As String = CStr(Field("gTRX_DATE"))
        Dim sSerial As String = Now.ToString("HHmmssff")
        Dim sKey As String = "HFO4" & sSerial
        ' This is the order the citizen-budget message is made from. Its CONTENT_EX is what the
        ' message must carry.
        Sql("INSERT INTO TBLTRANSACTIONMSG_ORG (MSG_KEY, MSG_TYPE, TRX_TYPE, TRX_DATE, SERIAL_NO, O_CI_ID, R_CI_ID, CONTENT_EX) VALUES (:p0, '0200', '201001', :p1, :p2, 1202001, 1301001, 'MA NSNN 1234')", sKey, sDate, sSerial)
        Try
            ' The form's text boxes are reached through reflection by property name and filled as
            ' a user would fill them before pressing the button.
            For Each p As String() In New String()() {New String() {"txtMSG_KEY", sKey}, New String() {"txtSerialNo", sSerial}, New String() {"txtR_CI_ID", "1301001"}}
                CType(GetType(frmCommunication).GetProperty(p(0), ANY).GetValue(m_frm), System.Windows.Forms.TextBox).Text = p(1)
            Next
            ' The button's click handler is called directly, with no sender.
            GetType(frmCommunication).GetMethod("Button1_Click", ANY).Invoke(m_frm, New Object() {Nothing, EventArgs.Empty})
            ' The budget service, then from 111 the original's type, the receiver, its RPC and from 130 the content.
            Dim sMsg As String = CStr(Sql("SELECT MSG_CONTENT FROM TBLMESSAGE_QUEUE WHERE MSG_KEY = :p0 AND TRX_TYPE = '501001'", sKey))
            ' The header is IBPS, message type 0200 and transaction type 501001.
            Assert.Equal("IBPS0200501001", sMsg.Substring(0, 14))
            ' Characters 111 to 141 hold type 201001 (six characters), receiver 1301001 padded to
            ' eight, five blanks for the RPC, then the twelve characters of the content.
            Assert.Equal("2010011301001 " & Space(5) & "MA NSNN 1234", sMsg.Substring(110, 31))
        Finally
            Sql("DELETE FROM TBLMESSAGE_QUEUE WHERE MSG_KEY = :p0", sKey)
            Sql("DELETE FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY = :p0", sKey)
        End Try
    End Sub

    <Fact>
    Public Sub BackupDialogBacksUpAListedKindAndRestoresIt()
        ' The backup folder is the relative name BACKUP, so it resolves against the working
        ' folder, which is set to m_sDir below.
        Dim sDir As String = Path.Combine(m_sDir, "BACKUP")
        Directory.CreateDirectory(sDir)
        Global.Common.CommonUsing.gBACKUP_DIR = "BACKUP"
        Dim sSerial As String = Now.ToString("HHmmssff")
        ' This row is sent by this bank (gBANK_ID). The restore below shows that the 90TRXOUT
        ' backup included it.
        Sql("INSERT INTO TBLTRANSACTIONMSG_ORG (MSG_KEY, TRX_TYPE, TRX_DATE, SERIAL_NO, O_CI_ID, R_CI_ID, TRX_STATUS, PROCESS) VALUES (:p0, '101001', :p1, :p2, :p3, 1101014, '000000000000000', '8')",
            "LFO4" & sSerial, CStr(Field("gTRX_DATE")), sSerial, Field("gBANK_ID"))
        Dim sCwd As String = Environment.CurrentDirectory
        ' The dialog works from the working folder. The previous one is put back in Finally, even
        ' if an assertion fails.
        Environment.CurrentDirectory = m_sDir
        Try
            Using frm As New frmBackup
                GetType(frmBackup).GetMethod("subLoadBackUp", ANY).Invoke(frm, Nothing)
                Dim kinds As DataTable = CType(CType(GetType(frmBackup).GetProperty("grbBackup", ANY).GetValue(frm), System.Windows.Forms.DataGridView).DataSource, DataTable)
                ' The first kind the dialog lists is 90TRXOUT.
                Assert.Equal("90TRXOUT", kinds.Rows(0)("BACKUP_DEF_CODE"))
                Dim req As New DataTable
                ' IS_DEL 0 keeps the rows in place after the backup.
                req.Columns.Add("IS_DEL") : req.Rows.Add("0")
                ' The field holding the written file names is given an empty list before
                ' createFileByType is called directly.
                GetType(frmBackup).GetField("listFILE_NAME", ANY).SetValue(frm, New List(Of String))
                frm.createFileByType("90TRXOUT", req, CStr(Field("gTRX_DATE")), CType(Field("clsDAL"), DBTools.DAL))
                ' Single fails unless exactly one backup file was written.
                Dim sFile As String = Directory.GetFiles(sDir).Single()
                ' The backup is UTF-16 text in which a table's section starts with [TBL], the
                ' table name and #@#.
                Assert.Contains("[TBL]TBLTRANSACTIONMSG_ORG#@#", File.ReadAllText(sFile, Encoding.Unicode))
                ' The row is removed, then restoreFile must return 0, and the final check finds
                ' the row back with its type.
                Sql("DELETE FROM TBLTRANSACTIONMSG_ORG WHERE SERIAL_NO = :p0", sSerial)
                Assert.Equal(0, frm.restoreFile(sFile, CType(Field("clsDAL"), DBTools.DAL)))
            End Using
        Finally
            Environment.CurrentDirectory = sCwd
        End Try
        Assert.Equal("101001", Sql("SELECT TRX_TYPE FROM TBLTRANSACTIONMSG_ORG WHERE SERIAL_NO = :p0", sSerial))
    End Sub
End Class
