<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewLogJob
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewLogJob))
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tsbClose = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbQuery = New System.Windows.Forms.ToolStripButton
        Me.grpQueryCondition = New System.Windows.Forms.GroupBox
        Me.dtpToDate = New System.Windows.Forms.DateTimePicker
        Me.Label2 = New System.Windows.Forms.Label
        Me.dtpFromDate = New System.Windows.Forms.DateTimePicker
        Me.Label1 = New System.Windows.Forms.Label
        Me.grpJobList = New System.Windows.Forms.GroupBox
        Me.dgvLog = New System.Windows.Forms.DataGridView
        Me.STT = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LOG_ID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LOG_TIME = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LOG_TITLE = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LOG_CONTENT = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.btnDetail = New System.Windows.Forms.DataGridViewLinkColumn
        Me.ToolStrip1.SuspendLayout()
        Me.grpQueryCondition.SuspendLayout()
        Me.grpJobList.SuspendLayout()
        CType(Me.dgvLog, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.grpQueryCondition.Controls.Add(Me.dtpToDate)
        Me.grpQueryCondition.Controls.Add(Me.Label2)
        Me.grpQueryCondition.Controls.Add(Me.dtpFromDate)
        Me.grpQueryCondition.Controls.Add(Me.Label1)
        Me.grpQueryCondition.Font = Nothing
        Me.grpQueryCondition.Name = "grpQueryCondition"
        Me.grpQueryCondition.TabStop = False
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
        Me.grpJobList.Controls.Add(Me.dgvLog)
        Me.grpJobList.Font = Nothing
        Me.grpJobList.Name = "grpJobList"
        Me.grpJobList.TabStop = False
        '
        'dgvLog
        '
        Me.dgvLog.AccessibleDescription = Nothing
        Me.dgvLog.AccessibleName = Nothing
        Me.dgvLog.AllowUserToAddRows = False
        Me.dgvLog.AllowUserToDeleteRows = False
        Me.dgvLog.AllowUserToResizeRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.LemonChiffon
        Me.dgvLog.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        resources.ApplyResources(Me.dgvLog, "dgvLog")
        Me.dgvLog.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvLog.BackgroundImage = Nothing
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.Wheat
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Blue
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvLog.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvLog.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvLog.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.STT, Me.LOG_ID, Me.LOG_TIME, Me.LOG_TITLE, Me.LOG_CONTENT, Me.btnDetail})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvLog.DefaultCellStyle = DataGridViewCellStyle5
        Me.dgvLog.Font = Nothing
        Me.dgvLog.MultiSelect = False
        Me.dgvLog.Name = "dgvLog"
        Me.dgvLog.ReadOnly = True
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvLog.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.dgvLog.RowHeadersVisible = False
        Me.dgvLog.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvLog.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'STT
        '
        Me.STT.DataPropertyName = "STT"
        resources.ApplyResources(Me.STT, "STT")
        Me.STT.Name = "STT"
        Me.STT.ReadOnly = True
        Me.STT.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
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
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.LOG_TIME.DefaultCellStyle = DataGridViewCellStyle1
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
        'LOG_CONTENT
        '
        Me.LOG_CONTENT.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.LOG_CONTENT.DataPropertyName = "LOG_CONTENT"
        resources.ApplyResources(Me.LOG_CONTENT, "LOG_CONTENT")
        Me.LOG_CONTENT.Name = "LOG_CONTENT"
        Me.LOG_CONTENT.ReadOnly = True
        '
        'btnDetail
        '
        Me.btnDetail.DataPropertyName = "btnDetail"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.btnDetail.DefaultCellStyle = DataGridViewCellStyle2
        resources.ApplyResources(Me.btnDetail, "btnDetail")
        Me.btnDetail.Name = "btnDetail"
        Me.btnDetail.ReadOnly = True
        Me.btnDetail.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'frmViewLogJob
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.grpJobList)
        Me.Controls.Add(Me.grpQueryCondition)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Font = Nothing
        Me.Icon = Nothing
        Me.Name = "frmViewLogJob"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.grpQueryCondition.ResumeLayout(False)
        Me.grpQueryCondition.PerformLayout()
        Me.grpJobList.ResumeLayout(False)
        CType(Me.dgvLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbQuery As System.Windows.Forms.ToolStripButton
    Friend WithEvents grpQueryCondition As System.Windows.Forms.GroupBox
    Friend WithEvents dtpToDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dtpFromDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents grpJobList As System.Windows.Forms.GroupBox
    Friend WithEvents dgvLog As System.Windows.Forms.DataGridView
    Friend WithEvents STT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LOG_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LOG_TIME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LOG_TITLE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LOG_CONTENT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnDetail As System.Windows.Forms.DataGridViewLinkColumn
End Class
