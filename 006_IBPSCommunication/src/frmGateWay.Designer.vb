<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGateway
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGateway))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tbgProgess = New System.Windows.Forms.TabPage
        Me.grbFunction = New System.Windows.Forms.GroupBox
        Me.chkAllowCheckMac = New System.Windows.Forms.CheckBox
        Me.chkAllowPass1Step = New System.Windows.Forms.CheckBox
        Me.chkAllowCheckEsign = New System.Windows.Forms.CheckBox
        Me.grbType = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.nudScanTime = New System.Windows.Forms.NumericUpDown
        Me.rdoManual = New System.Windows.Forms.RadioButton
        Me.rdoAutomatic = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkCompare2GTW = New System.Windows.Forms.CheckBox
        Me.chkExportGiaoDich = New System.Windows.Forms.CheckBox
        Me.chkHHVCompare = New System.Windows.Forms.CheckBox
        Me.chkImportTrxProcess = New System.Windows.Forms.CheckBox
        Me.chkCreateFile = New System.Windows.Forms.CheckBox
        Me.chkUpdateResultOut = New System.Windows.Forms.CheckBox
        Me.chkCreateInTrx = New System.Windows.Forms.CheckBox
        Me.chkOutTrxProcess = New System.Windows.Forms.CheckBox
        Me.chkOutFileProcess = New System.Windows.Forms.CheckBox
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tsbPost = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.txtTrx_Date = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tbgProgess.SuspendLayout()
        Me.grbFunction.SuspendLayout()
        Me.grbType.SuspendLayout()
        CType(Me.nudScanTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.AccessibleDescription = Nothing
        Me.SplitContainer1.AccessibleName = Nothing
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.BackgroundImage = Nothing
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Font = Nothing
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.AccessibleDescription = Nothing
        Me.SplitContainer1.Panel1.AccessibleName = Nothing
        resources.ApplyResources(Me.SplitContainer1.Panel1, "SplitContainer1.Panel1")
        Me.SplitContainer1.Panel1.BackgroundImage = Nothing
        Me.SplitContainer1.Panel1.Controls.Add(Me.TabControl1)
        Me.SplitContainer1.Panel1.Font = Nothing
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.AccessibleDescription = Nothing
        Me.SplitContainer1.Panel2.AccessibleName = Nothing
        resources.ApplyResources(Me.SplitContainer1.Panel2, "SplitContainer1.Panel2")
        Me.SplitContainer1.Panel2.BackgroundImage = Nothing
        Me.SplitContainer1.Panel2.Controls.Add(Me.StatusStrip1)
        Me.SplitContainer1.Panel2.Font = Nothing
        '
        'TabControl1
        '
        Me.TabControl1.AccessibleDescription = Nothing
        Me.TabControl1.AccessibleName = Nothing
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.BackgroundImage = Nothing
        Me.TabControl1.Controls.Add(Me.tbgProgess)
        Me.TabControl1.Font = Nothing
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'tbgProgess
        '
        Me.tbgProgess.AccessibleDescription = Nothing
        Me.tbgProgess.AccessibleName = Nothing
        resources.ApplyResources(Me.tbgProgess, "tbgProgess")
        Me.tbgProgess.BackgroundImage = Nothing
        Me.tbgProgess.Controls.Add(Me.grbFunction)
        Me.tbgProgess.Controls.Add(Me.grbType)
        Me.tbgProgess.Controls.Add(Me.GroupBox2)
        Me.tbgProgess.Controls.Add(Me.RichTextBox1)
        Me.tbgProgess.Font = Nothing
        Me.tbgProgess.Name = "tbgProgess"
        Me.tbgProgess.UseVisualStyleBackColor = True
        '
        'grbFunction
        '
        Me.grbFunction.AccessibleDescription = Nothing
        Me.grbFunction.AccessibleName = Nothing
        resources.ApplyResources(Me.grbFunction, "grbFunction")
        Me.grbFunction.BackgroundImage = Nothing
        Me.grbFunction.Controls.Add(Me.chkAllowCheckMac)
        Me.grbFunction.Controls.Add(Me.chkAllowPass1Step)
        Me.grbFunction.Controls.Add(Me.chkAllowCheckEsign)
        Me.grbFunction.Font = Nothing
        Me.grbFunction.Name = "grbFunction"
        Me.grbFunction.TabStop = False
        '
        'chkAllowCheckMac
        '
        Me.chkAllowCheckMac.AccessibleDescription = Nothing
        Me.chkAllowCheckMac.AccessibleName = Nothing
        resources.ApplyResources(Me.chkAllowCheckMac, "chkAllowCheckMac")
        Me.chkAllowCheckMac.BackgroundImage = Nothing
        Me.chkAllowCheckMac.Checked = True
        Me.chkAllowCheckMac.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAllowCheckMac.Font = Nothing
        Me.chkAllowCheckMac.Name = "chkAllowCheckMac"
        Me.chkAllowCheckMac.UseVisualStyleBackColor = True
        '
        'chkAllowPass1Step
        '
        Me.chkAllowPass1Step.AccessibleDescription = Nothing
        Me.chkAllowPass1Step.AccessibleName = Nothing
        resources.ApplyResources(Me.chkAllowPass1Step, "chkAllowPass1Step")
        Me.chkAllowPass1Step.BackgroundImage = Nothing
        Me.chkAllowPass1Step.Checked = True
        Me.chkAllowPass1Step.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAllowPass1Step.Font = Nothing
        Me.chkAllowPass1Step.Name = "chkAllowPass1Step"
        Me.chkAllowPass1Step.UseVisualStyleBackColor = True
        '
        'chkAllowCheckEsign
        '
        Me.chkAllowCheckEsign.AccessibleDescription = Nothing
        Me.chkAllowCheckEsign.AccessibleName = Nothing
        resources.ApplyResources(Me.chkAllowCheckEsign, "chkAllowCheckEsign")
        Me.chkAllowCheckEsign.BackgroundImage = Nothing
        Me.chkAllowCheckEsign.Checked = True
        Me.chkAllowCheckEsign.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAllowCheckEsign.Font = Nothing
        Me.chkAllowCheckEsign.Name = "chkAllowCheckEsign"
        Me.chkAllowCheckEsign.UseVisualStyleBackColor = True
        '
        'grbType
        '
        Me.grbType.AccessibleDescription = Nothing
        Me.grbType.AccessibleName = Nothing
        resources.ApplyResources(Me.grbType, "grbType")
        Me.grbType.BackgroundImage = Nothing
        Me.grbType.Controls.Add(Me.Label2)
        Me.grbType.Controls.Add(Me.nudScanTime)
        Me.grbType.Controls.Add(Me.rdoManual)
        Me.grbType.Controls.Add(Me.rdoAutomatic)
        Me.grbType.Font = Nothing
        Me.grbType.Name = "grbType"
        Me.grbType.TabStop = False
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
        '
        'nudScanTime
        '
        Me.nudScanTime.AccessibleDescription = Nothing
        Me.nudScanTime.AccessibleName = Nothing
        resources.ApplyResources(Me.nudScanTime, "nudScanTime")
        Me.nudScanTime.Font = Nothing
        Me.nudScanTime.Name = "nudScanTime"
        Me.nudScanTime.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'rdoManual
        '
        Me.rdoManual.AccessibleDescription = Nothing
        Me.rdoManual.AccessibleName = Nothing
        resources.ApplyResources(Me.rdoManual, "rdoManual")
        Me.rdoManual.BackgroundImage = Nothing
        Me.rdoManual.Checked = True
        Me.rdoManual.Font = Nothing
        Me.rdoManual.Name = "rdoManual"
        Me.rdoManual.TabStop = True
        Me.rdoManual.UseVisualStyleBackColor = True
        '
        'rdoAutomatic
        '
        Me.rdoAutomatic.AccessibleDescription = Nothing
        Me.rdoAutomatic.AccessibleName = Nothing
        resources.ApplyResources(Me.rdoAutomatic, "rdoAutomatic")
        Me.rdoAutomatic.BackgroundImage = Nothing
        Me.rdoAutomatic.Font = Nothing
        Me.rdoAutomatic.Name = "rdoAutomatic"
        Me.rdoAutomatic.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.AccessibleDescription = Nothing
        Me.GroupBox2.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.BackgroundImage = Nothing
        Me.GroupBox2.Controls.Add(Me.chkCompare2GTW)
        Me.GroupBox2.Controls.Add(Me.chkExportGiaoDich)
        Me.GroupBox2.Controls.Add(Me.chkHHVCompare)
        Me.GroupBox2.Controls.Add(Me.chkImportTrxProcess)
        Me.GroupBox2.Controls.Add(Me.chkCreateFile)
        Me.GroupBox2.Controls.Add(Me.chkUpdateResultOut)
        Me.GroupBox2.Controls.Add(Me.chkCreateInTrx)
        Me.GroupBox2.Controls.Add(Me.chkOutTrxProcess)
        Me.GroupBox2.Controls.Add(Me.chkOutFileProcess)
        Me.GroupBox2.Font = Nothing
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'chkCompare2GTW
        '
        Me.chkCompare2GTW.AccessibleDescription = Nothing
        Me.chkCompare2GTW.AccessibleName = Nothing
        resources.ApplyResources(Me.chkCompare2GTW, "chkCompare2GTW")
        Me.chkCompare2GTW.BackgroundImage = Nothing
        Me.chkCompare2GTW.Font = Nothing
        Me.chkCompare2GTW.Name = "chkCompare2GTW"
        Me.chkCompare2GTW.UseVisualStyleBackColor = True
        '
        'chkExportGiaoDich
        '
        Me.chkExportGiaoDich.AccessibleDescription = Nothing
        Me.chkExportGiaoDich.AccessibleName = Nothing
        resources.ApplyResources(Me.chkExportGiaoDich, "chkExportGiaoDich")
        Me.chkExportGiaoDich.BackgroundImage = Nothing
        Me.chkExportGiaoDich.Font = Nothing
        Me.chkExportGiaoDich.Name = "chkExportGiaoDich"
        Me.chkExportGiaoDich.UseVisualStyleBackColor = True
        '
        'chkHHVCompare
        '
        Me.chkHHVCompare.AccessibleDescription = Nothing
        Me.chkHHVCompare.AccessibleName = Nothing
        resources.ApplyResources(Me.chkHHVCompare, "chkHHVCompare")
        Me.chkHHVCompare.BackgroundImage = Nothing
        Me.chkHHVCompare.Font = Nothing
        Me.chkHHVCompare.Name = "chkHHVCompare"
        Me.chkHHVCompare.UseVisualStyleBackColor = True
        '
        'chkImportTrxProcess
        '
        Me.chkImportTrxProcess.AccessibleDescription = Nothing
        Me.chkImportTrxProcess.AccessibleName = Nothing
        resources.ApplyResources(Me.chkImportTrxProcess, "chkImportTrxProcess")
        Me.chkImportTrxProcess.BackgroundImage = Nothing
        Me.chkImportTrxProcess.Font = Nothing
        Me.chkImportTrxProcess.Name = "chkImportTrxProcess"
        Me.chkImportTrxProcess.UseVisualStyleBackColor = True
        '
        'chkCreateFile
        '
        Me.chkCreateFile.AccessibleDescription = Nothing
        Me.chkCreateFile.AccessibleName = Nothing
        resources.ApplyResources(Me.chkCreateFile, "chkCreateFile")
        Me.chkCreateFile.BackgroundImage = Nothing
        Me.chkCreateFile.Font = Nothing
        Me.chkCreateFile.Name = "chkCreateFile"
        Me.chkCreateFile.UseVisualStyleBackColor = True
        '
        'chkUpdateResultOut
        '
        Me.chkUpdateResultOut.AccessibleDescription = Nothing
        Me.chkUpdateResultOut.AccessibleName = Nothing
        resources.ApplyResources(Me.chkUpdateResultOut, "chkUpdateResultOut")
        Me.chkUpdateResultOut.BackgroundImage = Nothing
        Me.chkUpdateResultOut.Font = Nothing
        Me.chkUpdateResultOut.Name = "chkUpdateResultOut"
        Me.chkUpdateResultOut.UseVisualStyleBackColor = True
        '
        'chkCreateInTrx
        '
        Me.chkCreateInTrx.AccessibleDescription = Nothing
        Me.chkCreateInTrx.AccessibleName = Nothing
        resources.ApplyResources(Me.chkCreateInTrx, "chkCreateInTrx")
        Me.chkCreateInTrx.BackgroundImage = Nothing
        Me.chkCreateInTrx.Font = Nothing
        Me.chkCreateInTrx.Name = "chkCreateInTrx"
        Me.chkCreateInTrx.UseVisualStyleBackColor = True
        '
        'chkOutTrxProcess
        '
        Me.chkOutTrxProcess.AccessibleDescription = Nothing
        Me.chkOutTrxProcess.AccessibleName = Nothing
        resources.ApplyResources(Me.chkOutTrxProcess, "chkOutTrxProcess")
        Me.chkOutTrxProcess.BackgroundImage = Nothing
        Me.chkOutTrxProcess.Font = Nothing
        Me.chkOutTrxProcess.Name = "chkOutTrxProcess"
        Me.chkOutTrxProcess.UseVisualStyleBackColor = True
        '
        'chkOutFileProcess
        '
        Me.chkOutFileProcess.AccessibleDescription = Nothing
        Me.chkOutFileProcess.AccessibleName = Nothing
        resources.ApplyResources(Me.chkOutFileProcess, "chkOutFileProcess")
        Me.chkOutFileProcess.BackgroundImage = Nothing
        Me.chkOutFileProcess.Font = Nothing
        Me.chkOutFileProcess.Name = "chkOutFileProcess"
        Me.chkOutFileProcess.UseVisualStyleBackColor = True
        '
        'RichTextBox1
        '
        Me.RichTextBox1.AccessibleDescription = Nothing
        Me.RichTextBox1.AccessibleName = Nothing
        resources.ApplyResources(Me.RichTextBox1, "RichTextBox1")
        Me.RichTextBox1.BackColor = System.Drawing.SystemColors.Window
        Me.RichTextBox1.BackgroundImage = Nothing
        Me.RichTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RichTextBox1.Font = Nothing
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.ReadOnly = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.AccessibleDescription = Nothing
        Me.StatusStrip1.AccessibleName = Nothing
        resources.ApplyResources(Me.StatusStrip1, "StatusStrip1")
        Me.StatusStrip1.BackgroundImage = Nothing
        Me.StatusStrip1.Font = Nothing
        Me.StatusStrip1.Name = "StatusStrip1"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.AccessibleDescription = Nothing
        Me.ToolStrip1.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.BackgroundImage = Nothing
        Me.ToolStrip1.Font = Nothing
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbPost, Me.ToolStripSeparator1, Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripButton3, Me.ToolStripButton4, Me.ToolStripButton5})
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'tsbPost
        '
        Me.tsbPost.AccessibleDescription = Nothing
        Me.tsbPost.AccessibleName = Nothing
        resources.ApplyResources(Me.tsbPost, "tsbPost")
        Me.tsbPost.BackgroundImage = Nothing
        Me.tsbPost.Name = "tsbPost"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.AccessibleDescription = Nothing
        Me.ToolStripSeparator1.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'txtTrx_Date
        '
        Me.txtTrx_Date.AccessibleDescription = Nothing
        Me.txtTrx_Date.AccessibleName = Nothing
        resources.ApplyResources(Me.txtTrx_Date, "txtTrx_Date")
        Me.txtTrx_Date.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtTrx_Date.BackgroundImage = Nothing
        Me.txtTrx_Date.ForeColor = System.Drawing.Color.Red
        Me.txtTrx_Date.Name = "txtTrx_Date"
        Me.txtTrx_Date.ReadOnly = True
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.AutoEllipsis = True
        Me.Label1.BackColor = System.Drawing.Color.Lavender
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Name = "Label1"
        '
        'Timer1
        '
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.AccessibleDescription = Nothing
        Me.ToolStripButton1.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStripButton1, "ToolStripButton1")
        Me.ToolStripButton1.BackgroundImage = Nothing
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Name = "ToolStripButton1"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.AccessibleDescription = Nothing
        Me.ToolStripButton2.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStripButton2, "ToolStripButton2")
        Me.ToolStripButton2.BackgroundImage = Nothing
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Name = "ToolStripButton2"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.AccessibleDescription = Nothing
        Me.ToolStripButton3.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStripButton3, "ToolStripButton3")
        Me.ToolStripButton3.BackgroundImage = Nothing
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Name = "ToolStripButton3"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.AccessibleDescription = Nothing
        Me.ToolStripButton4.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStripButton4, "ToolStripButton4")
        Me.ToolStripButton4.BackgroundImage = Nothing
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Name = "ToolStripButton4"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.AccessibleDescription = Nothing
        Me.ToolStripButton5.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStripButton5, "ToolStripButton5")
        Me.ToolStripButton5.BackgroundImage = Nothing
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton5.Name = "ToolStripButton5"
        '
        'frmGateway
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtTrx_Date)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Font = Nothing
        Me.Icon = Nothing
        Me.Name = "frmGateway"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.tbgProgess.ResumeLayout(False)
        Me.grbFunction.ResumeLayout(False)
        Me.grbFunction.PerformLayout()
        Me.grbType.ResumeLayout(False)
        Me.grbType.PerformLayout()
        CType(Me.nudScanTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents txtTrx_Date As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tbgProgess As System.Windows.Forms.TabPage
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents tsbPost As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents grbType As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents nudScanTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents rdoManual As System.Windows.Forms.RadioButton
    Friend WithEvents rdoAutomatic As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkCreateFile As System.Windows.Forms.CheckBox
    Friend WithEvents chkUpdateResultOut As System.Windows.Forms.CheckBox
    Friend WithEvents chkCreateInTrx As System.Windows.Forms.CheckBox
    Friend WithEvents chkOutTrxProcess As System.Windows.Forms.CheckBox
    Friend WithEvents chkOutFileProcess As System.Windows.Forms.CheckBox
    Friend WithEvents grbFunction As System.Windows.Forms.GroupBox
    Friend WithEvents chkAllowCheckMac As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowCheckEsign As System.Windows.Forms.CheckBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents chkHHVCompare As System.Windows.Forms.CheckBox
    Friend WithEvents chkImportTrxProcess As System.Windows.Forms.CheckBox
    Friend WithEvents chkExportGiaoDich As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowPass1Step As System.Windows.Forms.CheckBox
    Friend WithEvents chkCompare2GTW As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
End Class
