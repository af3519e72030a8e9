''' <summary>
''' Runs the form's Go button over the seeded samples twice. After the loader is handed a licensed
''' engine, Click yields nothing and five labels show the demo text's counts. Without that step,
''' Click yields exactly one entry, the symbol and word labels keep their bare captions, and Go
''' stays enabled.
''' </summary>
Public Class RecognizedTextProcessingFormTests
    Private Const Loader As String = "RecognizedTextProcessing.FREngineLoader, RecognizedTextProcessing"

    <Fact>
    Public Sub GoCountsSymbolsAndWordsOfDemo()
        SeedSamples()
        Using form As Form = NewForm("RecognizedTextProcessing.RecognizedTextProcessingForm, RecognizedTextProcessing")
            SetLoaderEngine(Loader, LicensedEngine())
            Assert.Empty(Click(form, "Go"))
            Assert.Equal("All symbols: 70", Find(form, "labelAllSymbols").Text)
            Assert.Equal("Suspicious symbols: 0", Find(form, "labelSuspiciosSymbols").Text)
            Assert.Equal("Unrecognized symbols: 0", Find(form, "labelUnrecognizedSymbols").Text)
            Assert.Equal("All words: 18", Find(form, "labelAllWords").Text)
            Assert.Equal("Non-dictionary words: 1", Find(form, "labelNotDictionaryWords").Text)
        End Using
    End Sub

    <Fact>
    Public Sub GoReportsTheEngineRefusingItsLicenceAndStaysUsable()
        SeedSamples()
        Using form As Form = NewForm("RecognizedTextProcessing.RecognizedTextProcessingForm, RecognizedTextProcessing")
            ' Unlike the test above, no engine is handed to the loader before the click.
            Assert.Single(Click(form, "Go"))
            Assert.Equal("All symbols", Find(form, "labelAllSymbols").Text)
            Assert.Equal("All words", Find(form, "labelAllWords").Text)
            Assert.True(Find(form, "Go").Enabled)
        End Using
    End Sub
End Class
