/*
 * Runs the popup program's Main in-process against seeded report entries, then checks which
 * message boxes it shows and that the entries are consumed. With no argument, or with one other
 * than INI, it reads the ReportOK and ReportFail values under the user's VB settings key; with INI
 * it reads dbclient.ini in the folder WINDIR names. MessageBoxWatcher records each box as a text
 * and a kind, so their order can be asserted.
 */
using System;
using System.IO;
using System.Reflection;
using Microsoft.Win32;
using TestSupport;
using Xunit;

namespace DbPopup.Tests
{
    public class DbPopupTests
    {
        private const string DbClientKey = @"SOFTWARE\VB and VBA Program Settings\dbclient";

        private static void RunProgram(params string[] args)
        {
            // Main is non-public, so it is found by reflection on the loaded assembly and invoked
            // with the argument array.
            Type program = Assembly.Load("DbPopup").GetType("DbPopup.Program");
            program.GetMethod("Main", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, new object[] { args });
        }

        private static void SeedRegistry()
        {
            // Removing the key first means each test starts with exactly the two seeded values;
            // false keeps a missing key from throwing.
            Registry.CurrentUser.DeleteSubKeyTree(DbClientKey, false);
            using (RegistryKey ok = Registry.CurrentUser.CreateSubKey(DbClientKey + @"\ReportOK"))
                ok.SetValue("00000000001", "Fax 1 sent^m^to 555");
            using (RegistryKey fail = Registry.CurrentUser.CreateSubKey(DbClientKey + @"\ReportFail"))
                fail.SetValue("00000000002", "Fax 2 failed");
        }

        private static string WriteIni()
        {
            string windir = Path.Combine(Path.GetTempPath(), "DbPopupTests" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(windir);
            File.WriteAllText(Path.Combine(windir, "dbclient.ini"),
                "[ReportFail]\r\n00000000003=Fax 3 failed\r\n[ReportOK]\r\n00000000001=Fax 1 sent^m^to 555\r\n00000000002=Fax 2 sent\r\n");
            // The INI tests expect the program to find dbclient.ini through WINDIR, so it points
            // at the temp folder.
            Environment.SetEnvironmentVariable("WINDIR", windir);
            return windir;
        }

        [Fact]
        public void RegistryMode_ShowsSuccessesThenFailures_AndDeletesThem()
        {
            SeedRegistry();
            using (var boxes = new MessageBoxWatcher())
            {
                RunProgram();

                // Successes come first: the OK entry is shown as Information, then the failure as
                // Error.
                Assert.Equal(2, boxes.Shown.Count);
                Assert.Equal("Fax 1 sent" + Environment.NewLine + " to 555", boxes.Shown[0].Key);
                Assert.Equal("Information", boxes.Shown[0].Value);
                Assert.Equal("Fax 2 failed", boxes.Shown[1].Key);
                Assert.Equal("Error", boxes.Shown[1].Value);
            }
            using (RegistryKey ok = Registry.CurrentUser.OpenSubKey(DbClientKey + @"\ReportOK"))
                Assert.Empty(ok.GetValueNames());
            using (RegistryKey fail = Registry.CurrentUser.OpenSubKey(DbClientKey + @"\ReportFail"))
                Assert.Empty(fail.GetValueNames());
        }

        [Fact]
        public void IniMode_ShowsSuccessesThenFailures_AndDeletesThem()
        {
            string windir = WriteIni();
            using (var boxes = new MessageBoxWatcher())
            {
                RunProgram("INI");

                // Although ReportFail comes first in the file, both OK entries are shown before
                // the failure.
                Assert.Equal(3, boxes.Shown.Count);
                Assert.Equal("Fax 1 sent" + Environment.NewLine + " to 555", boxes.Shown[0].Key);
                Assert.Equal("Fax 2 sent", boxes.Shown[1].Key);
                Assert.Equal("Information", boxes.Shown[1].Value);
                Assert.Equal("Fax 3 failed", boxes.Shown[2].Key);
                Assert.Equal("Error", boxes.Shown[2].Value);
            }
            // No '=' left in the file means each entry was removed after being shown.
            Assert.DoesNotContain("=", File.ReadAllText(Path.Combine(windir, "dbclient.ini")));
        }

        [Fact]
        public void OtherArgument_KeepsRegistryMode()
        {
            SeedRegistry();
            string windir = WriteIni();
            using (var boxes = new MessageBoxWatcher())
            {
                // An argument other than INI falls back to the registry, giving two boxes, and the
                // INI's failure entry stays in the file.
                RunProgram("XYZ");

                Assert.Equal(2, boxes.Shown.Count);
            }
            Assert.Contains("Fax 3 failed", File.ReadAllText(Path.Combine(windir, "dbclient.ini")));
        }
    }
}
