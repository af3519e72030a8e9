Imports System.Reflection

Public Class VisualComponentsFormTests
    Private Const Loader As String = "VisualComponents.FREngineLoader, VisualComponents"

    ''' <summary>
    ''' Invokes a non-public instance method by name through reflection, doing the work an event
    ''' would; if no such method exists, GetMethod returns Nothing and the call fails with a
    ''' NullReferenceException.
    ''' </summary>
    Private Shared Sub CallPrivate(ByVal form As Form, ByVal name As String, ParamArray args As Object())
        form.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, args)
    End Sub

    <Fact>
    Public Sub OpenRecognizeValidateAndExportDemo()
        Dim images As String = SeedSamples()
        Using form As New VisualComponents.VisualComponentsForm
            SetLoaderEngine(Loader, LicensedEngine())
            form.Show()
            ' The open button's work once its dialog returned Demo.tif.
            CallPrivate(form, "openImage", New Object() {New String() {IO.Path.Combine(images, "Demo.tif")}})
            CallPrivate(form, "enableCommandsAndBasicButtons", True)
            Assert.Empty(Click(form, "recognizeButton"))
            Assert.True(Find(form, "exportButton").Enabled)
            Assert.Contains(DemoLines(0), Find(form, "textEditor").Controls(0).Text)

            Assert.Empty(Click(form, "validateButton"))
            Dim validator As Control = Application.OpenForms.OfType(Of VisualComponents.ValidatorForm)().Single().Controls(0)
            Dim words As ListBox = validator.Controls.OfType(Of ListBox)().Single()
            ' Only "xqzv" is flagged, and replacing it with "quiz" below is what puts "quiz word"
            ' into the exported RTF.
            Assert.Equal({"xqzv"}, words.Items.Cast(Of String)())
            words.SelectedIndex = 0
            validator.Controls.OfType(Of TextBox)().Single().Text = "quiz"
            validator.Controls.OfType(Of Button)().Single().PerformClick()

            ' The export button's work once its dialog returned a file name.
            Dim rtf As String = IO.Path.Combine(images, "Demo.rtf")
            CallPrivate(form, "synthesizeIfNeed")
            ' Exports through the form's public document field directly, once synthesizeIfNeed has
            ' run.
            form.document.Export(rtf, FREngine.FileExportFormatEnum.FEF_RTF, Nothing)
            Assert.Contains("Recognition of the quiz word.", IO.File.ReadAllText(rtf))
        End Using
    End Sub

    <Fact>
    Public Sub StartReportsTheEngineRefusingItsLicence()
        SeedSamples()
        ' As at the program's start: the engine handed in above stays loaded until the program exits.
        SetLoaderEngine(Loader, Nothing)
        Using form As New VisualComponents.VisualComponentsForm
            Assert.Single(MessagesOf(AddressOf form.Show))
            ' After the refused start, the loader's shared Engine field is still Nothing while the
            ' open button stays enabled.
            Assert.Null(Type.GetType(Loader).GetField("Engine").GetValue(Nothing))
            Assert.True(Find(form, "openButton").Enabled)
        End Using
    End Sub
End Class
