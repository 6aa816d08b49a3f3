Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports Xunit
Imports Common

''' <summary>
''' Common.CommonUsing, shared by the gateway program, the updater and their libraries: settings
''' files, the log, hashing, encryption, dates, file names and version packages.
''' </summary>
Public Class CommonUsingTests
    ''' <summary>
    ''' Each call gives a new name in the temp folder, with the GUID as 32 hex digits and no dashes,
    ''' so tests never share a file. Nothing is created here. With an empty extension the name
    ''' serves as a folder name.
    ''' </summary>
    Private Shared Function TempFile(ByVal sExt As String) As String
        Return Path.Combine(Path.GetTempPath(), "citad_" & Guid.NewGuid().ToString("N") & sExt)
    End Function

    <Fact>
    Public Sub DatabaseSettingsWrittenAreReadBack()
        Dim sFile As String = TempFile(".ini")
        ' The password holds "=" and ";", so the round trip checks that these characters come back
        ' unchanged from the settings file.
        CommonUsing.subWriteFileConfig(sFile, "ORA", "db-host", "127.0.0.1:3307/CITAD", "citad", "p=a;ss")
        Dim sType As String = "", sServer As String = "", sDb As String = "", sUser As String = "", sPass As String = ""
        ' subReadConfigDB fills its five ByRef arguments in the same order that subWriteFileConfig
        ' took them: type, server, database, user, password.
        CommonUsing.subReadConfigDB(sFile, sType, sServer, sDb, sUser, sPass)
        Assert.Equal(New String() {"ORA", "db-host", "127.0.0.1:3307/CITAD", "citad", "p=a;ss"}, New String() {sType, sServer, sDb, sUser, sPass})
        File.Delete(sFile)
    End Sub

    <Fact>
    Public Sub MissingSettingsFileGivesEmptyValues()
        ' The settings dialog is then filled from these values, so none may stay Nothing.
        Dim sType As String = Nothing, sServer As String = Nothing, sDb As String = Nothing, sUser As String = Nothing, sPass As String = Nothing
        ' The fresh name is never created, so the read meets a missing file. All five variables
        ' start as Nothing, so the assert proves that the call itself sets each one to "".
        CommonUsing.subReadConfigDB(TempFile(".ini"), sType, sServer, sDb, sUser, sPass)
        Assert.Equal(New String() {"", "", "", "", ""}, New String() {sType, sServer, sDb, sUser, sPass})
    End Sub

    <Fact>
    Public Sub LanguageSettingsWrittenAreReadBack()
        ' The language calls take no file path, so the test runs them from a fresh empty folder
        ' made current. The current folder is process-wide, so the old one is put back in Finally.
        Dim sDir As String = Directory.GetCurrentDirectory()
        Dim sTmp As String = Directory.CreateDirectory(TempFile("")).FullName
        Directory.SetCurrentDirectory(sTmp)
        Try
            Dim sLang As String = "VN", sAuto As String = "00", sOrder As String = "01"
            ' The values passed in equal the expected ones, so this first assert holds whether the
            ' read keeps its inputs or sets these same values.
            CommonUsing.subReadLangConfig(sLang, sAuto, sOrder)
            Assert.Equal(New String() {"VN", "00", "01"}, New String() {sLang, sAuto, sOrder})
            ' The written values all differ from the first ones, so the second read must really
            ' return what was written, not keep its inputs.
            CommonUsing.subWriteLangConfig("EN", "02", "00")
            CommonUsing.subReadLangConfig(sLang, sAuto, sOrder)
            Assert.Equal(New String() {"EN", "02", "00"}, New String() {sLang, sAuto, sOrder})
        Finally
            Directory.SetCurrentDirectory(sDir)
            ' The recursive delete also removes whatever settings file the write left in the
            ' folder.
            Directory.Delete(sTmp, True)
        End Try
    End Sub

    <Fact>
    Public Sub LogLineGoesToTheDaysFileUnderTheProgramFolder()
        ' The log lies under the program's folder, so the line is written in a domain based on
        ' this folder, as the program runs from its own.
        Dim sBase As String = Path.GetDirectoryName(GetType(CommonUsingTests).Assembly.Location)
        ' The unique mark lets the assert find this run's line in a day file that other runs may
        ' also append to.
        Dim sMark As String = Guid.NewGuid().ToString("N")
        ' The child domain's ApplicationBase is the test assembly's folder, so code there sees
        ' that folder as the program's own. The callback is a Shared method without arguments, so
        ' the mark crosses the domain boundary through SetData and GetData.
        Dim domain As AppDomain = AppDomain.CreateDomain("CommonUsingTests", Nothing, New AppDomainSetup With {.ApplicationBase = sBase})
        Try
            domain.SetData("mark", sMark)
            ' DoCallBack runs WriteLogInDomain inside the child domain. The domain is unloaded in
            ' Finally even when the call throws.
            domain.DoCallBack(AddressOf WriteLogInDomain)
        Finally
            AppDomain.Unload(domain)
        End Try
        ' The day file is LOG under the assembly folder, named by the current date as eight digits
        ' year-month-day plus ".log".
        Dim sLog As String = File.ReadAllText(Path.Combine(sBase, "LOG", Now.ToString("yyyyMMdd") & ".log"))
        ' The fields of the line are joined by " | " in the order: method name, mark, detail.
        Assert.Contains("subConnectRPC | " & sMark & " | Không kết nối", sLog)
    End Sub

    Private Shared Sub WriteLogInDomain()
        ' This runs in the child domain, so the mark comes from that domain's data, not from a
        ' field of the test.
        CommonUsing.subWriteLog("subConnectRPC", CStr(AppDomain.CurrentDomain.GetData("mark")), "Không kết nối")
    End Sub

    ''' <summary>
    ''' The expected value is 32 upper-case hex digits with no separators.
    ''' </summary>
    <Fact>
    Public Sub MD5HashIsUpperCaseHexOfTheText()
        ' The same form as the site's MD5Hash, since both check TBLUSER.PASSWORDS.
        Assert.Equal("900150983CD24FB0D6963F7D28E17F72", CommonUsing.MD5Hash("abc"))
    End Sub

    <Fact>
    Public Sub TextEncryptedIsDecryptedBack()
        ' The text has letters outside ASCII, so the round trip covers multi-byte UTF characters.
        Dim sCipher As String = CommonUsing.EncryptText2("mật khẩu dial-up")
        Assert.NotEqual("mật khẩu dial-up", sCipher)
        Assert.Equal("mật khẩu dial-up", CommonUsing.DecryptText2(sCipher))
        ' Input that is not Base64 gives "" instead of an exception.
        Assert.Equal("", CommonUsing.DecryptText2("not base64!"))
    End Sub

    <Fact>
    Public Sub FileLineIsDecryptedWithTheFilesKey()
        ' A content line as the central server sends it: triple-DES (ECB) under the MD5 of the
        ' file's key, in Base64.
        Dim sKey As String = New String("K"c, 64)
        ' The cipher text is built here with the framework's TripleDES. The key is the 16-byte MD5
        ' of the UTF-8 key text, which is a two-key triple-DES key. The mode is ECB with PKCS7
        ' padding, and the result is in Base64, the form that fcn3DES_Decrypt2 must undo.
        Dim sCipher As String
        Using tdes As TripleDES = TripleDES.Create()
            tdes.Key = MD5.Create().ComputeHash(Encoding.UTF8.GetBytes(sKey))
            tdes.Mode = CipherMode.ECB
            tdes.Padding = PaddingMode.PKCS7
            Dim b() As Byte = Encoding.UTF8.GetBytes("101001 Nguyễn 1500000")
            sCipher = Convert.ToBase64String(tdes.CreateEncryptor().TransformFinalBlock(b, 0, b.Length))
        End Using
        Dim sPlain As String = ""
        ' The call reports success as True and hands the plain text back through its ByRef third
        ' argument.
        Assert.True(CommonUsing.fcn3DES_Decrypt2(sCipher, sKey, sPlain, "IBPS01"))
        Assert.Equal("101001 Nguyễn 1500000", sPlain)
        ' A different 64-character key gives a different MD5 and so a different triple-DES key,
        ' and the call reports False.
        Assert.False(CommonUsing.fcn3DES_Decrypt2(sCipher, New String("X"c, 64), sPlain, "IBPS01"))
    End Sub

    <Fact>
    Public Sub DatesConvertBetweenStoredAndShownForms()
        ' An eight-digit year-month-day text becomes a Date at midnight.
        Assert.Equal(New Date(2026, 12, 14), CommonUsing.fcnGetDate("20261214"))
        ' The stored form yyyyMMddHHmmss is shown as dd/MM/yyyy HH:mm:ss. fcnConvDate turns it
        ' back, and an eight-digit input gives the date part alone.
        Assert.Equal("14/12/2026 09:05:07", CommonUsing.fcnConvertTrxDate("20261214090507"))
        Assert.Equal("20261214090507", CommonUsing.fcnConvDate("14/12/2026 09:05:07"))
        Assert.Equal("14/12/2026", CommonUsing.fcnConvertTrxDate("20261214"))
    End Sub

    <Fact>
    Public Sub FullNameSplitsAtTheLastSeparator()
        Dim sDir As String = "", sName As String = ""
        ' Only the last "/" splits. The folder part keeps its inner "/" and loses the separator at
        ' the split point.
        CommonUsing.subSplitFile("IN/20261214" & "/" & "IBPS0120261214.txt", sDir, sName)
        Assert.Equal("IN/20261214", sDir)
        Assert.Equal("IBPS0120261214.txt", sName)
    End Sub

    <Fact>
    Public Sub VersionPackageIsUnpackedUnderTheVersionFolder()
        Dim sZip As String = TempFile(".zip")
        Dim sDir As String = TempFile("")
        ' The one entry sits two folders deep under a name beginning with sPrefix. After
        ' extraction the same relative path must exist under sDir, which is still only a name
        ' before the call.
        Using zip As New Ionic.Zip.ZipFile()
            zip.AddEntry(CommonUsing.sPrefix & "202612141.0/COM/readme.txt", "new version")
            zip.Save(sZip)
        End Using
        CommonUsing.ExtractZipFile(sZip, sDir)
        Assert.Equal("new version", File.ReadAllText(Path.Combine(sDir, CommonUsing.sPrefix & "202612141.0", "COM", "readme.txt")))
        File.Delete(sZip)
        Directory.Delete(sDir, True)
    End Sub

    <Fact>
    Public Sub BackupThatCannotBeMadeIsReportedAsFailed()
        ' The backup root lies below a plain file, so its folders cannot be made.
        Dim sDir As String = TempFile("")
        ' sDir plays the program folder, with one file bin/a.dll to back up.
        Directory.CreateDirectory(Path.Combine(sDir, "bin"))
        File.WriteAllText(Path.Combine(sDir, "bin", "a.dll"), "old")
        ' sBlock is made a plain empty file, so the backup root below it cannot be created.
        Dim sBlock As String = TempFile("")
        File.WriteAllText(sBlock, "")
        Dim oVer As New clsVersion With {.PATH = sDir, .PATH_BACKUP = Path.Combine(sBlock, "BACKUP")}
        ' fcnCopyBackupFile reports the failed backup as False instead of throwing.
        Assert.False(oVer.fcnCopyBackupFile(New String() {"bin\a.dll"}))
        File.Delete(sBlock)
        Directory.Delete(sDir, True)
    End Sub
End Class
