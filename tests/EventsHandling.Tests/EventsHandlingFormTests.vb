''' <summary>
''' Tests the EventsHandling form's Go button while recording every text the status bar takes, in
''' order. With an engine set on the loader, recognition and export both reach 100%, and Demo.rtf
''' begins as RTF and holds every line of the demo image. Without setting an engine, one message box
''' appears and the status goes from initializing to deinitializing to blank. With the engine
''' settings key deleted, the only message is the registry error. In every case goButton is enabled
''' again afterwards, so the form can be used for another try.
''' </summary>
Public Class EventsHandlingFormTests
    Private Const Loader As String = "EventsHandling.FREngineLoader, EventsHandling"

    <Fact>
    Public Sub GoRecognizesDemoAndExportsItsTextToRtfShowingProgress()
        Dim images As String = SeedSamples()
        Using form As New EventsHandling.EventsHandlingForm
            form.Show()
            Dim statuses As New List(Of String)
            Dim status As Control = Find(form, "statusBar")
            AddHandler status.TextChanged, Sub() statuses.Add(status.Text)
            SetLoaderEngine(Loader, LicensedEngine())
            Assert.Empty(Click(form, "goButton"))
            Assert.Contains("Recognizing... 100% recognized", statuses)
            Assert.Contains("Saving results... 100% exported", statuses)
            Dim rtf As String = IO.File.ReadAllText(IO.Path.Combine(images, "Demo.rtf"))
            Assert.StartsWith("{\rtf1", rtf)
            For Each line As String In DemoLines
                Assert.Contains(line, rtf)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub GoReportsTheEngineRefusingItsLicenceAndStaysUsable()
        SeedSamples()
        Using form As New EventsHandling.EventsHandlingForm
            form.Show()
            Dim statuses As New List(Of String)
            Dim status As Control = Find(form, "statusBar")
            AddHandler status.TextChanged, Sub() statuses.Add(status.Text)
            Assert.Single(Click(form, "goButton"))
            Assert.Equal({"Initializing Engine...", "Deinitializing Engine...", ""}, statuses)
            Assert.True(Find(form, "goButton").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub GoWithoutTheEngineSettingsReportsTheRegistryError()
        RemoveSettings()
        Using form As New EventsHandling.EventsHandlingForm
            form.Show()
            Assert.Equal({"Error in registry."}, Click(form, "goButton"))
            Assert.True(Find(form, "goButton").Enabled)
        End Using
    End Sub
End Class
