' Holds the communication form's menu and toolbar handlers, the form's load sequence, a few test
' and maintenance routines, and the periodic cycle that starts the gateway and file jobs.
' subRunThreading is that cycle. It starts each job only when the job's Boolean flag is True. The
' matching sub* runner sets the flag to False while it works and back to True in a Finally or
' Catch block, so a job is not started again while an earlier run is still marked as busy.
' subUpdateVersionInfoX writes file version rows, and subGenVersion feeds it a list of files of
' type "COM".
Imports System.ServiceProcess
Imports System.IO
Imports Common.CommonUsing

Partial Public Class frmCommunication
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Decrypts a fixed ciphertext with fcn3DES_Decrypt and compares it with a fixed expected
    ''' record. It shows the decrypted text first and then the True/False result in two message
    ''' boxes. The comparison covers the whole string, so the result is True only if the record
    ''' matches down to its last padding character.
    ''' </summary>
    Public Sub subEncrypt()
        Dim bMatch As Boolean
        Dim sDecrypted As String = fcn3DES_Decrypt("eNPEnoJDHKbGZlIlf4S4aYIaGn2nuEvmMmznnMLjNZ5vC1P8iZHmAW2vu9QRSTABfCOIKha6mbLjuDjGcydYdK5jTlnPa0medUztcVmrYeJ3+5d5oewsLWH0GgOwA71bEN/cwewmWKF4bj1wcqEjU+zH+dKGEauD+ABB4elvrRGCnMHUzHY/j0fQtctCUVEh9WffAAtfNvQ8esCPr9JQCBXw6Rrjle9MokvgxitYidEPlVv2hg6U0HxTnCyTVjV+QiMDRDkqrqD9mT/RYVtcOCwaNnqnl2E0U7UVmwM4dk6hoPf2ihz3h9H5+2s6aShxEJh51honGL4WvSNyuS00OSwPiPC7UFj5ht3Qd+JG+5nt5TWAVOGgFUDbymqzEbimAyN2Kl6dj0DkgEjM3UrbW08vLM9YTIVaUCSpunBvWRGgsb6O729abk5CGuDI0dp5ZxdsPz1a+nDlpUHcKZwBiiy7o5917L2VONZYJDrOX63TuvIeZikfHjTzpvgFqD1o3lVjsN7Ll4T+fs2WMHFhjdQVR+Oj/HXhXRcZSN5MFWVRZ+pRR7X5R+cKQHxIovdFYIWKBvbjmKIpC+ULBsCt7895RbnQmaTKoCTb1JIYK5cLMHXuOKHFiIMxR7klCmP+84WS9hMcCp3hCasI0K/u9jcxkc5N/8VDn53nKVdAjHgtyaUHUSUth+kLZkaXhWsCeASD+5pDyjLf8CdYdCdVshEC00EbGYKDQUq+ckySuAYH+ljtkppGvf6APkOhzZxdnzl9p6TY6ouBLB387kF3+PBrSxnM4gc7mdQZqsrEii13s5vlRVXSCKNIepH6/FLC6AIcecrqxFW6fgB7LQsJ/sIANMEhO3u4wmb9pjvb8bgpOO9fIgVA7lsDXecb/dF457Z3RqhbkQctAOAM+1fDvNFk2s0OtI+m9KlMzcR/Z8hI/OJOlela9+UWIyUTPsy5HleoAjeqkI6cUbn9s8SWXbLIhJY4CkxkM4jz8JyW3RH3vo1J4ijIdtCPEx2cY75c0P5dSF6gP9l5iFryG5Dovw638D2F9O+VfE/Oc5BOnhFFhkpVHF06KamKMy2/3JycSlRN+oKb5Mp8qOzVhsKpt6NiFKM4bW6GScJIAk361I6bW9CuYdCk0r1eaHvbBBQEt2fPLmgi83Vvz5DIl7aoHiiTIVLEIZCDcLu/X0f3v9FVUHZuLuTb47YyUQB0RSdzcbIm63hpi8ofyTQBbdKR4cnA8aum8JLuGp6hreUzY4j1ZjFDDY1YdoEDqgO/B5Tqxj+Eclr0vBFPRZ4xOpSjEOpXEa4vlZgHkEh6eA2dRqFT1bGpsrEgvchfe8Of/RiHbzortMh22Zt3dubORq1nQ+o+Kpt7KH6baimq4LGQJ6NCxVuLYuoo8tp8xNsimrk4DEW0lh2Lb1BG42dCqAws8UuCqJVbjFvFx/cSlZ9olRE6aJNdjsKSNDjuKwzZ3eudpiZzvHzsmszP8VHXzYP/DyLRATJMK9PuZfUGNL4pcA8aYWjcD2DxIKGmxbRG6kTLargxUgR3X2ACUs2MKPOFE5SB8gpfVrXP7xqW3DeTBUwvf6F98Jcoi1CNhHjAwuDDsLet3RY4z3ByiS/t0fkB07Wkr5FGRHxNc7+tTxhiKXqL270MUPPlmzcGsqVdzWGASGmg/GLGKE3vK4H8lE2l6VO9uj/z4TqOGCqWuzzGk7yqhrNPng77vKKw70nGYsuSDK0EPuHlbQDh1XfYm1Sh+lNM92n3LTJaI5YU99evNzKR7tD88wxSDW36ZdZeC1wBSziC0xWbKcv+JYjytyMVsV4KCoEeemPpcBVM1LNzDk1Uwz4pRNRcraCc9r+cAdUsqRYlUC/N9eyGPhq57N0cyiBtdMWBmNJ4afM8Ovm/F9m5+gXhvSdteE8/bGPG27dyi3lo97WnwYfVnD+qvPXmztIKG8L6KXJNhxOjRc8lnxwWdcAKgJ3TfUQ8GN9Wk0CfJfWXLA98nqhdZhVMW8B5Lnszj2Ni6x02Tr5YdVGPWCh8E0/SUSkUbZJocWz9HL10ka+iW9NyeacbO/cZXAoG+hetoGTarwQ8TMXk6NRtUggcTgvMXEjmnWz1+F0qqrMKXBXrvQ5g/qlp6lqJ2IX/QzODmMxW9KHzEMt5TW8LCblBQmf9ucnggC+nAfaeNwlHPe1Qn3gU/c3Namj6ssrHyumiEB6vrpXFmc1qY/fohi9BgmFKNLFHNrI2JbL9qSeE79Esq8uf97GDn7B+bJJJnUr8uKNtIcwc9YSVnrbgcmQ/C0w/G32moggkb61weCiX5WA1+y3NZM+9heI+rlP6d+ZsnxA27HKHnp+BfZlyI3Is6ermFjBhk4Ia7fSZlMa/R70++Q+MINxFz6oafJlCr6IICtwTSSbjj1nVE2ThO2VQ8YxhtivAapN9K9NQSxfq2odnnNdwiO8/s6u8d7C4o9vCWxAp1K4jFXuH2DAGzsoGNe7q673e4Cli7ydeVeqwRcErCoPJRcHyAeNRTeE/CE1bryxcLZPbxxfcA5Jo6F7FfUTt+AHatbZ1zonWBmaz624e1Q4gPRcVu+Tn/YFnM+LRmYIVsjFxN2hbCJM+W6tGMMNLWEqsfre515M+NlEDb3POu72f9Fhmexd6Htgu6wNlaZlrVfG+IjD9OMKHLrpS/6NrAFP0FTKnb5Os+ROGBEZCT7te7osJf94wiogq2pW41fX+Nm/yy3p3u5S3sKrx05VYLId5BipfTtgzxMh6ssZDl8KYoBZ5tjWKsZCtY8zXIsiIwxLlqJEMgb17jRvPMc79U/8NsQMUpcLWCV+SbeCfwzRSidQun0ySuUZbuuUMWb0I0P3MHX2F7qqVGmTc3zMDKj9sYWKfeiEdTfBUp1PP7m2Gn3LJg9XJYSLmTI71NLa9qRQ6GLosuzbhRoT3p0NwtGQVknOz5yg/qR6nVNcd/hmzQPNtFWiwpa9NRJs5bItmShBENwtZVpxoGfPdANCv/S9aYLKHve1kTU3yXBGJEmFnZCN8pwFeBHy9Vg3F2XDFyN6CHzf4IEgsyiJM6tkn0+tbG3YQxXW503Vq5ePvS+7uOs6JWa5YvaZdy+1N5iHR+G0FV7okXs04nbt+DmKGmOA9hFN3T68tA5Vmu78VMvrb7FLh4MdAJs9VHSVs2PoP5AFJ2zy+2IWN7IIKZpAmbV0C2DWh+sp4aQ0c4zcnE5MTyiOhbdG9ccQaxjvZ3H0y+kVhiuYrmNBTPcina2rKm1FwocYo5Eh/Ilb+ucpy15h43zZznLLjn+tJ/2Ama/i8jmvt1MB+CABZB2OI6PuzzTcJ4vwQN+9lgr3PkcxpVkntFIKfl6/SmECr9W/+Vpj6g8TA7vJZfWUFD5xzimHytahTUhdAzltpoNOvZPUkPhwCHlHjeH/23ZOA20AGyR9uPbc5IW/rJR0vS6TksIFt8sNf9+dAWPkUiB2I6wA7jwEI/W5QJqQTYfnib1hB+u63tsTOkULfMVoABFKXpbKSUbYi7cdAYL99eUOEzq6vnnYAK255iFn1AdsCfmWQPEUNcspDotyaXnsJ83grPSXDNynA7GSCS3HMiEZM/msJzDoLjFjBEoQwNRU9oErUU2l8r7wML6VVwJv4b3yZ6CLnX81/F5X1gJyZGUef", "<3DES_KEY>")
        Dim sExpected As String = "IBPS02002010010000200809042008090411011910907072    109070721003750002004090411013311100149200809040918081111110903032    109030321003710907072    1090707210903032    1090303220040904110133VND0000000000050171060000TRAN VAN BINH                                                                                                                                                                                                     CTY TNHH HOA BINH 12A PHAM NGOC THACH P9                                                                                                                                                                                                                                                                                                                                                                   0000000000280701998      CTY OTO VIET NAM DAEWOO(VIDAMCO)                                                                                                                                                                                                                                                                                                                                                                                                                                                                                                                                                                                             23907004155              CTY TNHH HOA BINH TT 95 PHAN TRAM GIA TRI 01 XE CAP LT 92U=29.935 USD THEO HD CV 070093 DA DAT COC 5 PHAN TRAM NGAY 29.11.07                                                                                                                                                                                                                                                                                                                                                                                                                                                                                                                          B1              200809041037100000146                                  110907072    10907072                                                                                                                                                                                                                                                                                                                                          30100v8yhRRocPFy0lvFrJeXO/1Xq+NvC8rVqui3RxpdsX4Tuv2raeBMjDcq5acse6XH1ct3iqXMzIntg4Q2DxMXRA+Ajw6svWts3bbQY7hjIS7jJID1df8H/U4Eb35Pj10QBpUxI07/bip5Tq1WzSgXu4kvtME+FVWfGAuA5rY2/4Rs=2008090410371047FC37C1      "

        bMatch = (sDecrypted = sExpected)
        MsgBox(sDecrypted)
        MsgBox(bMatch)
    End Sub

    ''' <summary>
    ''' Recomputes the MAC of every row in tblCERT_INFO with objCom.fcnCreateMAC_CERT and compares
    ''' it with the stored MAC. Each mismatch adds one line to a report. The report is shown only
    ''' when at least one row failed, so an empty table or a fully matching table shows nothing.
    ''' </summary>
    Public Sub subTestMAC_CERT()
        Dim b As Boolean
        Dim arr As DataTable = clsDAL.ExecQuery("SELECT SERIAL_NUMBER,MAC FROM tblCERT_INFO", "tbl")
        Dim sERROR_MAC As String = ""
        Dim i As Integer
        For i = 0 To arr.Rows.Count - 1
            b = objCom.fcnCreateMAC_CERT(arr.Rows(i).Item("SERIAL_NUMBER").ToString, clsDAL) = arr.Rows(i).Item("MAC").ToString
            If b = False Then
                ' b is always False when this line runs, so every report line reads "False:"
                ' followed by the serial number.
                sERROR_MAC &= b.ToString & ":" & arr.Rows(i).Item("SERIAL_NUMBER").ToString & ControlChars.NewLine
            End If

        Next
        If sERROR_MAC <> "" Then
            MsgBox(sERROR_MAC)
        End If
    End Sub

    ''' <summary>
    ''' The parameter has no type, so any object is accepted. Nothing becomes "" and anything else
    ''' becomes its ToString text. Both branches return the same text. If an exception occurs, it is
    ''' logged and Nothing is returned, which fcnSqlText later turns into "".
    ''' </summary>
    Private Function fFormatValue(ByVal str) As String
        Dim strReturn As String
        Try
            If str Is Nothing Then str = ""
            strReturn = str.ToString
            If strReturn = String.Empty Then
                Return ""
            Else
                Return strReturn
            End If
        Catch ex As Exception
            subWriteLog("fFormatValue", ex.Message)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a '...' SQL literal; for example,
    ''' ab'c becomes ab''c. Nothing gives "" rather than an exception.
    ''' </summary>
    Private Function fcnSqlText(ByVal sValue As String) As String
        If sValue Is Nothing Then Return ""
        Return sValue.Replace("'", "''")
    End Function



    ''' <summary>
    ''' Gathers file names from fcnGetFile_COM, turns them into full paths under the fixed PATH, and
    ''' records their version details under the type "COM".
    ''' </summary>
    Public Sub subGenVersion()
        Dim i As Integer
        Dim vDAL As New Common.clsVersion
        vDAL.getFileVersion_CIWEB()
        vDAL.PATH = "E:\cynetix\IBPSCommunication\IBPSCommunication\bin\Debug"
        Dim arr As String() = vDAL.fcnGetFile_COM()
        For i = 0 To arr.Length - 1
            ' subUpdateVersionInfoX opens each entry as a FileInfo, so bare names need the
            ' directory in front; for example, x.dll becomes PATH & "\x.dll".
            arr(i) = vDAL.PATH & "\" & arr(i).ToString
        Next
        subUpdateVersionInfoX("COM", arr, clsDAL)

    End Sub


    ''' <summary>
    ''' Makes one tblCI_VERSION row per file for the given VER_TYPE, updating the row if one exists
    ''' and inserting it if not. The existing rows are read once, before the loop. Each file is then
    ''' looked up by its name only, without its directory, in that in-memory table to choose between
    ''' UPDATE and INSERT.
    ''' </summary>
    Public Sub subUpdateVersionInfoX(ByVal sVER_TYPE As String, ByVal arrFile As String(), ByVal objDAL As DBTools.DAL)
        ' Fourteen digits with the year first, so sorting the stored text also sorts by time.
        Dim sDateFormat As String = "yyyyMMddHHmmss"

        Dim strQuery As String = ""
        Dim i As Integer = -1
        Dim sSQL As String = ""
        Dim arrTable As DataTable
        Dim vFileInfo As FileInfo
        Dim vFileVerInfo As FileVersionInfo
        ' Connects only when the DAL is not already connected, so an open connection is reused.
        If Not (objDAL.isConnected) Then objDAL.Connect()
        sSQL = "SELECT * FROM tblCI_VERSION WHERE VER_TYPE='" & fcnSqlText(sVER_TYPE) & "'"
        ' This snapshot is not re-read inside the loop. Rows written during the loop are therefore
        ' not seen by later lookups in the same call.
        arrTable = objDAL.ExecQuery(sSQL, "tbl")
        For i = 0 To arrFile.Length - 1
            vFileInfo = New FileInfo(arrFile(i))
            ' FileVersion is Nothing for a file without version resources. fFormatValue turns that
            ' into "", so the column gets an empty string.
            vFileVerInfo = FileVersionInfo.GetVersionInfo(vFileInfo.FullName)
            ' The snapshot is already limited to this VER_TYPE, so matching on FILE_NAME alone is
            ' enough to find the row.
            If fcnIsExistRecordDatatable(arrTable, "FILE_NAME='" & fcnSqlText(vFileInfo.Name) & "'") Then
                sSQL = "UPDATE tblCI_VERSION SET FILE_VERSION='" & _
                       fcnSqlText(fFormatValue(vFileVerInfo.FileVersion)) & _
                       "',FILE_SIZE='" & vFileInfo.Length.ToString & _
                       "',FILE_CREATED='" & vFileInfo.CreationTime.ToString(sDateFormat) & _
                       "',FILE_MODIFIED='" & vFileInfo.LastWriteTime.ToString(sDateFormat) & _
                       "' WHERE FILE_NAME='" & fcnSqlText(vFileInfo.Name) & _
                       "' AND VER_TYPE='" & fcnSqlText(sVER_TYPE) & "'"
            Else
                sSQL = "INSERT INTO tblCI_VERSION( VER_TYPE,FILE_NAME,FILE_VERSION,FILE_SIZE,FILE_CREATED,FILE_MODIFIED) " & _
                                   "VALUES('" & fcnSqlText(sVER_TYPE) & "','" & _
                                   fcnSqlText(vFileInfo.Name) & "','" & fcnSqlText(fFormatValue(vFileVerInfo.FileVersion)) & "','" & _
                                   vFileInfo.Length.ToString & "','" & _
                                   vFileInfo.CreationTime.ToString(sDateFormat) & "','" & vFileInfo.LastWriteTime.ToString(sDateFormat) & "'" & ")"
            End If
            ' Each statement runs as soon as it is built. If one throws, the loop stops, and the
            ' files handled before it stay written.
            objDAL.ExecNonQuery(sSQL, True)
        Next
    End Sub

    ''' <summary>
    ''' Decrypts one fixed downloaded .gz file with objCom.fcnDecryptFile and the key phrase, then
    ''' writes each line of the decrypted content to the log.
    ''' </summary>
    Public Sub subOpenFile()
        Dim KeyPhrase As String
        KeyPhrase = "<FILE_KEY_PHRASE>"


        Dim f As String = "D:\cynetix\IBPSCommunication\IBPSCommunication\bin\Debug\Downloads\RHV10020081021.135941.gz"

        Dim arrContent() As String
        Dim arrFileName() As String = Nothing
        Dim X As String = Nothing
        Dim sDATA_PASS_SECURITY As String

        objCom.fcnDecryptFile(f, sDATA_PASS_SECURITY, arrContent, arrFileName, X, KeyPhrase)

        Dim i As Integer
        ' arrContent is not assigned anywhere in this method before the loop, so it must come back
        ' filled from fcnDecryptFile.
        For i = 0 To arrContent.Length - 1
            subWriteLog(arrContent(i))
        Next
    End Sub

    ''' <summary>
    ''' Runs reg.bat from the startup folder once, if it exists, then moves it out of the way so the
    ''' next start skips it.
    ''' </summary>
    Public Sub subRegister_Dialup()
        Dim aDIR As New FileInfo(Application.StartupPath & "\reg.bat")
        If aDIR.Exists Then
            ' With Wait set to False, Shell returns at once. The five-second sleep gives the batch
            ' file time to run before it is copied and deleted.
            Shell(aDIR.FullName, AppWinStyle.Hide, False)
            System.Threading.Thread.Sleep(5000)
            ' FileInfo.Delete throws on a read-only file, so the read-only flag is cleared first.
            aDIR.IsReadOnly = False
            ' The copy overwrites any earlier copyreg.bat. Deleting the original is what stops the
            ' batch from running on the next load.
            aDIR.CopyTo(Application.StartupPath & "\copyreg.bat", True)
            aDIR.Delete()
        End If
    End Sub

    ''' <summary>
    ''' The load order is: align the time zone, make sure the thread is STA, handle reg.bat, then
    ''' subForm_Load.
    ''' </summary>
    Private Sub frmCommunication_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim tzi As New TimeZoneInfo(_TIME_ZONE_ID)
            ' The ids are compared case-insensitively through ToUpper, and the zone is replaced
            ' only when it differs. Any failure is logged, and loading continues.
            If TimeZoneInfo.CurrentTimeZone.Id.ToUpper <> _TIME_ZONE_ID.ToUpper Then
                TimeZoneInfo.CurrentTimeZone = tzi
                subWriteLog("TelvoTix: Changed TimeZone. CurrentTimeZone: ", TimeZoneInfo.CurrentTimeZone.DisplayName)

            End If
        Catch ex As Exception
            subWriteLog("TelvoTix: Change TimeZone Exception ", ex.ToString)
        End Try

        If System.Threading.Thread.CurrentThread.GetApartmentState() <> Threading.ApartmentState.STA Then System.Threading.Thread.CurrentThread.SetApartmentState(Threading.ApartmentState.STA)
        ' When reg.bat exists, this call delays subForm_Load by about five seconds because of the
        ' sleep inside it.
        subRegister_Dialup()
        subForm_Load()
    End Sub

    Private Sub tsbConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbConfig.Click
        subConfigConnectRPC()
    End Sub

    Private Sub tsbDisConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDisConnect.Click
        subDisConnectRPC()
    End Sub

    ''' <summary>
    ''' Flips the check value in column 0 of the clicked row. Any exception, such as one from a
    ''' negative RowIndex, is swallowed, so a bad click changes nothing.
    ''' </summary>
    Private Sub dgvFileQueue_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvFileQueue.CellContentClick
        Try
            If dgvFileQueue.Rows.Count > 0 Then
                If dgvFileQueue.Rows(e.RowIndex).Cells(0).Value = True Then
                    dgvFileQueue.Rows(e.RowIndex).Cells(0).Value = False
                Else
                    dgvFileQueue.Rows(e.RowIndex).Cells(0).Value = True
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub subRefreshFileQueue()
        ' File-queue refresh happens only while the RPC connection is up; otherwise the call does
        ' nothing.
        If isConnectRPC Then subShowFileCanRecvFromRPC()
    End Sub

    Private Sub TimerMsg_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerMsg.Tick
        subBackGroundSendMessage()
    End Sub

    Private Sub TimerFile_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerFile.Tick

        subManualReceiveFile()
    End Sub

    Private Sub mnuDangNhap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDangNhap.Click
        subDangNhap()
    End Sub

    Private Sub mnuLogoff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLogoff.Click
        subLogoff()

    End Sub

    Private Sub mnuDoiMatKhau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDoiMatKhau.Click

        Dim frmDoiMK As FrmDoiMatKhau = New FrmDoiMatKhau()
        frmDoiMK.ShowDialog()
        frmDoiMK.Dispose()

    End Sub

    Private Sub mnuKetThuc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKetThuc.Click
        subClose()

    End Sub

    ''' <summary>
    ''' Does nothing if Vietnamese is already active. Otherwise it applies the language, saves it
    ''' together with the current auto and order types, and makes the combo box display the column
    ''' named after the language code.
    ''' </summary>
    Private Sub mnuVietNam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVietNam.Click
        If gLang = "VN" Then Exit Sub
        gLang = "VN"
        subSetLang()
        subWriteLangConfig(gLang, sAUTO_TYPE, gOrder_Type)
        cboAutoOption.DisplayMember = gLang
    End Sub

    ''' <summary>
    ''' Same steps as the Vietnamese handler, using "EN".
    ''' </summary>
    Private Sub mnuEnglish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEnglish.Click
        If gLang = "EN" Then Exit Sub
        gLang = "EN"
        subSetLang()
        subWriteLangConfig(gLang, sAUTO_TYPE, gOrder_Type)
        cboAutoOption.DisplayMember = gLang
    End Sub

    Private Sub mnuPhienBan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPhienBan.Click
        fVer = New FrmVersionConfig()
        fVer.ShowDialog()
        fVer.Dispose()
    End Sub

    ''' <summary>
    ''' This handler has no Handles clause, so this declaration alone does not attach it to any menu
    ''' event.
    ''' </summary>
    Private Sub mnuGateConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        subShowConfigDBGW()
    End Sub

    ''' <summary>
    ''' Creates a new log window only if none exists yet or the previous one was disposed by
    ''' closing. Otherwise the open window is reused, brought to focus and made visible.
    ''' </summary>
    Private Sub mnuLOG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLOG.Click
        If flog Is Nothing Then
            flog = New frmViewLog()
            flog.Show()
        ElseIf flog.IsDisposed Then
            flog = New frmViewLog()
            flog.Show()
        End If
        flog.Focus()
        flog.Visible = True
    End Sub

    Private Sub mnuFileRequireRecv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileRequireRecv.Click
        subShowRequireReceiveFile()
    End Sub

    Private Sub mnuConfigGatewayDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConfigGatewayDir.Click
        subShowGatewayConfig()
    End Sub


    ''' <summary>
    ''' Clears isCore2CI while running and sets it again in Finally, so an exception still
    ''' re-enables the job while still reaching the caller. Core2CI always runs first. Core2CI_Auto
    ''' runs as well only when the bank code equals 79614001 or its three characters from index 2
    ''' are 903, 905 or 906; for example, a code like "79903001" has "903" there. Because VB's Or
    ''' evaluates every operand, a bank code shorter than five characters throws, but only after
    ''' Core2CI has finished.
    ''' </summary>
    Public Sub subCore2CI()
        isCore2CI = False
        Try
            objGWCITAD.Core2CI()
            If gBANK_CODE = "79614001" Or gBANK_CODE.Substring(2, 3) = "903" Or gBANK_CODE.Substring(2, 3) = "905" Or gBANK_CODE.Substring(2, 3) = "906" Then
                objGWCITAD.Core2CI_Auto()
            End If
        Finally
            isCore2CI = True
        End Try
    End Sub

    ''' <summary>
    ''' CI2Core is skipped when the three characters from index 2 of the bank code are "203". The
    ''' flag is still restored in Finally either way.
    ''' </summary>
    Public Sub subCI2Core()
        isCI2Core = False
        Try
            If gBANK_CODE.Substring(2, 3) <> "203" Then
                objGWCITAD.CI2Core()
            End If
        Finally
            isCI2Core = True
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same flag and "203" skip pattern as subCI2Core, applied to CIRecon2Core.
    ''' </summary>
    Public Sub subCIRecon2Core()
        isCIRecon2Core = False
        Try
            If gBANK_CODE.Substring(2, 3) <> "203" Then
                objGWCITAD.CIRecon2Core()
            End If
        Finally
            isCIRecon2Core = True
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same flag and "203" skip pattern, applied to UpdateResCodeCI2GW, with
    ''' isCIRescode2Core as its flag.
    ''' </summary>
    Public Sub subUpdateResCodeCI2GW()
        isCIRescode2Core = False
        Try
            If gBANK_CODE.Substring(2, 3) <> "203" Then
                objGWCITAD.UpdateResCodeCI2GW()
            End If
        Finally
            isCIRescode2Core = True
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same flag and "203" skip pattern, applied to ExportGateway, with isCIExport2Core as
    ''' its flag.
    ''' </summary>
    Public Sub subExportGW2Core()
        isCIExport2Core = False
        Try
            If gBANK_CODE.Substring(2, 3) <> "203" Then
                objGWCITAD.ExportGateway()
            End If
        Finally
            isCIExport2Core = True
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the gateway runners, this one catches and logs the exception. The Catch block also
    ''' sets isProcessFile back to True, so a failed run does not block later cycles.
    ''' </summary>
    <STAThread()> Public Sub subRunProcessFile()
        Try
            isProcessFile = False
            subProcessFile()
            isProcessFile = True
        Catch ex As Exception
            subWriteLog("subRunProcessFile Exception", ex.Message)
            isProcessFile = True
        End Try

    End Sub

    ''' <summary>
    ''' One pass of the work cycle. It reloads the bank info and shows the transaction date. It
    ''' rebinds the message grid when the date changes and fetches messages when the grid is empty.
    ''' It then starts file processing and each gateway job whose flag shows it is idle. Errors are
    ''' logged and do not stop later cycles.
    ''' </summary>
    Public Sub subRunThreading()
        Try
            subGetBankInfo()

            txtTRX_DATE.Text = fcnGetDate(gTRX_DATE).ToString("dd/MM/yyyy")

            ' _TRX_DATE keeps the date seen on the last pass. The grid is rebound, sorted by NO
            ' and given a hidden NO column only when gTRX_DATE moves to a new value.
            If _TRX_DATE <> gTRX_DATE Then
                Console.WriteLine(_TRX_DATE & "    " & gTRX_DATE)
                _TRX_DATE = gTRX_DATE
                'load Message Queue
                subSetDataSource2DataGridViewCallback(dgvMsgQueue, _dgvMsgQueue_datasource)
                subSetSortDataGridViewCallback(dgvMsgQueue, "NO")

                subSetVisibleColumnDataGridViewCallback(dgvMsgQueue, "NO", False)
            End If

            ' The message queue is read only when the grid is empty and fetching is enabled. Both
            ' conditions are evaluated, because And does not short-circuit.
            If dgvMsgQueue.RowCount = 0 And isGettingMessage = True Then
                subBackGroundViewMessageInQueue()
            End If

            If isProcessFile Then
                If bWRITE_LOG Then subWriteLog("ProcessFile begin")
                subBackGroundProcessFile()
                If bWRITE_LOG Then subWriteLog("ProcessFile end")
            End If

            ' Gateway jobs run only when the gateway is enabled with "1" and its database is
            ' connected.
            If gUseGateway = "1" And isConnectDBGateway Then
                ' The gateway object is created once, with two empty strings, and its parameters
                ' are reloaded on every pass before any job starts.
                If objGWCITAD Is Nothing Then objGWCITAD = New clsGWCITAD("", "")
                objGWCITAD.subSetGWParam()
                ' This call has no local Catch. An exception from it jumps to the outer handler
                ' and skips the remaining gateway jobs for this pass.
                If isCore2CI Then subBackGroundCore2CI()
                If isCI2Core Then
                    Try

                        subBackGroundCI2Core()
                    Catch
                        ' Sets the flag back to True after a failed start, so the job is not left
                        ' blocked for every later cycle.
                        isCI2Core = True
                    End Try

                End If
                If isCIRecon2Core Then
                    Try

                        subBackGroundCIRecon2Core()
                    Catch
                        isCIRecon2Core = True
                    End Try

                End If
                If isCIRescode2Core Then
                    Try

                        subBackGroundRescodeCore2CI()
                    Catch
                        isCIRescode2Core = True
                    End Try

                End If
                If isCIExport2Core Then
                    Try
                        If bWRITE_LOG Then subWriteLog("ExportCI2Core begin")
                        subBackGroundCIExport2Core()
                        If bWRITE_LOG Then subWriteLog("ExportCI2Core end")
                    Catch
                        isCIExport2Core = True
                    End Try

                End If
            End If


        Catch ex As Exception
            subWriteLog(Me.Name & ".subRunThreading", ex.Message)
        Finally
            ' Runs after every pass, including passes that failed, and forces a full garbage
            ' collection each time.
            GC.Collect()
        End Try

    End Sub


End Class
