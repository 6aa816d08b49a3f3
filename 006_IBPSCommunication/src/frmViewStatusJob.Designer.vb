<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewStatusJob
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewStatusJob))
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsbClose = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbQuery = New System.Windows.Forms.ToolStripButton()
        Me.grpQueryCondition = New System.Windows.Forms.GroupBox()
        Me.cboStatus = New System.Windows.Forms.ComboBox()
        Me.cboJob = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dtpToDate = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dtpFromDate = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grpJobList = New System.Windows.Forms.GroupBox()
        Me.dgvJobList = New System.Windows.Forms.DataGridView()
        Me.grpError = New System.Windows.Forms.GroupBox()
        Me.dgvErrorDetail = New System.Windows.Forms.DataGridView()
        Me.STTErr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LOG_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LOG_TIME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LOG_TITLE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LOG_LEVEL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnError = New System.Windows.Forms.DataGridViewLinkColumn()
        Me.STT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.JOB_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.JOB_NAME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.START_TIME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.END_TIME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.JOB_STATUS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolStrip1.SuspendLayout()
        Me.grpQueryCondition.SuspendLayout()
        Me.grpJobList.SuspendLayout()
        CType(Me.dgvJobList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpError.SuspendLayout()
        CType(Me.dgvErrorDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.AccessibleDescription = Nothing
        Me.ToolStrip1.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.BackgroundImage = Nothing
        Me.ToolStrip1.Font = Nothing
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbClose, Me.ToolStripSeparator1, Me.tsbQuery})
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'tsbClose
        '
        Me.tsbClose.AccessibleDescription = Nothing
        Me.tsbClose.AccessibleName = Nothing
        resources.ApplyResources(Me.tsbClose, "tsbClose")
        Me.tsbClose.BackgroundImage = Nothing
        Me.tsbClose.Name = "tsbClose"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.AccessibleDescription = Nothing
        Me.ToolStripSeparator1.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'tsbQuery
        '
        Me.tsbQuery.AccessibleDescription = Nothing
        Me.tsbQuery.AccessibleName = Nothing
        resources.ApplyResources(Me.tsbQuery, "tsbQuery")
        Me.tsbQuery.BackgroundImage = Nothing
        Me.tsbQuery.Name = "tsbQuery"
        '
        'grpQueryCondition
        '
        Me.grpQueryCondition.AccessibleDescription = Nothing
        Me.grpQueryCondition.AccessibleName = Nothing
        resources.ApplyResources(Me.grpQueryCondition, "grpQueryCondition")
        Me.grpQueryCondition.BackColor = System.Drawing.SystemColors.Control
        Me.grpQueryCondition.BackgroundImage = Nothing
        Me.grpQueryCondition.Controls.Add(Me.cboStatus)
        Me.grpQueryCondition.Controls.Add(Me.cboJob)
        Me.grpQueryCondition.Controls.Add(Me.Label4)
        Me.grpQueryCondition.Controls.Add(Me.Label3)
        Me.grpQueryCondition.Controls.Add(Me.dtpToDate)
        Me.grpQueryCondition.Controls.Add(Me.Label2)
        Me.grpQueryCondition.Controls.Add(Me.dtpFromDate)
        Me.grpQueryCondition.Controls.Add(Me.Label1)
        Me.grpQueryCondition.Font = Nothing
        Me.grpQueryCondition.Name = "grpQueryCondition"
        Me.grpQueryCondition.TabStop = False
        '
        'cboStatus
        '
        Me.cboStatus.AccessibleDescription = Nothing
        Me.cboStatus.AccessibleName = Nothing
        resources.ApplyResources(Me.cboStatus, "cboStatus")
        Me.cboStatus.BackgroundImage = Nothing
        Me.cboStatus.Font = Nothing
        Me.cboStatus.FormattingEnabled = True
        Me.cboStatus.Items.AddRange(New Object() {resources.GetString("cboStatus.Items"), resources.GetString("cboStatus.Items1"), resources.GetString("cboStatus.Items2"), resources.GetString("cboStatus.Items3")})
        Me.cboStatus.Name = "cboStatus"
        '
        'cboJob
        '
        Me.cboJob.AccessibleDescription = Nothing
        Me.cboJob.AccessibleName = Nothing
        resources.ApplyResources(Me.cboJob, "cboJob")
        Me.cboJob.BackgroundImage = Nothing
        Me.cboJob.Font = Nothing
        Me.cboJob.FormattingEnabled = True
        Me.cboJob.Name = "cboJob"
        '
        'Label4
        '
        Me.Label4.AccessibleDescription = Nothing
        Me.Label4.AccessibleName = Nothing
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Font = Nothing
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = Nothing
        Me.Label3.AccessibleName = Nothing
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Font = Nothing
        Me.Label3.Name = "Label3"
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
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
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
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Font = Nothing
        Me.Label1.Name = "Label1"
        '
        'grpJobList
        '
        Me.grpJobList.AccessibleDescription = Nothing
        Me.grpJobList.AccessibleName = Nothing
        resources.ApplyResources(Me.grpJobList, "grpJobList")
        Me.grpJobList.BackgroundImage = Nothing
        Me.grpJobList.Controls.Add(Me.dgvJobList)
        Me.grpJobList.Font = Nothing
        Me.grpJobList.Name = "grpJobList"
        Me.grpJobList.TabStop = False
        '
        'dgvJobList
        '
        Me.dgvJobList.AccessibleDescription = Nothing
        Me.dgvJobList.AccessibleName = Nothing
        Me.dgvJobList.AllowUserToAddRows = False
        Me.dgvJobList.AllowUserToDeleteRows = False
        Me.dgvJobList.AllowUserToResizeRows = False
        DataGridViewCellStyle11.BackColor = System.Drawing.Color.LemonChiffon
        Me.dgvJobList.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle11
        resources.ApplyResources(Me.dgvJobList, "dgvJobList")
        Me.dgvJobList.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvJobList.BackgroundImage = Nothing
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.Wheat
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.Blue
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvJobList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dgvJobList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvJobList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.STT, Me.JOB_ID, Me.JOB_NAME, Me.START_TIME, Me.END_TIME, Me.JOB_STATUS})
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvJobList.DefaultCellStyle = DataGridViewCellStyle8
        Me.dgvJobList.Font = Nothing
        Me.dgvJobList.MultiSelect = False
        Me.dgvJobList.Name = "dgvJobList"
        Me.dgvJobList.ReadOnly = True
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvJobList.RowHeadersDefaultCellStyle = DataGridViewCellStyle15
        Me.dgvJobList.RowHeadersVisible = False
        Me.dgvJobList.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvJobList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'grpError
        '
        Me.grpError.AccessibleDescription = Nothing
        Me.grpError.AccessibleName = Nothing
        resources.ApplyResources(Me.grpError, "grpError")
        Me.grpError.BackgroundImage = Nothing
        Me.grpError.Controls.Add(Me.dgvErrorDetail)
        Me.grpError.Font = Nothing
        Me.grpError.Name = "grpError"
        Me.grpError.TabStop = False
        '
        'dgvErrorDetail
        '
        Me.dgvErrorDetail.AccessibleDescription = Nothing
        Me.dgvErrorDetail.AccessibleName = Nothing
        Me.dgvErrorDetail.AllowUserToAddRows = False
        Me.dgvErrorDetail.AllowUserToDeleteRows = False
        Me.dgvErrorDetail.AllowUserToResizeRows = False
        DataGridViewCellStyle12.BackColor = System.Drawing.Color.LemonChiffon
        Me.dgvErrorDetail.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle12
        resources.ApplyResources(Me.dgvErrorDetail, "dgvErrorDetail")
        Me.dgvErrorDetail.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvErrorDetail.BackgroundImage = Nothing
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Wheat
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Blue
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvErrorDetail.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvErrorDetail.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvErrorDetail.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.STTErr, Me.LOG_ID, Me.LOG_TIME, Me.LOG_TITLE, Me.LOG_LEVEL, Me.btnError})
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvErrorDetail.DefaultCellStyle = DataGridViewCellStyle9
        Me.dgvErrorDetail.Font = Nothing
        Me.dgvErrorDetail.MultiSelect = False
        Me.dgvErrorDetail.Name = "dgvErrorDetail"
        Me.dgvErrorDetail.ReadOnly = True
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvErrorDetail.RowHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.dgvErrorDetail.RowHeadersVisible = False
        Me.dgvErrorDetail.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvErrorDetail.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'STTErr
        '
        Me.STTErr.DataPropertyName = "STTErr"
        resources.ApplyResources(Me.STTErr, "STTErr")
        Me.STTErr.Name = "STTErr"
        Me.STTErr.ReadOnly = True
        '
        'LOG_ID
        '
        Me.LOG_ID.DataPropertyName = "LOG_ID"
        resources.ApplyResources(Me.LOG_ID, "LOG_ID")
        Me.LOG_ID.Name = "LOG_ID"
        Me.LOG_ID.ReadOnly = True
        '
        'LOG_TIME
        '
        Me.LOG_TIME.DataPropertyName = "LOG_TIME"
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.LOG_TIME.DefaultCellStyle = DataGridViewCellStyle16
        resources.ApplyResources(Me.LOG_TIME, "LOG_TIME")
        Me.LOG_TIME.Name = "LOG_TIME"
        Me.LOG_TIME.ReadOnly = True
        Me.LOG_TIME.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'LOG_TITLE
        '
        Me.LOG_TITLE.DataPropertyName = "LOG_TITLE"
        resources.ApplyResources(Me.LOG_TITLE, "LOG_TITLE")
        Me.LOG_TITLE.Name = "LOG_TITLE"
        Me.LOG_TITLE.ReadOnly = True
        '
        'LOG_LEVEL
        '
        Me.LOG_LEVEL.DataPropertyName = "LOG_LEVEL"
        resources.ApplyResources(Me.LOG_LEVEL, "LOG_LEVEL")
        Me.LOG_LEVEL.Name = "LOG_LEVEL"
        Me.LOG_LEVEL.ReadOnly = True
        '
        'btnError
        '
        Me.btnError.DataPropertyName = "btnError"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.btnError.DefaultCellStyle = DataGridViewCellStyle6
        resources.ApplyResources(Me.btnError, "btnError")
        Me.btnError.Name = "btnError"
        Me.btnError.ReadOnly = True
        Me.btnError.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'STT
        '
        Me.STT.DataPropertyName = "STT"
        resources.ApplyResources(Me.STT, "STT")
        Me.STT.Name = "STT"
        Me.STT.ReadOnly = True
        '
        'JOB_ID
        '
        Me.JOB_ID.DataPropertyName = "JOB_ID"
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.JOB_ID.DefaultCellStyle = DataGridViewCellStyle1
        resources.ApplyResources(Me.JOB_ID, "JOB_ID")
        Me.JOB_ID.Name = "JOB_ID"
        Me.JOB_ID.ReadOnly = True
        Me.JOB_ID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'JOB_NAME
        '
        Me.JOB_NAME.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.JOB_NAME.DataPropertyName = "JOB_NAME"
        resources.ApplyResources(Me.JOB_NAME, "JOB_NAME")
        Me.JOB_NAME.Name = "JOB_NAME"
        Me.JOB_NAME.ReadOnly = True
        '
        'START_TIME
        '
        Me.START_TIME.DataPropertyName = "START_TIME"
        resources.ApplyResources(Me.START_TIME, "START_TIME")
        Me.START_TIME.Name = "START_TIME"
        Me.START_TIME.ReadOnly = True
        '
        'END_TIME
        '
        Me.END_TIME.DataPropertyName = "END_TIME"
        resources.ApplyResources(Me.END_TIME, "END_TIME")
        Me.END_TIME.Name = "END_TIME"
        Me.END_TIME.ReadOnly = True
        '
        'JOB_STATUS
        '
        Me.JOB_STATUS.DataPropertyName = "JOB_STATUS"
        resources.ApplyResources(Me.JOB_STATUS, "JOB_STATUS")
        Me.JOB_STATUS.Name = "JOB_STATUS"
        Me.JOB_STATUS.ReadOnly = True
        Me.JOB_STATUS.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'frmViewStatusJob
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.grpJobList)
        Me.Controls.Add(Me.grpQueryCondition)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.grpError)
        Me.Font = Nothing
        Me.Icon = Nothing
        Me.Name = "frmViewStatusJob"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.grpQueryCondition.ResumeLayout(False)
        Me.grpQueryCondition.PerformLayout()
        Me.grpJobList.ResumeLayout(False)
        CType(Me.dgvJobList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpError.ResumeLayout(False)
        CType(Me.dgvErrorDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbQuery As System.Windows.Forms.ToolStripButton
    Friend WithEvents grpQueryCondition As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtpFromDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpToDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents grpJobList As System.Windows.Forms.GroupBox
    Friend WithEvents dgvJobList As System.Windows.Forms.DataGridView
    Friend WithEvents grpError As System.Windows.Forms.GroupBox
    Friend WithEvents dgvErrorDetail As System.Windows.Forms.DataGridView
    Friend WithEvents cboStatus As System.Windows.Forms.ComboBox
    Friend WithEvents cboJob As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents STTErr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LOG_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LOG_TIME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LOG_TITLE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LOG_LEVEL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnError As System.Windows.Forms.DataGridViewLinkColumn
    Friend WithEvents STT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents JOB_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents JOB_NAME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents START_TIME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents END_TIME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents JOB_STATUS As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
