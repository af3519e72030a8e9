using Xunit;

public class RecognizedTextProcessingFormTests
{
    [Fact]
    public void GoCountsSymbolsAndWordsOfDemo()
    {
        SampleSetup.SeedSamples();
        using (var form = new Hello.RecognizedTextProcessingForm())
        {
            form.Show();
            Assert.Empty(SampleSetup.Click(form, "goButton"));
            Assert.Equal("All symbols: 70", SampleSetup.Find(form, "labelAllSymbols").Text);
            Assert.Equal("Suspicious symbols: 0", SampleSetup.Find(form, "labelSuspiciosSymbols").Text);
            Assert.Equal("Unrecognized symbols: 0", SampleSetup.Find(form, "labelUnrecognizedSymbols").Text);
            Assert.Equal("All words: 18", SampleSetup.Find(form, "labelAllWords").Text);
            Assert.Equal("Non-dictionary words: 1", SampleSetup.Find(form, "labelNotDictionaryWords").Text);
        }
    }
}
