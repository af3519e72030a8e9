/*
 * Drives Hello.RecognizedTextProcessingForm through its go button in two xUnit tests, after
 * SampleSetup.SeedSamples. The first test builds a loader whose private engine field holds
 * SampleSetup.LicensedEngine(), puts it in the form's private engineLoader field, and checks the
 * five count labels. The second test clicks with no loader set, then checks that Click's result
 * has one entry, that the labels keep their bare captions and that engineLoader stays null.
 */
using System.Reflection;
using System.Runtime.Serialization;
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
            // loadEngine keeps an existing loader: it is handed one holding the engine a licensed
            // GetEngineObject gives, as EngineLoader's constructor meets the stand-in's refusal.
            var loader = (EngineLoader.EngineLoader)FormatterServices.GetUninitializedObject(typeof(EngineLoader.EngineLoader));
            typeof(EngineLoader.EngineLoader).GetField("engine", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(loader, SampleSetup.LicensedEngine());
            form.GetType().GetField("engineLoader", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(form, loader);
            Assert.Empty(SampleSetup.Click(form, "goButton"));
            Assert.Equal("All symbols: 70", SampleSetup.Find(form, "labelAllSymbols").Text);
            Assert.Equal("Suspicious symbols: 0", SampleSetup.Find(form, "labelSuspiciosSymbols").Text);
            Assert.Equal("Unrecognized symbols: 0", SampleSetup.Find(form, "labelUnrecognizedSymbols").Text);
            Assert.Equal("All words: 18", SampleSetup.Find(form, "labelAllWords").Text);
            Assert.Equal("Non-dictionary words: 1", SampleSetup.Find(form, "labelNotDictionaryWords").Text);
        }
    }

    [Fact]
    public void GoReportsTheEngineRefusingItsLicenceAndStaysUsable()
    {
        SampleSetup.SeedSamples();
        using (var form = new Hello.RecognizedTextProcessingForm())
        {
            form.Show();
            Assert.Single(SampleSetup.Click(form, "goButton"));
            // The labels still read their bare captions, so the failed click wrote no counts into
            // them.
            Assert.Equal("All symbols", SampleSetup.Find(form, "labelAllSymbols").Text);
            Assert.Equal("All words", SampleSetup.Find(form, "labelAllWords").Text);
            Assert.Null(form.GetType().GetField("engineLoader", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form));
        }
    }
}
