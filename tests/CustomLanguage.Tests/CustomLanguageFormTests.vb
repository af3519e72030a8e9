''' <summary>
''' Tests the CustomLanguage form's Go button on the generated Demo.tif. With a ready engine set on
''' the loader, Go shows no message box, reports 18 words, 4 of them from the user dictionary, and
''' writes Demo.amd beside the images. Without setting an engine, the test expects exactly one
''' message box, the label keeps its caption and Go stays enabled.
''' </summary>
Public Class CustomLanguageFormTests
    Private Const Loader As String = "CustomLanguage.FREngineLoader, CustomLanguage"

    <Fact>
    Public Sub GoCountsAllWordsAndTheWordsOfTheUserDictionary()
        Dim images As String = SeedSamples()
        Using form As Form = NewForm("CustomLanguage.CustomLanguageForm, CustomLanguage")
            SetLoaderEngine(Loader, LicensedEngine())
            Assert.Empty(Click(form, "Go"))
            Assert.Equal("All words: 18", Find(form, "labelAllWords").Text)
            ' "The", "a", "an" and "the": the user dictionary holds only "the", "a" and "an".
            Assert.Equal("Dictionary words: 4", Find(form, "labelDictionaryWords").Text)
            Assert.True(IO.File.Exists(IO.Path.Combine(images, "Demo.amd")))
        End Using
    End Sub

    <Fact>
    Public Sub GoReportsTheEngineRefusingItsLicenceAndStaysUsable()
        SeedSamples()
        Using form As Form = NewForm("CustomLanguage.CustomLanguageForm, CustomLanguage")
            Assert.Single(Click(form, "Go"))
            Assert.Equal("All words", Find(form, "labelAllWords").Text)
            Assert.True(Find(form, "Go").Enabled)
        End Using
    End Sub
End Class
