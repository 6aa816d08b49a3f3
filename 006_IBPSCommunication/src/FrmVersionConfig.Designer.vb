<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmVersionConfig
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmVersionConfig))
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtCITAD_DIR = New System.Windows.Forms.TextBox
        Me.btnCITAD_DIR = New System.Windows.Forms.Button
        Me.DirCITAD = New System.Windows.Forms.FolderBrowserDialog
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtUpdater = New System.Windows.Forms.TextBox
        Me.btnUpdate_Dir = New System.Windows.Forms.Button
        Me.DirUPDATER = New System.Windows.Forms.FolderBrowserDialog
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtVersion_Dir = New System.Windows.Forms.TextBox
        Me.btnVersion_Dir = New System.Windows.Forms.Button
        Me.DirVersion = New System.Windows.Forms.FolderBrowserDialog
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtCommmunication_Dir = New System.Windows.Forms.TextBox
        Me.btnCommmunication_Dir = New System.Windows.Forms.Button
        Me.DirCom = New System.Windows.Forms.FolderBrowserDialog
        Me.SuspendLayout()
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'txtCITAD_DIR
        '
        Me.txtCITAD_DIR.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.txtCITAD_DIR, "txtCITAD_DIR")
        Me.txtCITAD_DIR.Name = "txtCITAD_DIR"
        '
        'btnCITAD_DIR
        '
        resources.ApplyResources(Me.btnCITAD_DIR, "btnCITAD_DIR")
        Me.btnCITAD_DIR.Name = "btnCITAD_DIR"
        Me.btnCITAD_DIR.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'txtUpdater
        '
        Me.txtUpdater.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.txtUpdater, "txtUpdater")
        Me.txtUpdater.Name = "txtUpdater"
        '
        'btnUpdate_Dir
        '
        resources.ApplyResources(Me.btnUpdate_Dir, "btnUpdate_Dir")
        Me.btnUpdate_Dir.Name = "btnUpdate_Dir"
        Me.btnUpdate_Dir.UseVisualStyleBackColor = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'txtVersion_Dir
        '
        Me.txtVersion_Dir.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.txtVersion_Dir, "txtVersion_Dir")
        Me.txtVersion_Dir.Name = "txtVersion_Dir"
        '
        'btnVersion_Dir
        '
        resources.ApplyResources(Me.btnVersion_Dir, "btnVersion_Dir")
        Me.btnVersion_Dir.Name = "btnVersion_Dir"
        Me.btnVersion_Dir.UseVisualStyleBackColor = True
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
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'txtCommmunication_Dir
        '
        Me.txtCommmunication_Dir.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.txtCommmunication_Dir, "txtCommmunication_Dir")
        Me.txtCommmunication_Dir.Name = "txtCommmunication_Dir"
        '
        'btnCommmunication_Dir
        '
        resources.ApplyResources(Me.btnCommmunication_Dir, "btnCommmunication_Dir")
        Me.btnCommmunication_Dir.Name = "btnCommmunication_Dir"
        Me.btnCommmunication_Dir.UseVisualStyleBackColor = True
        '
        'FrmVersionConfig
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCommmunication_Dir)
        Me.Controls.Add(Me.btnVersion_Dir)
        Me.Controls.Add(Me.btnUpdate_Dir)
        Me.Controls.Add(Me.btnCITAD_DIR)
        Me.Controls.Add(Me.txtCommmunication_Dir)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtVersion_Dir)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtUpdater)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtCITAD_DIR)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmVersionConfig"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtCITAD_DIR As System.Windows.Forms.TextBox
    Friend WithEvents btnCITAD_DIR As System.Windows.Forms.Button
    Friend WithEvents DirCITAD As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtUpdater As System.Windows.Forms.TextBox
    Friend WithEvents btnUpdate_Dir As System.Windows.Forms.Button
    Friend WithEvents DirUPDATER As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtVersion_Dir As System.Windows.Forms.TextBox
    Friend WithEvents btnVersion_Dir As System.Windows.Forms.Button
    Friend WithEvents DirVersion As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtCommmunication_Dir As System.Windows.Forms.TextBox
    Friend WithEvents btnCommmunication_Dir As System.Windows.Forms.Button
    Friend WithEvents DirCom As System.Windows.Forms.FolderBrowserDialog
End Class
