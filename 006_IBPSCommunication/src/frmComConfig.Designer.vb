<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmComConfig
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmComConfig))
        Me.btnIKEY_SERIAL = New System.Windows.Forms.Button
        Me.txtIKEY_SERIAL = New System.Windows.Forms.TextBox
        Me.nudRate = New System.Windows.Forms.NumericUpDown
        Me.nudMessages_Num = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtPort = New System.Windows.Forms.TextBox
        Me.lblPort = New System.Windows.Forms.Label
        Me.txtIP = New System.Windows.Forms.TextBox
        Me.lblIP = New System.Windows.Forms.Label
        Me.grbConnType = New System.Windows.Forms.GroupBox
        Me.cboModem = New System.Windows.Forms.ComboBox
        Me.rdoADSL = New System.Windows.Forms.RadioButton
        Me.txtDialupPass = New System.Windows.Forms.TextBox
        Me.txtDialupUser = New System.Windows.Forms.TextBox
        Me.txtPhone = New System.Windows.Forms.TextBox
        Me.rdoDialup = New System.Windows.Forms.RadioButton
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.rdoLeasedline = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblPhone = New System.Windows.Forms.Label
        Me.lblRate = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.txtIP2 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtPort2 = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.nudAuto = New System.Windows.Forms.NumericUpDown
        CType(Me.nudRate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMessages_Num, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grbConnType.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.nudAuto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnIKEY_SERIAL
        '
        resources.ApplyResources(Me.btnIKEY_SERIAL, "btnIKEY_SERIAL")
        Me.btnIKEY_SERIAL.Name = "btnIKEY_SERIAL"
        Me.btnIKEY_SERIAL.UseVisualStyleBackColor = True
        '
        'txtIKEY_SERIAL
        '
        resources.ApplyResources(Me.txtIKEY_SERIAL, "txtIKEY_SERIAL")
        Me.txtIKEY_SERIAL.Name = "txtIKEY_SERIAL"
        '
        'nudRate
        '
        resources.ApplyResources(Me.nudRate, "nudRate")
        Me.nudRate.Maximum = New Decimal(New Integer() {80000, 0, 0, 0})
        Me.nudRate.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudRate.Name = "nudRate"
        Me.nudRate.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'nudMessages_Num
        '
        resources.ApplyResources(Me.nudMessages_Num, "nudMessages_Num")
        Me.nudMessages_Num.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudMessages_Num.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMessages_Num.Name = "nudMessages_Num"
        Me.nudMessages_Num.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'txtPort
        '
        resources.ApplyResources(Me.txtPort, "txtPort")
        Me.txtPort.Name = "txtPort"
        '
        'lblPort
        '
        resources.ApplyResources(Me.lblPort, "lblPort")
        Me.lblPort.Name = "lblPort"
        '
        'txtIP
        '
        resources.ApplyResources(Me.txtIP, "txtIP")
        Me.txtIP.Name = "txtIP"
        '
        'lblIP
        '
        resources.ApplyResources(Me.lblIP, "lblIP")
        Me.lblIP.Name = "lblIP"
        '
        'grbConnType
        '
        Me.grbConnType.Controls.Add(Me.cboModem)
        Me.grbConnType.Controls.Add(Me.rdoADSL)
        Me.grbConnType.Controls.Add(Me.txtDialupPass)
        Me.grbConnType.Controls.Add(Me.txtDialupUser)
        Me.grbConnType.Controls.Add(Me.txtPhone)
        Me.grbConnType.Controls.Add(Me.nudRate)
        Me.grbConnType.Controls.Add(Me.rdoDialup)
        Me.grbConnType.Controls.Add(Me.Label8)
        Me.grbConnType.Controls.Add(Me.Label5)
        Me.grbConnType.Controls.Add(Me.rdoLeasedline)
        Me.grbConnType.Controls.Add(Me.Label1)
        Me.grbConnType.Controls.Add(Me.lblPhone)
        Me.grbConnType.Controls.Add(Me.lblRate)
        resources.ApplyResources(Me.grbConnType, "grbConnType")
        Me.grbConnType.Name = "grbConnType"
        Me.grbConnType.TabStop = False
        '
        'cboModem
        '
        Me.cboModem.FormattingEnabled = True
        resources.ApplyResources(Me.cboModem, "cboModem")
        Me.cboModem.Name = "cboModem"
        '
        'rdoADSL
        '
        resources.ApplyResources(Me.rdoADSL, "rdoADSL")
        Me.rdoADSL.Name = "rdoADSL"
        Me.rdoADSL.UseVisualStyleBackColor = True
        '
        'txtDialupPass
        '
        resources.ApplyResources(Me.txtDialupPass, "txtDialupPass")
        Me.txtDialupPass.ForeColor = System.Drawing.Color.Red
        Me.txtDialupPass.Name = "txtDialupPass"
        '
        'txtDialupUser
        '
        resources.ApplyResources(Me.txtDialupUser, "txtDialupUser")
        Me.txtDialupUser.Name = "txtDialupUser"
        '
        'txtPhone
        '
        resources.ApplyResources(Me.txtPhone, "txtPhone")
        Me.txtPhone.Name = "txtPhone"
        '
        'rdoDialup
        '
        resources.ApplyResources(Me.rdoDialup, "rdoDialup")
        Me.rdoDialup.Checked = True
        Me.rdoDialup.Name = "rdoDialup"
        Me.rdoDialup.TabStop = True
        Me.rdoDialup.UseVisualStyleBackColor = True
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'rdoLeasedline
        '
        resources.ApplyResources(Me.rdoLeasedline, "rdoLeasedline")
        Me.rdoLeasedline.Name = "rdoLeasedline"
        Me.rdoLeasedline.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'lblPhone
        '
        resources.ApplyResources(Me.lblPhone, "lblPhone")
        Me.lblPhone.Name = "lblPhone"
        '
        'lblRate
        '
        resources.ApplyResources(Me.lblRate, "lblRate")
        Me.lblRate.Name = "lblRate"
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
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtIP)
        Me.GroupBox1.Controls.Add(Me.lblPort)
        Me.GroupBox1.Controls.Add(Me.lblIP)
        Me.GroupBox1.Controls.Add(Me.txtPort)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtIP2)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.txtPort2)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'txtIP2
        '
        resources.ApplyResources(Me.txtIP2, "txtIP2")
        Me.txtIP2.Name = "txtIP2"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'txtPort2
        '
        resources.ApplyResources(Me.txtPort2, "txtPort2")
        Me.txtPort2.Name = "txtPort2"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.nudAuto)
        Me.GroupBox3.Controls.Add(Me.nudMessages_Num)
        Me.GroupBox3.Controls.Add(Me.btnClose)
        Me.GroupBox3.Controls.Add(Me.btnSave)
        Me.GroupBox3.Controls.Add(Me.btnIKEY_SERIAL)
        Me.GroupBox3.Controls.Add(Me.txtIKEY_SERIAL)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'nudAuto
        '
        resources.ApplyResources(Me.nudAuto, "nudAuto")
        Me.nudAuto.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.nudAuto.Name = "nudAuto"
        Me.nudAuto.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'frmComConfig
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grbConnType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmComConfig"
        CType(Me.nudRate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMessages_Num, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grbConnType.ResumeLayout(False)
        Me.grbConnType.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.nudAuto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents txtIP As System.Windows.Forms.TextBox
    Friend WithEvents lblIP As System.Windows.Forms.Label
    Friend WithEvents grbConnType As System.Windows.Forms.GroupBox
    Friend WithEvents txtPhone As System.Windows.Forms.TextBox
    Friend WithEvents rdoADSL As System.Windows.Forms.RadioButton
    Friend WithEvents rdoDialup As System.Windows.Forms.RadioButton
    Friend WithEvents rdoLeasedline As System.Windows.Forms.RadioButton
    Friend WithEvents lblPhone As System.Windows.Forms.Label
    Friend WithEvents lblRate As System.Windows.Forms.Label
    Friend WithEvents nudMessages_Num As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents nudRate As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnIKEY_SERIAL As System.Windows.Forms.Button
    Friend WithEvents txtIKEY_SERIAL As System.Windows.Forms.TextBox
    Friend WithEvents txtDialupPass As System.Windows.Forms.TextBox
    Friend WithEvents txtDialupUser As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtIP2 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtPort2 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cboModem As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents nudAuto As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
End Class
