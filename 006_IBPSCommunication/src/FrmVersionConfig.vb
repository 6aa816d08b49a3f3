' A settings dialog for viewing and changing four folder paths (CITAD, updater, version and
' communication) held in CommonUsing globals. On load the text boxes are filled from those
' globals, and each browse button opens a folder dialog that starts at the box's current folder.
' Saving first runs the directory checks, which stop at the first bad path with a message in the
' current language and focus on that box. Only when every check passes are four UPDATE statements
' sent through clsDAL, and only if they succeed are the globals refreshed and the form closed with
' OK.
Imports System.IO
Imports Common

Public Class FrmVersionConfig

    ''' <summary>
    ''' The globals are written back only in subSave, so closing the form without saving leaves them
    ''' as loaded here.
    ''' </summary>
    Private Sub FrmVersionConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtCITAD_DIR.Text = CommonUsing.gCITAD_DIR
        txtUpdater.Text = CommonUsing.gUPDATER_DIR
        txtVersion_Dir.Text = CommonUsing.gVERSION_DIR
        txtCommmunication_Dir.Text = CommonUsing.gIBPSCommunication_DIR


    End Sub
    ''' <summary>
    ''' The dialog starts at the box's path when it names an existing folder, else at the startup
    ''' path, so an empty or mistyped box still opens a valid location; cancelling leaves the box
    ''' unchanged. The other three browse routines follow the same pattern.
    ''' </summary>
    Sub subOpenVersionDir()
        Dim str As String
        If System.IO.Directory.Exists(txtVersion_Dir.Text) Then
            str = txtVersion_Dir.Text
        Else
            str = Application.StartupPath
        End If

        DirVersion.SelectedPath = str

        If DirVersion.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtVersion_Dir.Text = DirVersion.SelectedPath
        End If
    End Sub

    Sub subOpenPathCITAD()

        ' Only this browse routine catches exceptions; the error is shown and the text box keeps
        ' its old value.
        Try

            Dim str As String
            If System.IO.Directory.Exists(txtCITAD_DIR.Text) Then
                str = txtCITAD_DIR.Text
            Else
                str = Application.StartupPath
            End If

            DirCITAD.SelectedPath = str

            If DirCITAD.ShowDialog = Windows.Forms.DialogResult.OK Then
                txtCITAD_DIR.Text = DirCITAD.SelectedPath
            End If

        Catch ex As Exception
            MsgBox("ex" & ex.ToString)
        End Try

    End Sub

    Sub subOpenPathUPDATER()
        Dim str As String
        If System.IO.Directory.Exists(txtUpdater.Text) Then
            str = txtUpdater.Text
        Else
            str = Application.StartupPath
        End If

        DirUPDATER.SelectedPath = str

        If DirUPDATER.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtUpdater.Text = DirUPDATER.SelectedPath
        End If
    End Sub

    Sub subOpenPathCommunication()
        Dim str As String
        If System.IO.Directory.Exists(txtCommmunication_Dir.Text) Then
            str = txtCommmunication_Dir.Text
        Else
            str = Application.StartupPath
        End If

        DirCom.SelectedPath = str

        If DirCom.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtCommmunication_Dir.Text = DirCom.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: CITAD, communication, updater, version. Each failure shows a
    ''' message (Vietnamese when gLang is "VN", English otherwise), focuses the box and returns
    ''' False at once, so later paths are not checked. The version folder only has to exist, while
    ''' the other three must also contain a named file. blnCheck is never changed, so passing every
    ''' check returns True.
    ''' </summary>
    Function fcnCheckExistDir() As Boolean
        Dim blnCheck As Boolean = True

        If Not System.IO.Directory.Exists(txtCITAD_DIR.Text) Then
            If (CommonUsing.gLang = "VN") Then
                MsgBox("Kiểm tra lại thông tin CIWEB!", MsgBoxStyle.Exclamation, Me.Text)
            Else
                MsgBox("CIWEB Directory is invalid!", MsgBoxStyle.Exclamation, Me.Text)
            End If
            txtCITAD_DIR.Focus()
            Return False
        Else
            ' The file name is appended with a backslash, which is then swapped for the platform
            ' separator, e.g. "C:\CITAD" is tested as "C:\CITAD\CITAD.Master".
            If Not System.IO.File.Exists((txtCITAD_DIR.Text & "\CITAD.Master").Replace("\"c, IO.Path.DirectorySeparatorChar)) Then
                If (CommonUsing.gLang = "VN") Then
                    MsgBox("Kiểm tra lại thông tin CIWEB!", MsgBoxStyle.Exclamation, Me.Text)
                Else
                    MsgBox("CIWEB Directory is invalid!", MsgBoxStyle.Exclamation, Me.Text)
                End If
                txtCITAD_DIR.Focus()
                Return False
            End If
        End If

        ' The communication folder counts as valid only when IBPSCommunication.exe is inside it.
        If Not System.IO.Directory.Exists(txtCommmunication_Dir.Text) Then
            If (CommonUsing.gLang = "VN") Then
                MsgBox("Kiểm tra lại thông tin Truyền thông!", MsgBoxStyle.Exclamation, Me.Text)
            Else
                MsgBox("Communication Directory is invalid!", MsgBoxStyle.Exclamation, Me.Text)
            End If
            txtCommmunication_Dir.Focus()
            Return False
        Else
            If Not System.IO.File.Exists((txtCommmunication_Dir.Text & "\IBPSCommunication.exe").Replace("\"c, IO.Path.DirectorySeparatorChar)) Then
                If (CommonUsing.gLang = "VN") Then
                    MsgBox("Kiểm tra lại thông tin Truyền thông!", MsgBoxStyle.Exclamation, Me.Text)
                Else
                    MsgBox("Communication Directory is invalid!", MsgBoxStyle.Exclamation, Me.Text)
                End If
                txtCommmunication_Dir.Focus()
                Return False
            End If
        End If

        ' The updater folder counts as valid only when UpdateVersion.exe is inside it.
        If Not System.IO.Directory.Exists(txtUpdater.Text) Then
            If (CommonUsing.gLang = "VN") Then
                MsgBox("Kiểm tra lại thông tin UPDATER!", MsgBoxStyle.Exclamation, Me.Text)
            Else
                MsgBox("UPDATER Directory is invalid!", MsgBoxStyle.Exclamation, Me.Text)
            End If
            txtUpdater.Focus()
            Return False
        Else
            If Not System.IO.File.Exists((txtUpdater.Text & "\UpdateVersion.exe").Replace("\"c, IO.Path.DirectorySeparatorChar)) Then
                If (CommonUsing.gLang = "VN") Then
                    MsgBox("Kiểm tra lại thông tin UPDATER!", MsgBoxStyle.Exclamation, Me.Text)
                Else
                    MsgBox("UPDATER Directory is invalid!", MsgBoxStyle.Exclamation, Me.Text)
                End If
                txtUpdater.Focus()
                Return False
            End If
        End If
        If Not System.IO.Directory.Exists(txtVersion_Dir.Text) Then
            If (CommonUsing.gLang = "VN") Then
                MsgBox("Kiểm tra lại thông tin Thư mục Version !", MsgBoxStyle.Exclamation, Me.Text)
            Else
                MsgBox("Version Directory is invalid!", MsgBoxStyle.Exclamation, Me.Text)
            End If
            txtVersion_Dir.Focus()
            Return False
        End If
        Return blnCheck

    End Function

    Sub subSave()
        ' Bound 3 gives four elements, indexes 0 to 3, one statement per setting.
        Dim sSQL(3) As String

        ' Validation comes before any SQL is built, so an invalid path causes no database write.
        If Not fcnCheckExistDir() Then Exit Sub


        ' Single quotes are doubled so a path such as "D:\It's" becomes 'D:\It''s' inside the SQL
        ' string literal.
        sSQL(0) = "UPDATE  tblENV_CONTROL SET VALUE='" & Replace(txtCITAD_DIR.Text, "'", "''") & "' WHERE TYPE='CITAD_DIR'"
        sSQL(1) = "UPDATE  tblENV_CONTROL SET VALUE='" & Replace(txtUpdater.Text, "'", "''") & "' WHERE TYPE='UPDATER_DIR'"
        sSQL(2) = "UPDATE  tblENV_CONTROL SET VALUE='" & Replace(txtVersion_Dir.Text, "'", "''") & "' WHERE TYPE='VERSION_DIR'"
        sSQL(3) = "UPDATE  tblENV_CONTROL SET VALUE='" & Replace(txtCommmunication_Dir.Text, "'", "''") & "' WHERE TYPE='COMMUNICATION_DIR'"
        ' A connection is opened only when one is not already open.
        If Not clsDAL.isConnected Then clsDAL.Connect()
        ' The globals are updated only after the statements succeed, so the in-memory values match
        ' what was stored.
        If clsDAL.ExecNonQueries(sSQL, True) Then
            CommonUsing.gCITAD_DIR = txtCITAD_DIR.Text
            CommonUsing.gUPDATER_DIR = txtUpdater.Text
            CommonUsing.gVERSION_DIR = txtVersion_Dir.Text
            CommonUsing.gIBPSCommunication_DIR = txtCommmunication_Dir.Text

            ' OK lets the caller tell a saved change from a plain close, since btnClose does not
            ' set DialogResult.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            ' On failure the form stays open with the entered paths, so the user can retry.
            If (CommonUsing.gLang = "VN") Then
                MsgBox("Không cập nhật được dữ liệu!", MsgBoxStyle.Exclamation, Me.Text)
            Else
                MsgBox("Update data FAIL!", MsgBoxStyle.Exclamation, Me.Text)
            End If
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' The button handlers only delegate to the routines above.
    ''' </summary>
    Private Sub btnCITAD_DIR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCITAD_DIR.Click
        subOpenPathCITAD()
    End Sub

    Private Sub btnUpdate_Dir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate_Dir.Click
        subOpenPathUPDATER()
    End Sub

    ''' <summary>
    ''' Closing here discards any edits, because nothing is written back to the globals.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        subSave()
    End Sub

    Private Sub btnVersion_Dir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVersion_Dir.Click
        subOpenVersionDir()
    End Sub

    Private Sub btnCommmunication_Dir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCommmunication_Dir.Click
        subOpenPathCommunication()
    End Sub
End Class
