''' <summary>About box of the e-mail mappings editor: the plug-in assembly's title, version and description.</summary>
Public NotInheritable Class DbEmailEditorAboutBox

    Private Sub DbEmailEditorAboutBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The plug-in's own assembly: My.Application.Info would describe the host program.
        Dim info As New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(GetType(DbEmailEditorAboutBox).Assembly)
        Me.Text = String.Format("About {0}", info.Title)
        Me.LabelProductName.Text = info.ProductName
        Me.LabelVersion.Text = String.Format("Version {0}", info.Version.ToString)
        Me.TextBoxDescription.Text = info.Description
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub
End Class
