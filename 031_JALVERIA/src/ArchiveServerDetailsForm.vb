''' <summary>
''' Asks for the DbArchive server: the caller may preset serverName and serverPort, and reads them
''' back after OK.
''' </summary>
Public Class ArchiveServerDetailsForm

    Public serverName As String = ""
    Public serverPort As Integer = 31417

    Private Sub ArchiveServerDetailsForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ServerNameText.Text = serverName
        ServerPortNumber.Value = serverPort
    End Sub

    Private Sub OkUltraButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkUltraButton.Click
        serverName = ServerNameText.Text.Trim
        serverPort = CInt(ServerPortNumber.Value)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub CancelUltraButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelUltraButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
