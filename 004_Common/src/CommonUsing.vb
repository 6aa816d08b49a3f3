Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Globalization
Imports System.Resources
Imports System.ComponentModel
Imports System.Net.NetworkInformation
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Windows.Forms

''' <summary>
''' What the gateway program, the updater and their libraries share: the settings read from
''' DBConfig.ini, DBConfigGW.ini and Language.ini, the session and version globals, the log, the
''' messages, dates, hashing and encryption, and thread-safe helpers for controls.
''' </summary>
Public Module CommonUsing

#Region "Globals"
    ' Language of the texts shown: "VN" or "EN".
    Public gLang As String = "VN"

    ' Core database (DBConfig.ini); DBType is "SQL" or "ORA".
    Public DBType As String = ""
    Public DBServerName As String = ""
    Public DBDatabaseName As String = ""
    Public DBUserName As String = ""
    Public DBPassword As String = ""
    ' Gateway database (DBConfigGW.ini).
    Public DBTypeGW As String = ""
    Public DBServerNameGW As String = ""
    Public DBDatabaseNameGW As String = ""
    Public DBUserNameGW As String = ""
    Public DBPasswordGW As String = ""

    ' Version folders and numbers (tblENV_CONTROL).
    Public gCITAD_DIR As String = ""
    Public gIBPSCommunication_DIR As String = ""
    Public gUPDATER_DIR As String = ""
    Public gVERSION_DIR As String = ""
    Public gBACKUP_DIR As String = ""
    Public gCITAD_BK_DIR As String = ""
    Public gIBPSCommunication_BK_DIR As String = ""
    Public gCI_VERSION As String = ""
    Public gDATE_CI_VERSION As String = ""
    Public gNEW_VERSION As String = ""
    Public gDATE_NEW_VERSION As String = ""
    Public gUPDATE_VERSION_DATE As String = ""
    Public gCI_CHECK_VERSION As String = ""
    ' A version package is named sPrefix, its date (yyyyMMdd) and its version, and it unpacks to a
    ' folder of that name under gVERSION_DIR.
    Public Const sPrefix As String = "CIVERS"

    ' Session with the central server: the connect message, and the FTP account its reply gives.
    Public gMess_Con As objMESSAGE
    Public gUser_FTP As String = ""
    Public gPass_FTP As String = ""

    ' Signed-in user: MD5Hash of the current and the two previous passwords; 0 when signed in.
    Public gUserName As String = ""
    Public gPass As String = ""
    Public gPass1 As String = ""
    Public gPass2 As String = ""
    Public gIsLoginSucceed As Integer = -1

    ' Key and IV of the program's own triple-DES (cTripleDES, EncryptText2).
    Public gKey As String = "ENCRYPTION_KEY_PLACEHOLDER"
    Public gIV As String = "ENCRYPTION_IV_PLACEHOLDER"

    Public Const LOG_DEFAULT_FILE As String = "IBPSCommunication"
    Public Const LOG_SOURCE_NAME_CLIENT As String = "Client"
#End Region

#Region "Log"
    Private ReadOnly _logLock As New Object

    ''' <summary>The program's folder.</summary>
    Private Function fcnProgramDir() As String
        Return AppDomain.CurrentDomain.BaseDirectory
    End Function

    ''' <summary>
    ''' Appends one line to the day's log, LOG\yyyyMMdd.log under the program's folder: the time,
    ''' then the given texts separated by " | ". Never throws.
    ''' </summary>
    Public Sub subWriteLog(ByVal ParamArray sList() As String)
        Try
            Dim sDir As String = Path.Combine(fcnProgramDir(), "LOG")
            Dim sLine As String = Now.ToString("yyyy-MM-dd HH:mm:ss.fff") & " | " & String.Join(" | ", If(sList, New String() {}))
            SyncLock _logLock
                Directory.CreateDirectory(sDir)
                File.AppendAllText(Path.Combine(sDir, Now.ToString("yyyyMMdd") & ".log"), sLine & Environment.NewLine, New UTF8Encoding(False))
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub

    ' Timing log: log_beginprocess starts a process, log_beginblock / log_endblock time one block
    ' of it, log_endprocess closes it and log_write writes the collected lines to the log.
    <ThreadStatic> Private _procStart As DateTime
    <ThreadStatic> Private _blockStarts As Stack(Of DateTime)
    <ThreadStatic> Private _timing As List(Of String)

    Public Sub log_beginprocess()
        _procStart = Now
        _timing = New List(Of String)
        _blockStarts = New Stack(Of DateTime)
    End Sub

    Public Sub log_endprocess(ByVal sText As String)
        If _timing Is Nothing Then log_beginprocess()
        _timing.Add(sText & ": " & CLng((Now - _procStart).TotalMilliseconds) & " ms")
    End Sub

    Public Sub log_beginblock()
        If _blockStarts Is Nothing Then _blockStarts = New Stack(Of DateTime)
        _blockStarts.Push(Now)
    End Sub

    Public Sub log_endblock(ByVal sText As String)
        If _timing Is Nothing Then _timing = New List(Of String)
        Dim dStart As DateTime = If(_blockStarts IsNot Nothing AndAlso _blockStarts.Count > 0, _blockStarts.Pop(), Now)
        _timing.Add(sText & ": " & CLng((Now - dStart).TotalMilliseconds) & " ms")
    End Sub

    Public Sub log_write()
        If _timing Is Nothing OrElse _timing.Count = 0 Then Return
        Dim sList As New List(Of String)
        sList.Add("TIMING")
        sList.AddRange(_timing)
        subWriteLog(sList.ToArray())
        _timing.Clear()
    End Sub
