' Builds one email mapping in a dialog. When the form is shown it fills the source-table list and
' the email-field list, and each combo's change handler writes its choice into the mapping object.
' Picking a table rebuilds the destination-field list and selects its first entry. The caller must
' set mapping and myArchive before showing the form, and reads the result from mapping after OK.
Imports DbLoginLib

Public Class EmailAddForm

    Public mapping As EmailMapping
    Public myArchive As DbArchive
    Public mf As EmailEditorMainForm

    Private Sub EmailAddForm_Shown_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ZALBEREN.Globalization.UIFactory.Instance.AddForm(Me)

        Dim x As Integer
        For x = 0 To myArchive.tableCount - 1
            ' Tables whose name starts with an underscore, or whose flags have bit &H1 set, are
            ' left out of the list.
            If Not myArchive.tables(x).name(0) = "_" Then
                If (myArchive.tables(x).flags And &H1) = 0 Then
                    SrcTableCombo.Items.Add(myArchive.tables(x).name)

                End If
            End If

        Next
        ' Selecting the first table runs the table handler, so mapping.TableName and the field
        ' list are filled without user input.
        If SrcTableCombo.Items.Count > 0 Then SrcTableCombo.SelectedIndex = 0

        Dim r As Infragistics.Win.ValueListItem

        For Each s As String In EmailEditorMainForm.DefinedMappings
            r = EmailCombo.Items.Add(s)
            r.DisplayText = ZALBEREN.Globalization.MessageFactory.GetString("PLUGIN_EMAIL_" & s)
            ' The index is reset to 0 on each pass, so the first defined mapping ends up selected.
            EmailCombo.SelectedIndex = 0
        Next

    End Sub

    Private Sub UltraComboEditor1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SrcTableCombo.ValueChanged
        mapping.TableName = SrcTableCombo.Text

        Dim c As rowFormatStruct
        c = myArchive.FindTable(SrcTableCombo.Text)
        DestFieldCombo.Items.Clear()
        If c Is Nothing Then
            Exit Sub
        End If
        For x = 0 To c.columnCount - 1
            ' The offered fields exclude columns with flag &H2, BLOB columns, and any field of
            ' this table that already has a mapping, so no field is mapped twice.
            If (c.columns(x).flags And &H2) = 0 Then ' skip system columns
                If Not (c.columns(x).fieldType = DataType.tBLOB) Then 'Not a blob
                    'Not already one existing
                    If Not EmailEditorMainForm.MappingExists(SrcTableCombo.Text, c.columns(x).name) Then
                        DestFieldCombo.Items.Add(c.columns(x).name)
                    End If

                End If
            End If
        Next
        If DestFieldCombo.Items.Count > 0 Then DestFieldCombo.SelectedIndex = 0
    End Sub

    Private Sub DestFieldCombo_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DestFieldCombo.ValueChanged
        mapping.FieldName = DestFieldCombo.Text
    End Sub

    Private Sub CancelUltraButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelUltraButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub EmailCombo_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EmailCombo.ValueChanged
        ' The stored value is the raw DefinedMappings entry at the same index, not its translated
        ' display text. This works because the items were added in DefinedMappings order.
        If EmailCombo.SelectedIndex >= 0 Then mapping.EmailField = EmailEditorMainForm.DefinedMappings(EmailCombo.SelectedIndex)
    End Sub

    Private Sub OkUltraButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkUltraButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub EmailAddForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
