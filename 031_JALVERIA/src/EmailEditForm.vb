''' <summary>
''' Dialog for choosing which defined email mapping a table field uses. When shown, it lists
''' EmailEditorMainForm.DefinedMappings and preselects the mapping's current EmailField. OK writes
''' the choice back into the shared mapping object, so callers set mapping before showing the form
''' and read it after DialogResult.OK.
''' </summary>
Public Class EmailEditForm
    Public mapping As EmailMapping
    Public myArchive As DbArchive

    Private Sub EmailEditForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Table.Text = mapping.TableName
        Field.Text = mapping.FieldName
        ZALBEREN.Globalization.UIFactory.Instance.AddForm(Me)
        Dim v As Infragistics.Win.ValueListItem
        Dim s As String
        For Each s In EmailEditorMainForm.DefinedMappings
            v = EmailMapping.Items.Add(s)
            ' Display text comes from the message key PLUGIN_EMAIL_ plus the name, so name X uses
            ' key PLUGIN_EMAIL_X.
            v.DisplayText = ZALBEREN.Globalization.MessageFactory.GetString("PLUGIN_EMAIL_" & s)
            If mapping.EmailField = s Then
                EmailMapping.SelectedItem = v
            End If
        Next
        ' Falls back to the first entry when the current EmailField matched none of the names.
        If EmailMapping.SelectedIndex = -1 Then EmailMapping.SelectedIndex = 0
    End Sub

    Private cancel As Boolean = False

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UltraButton2.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        ' With no selection, OK does nothing: the dialog stays open and mapping is unchanged.
        If EmailMapping.SelectedItem Is Nothing Then Return
        mapping.EmailField = CStr(EmailMapping.SelectedItem.DataValue)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub EmailEditForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

    Private Sub Table_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Table.Click
    End Sub

    Private Sub Field_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Field.Click
    End Sub

    Private Sub EmailMapping_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EmailMapping.ValueChanged

    End Sub
End Class
