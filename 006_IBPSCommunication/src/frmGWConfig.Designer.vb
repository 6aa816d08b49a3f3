<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGWConfig
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGWConfig))
        Me.lblFileImportDir = New System.Windows.Forms.Label
        Me.txtImportDir = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtResponseDir = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtBackupDir = New System.Windows.Forms.TextBox
        Me.btnImportDir = New System.Windows.Forms.Button
        Me.btnResponseDir = New System.Windows.Forms.Button
        Me.btnBackupDir = New System.Windows.Forms.Button
        Me.grbFileDir = New System.Windows.Forms.GroupBox
        Me.txtSTPDir = New System.Windows.Forms.TextBox
        Me.lblSTPdir = New System.Windows.Forms.Label
        Me.btnExport = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtExport_dir = New System.Windows.Forms.TextBox
        Me.btnSTPDir = New System.Windows.Forms.Button
        Me.DirFile = New System.Windows.Forms.FolderBrowserDialog
        Me.grbFunction = New System.Windows.Forms.GroupBox
        Me.chkAllowCheckMac = New System.Windows.Forms.CheckBox
        Me.chkAllowPackage = New System.Windows.Forms.CheckBox
        Me.chkAllowPass1Step = New System.Windows.Forms.CheckBox
        Me.chkAllowCheckEsign = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.chkUNI2ABC = New System.Windows.Forms.CheckBox
        Me.cboExport = New System.Windows.Forms.ComboBox
        Me.rdbFileExport2 = New System.Windows.Forms.RadioButton
        Me.rdbFileExport1 = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkABC2UNI = New System.Windows.Forms.CheckBox
        Me.rdbFileImport2 = New System.Windows.Forms.RadioButton
        Me.cboImport = New System.Windows.Forms.ComboBox
        Me.rdbFileImport1 = New System.Windows.Forms.RadioButton
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.grbLetterDir = New System.Windows.Forms.GroupBox
        Me.txtLetterImp = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnLetterExp = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtLetterExport = New System.Windows.Forms.TextBox
        Me.btnLetterImp = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtLetterResp = New System.Windows.Forms.TextBox
        Me.btnLetterBackup = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.btnLetterResp = New System.Windows.Forms.Button
        Me.txtLetterBackup = New System.Windows.Forms.TextBox
        Me.grbPrivMAC = New System.Windows.Forms.GroupBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtPrivKey = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtPrivKeyRe = New System.Windows.Forms.TextBox
        Me.grbFileDir.SuspendLayout()
        Me.grbFunction.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grbLetterDir.SuspendLayout()
        Me.grbPrivMAC.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblFileImportDir
        '
        resources.ApplyResources(Me.lblFileImportDir, "lblFileImportDir")
        Me.lblFileImportDir.Name = "lblFileImportDir"
        '
        'txtImportDir
        '
        Me.txtImportDir.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.txtImportDir, "txtImportDir")
        Me.txtImportDir.Name = "txtImportDir"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'txtResponseDir
        '
        Me.txtResponseDir.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.txtResponseDir, "txtResponseDir")
        Me.txtResponseDir.Name = "txtResponseDir"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'txtBackupDir
        '
        Me.txtBackupDir.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.txtBackupDir, "txtBackupDir")
        Me.txtBackupDir.Name = "txtBackupDir"
        '
        'btnImportDir
        '
        resources.ApplyResources(Me.btnImportDir, "btnImportDir")
        Me.btnImportDir.Name = "btnImportDir"
        Me.btnImportDir.UseVisualStyleBackColor = True
        '
        'btnResponseDir
        '
        resources.ApplyResources(Me.btnResponseDir, "btnResponseDir")
        Me.btnResponseDir.Name = "btnResponseDir"
        Me.btnResponseDir.UseVisualStyleBackColor = True
        '
        'btnBackupDir
        '
        resources.ApplyResources(Me.btnBackupDir, "btnBackupDir")
        Me.btnBackupDir.Name = "btnBackupDir"
        Me.btnBackupDir.UseVisualStyleBackColor = True
        '
        'grbFileDir
        '
        Me.grbFileDir.Controls.Add(Me.txtSTPDir)
        Me.grbFileDir.Controls.Add(Me.lblSTPdir)
        Me.grbFileDir.Controls.Add(Me.txtImportDir)
        Me.grbFileDir.Controls.Add(Me.lblFileImportDir)
        Me.grbFileDir.Controls.Add(Me.btnExport)
        Me.grbFileDir.Controls.Add(Me.Label4)
        Me.grbFileDir.Controls.Add(Me.txtExport_dir)
        Me.grbFileDir.Controls.Add(Me.btnSTPDir)
        Me.grbFileDir.Controls.Add(Me.btnImportDir)
        resources.ApplyResources(Me.grbFileDir, "grbFileDir")
        Me.grbFileDir.Name = "grbFileDir"
        Me.grbFileDir.TabStop = False
        '
        'txtSTPDir
        '
        Me.txtSTPDir.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.txtSTPDir, "txtSTPDir")
        Me.txtSTPDir.Name = "txtSTPDir"
        '
        'lblSTPdir
        '
        resources.ApplyResources(Me.lblSTPdir, "lblSTPdir")
        Me.lblSTPdir.Name = "lblSTPdir"
        '
        'btnExport
        '
        resources.ApplyResources(Me.btnExport, "btnExport")
        Me.btnExport.Name = "btnExport"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'txtExport_dir
        '
        Me.txtExport_dir.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.txtExport_dir, "txtExport_dir")
        Me.txtExport_dir.Name = "txtExport_dir"
        '
        'btnSTPDir
        '
        resources.ApplyResources(Me.btnSTPDir, "btnSTPDir")
        Me.btnSTPDir.Name = "btnSTPDir"
        Me.btnSTPDir.UseVisualStyleBackColor = True
        '
        'grbFunction
        '
        Me.grbFunction.Controls.Add(Me.chkAllowCheckMac)
        Me.grbFunction.Controls.Add(Me.chkAllowPackage)
        Me.grbFunction.Controls.Add(Me.chkAllowPass1Step)
        Me.grbFunction.Controls.Add(Me.chkAllowCheckEsign)
        resources.ApplyResources(Me.grbFunction, "grbFunction")
        Me.grbFunction.Name = "grbFunction"
        Me.grbFunction.TabStop = False
        '
        'chkAllowCheckMac
        '
        resources.ApplyResources(Me.chkAllowCheckMac, "chkAllowCheckMac")
        Me.chkAllowCheckMac.Name = "chkAllowCheckMac"
        Me.chkAllowCheckMac.UseVisualStyleBackColor = True
        '
        'chkAllowPackage
        '
        resources.ApplyResources(Me.chkAllowPackage, "chkAllowPackage")
        Me.chkAllowPackage.Name = "chkAllowPackage"
        Me.chkAllowPackage.UseVisualStyleBackColor = True
        '
        'chkAllowPass1Step
        '
        resources.ApplyResources(Me.chkAllowPass1Step, "chkAllowPass1Step")
        Me.chkAllowPass1Step.Name = "chkAllowPass1Step"
        Me.chkAllowPass1Step.UseVisualStyleBackColor = True
        '
        'chkAllowCheckEsign
        '
        resources.ApplyResources(Me.chkAllowCheckEsign, "chkAllowCheckEsign")
        Me.chkAllowCheckEsign.Name = "chkAllowCheckEsign"
        Me.chkAllowCheckEsign.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkUNI2ABC)
        Me.GroupBox3.Controls.Add(Me.cboExport)
        Me.GroupBox3.Controls.Add(Me.rdbFileExport2)
        Me.GroupBox3.Controls.Add(Me.rdbFileExport1)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'chkUNI2ABC
        '
        resources.ApplyResources(Me.chkUNI2ABC, "chkUNI2ABC")
        Me.chkUNI2ABC.Checked = True
        Me.chkUNI2ABC.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUNI2ABC.Name = "chkUNI2ABC"
        Me.chkUNI2ABC.UseVisualStyleBackColor = True
        '
        'cboExport
        '
        Me.cboExport.FormattingEnabled = True
        resources.ApplyResources(Me.cboExport, "cboExport")
        Me.cboExport.Name = "cboExport"
        '
        'rdbFileExport2
        '
        resources.ApplyResources(Me.rdbFileExport2, "rdbFileExport2")
        Me.rdbFileExport2.Name = "rdbFileExport2"
        Me.rdbFileExport2.TabStop = True
        Me.rdbFileExport2.UseVisualStyleBackColor = True
        '
        'rdbFileExport1
        '
        resources.ApplyResources(Me.rdbFileExport1, "rdbFileExport1")
        Me.rdbFileExport1.Checked = True
        Me.rdbFileExport1.Name = "rdbFileExport1"
        Me.rdbFileExport1.TabStop = True
        Me.rdbFileExport1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkABC2UNI)
        Me.GroupBox2.Controls.Add(Me.rdbFileImport2)
        Me.GroupBox2.Controls.Add(Me.cboImport)
        Me.GroupBox2.Controls.Add(Me.rdbFileImport1)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'chkABC2UNI
        '
        resources.ApplyResources(Me.chkABC2UNI, "chkABC2UNI")
        Me.chkABC2UNI.Checked = True
        Me.chkABC2UNI.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkABC2UNI.Name = "chkABC2UNI"
        Me.chkABC2UNI.UseVisualStyleBackColor = True
        '
        'rdbFileImport2
        '
        resources.ApplyResources(Me.rdbFileImport2, "rdbFileImport2")
        Me.rdbFileImport2.Name = "rdbFileImport2"
        Me.rdbFileImport2.TabStop = True
        Me.rdbFileImport2.UseVisualStyleBackColor = True
        '
        'cboImport
        '
        Me.cboImport.FormattingEnabled = True
        resources.ApplyResources(Me.cboImport, "cboImport")
        Me.cboImport.Name = "cboImport"
        '
        'rdbFileImport1
        '
        resources.ApplyResources(Me.rdbFileImport1, "rdbFileImport1")
        Me.rdbFileImport1.Checked = True
        Me.rdbFileImport1.Name = "rdbFileImport1"
        Me.rdbFileImport1.TabStop = True
        Me.rdbFileImport1.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Name = "btnSave"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'grbLetterDir
        '
        Me.grbLetterDir.Controls.Add(Me.txtLetterImp)
        Me.grbLetterDir.Controls.Add(Me.Label5)
        Me.grbLetterDir.Controls.Add(Me.btnLetterExp)
        Me.grbLetterDir.Controls.Add(Me.Label7)
        Me.grbLetterDir.Controls.Add(Me.txtLetterExport)
        Me.grbLetterDir.Controls.Add(Me.btnLetterImp)
        resources.ApplyResources(Me.grbLetterDir, "grbLetterDir")
        Me.grbLetterDir.Name = "grbLetterDir"
        Me.grbLetterDir.TabStop = False
        '
        'txtLetterImp
        '
        Me.txtLetterImp.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.txtLetterImp, "txtLetterImp")
        Me.txtLetterImp.Name = "txtLetterImp"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'btnLetterExp
        '
        resources.ApplyResources(Me.btnLetterExp, "btnLetterExp")
        Me.btnLetterExp.Name = "btnLetterExp"
        Me.btnLetterExp.UseVisualStyleBackColor = True
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'txtLetterExport
        '
        Me.txtLetterExport.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.txtLetterExport, "txtLetterExport")
        Me.txtLetterExport.Name = "txtLetterExport"
        '
        'btnLetterImp
        '
        resources.ApplyResources(Me.btnLetterImp, "btnLetterImp")
        Me.btnLetterImp.Name = "btnLetterImp"
        Me.btnLetterImp.UseVisualStyleBackColor = True
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'txtLetterResp
        '
        Me.txtLetterResp.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.txtLetterResp, "txtLetterResp")
        Me.txtLetterResp.Name = "txtLetterResp"
        '
        'btnLetterBackup
        '
        resources.ApplyResources(Me.btnLetterBackup, "btnLetterBackup")
        Me.btnLetterBackup.Name = "btnLetterBackup"
        Me.btnLetterBackup.UseVisualStyleBackColor = True
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'btnLetterResp
        '
        resources.ApplyResources(Me.btnLetterResp, "btnLetterResp")
        Me.btnLetterResp.Name = "btnLetterResp"
        Me.btnLetterResp.UseVisualStyleBackColor = True
        '
        'txtLetterBackup
        '
        Me.txtLetterBackup.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.txtLetterBackup, "txtLetterBackup")
        Me.txtLetterBackup.Name = "txtLetterBackup"
        '
        'grbPrivMAC
        '
        Me.grbPrivMAC.Controls.Add(Me.Label9)
        Me.grbPrivMAC.Controls.Add(Me.txtPrivKey)
        Me.grbPrivMAC.Controls.Add(Me.Label11)
        Me.grbPrivMAC.Controls.Add(Me.Label12)
        Me.grbPrivMAC.Controls.Add(Me.txtPrivKeyRe)
        resources.ApplyResources(Me.grbPrivMAC, "grbPrivMAC")
        Me.grbPrivMAC.Name = "grbPrivMAC"
        Me.grbPrivMAC.TabStop = False
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label9.Name = "Label9"
        '
        'txtPrivKey
        '
        Me.txtPrivKey.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.txtPrivKey, "txtPrivKey")
        Me.txtPrivKey.Name = "txtPrivKey"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'txtPrivKeyRe
        '
        Me.txtPrivKeyRe.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.txtPrivKeyRe, "txtPrivKeyRe")
        Me.txtPrivKeyRe.Name = "txtPrivKeyRe"
        '
        'frmGWConfig
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.grbPrivMAC)
        Me.Controls.Add(Me.grbLetterDir)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.txtLetterResp)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnLetterBackup)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.txtResponseDir)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnLetterResp)
        Me.Controls.Add(Me.grbFunction)
        Me.Controls.Add(Me.btnBackupDir)
        Me.Controls.Add(Me.txtLetterBackup)
        Me.Controls.Add(Me.grbFileDir)
        Me.Controls.Add(Me.txtBackupDir)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnResponseDir)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmGWConfig"
        Me.grbFileDir.ResumeLayout(False)
        Me.grbFileDir.PerformLayout()
        Me.grbFunction.ResumeLayout(False)
        Me.grbFunction.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.grbLetterDir.ResumeLayout(False)
        Me.grbLetterDir.PerformLayout()
        Me.grbPrivMAC.ResumeLayout(False)
        Me.grbPrivMAC.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFileImportDir As System.Windows.Forms.Label
    Friend WithEvents txtImportDir As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtResponseDir As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtBackupDir As System.Windows.Forms.TextBox
    Friend WithEvents btnImportDir As System.Windows.Forms.Button
    Friend WithEvents btnResponseDir As System.Windows.Forms.Button
    Friend WithEvents btnBackupDir As System.Windows.Forms.Button
    Friend WithEvents grbFileDir As System.Windows.Forms.GroupBox
    Friend WithEvents DirFile As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents grbFunction As System.Windows.Forms.GroupBox
    Friend WithEvents chkAllowCheckMac As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowPass1Step As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowCheckEsign As System.Windows.Forms.CheckBox
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtExport_dir As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rdbFileExport2 As System.Windows.Forms.RadioButton
    Friend WithEvents rdbFileExport1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rdbFileImport2 As System.Windows.Forms.RadioButton
    Friend WithEvents rdbFileImport1 As System.Windows.Forms.RadioButton
    Friend WithEvents cboImport As System.Windows.Forms.ComboBox
    Friend WithEvents cboExport As System.Windows.Forms.ComboBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents chkABC2UNI As System.Windows.Forms.CheckBox
    Friend WithEvents chkUNI2ABC As System.Windows.Forms.CheckBox
    Friend WithEvents grbLetterDir As System.Windows.Forms.GroupBox
    Friend WithEvents txtLetterImp As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtLetterResp As System.Windows.Forms.TextBox
    Friend WithEvents btnLetterExp As System.Windows.Forms.Button
    Friend WithEvents btnLetterBackup As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnLetterResp As System.Windows.Forms.Button
    Friend WithEvents txtLetterExport As System.Windows.Forms.TextBox
    Friend WithEvents txtLetterBackup As System.Windows.Forms.TextBox
    Friend WithEvents btnLetterImp As System.Windows.Forms.Button
    Friend WithEvents grbPrivMAC As System.Windows.Forms.GroupBox
    Friend WithEvents txtPrivKey As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtPrivKeyRe As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtSTPDir As System.Windows.Forms.TextBox
    Friend WithEvents lblSTPdir As System.Windows.Forms.Label
    Friend WithEvents btnSTPDir As System.Windows.Forms.Button
    Friend WithEvents chkAllowPackage As System.Windows.Forms.CheckBox
End Class
