Imports libwscdnet.strSQL4CI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBackup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBackup))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.btnFolder = New System.Windows.Forms.Button()
        Me.txtFolderBackup = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.tbnExecute = New System.Windows.Forms.Button()
        Me.dtpToDate = New System.Windows.Forms.DateTimePicker()
        Me.dtpFromDate = New System.Windows.Forms.DateTimePicker()
        Me.chkDeleteData = New System.Windows.Forms.CheckBox()
        Me.grbBackup = New System.Windows.Forms.DataGridView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnFile = New System.Windows.Forms.Button()
        Me.txtFileImport = New System.Windows.Forms.TextBox()
        Me.btnReClose = New System.Windows.Forms.Button()
        Me.btnRestore = New System.Windows.Forms.Button()
        Me.grbRestore = New System.Windows.Forms.DataGridView()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.dtpClearTo = New System.Windows.Forms.DateTimePicker()
        Me.dtpClearFrom = New System.Windows.Forms.DateTimePicker()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnCloseClear = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ProgBar = New System.Windows.Forms.ProgressBar()
        Me.TimerProg = New System.Windows.Forms.Timer(Me.components)
        Me.DirBackup = New System.Windows.Forms.FolderBrowserDialog()
        Me.txtFileAudit = New System.Windows.Forms.TextBox()
        Me.chkUsed = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colNAME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BACKUP_DEF_CODE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.chkRes = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.FILE_NAME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FILE_PATH = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.grbBackup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.grbRestore, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.AccessibleDescription = Nothing
        Me.TabControl1.AccessibleName = Nothing
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.BackgroundImage = Nothing
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Font = Nothing
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AccessibleDescription = Nothing
        Me.TabPage1.AccessibleName = Nothing
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.BackgroundImage = Nothing
        Me.TabPage1.Controls.Add(Me.btnFolder)
        Me.TabPage1.Controls.Add(Me.txtFolderBackup)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.btnClose)
        Me.TabPage1.Controls.Add(Me.tbnExecute)
        Me.TabPage1.Controls.Add(Me.dtpToDate)
        Me.TabPage1.Controls.Add(Me.dtpFromDate)
        Me.TabPage1.Controls.Add(Me.chkDeleteData)
        Me.TabPage1.Controls.Add(Me.grbBackup)
        Me.TabPage1.Font = Nothing
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'btnFolder
        '
        Me.btnFolder.AccessibleDescription = Nothing
        Me.btnFolder.AccessibleName = Nothing
        resources.ApplyResources(Me.btnFolder, "btnFolder")
        Me.btnFolder.BackgroundImage = Nothing
        Me.btnFolder.Font = Nothing
        Me.btnFolder.Name = "btnFolder"
        Me.btnFolder.UseVisualStyleBackColor = True
        '
        'txtFolderBackup
        '
        Me.txtFolderBackup.AccessibleDescription = Nothing
        Me.txtFolderBackup.AccessibleName = Nothing
        resources.ApplyResources(Me.txtFolderBackup, "txtFolderBackup")
        Me.txtFolderBackup.BackgroundImage = Nothing
        Me.txtFolderBackup.Font = Nothing
        Me.txtFolderBackup.Name = "txtFolderBackup"
        '
        'Label4
        '
        Me.Label4.AccessibleDescription = Nothing
        Me.Label4.AccessibleName = Nothing
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Font = Nothing
        Me.Label4.Name = "Label4"
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Font = Nothing
        Me.Label1.Name = "Label1"
        '
        'btnClose
        '
        Me.btnClose.AccessibleDescription = Nothing
        Me.btnClose.AccessibleName = Nothing
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.BackgroundImage = Nothing
        Me.btnClose.Font = Nothing
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'tbnExecute
        '
        Me.tbnExecute.AccessibleDescription = Nothing
        Me.tbnExecute.AccessibleName = Nothing
        resources.ApplyResources(Me.tbnExecute, "tbnExecute")
        Me.tbnExecute.BackgroundImage = Nothing
        Me.tbnExecute.Font = Nothing
        Me.tbnExecute.Name = "tbnExecute"
        Me.tbnExecute.UseVisualStyleBackColor = True
        '
        'dtpToDate
        '
        Me.dtpToDate.AccessibleDescription = Nothing
        Me.dtpToDate.AccessibleName = Nothing
        resources.ApplyResources(Me.dtpToDate, "dtpToDate")
        Me.dtpToDate.BackgroundImage = Nothing
        Me.dtpToDate.CalendarFont = Nothing
        Me.dtpToDate.Font = Nothing
        Me.dtpToDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpToDate.Name = "dtpToDate"
        '
        'dtpFromDate
        '
        Me.dtpFromDate.AccessibleDescription = Nothing
        Me.dtpFromDate.AccessibleName = Nothing
        resources.ApplyResources(Me.dtpFromDate, "dtpFromDate")
        Me.dtpFromDate.BackgroundImage = Nothing
        Me.dtpFromDate.CalendarFont = Nothing
        Me.dtpFromDate.Font = Nothing
        Me.dtpFromDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpFromDate.Name = "dtpFromDate"
        '
        'chkDeleteData
        '
        Me.chkDeleteData.AccessibleDescription = Nothing
        Me.chkDeleteData.AccessibleName = Nothing
        resources.ApplyResources(Me.chkDeleteData, "chkDeleteData")
        Me.chkDeleteData.BackgroundImage = Nothing
        Me.chkDeleteData.ForeColor = System.Drawing.Color.Red
        Me.chkDeleteData.Name = "chkDeleteData"
        Me.chkDeleteData.UseVisualStyleBackColor = True
        '
        'grbBackup
        '
        Me.grbBackup.AccessibleDescription = Nothing
        Me.grbBackup.AccessibleName = Nothing
        Me.grbBackup.AllowUserToAddRows = False
        Me.grbBackup.AllowUserToDeleteRows = False
        Me.grbBackup.AllowUserToResizeRows = False
        resources.ApplyResources(Me.grbBackup, "grbBackup")
        Me.grbBackup.BackgroundColor = System.Drawing.SystemColors.Window
        Me.grbBackup.BackgroundImage = Nothing
        Me.grbBackup.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grbBackup.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.chkUsed, Me.colNAME, Me.BACKUP_DEF_CODE})
        Me.grbBackup.Font = Nothing
        Me.grbBackup.MultiSelect = False
        Me.grbBackup.Name = "grbBackup"
        Me.grbBackup.RowHeadersVisible = False
        Me.grbBackup.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'TabPage2
        '
        Me.TabPage2.AccessibleDescription = Nothing
        Me.TabPage2.AccessibleName = Nothing
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.BackgroundImage = Nothing
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.btnFile)
        Me.TabPage2.Controls.Add(Me.txtFileImport)
        Me.TabPage2.Controls.Add(Me.btnReClose)
        Me.TabPage2.Controls.Add(Me.btnRestore)
        Me.TabPage2.Controls.Add(Me.grbRestore)
        Me.TabPage2.Font = Nothing
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = Nothing
        Me.Label3.AccessibleName = Nothing
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Font = Nothing
        Me.Label3.Name = "Label3"
        '
        'btnFile
        '
        Me.btnFile.AccessibleDescription = Nothing
        Me.btnFile.AccessibleName = Nothing
        resources.ApplyResources(Me.btnFile, "btnFile")
        Me.btnFile.BackgroundImage = Nothing
        Me.btnFile.Font = Nothing
        Me.btnFile.Name = "btnFile"
        Me.btnFile.UseVisualStyleBackColor = True
        '
        'txtFileImport
        '
        Me.txtFileImport.AccessibleDescription = Nothing
        Me.txtFileImport.AccessibleName = Nothing
        resources.ApplyResources(Me.txtFileImport, "txtFileImport")
        Me.txtFileImport.BackgroundImage = Nothing
        Me.txtFileImport.Font = Nothing
        Me.txtFileImport.Name = "txtFileImport"
        '
        'btnReClose
        '
        Me.btnReClose.AccessibleDescription = Nothing
        Me.btnReClose.AccessibleName = Nothing
        resources.ApplyResources(Me.btnReClose, "btnReClose")
        Me.btnReClose.BackgroundImage = Nothing
        Me.btnReClose.Font = Nothing
        Me.btnReClose.Name = "btnReClose"
        Me.btnReClose.UseVisualStyleBackColor = True
        '
        'btnRestore
        '
        Me.btnRestore.AccessibleDescription = Nothing
        Me.btnRestore.AccessibleName = Nothing
        resources.ApplyResources(Me.btnRestore, "btnRestore")
        Me.btnRestore.BackgroundImage = Nothing
        Me.btnRestore.Font = Nothing
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Tag = ""
        Me.btnRestore.UseVisualStyleBackColor = True
        '
        'grbRestore
        '
        Me.grbRestore.AccessibleDescription = Nothing
        Me.grbRestore.AccessibleName = Nothing
        Me.grbRestore.AllowUserToAddRows = False
        Me.grbRestore.AllowUserToDeleteRows = False
        Me.grbRestore.AllowUserToResizeRows = False
        resources.ApplyResources(Me.grbRestore, "grbRestore")
        Me.grbRestore.BackgroundColor = System.Drawing.SystemColors.Window
        Me.grbRestore.BackgroundImage = Nothing
        Me.grbRestore.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.grbRestore.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.chkRes, Me.FILE_NAME, Me.FILE_PATH})
        Me.grbRestore.Font = Nothing
        Me.grbRestore.MultiSelect = False
        Me.grbRestore.Name = "grbRestore"
        Me.grbRestore.RowHeadersVisible = False
        '
        'TabPage3
        '
        Me.TabPage3.AccessibleDescription = Nothing
        Me.TabPage3.AccessibleName = Nothing
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.BackgroundImage = Nothing
        Me.TabPage3.Controls.Add(Me.Panel1)
        Me.TabPage3.Controls.Add(Me.Label7)
        Me.TabPage3.Controls.Add(Me.btnCloseClear)
        Me.TabPage3.Controls.Add(Me.btnClear)
        Me.TabPage3.Font = Nothing
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.AccessibleDescription = Nothing
        Me.Panel1.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BackgroundImage = Nothing
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.dtpClearTo)
        Me.Panel1.Controls.Add(Me.dtpClearFrom)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Font = Nothing
        Me.Panel1.Name = "Panel1"
        '
        'dtpClearTo
        '
        Me.dtpClearTo.AccessibleDescription = Nothing
        Me.dtpClearTo.AccessibleName = Nothing
        resources.ApplyResources(Me.dtpClearTo, "dtpClearTo")
        Me.dtpClearTo.BackgroundImage = Nothing
        Me.dtpClearTo.CalendarFont = Nothing
        Me.dtpClearTo.Font = Nothing
        Me.dtpClearTo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpClearTo.Name = "dtpClearTo"
        '
        'dtpClearFrom
        '
        Me.dtpClearFrom.AccessibleDescription = Nothing
        Me.dtpClearFrom.AccessibleName = Nothing
        resources.ApplyResources(Me.dtpClearFrom, "dtpClearFrom")
        Me.dtpClearFrom.BackgroundImage = Nothing
        Me.dtpClearFrom.CalendarFont = Nothing
        Me.dtpClearFrom.Font = Nothing
        Me.dtpClearFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpClearFrom.Name = "dtpClearFrom"
        '
        'Label5
        '
        Me.Label5.AccessibleDescription = Nothing
        Me.Label5.AccessibleName = Nothing
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Font = Nothing
        Me.Label5.Name = "Label5"
        '
        'Label6
        '
        Me.Label6.AccessibleDescription = Nothing
        Me.Label6.AccessibleName = Nothing
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Font = Nothing
        Me.Label6.Name = "Label6"
        '
        'Label7
        '
        Me.Label7.AccessibleDescription = Nothing
        Me.Label7.AccessibleName = Nothing
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'btnCloseClear
        '
        Me.btnCloseClear.AccessibleDescription = Nothing
        Me.btnCloseClear.AccessibleName = Nothing
        resources.ApplyResources(Me.btnCloseClear, "btnCloseClear")
        Me.btnCloseClear.BackgroundImage = Nothing
        Me.btnCloseClear.Font = Nothing
        Me.btnCloseClear.Name = "btnCloseClear"
        Me.btnCloseClear.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.AccessibleDescription = Nothing
        Me.btnClear.AccessibleName = Nothing
        resources.ApplyResources(Me.btnClear, "btnClear")
        Me.btnClear.BackgroundImage = Nothing
        Me.btnClear.Font = Nothing
        Me.btnClear.Name = "btnClear"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'OpenFileDialog
        '
        resources.ApplyResources(Me.OpenFileDialog, "OpenFileDialog")
        '
        'ProgBar
        '
        Me.ProgBar.AccessibleDescription = Nothing
        Me.ProgBar.AccessibleName = Nothing
        resources.ApplyResources(Me.ProgBar, "ProgBar")
        Me.ProgBar.BackgroundImage = Nothing
        Me.ProgBar.Font = Nothing
        Me.ProgBar.Name = "ProgBar"
        '
        'DirBackup
        '
        resources.ApplyResources(Me.DirBackup, "DirBackup")
        '
        'txtFileAudit
        '
        Me.txtFileAudit.AccessibleDescription = Nothing
        Me.txtFileAudit.AccessibleName = Nothing
        resources.ApplyResources(Me.txtFileAudit, "txtFileAudit")
        Me.txtFileAudit.BackgroundImage = Nothing
        Me.txtFileAudit.Font = Nothing
        Me.txtFileAudit.Name = "txtFileAudit"
        '
        'chkUsed
        '
        resources.ApplyResources(Me.chkUsed, "chkUsed")
        Me.chkUsed.Name = "chkUsed"
        '
        'colNAME
        '
        Me.colNAME.DataPropertyName = "NAME"
        resources.ApplyResources(Me.colNAME, "colNAME")
        Me.colNAME.Name = "colNAME"
        Me.colNAME.ReadOnly = True
        '
        'BACKUP_DEF_CODE
        '
        Me.BACKUP_DEF_CODE.DataPropertyName = "BACKUP_DEF_CODE"
        resources.ApplyResources(Me.BACKUP_DEF_CODE, "BACKUP_DEF_CODE")
        Me.BACKUP_DEF_CODE.Name = "BACKUP_DEF_CODE"
        '
        'chkRes
        '
        resources.ApplyResources(Me.chkRes, "chkRes")
        Me.chkRes.Name = "chkRes"
        '
        'FILE_NAME
        '
        Me.FILE_NAME.DataPropertyName = "FILE_NAME"
        resources.ApplyResources(Me.FILE_NAME, "FILE_NAME")
        Me.FILE_NAME.Name = "FILE_NAME"
        Me.FILE_NAME.ReadOnly = True
        '
        'FILE_PATH
        '
        Me.FILE_PATH.DataPropertyName = "FILE_PATH"
        resources.ApplyResources(Me.FILE_PATH, "FILE_PATH")
        Me.FILE_PATH.Name = "FILE_PATH"
        '
        'frmBackup
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.txtFileAudit)
        Me.Controls.Add(Me.ProgBar)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmBackup"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.grbBackup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.grbRestore, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents grbBackup As System.Windows.Forms.DataGridView
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents tbnExecute As System.Windows.Forms.Button
    Friend WithEvents dtpToDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFromDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkDeleteData As System.Windows.Forms.CheckBox
    Friend WithEvents btnReClose As System.Windows.Forms.Button
    Friend WithEvents btnRestore As System.Windows.Forms.Button
    Friend WithEvents grbRestore As System.Windows.Forms.DataGridView
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnFile As System.Windows.Forms.Button
    Friend WithEvents txtFileImport As System.Windows.Forms.TextBox
    Friend WithEvents ProgBar As System.Windows.Forms.ProgressBar
    Friend WithEvents TimerProg As System.Windows.Forms.Timer
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnFolder As System.Windows.Forms.Button
    Friend WithEvents txtFolderBackup As System.Windows.Forms.TextBox
    Friend WithEvents DirBackup As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents btnCloseClear As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents dtpClearTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpClearFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtFileAudit As System.Windows.Forms.TextBox
    Friend WithEvents chkUsed As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colNAME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BACKUP_DEF_CODE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkRes As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents FILE_NAME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FILE_PATH As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
