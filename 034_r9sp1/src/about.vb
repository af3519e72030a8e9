Public Class about

    'Show the installer's name, version and copyright from the assembly information
    Private Sub about_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        titlelabel.Text = My.Application.Info.Title
        versionlabel.Text = "Version " & My.Application.Info.Version.ToString
        copyrightlabel.Text = My.Application.Info.Copyright

    End Sub

End Class
