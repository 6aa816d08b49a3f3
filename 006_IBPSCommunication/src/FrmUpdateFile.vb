' Lets an operator pick a file, look up its stored key, then either register it in the file list
' and stage a copy in the download directory, or decrypt it and log its contents.
' btnFileImport_Click must run first. It sets sFile to the bare file name, fills txtFileKey from
' tblFile_List and sets sType, which both subImport and subSave check before acting.
' FrmUpdateFile_Load configures objDAL from the global connection settings, and the picker
' connects it on first use. subImport clears the text boxes afterwards, while sType and sFile keep
' their last values.
Imports System.IO
Imports DBTools
Imports Common.CommonUsing
Public Class FrmUpdateFile
    Private dtFile As DataTable
    Private SQL As String
    Private objDAL As DAL
    Private sFile, sType As String 'sType: 00: OK, 01: file KO
    Private f As FileInfo

    Public Sub subImport()
        Dim bCheckInsertFile As Boolean = False
        If sType <> "" Then
            bCheckInsertFile = fcnUpdateFileList(sFile, gTRX_DATE, "N", "N", "N", txtFileKey.Text.Trim, objDAL, True)
            Dim fInfo As FileInfo
            fInfo = New FileInfo(txtFileImport.Text)
            ' The folder paths are compared as text, so a file already inside gFileDownloadDir is
            ' not copied onto itself. The copy happens only when the list update returned True.
            If bCheckInsertFile = True And fInfo.Directory.ToString <> gFileDownloadDir Then
                ' The True argument overwrites any staged file of the same name.
                File.Copy(txtFileImport.Text, gFileDownloadDir & "\" & sFile, True)
                Dim msg As String
                If gLang = "VN" Then
                    msg = "Sẵn sàng cập nhật file: " & sFile
                Else
                    msg = "Processing file: " & sFile & " ready"
                End If
                subShowFormMessage(msg)
            End If
            txtFileImport.Text = ""
            txtFileKey.Text = ""
        End If

    End Sub

    Private Sub btnFileImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileImport.Click
        If ofdFile.ShowDialog() = DialogResult.OK Then
            ' Cleared before the existence check; a cancelled dialog skips this block and keeps
            ' the previous selection.
            sType = ""
            txtFileImport.Text = ofdFile.FileName
            sFile = txtFileImport.Text
            If File.Exists(sFile) Then
                Dim fInfo As FileInfo
                fInfo = New FileInfo(sFile)
                sFile = fInfo.Name
                If objDAL.isConnected = False Then
                    objDAL.Connect()
                End If
                ' Single quotes are doubled so a name such as a'b.txt stays one SQL string
                ' literal.
                SQL = "SELECT * FROM tblFile_List WHERE TRX_FILE_NAME='" & sFile.Replace("'", "''") & "'"
                dtFile = objDAL.ExecQuery(SQL, "tbl")
                If dtFile.Rows.Count > 0 Then
                    ' When several rows share the name, only the first row's key is used.
                    txtFileKey.Text = dtFile.Rows(0).Item("FILE_KEY").ToString
                Else
                    txtFileKey.Text = ""
                End If
                sType = "00"
            Else
                sType = "01"
            End If
        End If
    End Sub

    Private Sub FrmUpdateFile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        objDAL = New DAL("SQL")
        objDAL.DBType = DBType
        objDAL.ServerName = DBServerName
        objDAL.DatabaseName = DBDatabaseName
        objDAL.UserName = DBUserName
        objDAL.Password = DBPassword
        ' The decrypt button appears only when ibps.txt exists in the current working directory.
        btnSave.Visible = File.Exists("ibps.txt")
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        subSave()
    End Sub

    Public Sub subSave()
        If sType = "" Then Exit Sub
        Dim err, sInputFile, sOk, header As String
        Dim trailer As String
        Dim arr(), new_arr() As String
        err = ""
        sInputFile = txtFileImport.Text
        ' The returned code picks what is logged: "00" logs header and trailer, "01" also logs
        ' every row of arr, and "02" shows a message box. Any other code does nothing.
        err = objCom.fcnDecryptFile(sInputFile, header, arr, new_arr, trailer, sOk)
        Select Case err
            Case "00"
                Call subWriteLog("Header", header)
                Call subWriteLog("Trailer", trailer)
            Case "01"
                Call subWriteLog("Header", header)
                Dim i As Integer
                For i = 0 To arr.Length - 1
                    Call subWriteLog("row " & i.ToString, arr(i))
                Next
                Call subWriteLog("Trailer", trailer)
            Case "02"
                MsgBox("Không giải mã được file")
        End Select
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnReProcessFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReProcessFile.Click
        Call subImport()
    End Sub
End Class
