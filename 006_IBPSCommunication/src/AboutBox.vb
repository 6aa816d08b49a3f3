''' <summary>
''' Help > About: the program's name, version (assembly and the communication version the program
''' reports to the server), copyright, company and description.
''' </summary>
Public NotInheritable Class AboutBox

    Private Sub AboutBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sTitle As String
        If My.Application.Info.Title <> "" Then
            sTitle = My.Application.Info.Title
        Else
            sTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("About {0}", sTitle)
        Me.LabelProductName.Text = IIf(My.Application.Info.ProductName <> "", My.Application.Info.ProductName, sTitle)
        Me.LabelVersion.Text = String.Format("Version {0} ({1})", My.Application.Info.Version.ToString, _Version)
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        Me.LabelCompanyName.Text = My.Application.Info.CompanyName
        Me.TextBoxDescription.Text = My.Application.Info.Description
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
