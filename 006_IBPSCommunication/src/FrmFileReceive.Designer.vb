<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFileReceive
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgvFileRequireReceive = New System.Windows.Forms.DataGridView()
        Me.FILE_NAME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FILE_TYPE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DESC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DESC_EN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FILE_SIZE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.STATUS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.STATUS_EN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        CType(Me.dgvFileRequireReceive, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvFileRequireReceive
        '
        Me.dgvFileRequireReceive.AllowUserToAddRows = False
        Me.dgvFileRequireReceive.AllowUserToDeleteRows = False
        Me.dgvFileRequireReceive.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvFileRequireReceive.BackgroundColor = System.Drawing.Color.White
        Me.dgvFileRequireReceive.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFileRequireReceive.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FILE_NAME, Me.FILE_TYPE, Me.DESC, Me.DESC_EN, Me.FILE_SIZE, Me.STATUS, Me.STATUS_EN})
        Me.dgvFileRequireReceive.Location = New System.Drawing.Point(12, 12)
        Me.dgvFileRequireReceive.Name = "dgvFileRequireReceive"
        Me.dgvFileRequireReceive.ReadOnly = True
        Me.dgvFileRequireReceive.RowHeadersVisible = False
        Me.dgvFileRequireReceive.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvFileRequireReceive.Size = New System.Drawing.Size(660, 300)
        Me.dgvFileRequireReceive.TabIndex = 0
        '
        'FILE_NAME
        '
        Me.FILE_NAME.HeaderText = "Tên file"
        Me.FILE_NAME.Name = "FILE_NAME"
        Me.FILE_NAME.ReadOnly = True
        Me.FILE_NAME.Width = 160
        '
        'FILE_TYPE
        '
        Me.FILE_TYPE.HeaderText = "Loại"
        Me.FILE_TYPE.Name = "FILE_TYPE"
        Me.FILE_TYPE.ReadOnly = True
        Me.FILE_TYPE.Width = 50
        '
        'DESC
        '
        Me.DESC.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DESC.HeaderText = "Mô tả"
        Me.DESC.Name = "DESC"
        Me.DESC.ReadOnly = True
        '
        'DESC_EN
        '
        Me.DESC_EN.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DESC_EN.HeaderText = "Description"
        Me.DESC_EN.Name = "DESC_EN"
        Me.DESC_EN.ReadOnly = True
        '
        'FILE_SIZE
        '
        Me.FILE_SIZE.HeaderText = "Kích thước"
        Me.FILE_SIZE.Name = "FILE_SIZE"
        Me.FILE_SIZE.ReadOnly = True
        Me.FILE_SIZE.Width = 80
        '
        'STATUS
        '
        Me.STATUS.HeaderText = "Trạng thái"
        Me.STATUS.Name = "STATUS"
        Me.STATUS.ReadOnly = True
        Me.STATUS.Width = 110
        '
        'STATUS_EN
        '
        Me.STATUS_EN.HeaderText = "Status"
        Me.STATUS_EN.Name = "STATUS_EN"
        Me.STATUS_EN.ReadOnly = True
        Me.STATUS_EN.Width = 110
        '
        'lblTotal
        '
        Me.lblTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTotal.AutoSize = True
        Me.lblTotal.Location = New System.Drawing.Point(12, 329)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(13, 13)
        Me.lblTotal.Text = "0"
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.Location = New System.Drawing.Point(496, 323)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(85, 25)
        Me.btnRefresh.TabIndex = 1
        Me.btnRefresh.Text = "Làm mới"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(587, 323)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(85, 25)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Đóng"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'FrmFileReceive
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(684, 360)
        Me.Controls.Add(Me.dgvFileRequireReceive)
        Me.Controls.Add(Me.lblTotal)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnClose)
        Me.MinimizeBox = False
        Me.Name = "FrmFileReceive"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Danh sách file cần nhận"
        CType(Me.dgvFileRequireReceive, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvFileRequireReceive As System.Windows.Forms.DataGridView
    Friend WithEvents FILE_NAME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FILE_TYPE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DESC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DESC_EN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FILE_SIZE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents STATUS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents STATUS_EN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
