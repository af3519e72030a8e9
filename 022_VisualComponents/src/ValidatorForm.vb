''' <summary>
''' The spell-check window. It hosts the text validator that VisualComponentsForm registers with its
''' synchronizer, and detaches it again when closed.
''' </summary>
Public Class ValidatorForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextValidator As AxFineReaderVisualComponents.AxTextValidator

    Public Sub New()
        MyBase.New()
        TextValidator = New AxFineReaderVisualComponents.AxTextValidator
        TextValidator.Dock = DockStyle.Fill
        Controls.Add(TextValidator)
        ClientSize = New Size(300, 400)
        Text = "Validator"
    End Sub

    Private Sub ValidatorForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        VisualComponentsForm.DetachValidatorForm()
    End Sub
End Class
