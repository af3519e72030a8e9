/*
 * Serves both as the test class and as a small program that the tests start as a separate process.
 * Each case sets the UI culture, initialises the message resources and prints "culture|text", or
 * the exception message if something fails. Because every case runs in a new process, statics such
 * as MessageFactory.Instance start fresh each time. The date test runs in-process and restores the
 * thread culture afterwards.
 */
using System;
using System.Diagnostics;
using System.Globalization;
using System.Threading;
using ZALBEREN.Globalization;
using Xunit;

namespace ZALBERENGlobalization.Tests
{
    /// <summary>
    /// Starts the way the programs do (SetLocalization, then InitializeResource) and prints the
    /// text of a key, or the error, so that the tests can run it as a program of its own folder.
    /// </summary>
    public static class Program
    {
        public static int Main(string[] args)
        {
            try
            {
                // args[0] is either "auto" or a culture name, and args[1] is the message key.
                // "auto" starts the culture the same way the programs do.
                if (args[0] == "auto") UIFactory.SetLocalization();
                else Thread.CurrentThread.CurrentUICulture = new CultureInfo(args[0]);
                MessageFactory.Instance.InitializeResource();
                Console.Write(Thread.CurrentThread.CurrentUICulture.Name + "|" + MessageFactory.GetString(args[1]));
                return 0;
            }
            catch (Exception ex)
            {
                Console.Write(ex.Message);
                // An exit code of 1 marks a failure. The tests only read the printed text.
                return 1;
            }
        }
    }

    public class MessageFactoryTests
    {
        private static string Run(string culture, string key)
        {
            string self = typeof(Program).Assembly.Location;
            bool mono = Type.GetType("Mono.Runtime") != null;
            // Under Mono, the assembly is passed to the mono executable. Otherwise the assembly
            // file itself is started. The key is quoted in case it contains spaces.
            ProcessStartInfo psi = new ProcessStartInfo(mono ? "mono" : self,
                (mono ? "\"" + self + "\" " : "") + culture + " \"" + key + "\"");
            psi.UseShellExecute = false;
            psi.RedirectStandardOutput = true;
            using (Process p = Process.Start(psi))
            {
                // Standard output is read to the end before WaitForExit, so a full pipe cannot
                // block the child process while the parent waits.
                string output = p.StandardOutput.ReadToEnd();
                p.WaitForExit();
                return output;
            }
        }

        [Fact]
        public void GetString_AfterStart_ReturnsEnglishTextOfKey()
        {
            string output = Run("auto", "Batch_Rename_ExistedName_Error");
            Assert.EndsWith("|A batch named {0} already exists.", output);
        }

        [Theory]
        [InlineData("en-US", "en-US|No change")]
        [InlineData("fr-FR", "Fail when initialize resource file")]
        [InlineData("en-GB", "en-GB|")]
        public void InitializeResource_ReadsTheCultureFolder(string culture, string expected)
        {
            // en-GB is given an unknown key, so the expected output is the culture followed by
            // empty text. fr-FR expects the initialisation error message instead.
            string key = culture == "en-GB" ? "NoSuchKey" : "NoChange";
            Assert.Equal(expected, Run(culture, key));
        }

        [Fact]
        public void ReturnFormatDate_DayFirstTextUnderEnUs_ComesBackDayFirstLikeParsedText()
        {
            CultureInfo culture = Thread.CurrentThread.CurrentCulture;
            Thread.CurrentThread.CurrentCulture = new CultureInfo("en-US");
            try
            {
                // Under en-US, "3/25/2020" comes back day-first as "25/3/2020". Text that is
                // already day-first, such as "25/12/2020", is unchanged.
                Assert.Equal("25/3/2020", UIFactory.ReturnFormatDate("3/25/2020"));
                Assert.Equal("25/12/2020", UIFactory.ReturnFormatDate("25/12/2020"));
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = culture;
            }
        }
    }
}
