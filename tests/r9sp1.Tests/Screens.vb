Imports System.Reflection

''' <summary>
''' Plays the user of the wizard from the modal loops' idle time (Mono raises Application.Idle
''' inside them): answers each message box (Answer, Yes unless set, where Yes/No is offered, else OK) and records
''' its text; a screen shown as a dialog runs the action given for it, else it is recorded and hidden (a system dialog cancelled).
''' </summary>
Public NotInheritable Class Screens
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Shown As New List(Of String)
    Public ReadOnly Actions As New Dictionary(Of String, Action(Of Form))
    Public Answer As DialogResult = DialogResult.Yes
    Private last As Form

    Public Sub New()
        AddHandler Application.Idle, AddressOf OnIdle
    End Sub

    Private Sub OnIdle(ByVal sender As Object, ByVal e As EventArgs)
        Dim forms As New List(Of Form)
        For Each f As Form In Application.OpenForms
            forms.Add(f)
        Next
        For Each f As Form In forms
            If f.GetType().Name = "MessageBoxForm" Then
                Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Messages.Add(CStr(text.GetValue(f)))
                Dim buttons As Object = f.GetType().GetField("msgbox_buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                f.DialogResult = If(buttons.ToString().StartsWith("YesNo"), Answer, DialogResult.OK)
                Return
            End If
        Next
        For i As Integer = forms.Count - 1 To 0 Step -1
            Dim f As Form = forms(i)
            If f.Modal AndAlso f.Visible Then
                Dim name As String = f.GetType().Name
                If f IsNot last Then Shown.Add(name)
                last = f
                Dim act As Action(Of Form) = Nothing
                If Actions.TryGetValue(name, act) Then
                    Actions.Remove(name)
                    act(f)
                End If
                ' A system dialog (folder browser) is cancelled, as hiding it would leave its owner disabled under Mono.
                If f.Visible AndAlso f.GetType().Assembly Is GetType(Form).Assembly Then
                    f.DialogResult = DialogResult.Cancel
                ElseIf f.Visible Then
                    f.Hide()
                End If
                Return
            End If
        Next
    End Sub

    ''' <summary>Runs a form's private event handler, as its control would.</summary>
    Public Shared Sub Handle(ByVal form As Form, ByVal handler As String)
        form.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, New Object() {form, EventArgs.Empty})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler Application.Idle, AddressOf OnIdle
    End Sub
End Class
