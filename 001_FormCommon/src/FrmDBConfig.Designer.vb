<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDBConfig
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmDBConfig))
        Me.txtDBServer = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtDBName = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtDBUser = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtDBPass = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.rdbSQLSERVER = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rdbORACLE = New System.Windows.Forms.RadioButton
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtDBServer
        '
        Me.txtDBServer.AccessibleDescription = Nothing
        Me.txtDBServer.AccessibleName = Nothing
        resources.ApplyResources(Me.txtDBServer, "txtDBServer")
        Me.txtDBServer.BackgroundImage = Nothing
        Me.txtDBServer.ForeColor = System.Drawing.Color.Blue
        Me.txtDBServer.Name = "txtDBServer"
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Name = "Label2"
        '
        'txtDBName
        '
        Me.txtDBName.AccessibleDescription = Nothing
        Me.txtDBName.AccessibleName = Nothing
        resources.ApplyResources(Me.txtDBName, "txtDBName")
        Me.txtDBName.BackgroundImage = Nothing
        Me.txtDBName.ForeColor = System.Drawing.Color.Blue
        Me.txtDBName.Name = "txtDBName"
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = Nothing
        Me.Label3.AccessibleName = Nothing
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Font = Nothing
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.Name = "Label3"
        '
        'txtDBUser
        '
        Me.txtDBUser.AccessibleDescription = Nothing
        Me.txtDBUser.AccessibleName = Nothing
        resources.ApplyResources(Me.txtDBUser, "txtDBUser")
        Me.txtDBUser.BackgroundImage = Nothing
        Me.txtDBUser.ForeColor = System.Drawing.Color.Blue
        Me.txtDBUser.Name = "txtDBUser"
        '
        'Label4
        '
        Me.Label4.AccessibleDescription = Nothing
        Me.Label4.AccessibleName = Nothing
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Font = Nothing
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Name = "Label4"
        '
        'txtDBPass
        '
        Me.txtDBPass.AccessibleDescription = Nothing
        Me.txtDBPass.AccessibleName = Nothing
        resources.ApplyResources(Me.txtDBPass, "txtDBPass")
        Me.txtDBPass.BackgroundImage = Nothing
        Me.txtDBPass.ForeColor = System.Drawing.Color.Red
        Me.txtDBPass.Name = "txtDBPass"
        '
        'Label5
        '
        Me.Label5.AccessibleDescription = Nothing
        Me.Label5.AccessibleName = Nothing
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Font = Nothing
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Name = "Label5"
        '
        'rdbSQLSERVER
        '
        Me.rdbSQLSERVER.AccessibleDescription = Nothing
        Me.rdbSQLSERVER.AccessibleName = Nothing
        resources.ApplyResources(Me.rdbSQLSERVER, "rdbSQLSERVER")
        Me.rdbSQLSERVER.BackgroundImage = Nothing
        Me.rdbSQLSERVER.Checked = True
        Me.rdbSQLSERVER.ForeColor = System.Drawing.Color.Blue
        Me.rdbSQLSERVER.Name = "rdbSQLSERVER"
        Me.rdbSQLSERVER.TabStop = True
        Me.rdbSQLSERVER.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.AccessibleDescription = Nothing
        Me.GroupBox1.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.BackgroundImage = Nothing
        Me.GroupBox1.Controls.Add(Me.rdbORACLE)
        Me.GroupBox1.Controls.Add(Me.rdbSQLSERVER)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'rdbORACLE
        '
        Me.rdbORACLE.AccessibleDescription = Nothing
        Me.rdbORACLE.AccessibleName = Nothing
        resources.ApplyResources(Me.rdbORACLE, "rdbORACLE")
        Me.rdbORACLE.BackgroundImage = Nothing
        Me.rdbORACLE.ForeColor = System.Drawing.Color.Blue
        Me.rdbORACLE.Name = "rdbORACLE"
        Me.rdbORACLE.UseVisualStyleBackColor = True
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
        'btnSave
        '
        Me.btnSave.AccessibleDescription = Nothing
        Me.btnSave.AccessibleName = Nothing
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.BackgroundImage = Nothing
        Me.btnSave.Font = Nothing
        Me.btnSave.Name = "btnSave"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'FrmDBConfig
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.ControlBox = False
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtDBPass)
        Me.Controls.Add(Me.txtDBUser)
        Me.Controls.Add(Me.txtDBName)
        Me.Controls.Add(Me.txtDBServer)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "FrmDBConfig"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtDBServer As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDBName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDBUser As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtDBPass As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents rdbSQLSERVER As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdbORACLE As System.Windows.Forms.RadioButton
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
End Class
