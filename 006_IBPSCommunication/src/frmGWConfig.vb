' Shows the gateway settings held in the shared objGWCITAD object on a configuration form, lets
' the user change folders, import/export modes and Unicode conversion, and writes them back as
' rows of tblCI_PARA_GTW. On load, subForm_Load binds the two style combos through subInitCombo,
' copies values from objGWCITAD into the controls, then calls subRdbCheckChange so that the
' enabled controls match the chosen import and export types. The Save button runs subSave. It
' validates with fcnCheckPrivacyKey (only when the MAC box is ticked) and fcnCheckExistDir, copies
' the controls into objGWCITAD, and builds an array of SQL statements that runs in one
' ExecNonQueries call. It then reloads the gateway through objGWCITAD.subInitGW and closes the
' form. The globals gBANK_CODE and gLang, and the clsDALGW connection, are shared with the rest of
' the program.
Imports System.IO
Imports Common.CommonUsing
Imports FormCommon.clsCommon
Public Class frmGWConfig

    ''' <summary>
    ''' The combos are bound first, because assigning SelectedValue below only finds a row once
    ''' DataSource and ValueMember are set. Text boxes with no line here, such as the response and
    ''' backup folders, keep their designer values.
    ''' </summary>
    Sub subForm_Load()
        subInitCombo()
        Me.txtSTPDir.Text = objGWCITAD._PATH_FILE_OUTGOING_APP
        ' The STP folder row is shown for bank code "79614001", or for codes whose characters at
        ' index 2 to 4 are "903" or "905". For example, "01903001" gives Substring(2, 3) = "903".
        ' VB's Or evaluates every operand, so gBANK_CODE needs at least five characters or
        ' Substring throws.
        If gBANK_CODE = "79614001" Or gBANK_CODE.Substring(2, 3) = "903" Or gBANK_CODE.Substring(2, 3) = "905" Then
            Me.txtSTPDir.Visible = True
            Me.lblSTPdir.Visible = True
            Me.btnSTPDir.Visible = True
        Else
            Me.txtSTPDir.Visible = False
            Me.lblSTPdir.Visible = False
            Me.btnSTPDir.Visible = False
        End If
        Me.txtImportDir.Text = objGWCITAD._PATH_FILE_OUTGOING
        Me.txtExport_dir.Text = objGWCITAD._PATH_FILE_INCOMING
        'cau hinh letter
        Me.txtLetterImp.Text = objGWCITAD._PATH_LETTER_OUTGOING
        Me.txtLetterExport.Text = objGWCITAD._PATH_LETTER_INCOMING
        ' The package, e-sign and MAC boxes are forced unchecked and hidden here. With no other
        ' code in this form ticking them, subSave sees them off: it writes "0" for each flag and
        ' an empty PRIV_KEY.
        Me.chkAllowPackage.Checked = False
        Me.chkAllowPackage.Enabled = False
        Me.chkAllowCheckEsign.Enabled = False
        Me.chkAllowCheckEsign.Checked = False
        Me.chkAllowCheckEsign.Visible = False
        Me.chkAllowCheckMac.Checked = False
        Me.chkAllowCheckMac.Visible = False
        Me.chkAllowPackage.Checked = False
        Me.chkAllowPackage.Visible = False

        ' The flag is kept as the string "1" or "0"; only "1" ticks the box.
        Me.chkAllowPass1Step.Checked = objGWCITAD._ALLOW_PASS_1_STEP = "1"
        Me.rdbFileImport1.Checked = objGWCITAD._IMPORTTYPE = clsGWCITAD.ImportExportType.FileBased
        Me.rdbFileImport2.Checked = objGWCITAD._IMPORTTYPE = clsGWCITAD.ImportExportType.TableBased
        Me.rdbFileExport1.Checked = objGWCITAD._EXPORTTYPE = clsGWCITAD.ImportExportType.FileBased
        Me.rdbFileExport2.Checked = objGWCITAD._EXPORTTYPE = clsGWCITAD.ImportExportType.TableBased
        ' Maps the stored style to a Status_code string: NewStyle21 gives "00", NewStyle gives
        ' "01", OldStyle gives "02", and any other value gives "03". subSave rebuilds the same
        ' mapping when it writes IMPORT_STYLE and EXPORT_STYLE.
        Me.cboImport.SelectedValue = IIf(objGWCITAD._IMPORTSTYLE = clsGWCITAD.ImportExportStyle.NewStyle21, "00", IIf(objGWCITAD._IMPORTSTYLE = clsGWCITAD.ImportExportStyle.NewStyle, "01", IIf(objGWCITAD._IMPORTSTYLE = clsGWCITAD.ImportExportStyle.OldStyle, "02", "03")))
        Me.cboExport.SelectedValue = IIf(objGWCITAD._EXPORTSTYLE = clsGWCITAD.ImportExportStyle.NewStyle21, "00", IIf(objGWCITAD._EXPORTSTYLE = clsGWCITAD.ImportExportStyle.NewStyle, "01", IIf(objGWCITAD._EXPORTSTYLE = clsGWCITAD.ImportExportStyle.OldStyle, "02", "03")))
        ' Any stored conversion code other than "00" ticks the box. subSave writes back "01" for
        ' outgoing and "02" for incoming.
        Me.chkABC2UNI.Checked = objGWCITAD._CONVERT_OUTGOING_UNICODE <> "00"
        Me.chkUNI2ABC.Checked = objGWCITAD._CONVERT_INCOMING_UNICODE <> "00"
        ' Runs after the radio buttons are set, so the enabled state of the folder boxes and
        ' conversion boxes follows the loaded types.
        subRdbCheckChange()
    End Sub
    ''' <summary>
    ''' Loads the Status_List rows of type '12' as the choices for both import and export style,
    ''' valued by Status_code.
    ''' </summary>
    Sub subInitCombo()
        Dim strSQL As String
        Dim tblStatus As DataTable
        strSQL = "SELECT Status_Type, Status_code, Desc_VN, Desc_EN FROM Status_List WHERE Status_Type IN ('12')"
        tblStatus = clsDALGW.ExecQuery(strSQL, "tbl")
        Me.cboImport.DataSource = tblStatus
        ' Export gets its own copy of the table. Two combos bound to the same DataTable share one
        ' binding position, so choosing in one would move the other.
        Me.cboExport.DataSource = tblStatus.Copy()
        Me.cboImport.ValueMember = "Status_code"
        Me.cboExport.ValueMember = "Status_code"
        ' "VN" shows the Vietnamese descriptions; any other gLang value shows the English ones.
        If gLang = "VN" Then
            Me.cboImport.DisplayMember = "Desc_VN"
            Me.cboExport.DisplayMember = "Desc_VN"
        Else
            Me.cboImport.DisplayMember = "Desc_EN"
            Me.cboExport.DisplayMember = "Desc_EN"
        End If
    End Sub

    ''' <summary>
    ''' Opens the shared DirFile folder dialog for the text box chosen by sDirType. The box's path
    ''' is preselected only if that folder exists, and the box changes only when the user presses
    ''' OK.
    ''' </summary>
    Sub subOpenDir(ByVal sDirType As String)
        Select Case sDirType
            Case "STP"
                If Directory.Exists(Me.txtSTPDir.Text) Then DirFile.SelectedPath = Me.txtSTPDir.Text
                If DirFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.txtSTPDir.Text = DirFile.SelectedPath
                End If
            Case "Imports"
                If Directory.Exists(Me.txtImportDir.Text) Then DirFile.SelectedPath = Me.txtImportDir.Text
                If DirFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.txtImportDir.Text = DirFile.SelectedPath
                End If
            Case "Exports"
                If Directory.Exists(Me.txtExport_dir.Text) Then DirFile.SelectedPath = Me.txtExport_dir.Text
                If DirFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.txtExport_dir.Text = DirFile.SelectedPath
                End If

            Case "Response"
                If Directory.Exists(Me.txtResponseDir.Text) Then DirFile.SelectedPath = Me.txtResponseDir.Text
                If DirFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.txtResponseDir.Text = DirFile.SelectedPath
                End If
            Case "Backup"
                If Directory.Exists(Me.txtBackupDir.Text) Then DirFile.SelectedPath = Me.txtBackupDir.Text
                If DirFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.txtBackupDir.Text = DirFile.SelectedPath
                End If

                'cau hinh letter
            Case "LetImp"
                If Directory.Exists(Me.txtLetterImp.Text) Then DirFile.SelectedPath = Me.txtLetterImp.Text
                If DirFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.txtLetterImp.Text = DirFile.SelectedPath
                End If

            Case "LetExp"
                If Directory.Exists(Me.txtLetterExport.Text) Then DirFile.SelectedPath = Me.txtLetterExport.Text
                If DirFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.txtLetterExport.Text = DirFile.SelectedPath
                End If
            Case "LetResp"
                If Directory.Exists(Me.txtLetterResp.Text) Then DirFile.SelectedPath = Me.txtLetterResp.Text
                If DirFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.txtLetterResp.Text = DirFile.SelectedPath
                End If

            ' Catches any key not listed above, including "LetBkup" sent by the letter backup
            ' button, and targets txtLetterBackup.
            Case Else
                If Directory.Exists(Me.txtLetterBackup.Text) Then DirFile.SelectedPath = Me.txtLetterBackup.Text
                If DirFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.txtLetterBackup.Text = DirFile.SelectedPath
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Checks the folders in a fixed order: STP, Import, Export, Letter Import, Letter Export. At
    ''' the first missing folder it shows a message, focuses that box and returns False. A disabled
    ''' box is skipped, so folders switched off by table-based modes are not required.
    ''' Directory.Exists is False for empty text, so an enabled empty box fails.
    ''' </summary>
    Function fcnCheckExistDir() As Boolean
        Dim blnResult As Boolean = True
        ' Uses the same bank-code rule as the load, so the STP folder is only required where its
        ' row is shown.
        If gBANK_CODE = "79614001" Or gBANK_CODE.Substring(2, 3) = "903" Or gBANK_CODE.Substring(2, 3) = "905" Then
            If Not Directory.Exists(txtSTPDir.Text) And txtSTPDir.Enabled = True Then
                If Not Directory.Exists(txtSTPDir.Text) And txtSTPDir.Enabled = True Then
                    If gLang = "VN" Then
                        MessageBox.Show("Kiểm tra lại thông tin thư mục STP!", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        MessageBox.Show("STP directory is invalid!", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    txtSTPDir.Focus()
                    Return False
                End If
            End If

        End If

        ' Example: with table-based import, subRdbCheckChange disables txtImportDir, so a
        ' non-existent import path passes here.
        If Not Directory.Exists(txtImportDir.Text) And txtImportDir.Enabled = True Then
            If gLang = "VN" Then
                MsgBox("Kiểm tra lại thông tin thư mục Import!", MsgBoxStyle.Exclamation, Me.Text)
            Else
                MsgBox("Import Directory is invalid!", MsgBoxStyle.Exclamation, Me.Text)
            End If
            txtImportDir.Focus()
            Return False
        End If

        If Not Directory.Exists(txtExport_dir.Text) And txtExport_dir.Enabled = True Then
            If gLang = "VN" Then
                MsgBox("Kiểm tra lại thông tin thư mục Export!", MsgBoxStyle.Exclamation, Me.Text)
            Else
                MsgBox("Export Directory is invalid!", MsgBoxStyle.Exclamation, Me.Text)
            End If
            txtExport_dir.Focus()
            Return False
        End If

        'thu muc letter
        If Not Directory.Exists(txtLetterImp.Text) And txtLetterImp.Enabled = True Then
            If gLang = "VN" Then
                MsgBox("Kiểm tra lại thông tin thư mục Letter Import!", MsgBoxStyle.Exclamation, Me.Text)
            Else
                MsgBox("Letter Import Directory is invalid!", MsgBoxStyle.Exclamation, Me.Text)
            End If
            txtLetterImp.Focus()
            Return False
        End If

        If Not Directory.Exists(txtLetterExport.Text) And txtLetterExport.Enabled = True Then
            If gLang = "VN" Then
                MsgBox("Kiểm tra lại thông tin thư mục Letter Export!", MsgBoxStyle.Exclamation, Me.Text)
            Else
                MsgBox("Letter Export Directory is invalid!", MsgBoxStyle.Exclamation, Me.Text)
            End If
            txtLetterExport.Focus()
            Return False
        End If

        Return blnResult
    End Function

    ''' <summary>
    ''' Applies the same rules in both languages; only the message text depends on gLang. The key
    ''' must be non-empty, 6 to 16 characters inclusive, and equal to the retyped key. For example,
    ''' 5 characters fails as too short, 17 fails as too long, and 16 passes if the retyped box
    ''' matches.
    ''' </summary>
    Function fcnCheckPrivacyKey() As Boolean

        If gLang = "VN" Then
            If Me.txtPrivKey.Text = "" Then
                MsgBox("Mã kiểm tra MAC không được để trống!", MsgBoxStyle.Exclamation, Me.Text)
                Return False
            End If
            If Me.txtPrivKey.Text.Length < 6 Then
                MsgBox("Mã kiểm tra MAC dài tối thiểu 06 kí tự!", MsgBoxStyle.Exclamation, Me.Text)
                Return False
            End If
            If Me.txtPrivKey.Text.Length > 16 Then
                MsgBox("Mã kiểm tra MAC dài tối đa 16 kí tự!", MsgBoxStyle.Exclamation, Me.Text)
                Return False
            End If
            If Me.txtPrivKeyRe.Text <> Me.txtPrivKey.Text Then
                MsgBox("Mã kiểm tra MAC nhập lại không trùng khớp!", MsgBoxStyle.Exclamation, Me.Text)
                Return False
            End If
        Else
            If Me.txtPrivKey.Text = "" Then
                MsgBox("MAC's Privacy key is not null!", MsgBoxStyle.Exclamation, Me.Text)
                Return False
            End If
            If Me.txtPrivKey.Text.Length < 6 Then
                MsgBox("MAC's Privacy key is too short!", MsgBoxStyle.Exclamation, Me.Text)
                Return False
            End If
            If Me.txtPrivKey.Text.Length > 16 Then
                MsgBox("MAC's Privacy key is too long!", MsgBoxStyle.Exclamation, Me.Text)
                Return False
            End If
            If Me.txtPrivKeyRe.Text <> Me.txtPrivKey.Text Then
                MsgBox("MAC's Re-type Privacy key is not match!", MsgBoxStyle.Exclamation, Me.Text)
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' The order is: validate, copy the controls into objGWCITAD, build SQL from the object's new
    ''' values, execute, then reload the gateway. Any failed check exits before objGWCITAD or the
    ''' database changes.
    ''' </summary>
    Sub subSave()
        If Me.chkAllowCheckMac.Checked = True Then
            ' The key is validated only when MAC checking is ticked; otherwise an empty PRIV_KEY
            ' is saved below.
            If fcnCheckPrivacyKey() = False Then Exit Sub
        End If
        If fcnCheckExistDir() = False Then Exit Sub

        ' The export folder feeds the incoming path and the import folder feeds the outgoing path,
        ' matching how subForm_Load filled these boxes.
        objGWCITAD._PATH_FILE_INCOMING = Me.txtExport_dir.Text
        objGWCITAD._PATH_FILE_OUTGOING = Me.txtImportDir.Text
        ' The STP path is copied even when its row is hidden, so the value loaded from objGWCITAD
        ' is written back unchanged.
        objGWCITAD._PATH_FILE_OUTGOING_APP = Me.txtSTPDir.Text
        objGWCITAD._PATH_LETTER_INCOMING = Me.txtLetterExport.Text
        objGWCITAD._PATH_LETTER_OUTGOING = Me.txtLetterImp.Text
        If Me.chkAllowCheckEsign.Checked = True Then
            objGWCITAD._ALLOW_CHECK_ESIGN = "1"
        Else : objGWCITAD._ALLOW_CHECK_ESIGN = "0"
        End If
        If Me.chkAllowCheckMac.Checked = True Then
            objGWCITAD._ALLOW_CHECK_MAC = "1"
        Else : objGWCITAD._ALLOW_CHECK_MAC = "0"
        End If
        If Me.chkAllowPass1Step.Checked = True Then
            objGWCITAD._ALLOW_PASS_1_STEP = "1"
        Else : objGWCITAD._ALLOW_PASS_1_STEP = "0"
        End If

        If Me.rdbFileImport1.Checked = True Then
            objGWCITAD._IMPORTTYPE = clsGWCITAD.ImportExportType.FileBased
        Else : objGWCITAD._IMPORTTYPE = clsGWCITAD.ImportExportType.TableBased
        End If
        If Me.rdbFileExport1.Checked = True Then
            objGWCITAD._EXPORTTYPE = clsGWCITAD.ImportExportType.FileBased
        Else : objGWCITAD._EXPORTTYPE = clsGWCITAD.ImportExportType.TableBased
        End If
        ' SelectedValue is the Status_code of the chosen row. The style-to-code mapping below
        ' turns the stored style back into the code written to the database.
        objGWCITAD._IMPORTSTYLE = cboImport.SelectedValue
        objGWCITAD._EXPORTSTYLE = cboExport.SelectedValue
        If Me.rdbFileImport1.Checked = True Then
            ' ItemArray(1) is Status_code, the second column of the SELECT in subInitCombo.
            ' Outgoing conversion becomes "01" only for file-based import with a style code other
            ' than "01" and the box ticked; otherwise it is "00". For example, file-based, code
            ' "02", ticked gives "01"; code "01", ticked gives "00".
            If Not cboImport.SelectedItem.Row.ItemArray(1).ToString = "01" And chkABC2UNI.Checked Then
                objGWCITAD._CONVERT_OUTGOING_UNICODE = "01"
            Else : objGWCITAD._CONVERT_OUTGOING_UNICODE = "00"
            End If
        Else : objGWCITAD._CONVERT_OUTGOING_UNICODE = "00"
        End If
        If Me.rdbFileExport1.Checked = True Then
            ' Works the same as the outgoing rule, but the incoming code is "02" when it applies.
            If Not cboExport.SelectedItem.Row.ItemArray(1).ToString = "01" And chkUNI2ABC.Checked Then
                objGWCITAD._CONVERT_INCOMING_UNICODE = "02"
            Else : objGWCITAD._CONVERT_INCOMING_UNICODE = "00"
            End If
        Else : objGWCITAD._CONVERT_INCOMING_UNICODE = "00"
        End If
        'Update CI_PARA table

        Dim Sql(13) As String
        Dim strImportStyle, strExportStyle As String
        ' Uses the same chain as subForm_Load: NewStyle21 gives "00", NewStyle "01", OldStyle
        ' "02", anything else "03".
        strImportStyle = IIf(objGWCITAD._IMPORTSTYLE = clsGWCITAD.ImportExportStyle.NewStyle21, "00", IIf(objGWCITAD._IMPORTSTYLE = clsGWCITAD.ImportExportStyle.NewStyle, "01", IIf(objGWCITAD._IMPORTSTYLE = clsGWCITAD.ImportExportStyle.OldStyle, "02", "03")))
        strExportStyle = IIf(objGWCITAD._EXPORTSTYLE = clsGWCITAD.ImportExportStyle.NewStyle21, "00", IIf(objGWCITAD._EXPORTSTYLE = clsGWCITAD.ImportExportStyle.NewStyle, "01", IIf(objGWCITAD._EXPORTSTYLE = clsGWCITAD.ImportExportStyle.OldStyle, "02", "03")))
        ' Single quotes in each path are doubled so that the path stays inside the SQL string
        ' literal.
        Sql(0) = "UPDATE tblCI_PARA_GTW SET PARA_VALUE='" & Replace(objGWCITAD._PATH_FILE_OUTGOING, "'", "''") & "' WHERE  PARA_NAME='PATH_FILE_OUTGOING'"
        Sql(1) = "UPDATE tblCI_PARA_GTW SET PARA_VALUE='" & Replace(objGWCITAD._PATH_FILE_INCOMING, "'", "''") & "' WHERE  PARA_NAME='PATH_FILE_INCOMING'"
        Sql(2) = "UPDATE tblCI_PARA_GTW SET PARA_VALUE='" & IIf(objGWCITAD._ALLOW_CHECK_ESIGN = True, "1", "0") & "' WHERE  PARA_NAME='ALLOW_CHECK_ESIGN'"
        Sql(3) = "UPDATE tblCI_PARA_GTW SET PARA_VALUE='" & IIf(objGWCITAD._ALLOW_CHECK_MAC = True, "1", "0") & "' WHERE  PARA_NAME='ALLOW_CHECK_MAC'"
        Sql(4) = "UPDATE tblCI_PARA_GTW SET PARA_VALUE='" & objGWCITAD._ALLOW_PASS_1_STEP & "' WHERE  PARA_NAME='ALLOW_PASS_1_STEP'"
        ' The type is written as "01" for FileBased and "02" for any other type; the export type
        ' uses the same codes.
        Sql(5) = "UPDATE tblCI_PARA_GTW SET PARA_VALUE='" & IIf(objGWCITAD._IMPORTTYPE = clsGWCITAD.ImportExportType.FileBased, "01", "02") & "' WHERE  PARA_NAME='IMPORT_TYPE'"
        Sql(6) = "UPDATE tblCI_PARA_GTW SET PARA_VALUE='" & IIf(objGWCITAD._EXPORTTYPE = clsGWCITAD.ImportExportType.FileBased, "01", "02") & "' WHERE  PARA_NAME='EXPORT_TYPE'"
        Sql(7) = "UPDATE tblCI_PARA_GTW SET PARA_VALUE='" & strImportStyle & "' WHERE  PARA_NAME='IMPORT_STYLE'"
        Sql(8) = "UPDATE tblCI_PARA_GTW SET PARA_VALUE='" & strExportStyle & "' WHERE  PARA_NAME='EXPORT_STYLE'"
        Sql(9) = "UPDATE tblCI_PARA_GTW SET PARA_VALUE='" & objGWCITAD._CONVERT_INCOMING_UNICODE & "' WHERE  PARA_NAME='CONVERT_INCOMING_UNICODE'"
        Sql(10) = "UPDATE tblCI_PARA_GTW SET PARA_VALUE='" & objGWCITAD._CONVERT_OUTGOING_UNICODE & "' WHERE  PARA_NAME='CONVERT_OUTGOING_UNICODE'"
        ' The first eleven statements assume their rows already exist. From here on, a non-empty
        ' result from fcnGetPARA_NAME_ControlGW means the parameter is present and gets an UPDATE;
        ' otherwise an INSERT creates it.
        If objCom.fcnGetPARA_NAME_ControlGW("PATH_LETTER_OUTGOING", clsDALGW) <> "" Then
            Sql(11) = "UPDATE tblCI_PARA_GTW SET PARA_VALUE='" & Replace(objGWCITAD._PATH_LETTER_OUTGOING, "'", "''") & "' WHERE PARA_NAME='PATH_LETTER_OUTGOING'"
        Else
            Sql(11) = "Insert into tblCI_PARA_GTW(para_name, para_value) values ('PATH_LETTER_OUTGOING','" & Replace(objGWCITAD._PATH_LETTER_OUTGOING, "'", "''") & "')"
        End If
        If objCom.fcnGetPARA_NAME_ControlGW("PATH_LETTER_INCOMING", clsDALGW) <> "" Then
            Sql(12) = "UPDATE tblCI_PARA_GTW SET PARA_VALUE='" & Replace(objGWCITAD._PATH_LETTER_INCOMING, "'", "''") & "' WHERE PARA_NAME='PATH_LETTER_INCOMING'"
        Else : Sql(12) = "Insert into tblCI_PARA_GTW(para_name, para_value) values ('PATH_LETTER_INCOMING','" & Replace(objGWCITAD._PATH_LETTER_INCOMING, "'", "''") & "')"
        End If
        If objCom.fcnGetPARA_NAME_ControlGW("PATH_FILE_OUTGOING_APP", clsDALGW) <> "" Then
            Sql(13) = "UPDATE tblCI_PARA_GTW SET PARA_VALUE='" & Replace(objGWCITAD._PATH_FILE_OUTGOING_APP, "'", "''") & "' WHERE PARA_NAME='PATH_FILE_OUTGOING_APP'"
        Else : Sql(13) = "Insert into tblCI_PARA_GTW(para_name, para_value) values ('PATH_FILE_OUTGOING_APP','" & Replace(objGWCITAD._PATH_FILE_OUTGOING_APP, "'", "''") & "')"
        End If
        ' ReDim Preserve grows the array to indexes 0 to 14 and keeps the statements already
        ' built.
        ReDim Preserve Sql(14)
        If Me.chkAllowCheckMac.Checked = True Then
            ' The key is stored as the cTripleDES encryption of the typed text, using the global
            ' gKey and gIV. When MAC checking is off, the PRIV_KEY row is set, or created, empty.
            Dim objTripleDES As cTripleDES = New cTripleDES(gKey, gIV)
            Dim strPrivKey As String = objTripleDES.Encrypt(Me.txtPrivKey.Text)
            If objCom.fcnGetPARA_NAME_ControlGW("PRIV_KEY", clsDALGW) <> "" Then
                Sql(14) = "UPDATE tblCI_PARA_GTW SET PARA_VALUE='" & strPrivKey & "' WHERE " & _
                " PARA_NAME='PRIV_KEY'"
            Else : Sql(14) = "Insert into tblCI_PARA_GTW(para_name, para_value) values('PRIV_KEY','" & strPrivKey & "') "
            End If
        Else
            If objCom.fcnGetPARA_NAME_ControlGW("PRIV_KEY", clsDALGW) <> "" Then
                Sql(14) = "UPDATE tblCI_PARA_GTW SET PARA_VALUE='' WHERE " & _
                " PARA_NAME='PRIV_KEY'"
            Else : Sql(14) = "Insert into tblCI_PARA_GTW(para_name, para_value) values ('PRIV_KEY','') "
            End If

        End If
        ' Grows the array again, to sixteen statements, for ALLOW_PACKAGE.
        ReDim Preserve Sql(15)
        ' As loaded, this box is unchecked, so ALLOW_PACKAGE is written as "0".
        If Me.chkAllowPackage.Checked = True Then
            If objCom.fcnGetPARA_NAME_ControlGW("ALLOW_PACKAGE", clsDALGW) <> "" Then
                Sql(15) = "UPDATE tblCI_PARA_GTW SET PARA_VALUE='1' WHERE " & _
                " PARA_NAME='ALLOW_PACKAGE'"
            Else
                Sql(15) = "Insert into tblCI_PARA_GTW(para_name, para_value) values('ALLOW_PACKAGE','1') "
            End If
        Else
            If objCom.fcnGetPARA_NAME_ControlGW("ALLOW_PACKAGE", clsDALGW) <> "" Then
                Sql(15) = "UPDATE tblCI_PARA_GTW SET PARA_VALUE='0' WHERE " & _
                " PARA_NAME='ALLOW_PACKAGE'"
            Else
                Sql(15) = "Insert into tblCI_PARA_GTW(para_name, para_value) values('ALLOW_PACKAGE','0') "
            End If
        End If

        ' Opens the clsDALGW connection only if it is not already open.
        If Not clsDALGW.isConnected Then clsDALGW.Connect()

        ' All statements go in one ExecNonQueries call; its Boolean result chooses the success or
        ' error message.
        If clsDALGW.ExecNonQueries(Sql, True) Then
            If gLang = "VN" Then
                MsgBox("Hoàn thành cập nhật tham số gateway!", MsgBoxStyle.Information)
            Else
                MsgBox("Parameters of gateway updated!", MsgBoxStyle.Information)
            End If
        Else
            If gLang = "VN" Then
                MsgBox("Lỗi cập nhật tham số gateway!", MsgBoxStyle.Exclamation)
            Else
                MsgBox("Gateway parameters update error!", MsgBoxStyle.Exclamation)
            End If
        End If
        ' Reloads the gateway parameters whether or not the database update succeeded, then closes
        ' the form in both cases. This error message is shown in Vietnamese only.
        If Not objGWCITAD.subInitGW() Then MsgBox("Lỗi khởi tạo tham số gateway!", MsgBoxStyle.Exclamation, Me.Text)
        Me.Close()
    End Sub

    ''' <summary>
    ''' The form's Load event does all its setup through subForm_Load.
    ''' </summary>
    Private Sub frmGWConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        subForm_Load()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each folder button passes the key that subOpenDir matches to its text box.
    ''' </summary>
    Private Sub btnImportDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportDir.Click
        subOpenDir("Imports")
    End Sub

    Private Sub btnResponseDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResponseDir.Click
        subOpenDir("Response")
    End Sub

    Private Sub btnBackupDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackupDir.Click
        subOpenDir("Backup")
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        subSave()
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        subOpenDir("Exports")
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        subSave()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' All four radio handlers call subRdbCheckChange, so one click fires it for both the radio
    ''' being checked and the one being cleared.
    ''' </summary>
    Private Sub rdbFileImport1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbFileImport1.CheckedChanged
        subRdbCheckChange()
    End Sub

    Private Sub rdbFileExport1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbFileExport1.CheckedChanged
        subRdbCheckChange()
    End Sub

    Private Sub rdbFileImport2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbFileImport2.CheckedChanged
        subRdbCheckChange()
    End Sub

    Private Sub rdbFileExport2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbFileExport2.CheckedChanged
        subRdbCheckChange()

    End Sub

    ''' <summary>
    ''' File-based import enables the STP, import and letter import folders and the ABC2UNI box. Any
    ''' other import type disables them and unticks ABC2UNI, so subSave then writes outgoing
    ''' conversion "00". The export side works the same with the export folders and UNI2ABC.
    ''' Disabled folder boxes are skipped by fcnCheckExistDir.
    ''' </summary>
    Sub subRdbCheckChange()
        If rdbFileImport1.Checked = True Then
            Me.txtSTPDir.Enabled = True
            Me.btnSTPDir.Enabled = True
            Me.txtImportDir.Enabled = True
            Me.btnImportDir.Enabled = True
            Me.chkABC2UNI.Enabled = True
            Me.txtLetterImp.Enabled = True
            Me.btnLetterImp.Enabled = True
        Else
            Me.chkABC2UNI.Enabled = False
            Me.chkABC2UNI.Checked = False
            Me.txtSTPDir.Enabled = False
            Me.btnSTPDir.Enabled = False
            Me.txtImportDir.Enabled = False
            Me.btnImportDir.Enabled = False
            Me.txtLetterImp.Enabled = False
            Me.btnLetterImp.Enabled = False
        End If
        ' Each export control's Enabled flag simply follows rdbFileExport1.
        txtExport_dir.Enabled = rdbFileExport1.Checked
        Me.btnExport.Enabled = rdbFileExport1.Checked
        Me.txtLetterExport.Enabled = rdbFileExport1.Checked
        Me.btnLetterExp.Enabled = rdbFileExport1.Checked
        If rdbFileExport1.Checked = True Then
            Me.chkUNI2ABC.Enabled = True
        Else
            Me.chkUNI2ABC.Enabled = False
            Me.chkUNI2ABC.Checked = False
        End If
        ' Runs last, so the letter group's own enable rule applies on top of the settings above.
        subSetGrbLetterDir()

    End Sub
    Private Sub btnLetterImp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLetterImp.Click
        subOpenDir("LetImp")

    End Sub
    Private Sub btnLetterResp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLetterResp.Click
        subOpenDir("LetResp")
    End Sub

    Private Sub btnLetterBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLetterBackup.Click
        subOpenDir("LetBkup")
    End Sub

    Private Sub btnLetterExp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLetterExp.Click
        subOpenDir("LetExp")
    End Sub
    ''' <summary>
    ''' The letter folder group is enabled only when objGWCITAD._IMP_LETTER is "1". A disabled group
    ''' box disables all its child controls, whatever their own Enabled values.
    ''' </summary>
    Private Sub subSetGrbLetterDir()
        If objGWCITAD._IMP_LETTER = "1" Then
            Me.grbLetterDir.Enabled = True
        Else : Me.grbLetterDir.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The privacy-key group follows the MAC box. Unticking clears both key boxes, so no earlier
    ''' text is validated or encrypted by a later save.
    ''' </summary>
    Private Sub chkAllowCheckMac_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllowCheckMac.CheckedChanged
        Me.grbPrivMAC.Enabled = Me.chkAllowCheckMac.Checked
        If chkAllowCheckMac.Checked = False Then
            Me.txtPrivKey.Text = ""
            Me.txtPrivKeyRe.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Opens the folder dialog for the STP directory.
    ''' </summary>
    Private Sub btnSTPDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSTPDir.Click
        subOpenDir("STP")
    End Sub
End Class