#End Region

#Region "Settings files"
    ' DBConfig.ini, DBConfigGW.ini and Language.ini are plain "Name=Value" lines under one
    ' [Section] line; the file name is taken as given (relative to the working folder).

    Private Function fcnReadIni(ByVal sFile As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        If Not File.Exists(sFile) Then Return d
        For Each sLine As String In File.ReadAllLines(sFile, Encoding.UTF8)
            Dim i As Integer = sLine.IndexOf("="c)
            If i > 0 AndAlso Not sLine.StartsWith(";") Then d(sLine.Substring(0, i).Trim()) = sLine.Substring(i + 1).Trim()
        Next
        Return d
    End Function

    Private Sub subWriteIni(ByVal sFile As String, ByVal sSection As String, ByVal ParamArray arrPairs() As String)
        Dim sb As New StringBuilder()
        sb.AppendLine("[" & sSection & "]")
        For i As Integer = 0 To arrPairs.Length - 2 Step 2
            sb.AppendLine(arrPairs(i) & "=" & If(arrPairs(i + 1), "").Replace(vbCr, "").Replace(vbLf, ""))
        Next
        File.WriteAllText(sFile, sb.ToString(), New UTF8Encoding(False))
    End Sub

    Private Function fcnIniValue(ByVal d As Dictionary(Of String, String), ByVal sName As String) As String
        Dim s As String = ""
        If d.TryGetValue(sName, s) Then Return s
        Return ""
    End Function

    ''' <summary>
    ''' Reads a database settings file written by subWriteFileConfig. A missing file or value
    ''' gives "" (and a log line for a missing file).
    ''' </summary>
    Public Sub subReadConfigDB(ByVal sFileName As String, ByRef sDBType As String, ByRef sServer As String, ByRef sDatabase As String, ByRef sUser As String, ByRef sPassword As String)
        Try
            If Not File.Exists(sFileName) Then subWriteLog("subReadConfigDB", "File not found: " & sFileName)
            Dim d As Dictionary(Of String, String) = fcnReadIni(sFileName)
            sDBType = fcnIniValue(d, "DBType")
            sServer = fcnIniValue(d, "Server")
            sDatabase = fcnIniValue(d, "Database")
            sUser = fcnIniValue(d, "User")
            sPassword = fcnIniValue(d, "Password")
        Catch ex As Exception
            subWriteLog("subReadConfigDB", sFileName, ex.Message)
        End Try
    End Sub

    ''' <summary>Writes a database settings file; errors reach the caller.</summary>
    Public Sub subWriteFileConfig(ByVal sFileName As String, ByVal sDBType As String, ByVal sServer As String, ByVal sDatabase As String, ByVal sUser As String, ByVal sPassword As String)
        subWriteIni(sFileName, "DATABASE", "DBType", sDBType, "Server", sServer, "Database", sDatabase, "User", sUser, "Password", sPassword)
    End Sub

    Private Const LANGUAGE_FILE As String = "Language.ini"

    ''' <summary>
    ''' Reads Language.ini: the language ("VN"/"EN"), the automatic connect option and the order of
    ''' sending. A value the file lacks keeps what the caller passed in.
    ''' </summary>
    Public Sub subReadLangConfig(ByRef sLang As String, ByRef sAutoType As String, ByRef sOrderType As String)
        Try
            Dim d As Dictionary(Of String, String) = fcnReadIni(LANGUAGE_FILE)
            If d.ContainsKey("Language") Then sLang = d("Language")
            If d.ContainsKey("AutoType") Then sAutoType = d("AutoType")
            If d.ContainsKey("OrderType") Then sOrderType = d("OrderType")
        Catch ex As Exception
            subWriteLog("subReadLangConfig", ex.Message)
        End Try
    End Sub

    Public Sub subWriteLangConfig(ByVal sLang As String, ByVal sAutoType As String, ByVal sOrderType As String)
        Try
            subWriteIni(LANGUAGE_FILE, "LANGUAGE", "Language", sLang, "AutoType", sAutoType, "OrderType", sOrderType)
        Catch ex As Exception
            subWriteLog("subWriteLangConfig", ex.Message)
        End Try
    End Sub
#End Region

#Region "Messages and language"
    Private ReadOnly _messages As New Dictionary(Of String, Dictionary(Of String, String))

    ''' <summary>
    ''' The text of a message key in the current language (gLang "EN": English, else Vietnamese),
    ''' read from Resources\IBPSCommunication.MessageEN.resources or .MessageVI.resources under
    ''' the program's folder. An unknown key or a missing file gives "".
    ''' </summary>
    Public Function fcnGetMessage(ByVal sKey As String) As String
        Dim sLangFile As String = If(gLang = "EN", "EN", "VI")
        Try
            Dim texts As Dictionary(Of String, String) = Nothing
            SyncLock _messages
                If Not _messages.TryGetValue(sLangFile, texts) Then
                    texts = New Dictionary(Of String, String)
                    Dim sFile As String = Path.Combine(fcnProgramDir(), "Resources", "IBPSCommunication.Message" & sLangFile & ".resources")
                    If File.Exists(sFile) Then
                        Using r As New ResourceReader(sFile)
                            Dim en As IDictionaryEnumerator = r.GetEnumerator()
                            While en.MoveNext()
                                texts(CStr(en.Key)) = If(en.Value Is Nothing, "", en.Value.ToString())
                            End While
                        End Using
                    Else
                        subWriteLog("fcnGetMessage", "File not found: " & sFile)
                    End If
                    _messages(sLangFile) = texts
                End If
            End SyncLock
            Dim s As String = ""
            If texts.TryGetValue(sKey, s) Then Return s
        Catch ex As Exception
            subWriteLog("fcnGetMessage", sKey, ex.Message)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Shows a form's texts in the current UI culture: the Text of its controls, menu and tool
    ''' strip items, and the header of its grid columns, from the form's own resources.
    ''' </summary>
    Public Sub subChangeLanguage(ByVal frm As Form)
        Try
            Dim res As New ComponentResourceManager(frm.GetType())
            subChangeLanguageControls(res, frm.Controls)
        Catch ex As Exception
            subWriteLog("subChangeLanguage", frm.Name, ex.Message)
        End Try
    End Sub

    Private Sub subChangeLanguageControls(ByVal res As ComponentResourceManager, ByVal ctrls As Control.ControlCollection)
        For Each c As Control In ctrls
            subApplyText(res, c.Name, Sub(s) c.Text = s)
            If TypeOf c Is ToolStrip Then subChangeLanguageItems(res, DirectCast(c, ToolStrip).Items)
            If TypeOf c Is DataGridView Then
                For Each col As DataGridViewColumn In DirectCast(c, DataGridView).Columns
                    Dim cc As DataGridViewColumn = col
                    subApplyText(res, cc.Name, Sub(s) cc.HeaderText = s, ".HeaderText")
                Next
            End If
            subChangeLanguageControls(res, c.Controls)
        Next
    End Sub

    Private Sub subChangeLanguageItems(ByVal res As ComponentResourceManager, ByVal items As ToolStripItemCollection)
        For Each it As ToolStripItem In items
            Dim i As ToolStripItem = it
            subApplyText(res, i.Name, Sub(s) i.Text = s)
            If TypeOf i Is ToolStripDropDownItem Then subChangeLanguageItems(res, DirectCast(i, ToolStripDropDownItem).DropDownItems)
        Next
    End Sub

    Private Sub subApplyText(ByVal res As ComponentResourceManager, ByVal sName As String, ByVal setter As Action(Of String), Optional ByVal sProperty As String = ".Text")
        If String.IsNullOrEmpty(sName) Then Return
        Dim s As String = Nothing
        Try
            s = res.GetString(sName & sProperty, Thread.CurrentThread.CurrentUICulture)
        Catch ex As MissingManifestResourceException
        End Try
        If s IsNot Nothing Then setter(s)
    End Sub
#End Region

#Region "Dates and files"
    ''' <summary>A date written yyyyMMdd (the first 8 characters are read).</summary>
    Public Function fcnGetDate(ByVal sDate As String) As Date
        Return DateTime.ParseExact(sDate.Trim().Substring(0, 8), "yyyyMMdd", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Stored time to display: "yyyyMMddHHmmss" becomes "dd/MM/yyyy HH:mm:ss" and "yyyyMMdd"
    ''' becomes "dd/MM/yyyy". Anything else is returned as it is. fcnConvDate goes back.
    ''' </summary>
    Public Function fcnConvertTrxDate(ByVal sDate As String) As String
        Dim d As DateTime
        Dim s As String = If(sDate, "").Trim()
        If DateTime.TryParseExact(s, "yyyyMMddHHmmss", CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d.ToString("dd/MM/yyyy HH:mm:ss", CultureInfo.InvariantCulture)
        If DateTime.TryParseExact(s, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
        Return sDate
    End Function

    ''' <summary>Display time back to stored: the reverse of fcnConvertTrxDate.</summary>
    Public Function fcnConvDate(ByVal sDate As String) As String
        Dim d As DateTime
        Dim s As String = If(sDate, "").Trim()
        If DateTime.TryParseExact(s, "dd/MM/yyyy HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture)
        If DateTime.TryParseExact(s, "dd/MM/yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d.ToString("yyyyMMdd", CultureInfo.InvariantCulture)
        Return sDate
    End Function

    ''' <summary>Splits a path at its last "/" or "\" into the folder and the file name.</summary>
    Public Sub subSplitFile(ByVal sFullName As String, ByRef sPath As String, ByRef sFileName As String)
        Dim i As Integer = sFullName.LastIndexOfAny(New Char() {"/"c, "\"c})
        If i < 0 Then
            sPath = ""
            sFileName = sFullName
        Else
            sPath = sFullName.Substring(0, i)
            sFileName = sFullName.Substring(i + 1)
        End If
    End Sub

    ''' <summary>Unpacks every entry of a zip file under sDir, replacing files already there.</summary>
    Public Sub ExtractZipFile(ByVal sZipFile As String, ByVal sDir As String)
        Using zip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(sZipFile)
            zip.ExtractAll(sDir, Ionic.Zip.ExtractExistingFileAction.OverwriteSilently)
        End Using
    End Sub

    ''' <summary>Unpacks a gzip file (.gz) into sDestFile.</summary>
    Public Sub deCompressFile(ByVal sSourceFile As String, ByVal sDestFile As String)
        Using fsIn As New FileStream(sSourceFile, FileMode.Open, FileAccess.Read)
            Using gz As New IO.Compression.GZipStream(fsIn, IO.Compression.CompressionMode.Decompress)
                Using fsOut As New FileStream(sDestFile, FileMode.Create, FileAccess.Write)
                    gz.CopyTo(fsOut)
                End Using
            End Using
        End Using
    End Sub
#End Region

#Region "Hashing and encryption"
    ''' <summary>MD5 of the text's ASCII bytes as 32 upper-case hex digits; "0" on failure.</summary>
    Public Function MD5Hash(ByVal sInput As String) As String
        Try
            Using md5 As MD5 = System.Security.Cryptography.MD5.Create()
                Dim bHash() As Byte = md5.ComputeHash(Encoding.ASCII.GetBytes(sInput))
                Return BitConverter.ToString(bHash).Replace("-", "")
            End Using
        Catch ex As Exception
            Return "0"
        End Try
    End Function

    ''' <summary>Triple-DES (ECB, PKCS#7) with the MD5 of the key text as the 16-byte key.</summary>
    Private Function fcn3DES(ByVal bInput() As Byte, ByVal sKey As String, ByVal isEncrypt As Boolean) As Byte()
        Using md5 As MD5 = System.Security.Cryptography.MD5.Create()
            Using tdes As TripleDES = TripleDES.Create()
                tdes.Key = md5.ComputeHash(Encoding.UTF8.GetBytes(sKey))
                tdes.Mode = CipherMode.ECB
                tdes.Padding = PaddingMode.PKCS7
                Dim t As ICryptoTransform = If(isEncrypt, tdes.CreateEncryptor(), tdes.CreateDecryptor())
                Return t.TransformFinalBlock(bInput, 0, bInput.Length)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Decrypts Base64 text made by triple-DES (ECB, PKCS#7, key = MD5 of the key text, UTF-8
    ''' plain text). Without a key gKey is used. "" when it cannot be decrypted.
    ''' </summary>
    Public Function fcn3DES_Decrypt(ByVal sCipher As String, Optional ByVal sKey As String = Nothing) As String
        Try
            Return Encoding.UTF8.GetString(fcn3DES(Convert.FromBase64String(sCipher), If(sKey, gKey), False))
        Catch ex As Exception
            subWriteLog("fcn3DES_Decrypt", ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Decrypts one content line of a received file (as fcn3DES_Decrypt, with the file's key).
    ''' sPrefix, the file type, only tags the log line of a failure. False when it fails.
    ''' </summary>
    Public Function fcn3DES_Decrypt2(ByVal sCipher As String, ByVal sKey As String, ByRef sPlain As String, ByVal sPrefix As String) As Boolean
        Try
            sPlain = Encoding.UTF8.GetString(fcn3DES(Convert.FromBase64String(sCipher.Trim()), sKey, False))
            Return True
        Catch ex As Exception
            subWriteLog("fcn3DES_Decrypt2", sPrefix, ex.Message)
            sPlain = ""
            Return False
        End Try
    End Function

    ''' <summary>Encrypts a text kept in the database (e.g. the dial-up password).</summary>
    Public Function EncryptText2(ByVal sText As String) As String
        Return New cTripleDES(gKey, gIV).Encrypt(sText)
    End Function

    ''' <summary>The reverse of EncryptText2; "" when the text cannot be decrypted.</summary>
    Public Function DecryptText2(ByVal sText As String) As String
        Try
            Return New cTripleDES(gKey, gIV).Decrypt(sText)
        Catch ex As Exception
            subWriteLog("DecryptText2", ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Triple-DES in CBC mode with PKCS#7 padding: the key is the MD5 of the key text, the IV the
    ''' first 8 bytes of the MD5 of the IV text. Texts are UTF-8, cipher texts Base64.
    ''' </summary>
    Public Class cTripleDES
        Private ReadOnly _key() As Byte
        Private ReadOnly _iv(7) As Byte

        Public Sub New(ByVal sKey As String, ByVal sIV As String)
            Using md5 As MD5 = System.Security.Cryptography.MD5.Create()
                _key = md5.ComputeHash(Encoding.UTF8.GetBytes(sKey))
                Array.Copy(md5.ComputeHash(Encoding.UTF8.GetBytes(sIV)), _iv, 8)
            End Using
        End Sub

        Public Function Encrypt(ByVal sPlain As String) As String
            Dim b() As Byte = Encoding.UTF8.GetBytes(If(sPlain, ""))
            Return Convert.ToBase64String(Transform(b, True))
        End Function

        Public Function Decrypt(ByVal sCipher As String) As String
            Return Encoding.UTF8.GetString(Transform(Convert.FromBase64String(sCipher), False))
        End Function

        Private Function Transform(ByVal b() As Byte, ByVal isEncrypt As Boolean) As Byte()
            Using tdes As TripleDES = TripleDES.Create()
                tdes.Key = _key
                tdes.IV = _iv
                tdes.Mode = CipherMode.CBC
                tdes.Padding = PaddingMode.PKCS7
                Dim t As ICryptoTransform = If(isEncrypt, tdes.CreateEncryptor(), tdes.CreateDecryptor())
                Return t.TransformFinalBlock(b, 0, b.Length)
            End Using
        End Function
    End Class
#End Region

#Region "Machine, certificates, connect message"
    ''' <summary>This computer's name, its first IPv4 address and the MAC address of that card
    ''' (as 00-11-22-33-44-55).</summary>
    Public Sub subGetComputerInfo(ByRef sName As String, ByRef sIP As String, ByRef sMAC As String)
        sName = Environment.MachineName
        sIP = ""
        sMAC = ""
        Try
            For Each nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                If nic.OperationalStatus <> OperationalStatus.Up OrElse nic.NetworkInterfaceType = NetworkInterfaceType.Loopback Then Continue For
                For Each a As UnicastIPAddressInformation In nic.GetIPProperties().UnicastAddresses
                    If a.Address.AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then
                        sIP = a.Address.ToString()
                        sMAC = BitConverter.ToString(nic.GetPhysicalAddress().GetAddressBytes())
                        Return
                    End If
                Next
            Next
            sIP = "127.0.0.1"
        Catch ex As Exception
            subWriteLog("subGetComputerInfo", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the connect message gMess_Con before a new session: connect message and
    ''' transaction types, send time and this computer's details (ibps_init changes the types).
    ''' </summary>
    Public Sub subSetMsgConn()
        Try
            If gMess_Con Is Nothing Then Return
            With gMess_Con
                .MSG_TYPE = "4001"
                .TR_TYPE = "404001"
                .SEND_TIME = Now.ToString("yyyyMMddHHmmss")
                subGetComputerInfo(.TAD_NAME, .TAD_IP, .TAD_MAC)
            End With
        Catch ex As Exception
            subWriteLog("subSetMsgConn", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The certificates of the current user's personal store: SerialNumber, IssuedTo (the
    ''' subject's simple name) and KeyUsageName ("KeyNumber.Signature" or "KeyNumber.Exchange" for
    ''' a certificate with a private key, else ""). Nothing on failure.
    ''' </summary>
    Public Function fcnMyStore2Datatable() As DataTable
        Try
            Dim dt As New DataTable("CERTS")
            dt.Columns.Add("SerialNumber", GetType(String))
            dt.Columns.Add("IssuedTo", GetType(String))
            dt.Columns.Add("KeyUsageName", GetType(String))
            Dim store As New X509Store(StoreName.My, StoreLocation.CurrentUser)
            store.Open(OpenFlags.ReadOnly)
            Try
                For Each cert As X509Certificate2 In store.Certificates
                    Dim sUsage As String = ""
                    Try
                        If cert.HasPrivateKey AndAlso TypeOf cert.PrivateKey Is ICspAsymmetricAlgorithm Then
                            sUsage = "KeyNumber." & DirectCast(cert.PrivateKey, ICspAsymmetricAlgorithm).CspKeyContainerInfo.KeyNumber.ToString()
                        End If
                    Catch ex As CryptographicException
                    End Try
                    dt.Rows.Add(cert.SerialNumber, cert.GetNameInfo(X509NameType.SimpleName, False), sUsage)
                Next
            Finally
                store.Close()
            End Try
            Return dt
        Catch ex As Exception
            subWriteLog("fcnMyStore2Datatable", ex.Message)
            Return Nothing
        End Try
    End Function
#End Region

#Region "Controls from any thread"
    ' Each helper runs its change on the control's own thread (Control.Invoke) when called from
    ' another thread, and directly otherwise.
    Private Sub subOnUI(ByVal ctrl As Control, ByVal work As Action)
        If ctrl Is Nothing Then Return
        If ctrl.InvokeRequired Then
            ctrl.Invoke(work)
        Else
            work()
        End If
    End Sub

    Public Sub subSetText(ByVal ctrl As Control, ByVal sText As String)
        subOnUI(ctrl, Sub() ctrl.Text = sText)
    End Sub

    Public Sub subSetEnabledButtonCallback(ByVal btn As Control, ByVal isEnabled As Boolean)
        subOnUI(btn, Sub() btn.Enabled = isEnabled)
    End Sub

    Public Sub subSetEnabledButtonCallback(ByVal btn As ToolStripItem, ByVal isEnabled As Boolean)
        If btn.Owner Is Nothing Then
            btn.Enabled = isEnabled
        Else
            subOnUI(btn.Owner, Sub() btn.Enabled = isEnabled)
        End If
    End Sub

    ''' <summary>
    ''' Binds the grid to the table. Mono's binding opens an edit on the first row and keeps it
    ''' open until another row is current, so that a value set there would not be sorted: it is
    ''' closed at once.
    ''' </summary>
    Public Sub subSetDataSource2DataGridViewCallback(ByVal dgv As DataGridView, ByVal dt As DataTable)
        subOnUI(dgv, Sub()
                         dgv.DataSource = dt
                         If dt IsNot Nothing AndAlso dgv.BindingContext IsNot Nothing Then dgv.BindingContext(dt).EndCurrentEdit()
                     End Sub)
    End Sub

    Public Sub subSetSortDataGridViewCallback(ByVal dgv As DataGridView, ByVal sColumn As String)
        subOnUI(dgv, Sub() dgv.Sort(dgv.Columns(sColumn), ListSortDirection.Ascending))
    End Sub

    Public Sub subSetVisibleColumnDataGridViewCallback(ByVal dgv As DataGridView, ByVal sColumn As String, ByVal isVisible As Boolean)
        subOnUI(dgv, Sub() dgv.Columns(sColumn).Visible = isVisible)
    End Sub

    ''' <summary>Empties the grid: the rows of its DataTable when it is bound to one.</summary>
    Public Sub subClearRowDataGridViewCallback(ByVal dgv As DataGridView)
        subOnUI(dgv, Sub()
                         If TypeOf dgv.DataSource Is DataTable Then
                             DirectCast(dgv.DataSource, DataTable).Rows.Clear()
                         Else
                             dgv.Rows.Clear()
                         End If
                     End Sub)
    End Sub

    Public Sub subSetComboSelectionCallback(ByVal cbo As ComboBox, ByVal iIndex As Integer)
        subOnUI(cbo, Sub() cbo.SelectedIndex = iIndex)
    End Sub

    Public Sub subSetControlRefresh(ByVal ctrl As Control)
        subOnUI(ctrl, Sub() ctrl.Refresh())
    End Sub

    ''' <summary>Adds the row at the end of the grid.</summary>
    Public Sub subAddRowGrid(ByVal dgv As DataGridView, ByVal row As DataGridViewRow)
        subOnUI(dgv, Sub() dgv.Rows.Add(row))
    End Sub

    ''' <summary>Inserts the row at the top of the grid.</summary>
    Public Sub subInsertRowGrid(ByVal dgv As DataGridView, ByVal row As DataGridViewRow)
        subOnUI(dgv, Sub() dgv.Rows.Insert(0, row))
    End Sub

    Public Sub subRemoveRowGrid(ByVal dgv As DataGridView, ByVal iIndex As Integer)
        subOnUI(dgv, Sub() dgv.Rows.RemoveAt(iIndex))
    End Sub
#End Region

End Module
