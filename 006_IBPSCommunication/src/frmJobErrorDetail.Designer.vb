<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmJobErrorDetail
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmJobErrorDetail))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtContent = New System.Windows.Forms.TextBox()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.txtLevel = New System.Windows.Forms.TextBox()
        Me.txtLogTime = New System.Windows.Forms.TextBox()
        Me.txtJobStartTime = New System.Windows.Forms.TextBox()
        Me.txtNameJob = New System.Windows.Forms.TextBox()
        Me.txtIDJob = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.AccessibleDescription = Nothing
        Me.Panel1.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BackgroundImage = Nothing
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.txtContent)
        Me.Panel1.Controls.Add(Me.txtTitle)
        Me.Panel1.Controls.Add(Me.txtLevel)
        Me.Panel1.Controls.Add(Me.txtLogTime)
        Me.Panel1.Controls.Add(Me.txtJobStartTime)
        Me.Panel1.Controls.Add(Me.txtNameJob)
        Me.Panel1.Controls.Add(Me.txtIDJob)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Font = Nothing
        Me.Panel1.Name = "Panel1"
        '
        'Label7
        '
        Me.Label7.AccessibleDescription = Nothing
        Me.Label7.AccessibleName = Nothing
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Font = Nothing
        Me.Label7.Name = "Label7"
        '
        'Label6
        '
        Me.Label6.AccessibleDescription = Nothing
        Me.Label6.AccessibleName = Nothing
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Font = Nothing
        Me.Label6.Name = "Label6"
        '
        'Label5
        '
        Me.Label5.AccessibleDescription = Nothing
        Me.Label5.AccessibleName = Nothing
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Font = Nothing
        Me.Label5.Name = "Label5"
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
        'txtContent
        '
        Me.txtContent.AccessibleDescription = Nothing
        Me.txtContent.AccessibleName = Nothing
        resources.ApplyResources(Me.txtContent, "txtContent")
        Me.txtContent.BackColor = System.Drawing.Color.LemonChiffon
        Me.txtContent.BackgroundImage = Nothing
        Me.txtContent.Font = Nothing
        Me.txtContent.Name = "txtContent"
        Me.txtContent.ReadOnly = True
        '
        'txtTitle
        '
        Me.txtTitle.AccessibleDescription = Nothing
        Me.txtTitle.AccessibleName = Nothing
        resources.ApplyResources(Me.txtTitle, "txtTitle")
        Me.txtTitle.BackColor = System.Drawing.Color.LemonChiffon
        Me.txtTitle.BackgroundImage = Nothing
        Me.txtTitle.Font = Nothing
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.ReadOnly = True
        '
        'txtLevel
        '
        Me.txtLevel.AccessibleDescription = Nothing
        Me.txtLevel.AccessibleName = Nothing
        resources.ApplyResources(Me.txtLevel, "txtLevel")
        Me.txtLevel.BackColor = System.Drawing.Color.LemonChiffon
        Me.txtLevel.BackgroundImage = Nothing
        Me.txtLevel.Font = Nothing
        Me.txtLevel.Name = "txtLevel"
        Me.txtLevel.ReadOnly = True
        '
        'txtLogTime
        '
        Me.txtLogTime.AccessibleDescription = Nothing
        Me.txtLogTime.AccessibleName = Nothing
        resources.ApplyResources(Me.txtLogTime, "txtLogTime")
        Me.txtLogTime.BackColor = System.Drawing.Color.LemonChiffon
        Me.txtLogTime.BackgroundImage = Nothing
        Me.txtLogTime.Font = Nothing
        Me.txtLogTime.Name = "txtLogTime"
        Me.txtLogTime.ReadOnly = True
        '
        'txtJobStartTime
        '
        Me.txtJobStartTime.AccessibleDescription = Nothing
        Me.txtJobStartTime.AccessibleName = Nothing
        resources.ApplyResources(Me.txtJobStartTime, "txtJobStartTime")
        Me.txtJobStartTime.BackColor = System.Drawing.Color.LemonChiffon
        Me.txtJobStartTime.BackgroundImage = Nothing
        Me.txtJobStartTime.Font = Nothing
        Me.txtJobStartTime.Name = "txtJobStartTime"
        Me.txtJobStartTime.ReadOnly = True
        '
        'txtNameJob
        '
        Me.txtNameJob.AccessibleDescription = Nothing
        Me.txtNameJob.AccessibleName = Nothing
        resources.ApplyResources(Me.txtNameJob, "txtNameJob")
        Me.txtNameJob.BackColor = System.Drawing.Color.LemonChiffon
        Me.txtNameJob.BackgroundImage = Nothing
        Me.txtNameJob.Font = Nothing
        Me.txtNameJob.Name = "txtNameJob"
        Me.txtNameJob.ReadOnly = True
        '
        'txtIDJob
        '
        Me.txtIDJob.AccessibleDescription = Nothing
        Me.txtIDJob.AccessibleName = Nothing
        resources.ApplyResources(Me.txtIDJob, "txtIDJob")
        Me.txtIDJob.BackColor = System.Drawing.Color.LemonChiffon
        Me.txtIDJob.BackgroundImage = Nothing
        Me.txtIDJob.Font = Nothing
        Me.txtIDJob.Name = "txtIDJob"
        Me.txtIDJob.ReadOnly = True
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
        'Panel2
        '
        Me.Panel2.AccessibleDescription = Nothing
        Me.Panel2.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.BackgroundImage = Nothing
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.btnClose)
        Me.Panel2.Font = Nothing
        Me.Panel2.Name = "Panel2"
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
        'frmJobErrorDetail
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Font = Nothing
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmJobErrorDetail"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents txtNameJob As System.Windows.Forms.TextBox
    Friend WithEvents txtIDJob As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtContent As System.Windows.Forms.TextBox
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents txtLevel As System.Windows.Forms.TextBox
    Friend WithEvents txtLogTime As System.Windows.Forms.TextBox
    Friend WithEvents txtJobStartTime As System.Windows.Forms.TextBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
