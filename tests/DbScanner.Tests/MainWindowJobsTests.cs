using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;
using Microsoft.Win32;
using Xunit;

namespace DbScanner.Tests
{
    /// <summary>
    /// Main window jobs as a user does them from the program's start: each runs in the test host
    /// (a child program, see Host) on a fresh sign-in store, and prints what it then finds.
    /// </summary>
    public class MainWindowJobsTests
    {
        private static List<string> Run(string job)
        {
            string self = typeof(Host).Assembly.Location;
            string store = Path.Combine(Path.GetTempPath(), "DbScannerJobs" + Guid.NewGuid().ToString("N"));
            string batches = Path.Combine(store, "Batches");
            Directory.CreateDirectory(batches);
            // A scan source is defined (else the program asks for one first).
            string source = Path.Combine(store, "Version One Shared", "ScanSources", "Kofax"), err = "";
            Directory.CreateDirectory(source);
            new DbAcqCommon.AcqSource { Name = "Scanner", AcquistionType = DbAcqCommon.Types.AcquisitionType.ACQ_KOFAX, KofaxChannelName = "Simulated Scanner" }.SaveXML(Path.Combine(source, "ScanSource.xml"), ref err);
            // admin also has the archive, whose document types are the profiles' tables.
            string was = Environment.GetEnvironmentVariable("DBLOGIN_STORE");
            Environment.SetEnvironmentVariable("DBLOGIN_STORE", store);
            SyriRia.DbLoginIf.ConnectToDbLoginServer("localhost", "32000");
            SyriRia.DbLoginIf.DbCSInternalLogon("admin", "admin");
            SyriRia.DbLoginIf.DbCSAddApplicationToEnvironment("Live", "DbArchive");
            SyriRia.DbLoginIf.DbCSSetUserAppSettingsXML("admin", "Live", "DbArchive", "<DbArchive />");
            Environment.SetEnvironmentVariable("DBLOGIN_STORE", was);
            bool mono = Type.GetType("Mono.Runtime") != null;
            ProcessStartInfo psi = new ProcessStartInfo(mono ? "mono" : self,
                (mono ? "\"" + self + "\" " : "") + job + " admin,admin \"" + batches + "\"");
            psi.UseShellExecute = false;
            psi.RedirectStandardOutput = true;
            // The scan sources lie under the working folder where there is no common program files folder.
            psi.WorkingDirectory = store;
            psi.EnvironmentVariables["DBLOGIN_STORE"] = store;
            psi.EnvironmentVariables["DBARCHIVE_STORE"] = Path.Combine(store, "archive");
            psi.EnvironmentVariables["XDG_CONFIG_HOME"] = Path.Combine(store, "config");
            // The archive server is set up, as after the first run's setup, for the run only.
            RegistryKey settings = Registry.CurrentUser.CreateSubKey(@"Software\ExampleVendor\DbScanner");
            Dictionary<string, object> saved = new Dictionary<string, object>();
            foreach (string[] value in new[] { new[] { "DbArchiveServer", "localhost" }, new[] { "DbArchivePort", "31417" }, new[] { "FirstTimeInvoked", "1" }, new[] { "Release2", "1" } })
            {
                saved[value[0]] = settings.GetValue(value[0]);
                settings.SetValue(value[0], value[1]);
            }
            settings.Flush();
            List<string> lines = new List<string>();
            try
            {
                using (Process p = Process.Start(psi))
                {
                    for (string line; (line = p.StandardOutput.ReadLine()) != null; )
                        if (line.Contains("="))
                            lines.Add(line);
                    p.WaitForExit();
                }
            }
            finally
            {
                foreach (KeyValuePair<string, object> value in saved)
                    if (value.Value == null) settings.DeleteValue(value.Key, false);
                    else settings.SetValue(value.Key, value.Value);
                settings.Close();
                Directory.Delete(store, true);
            }
            return lines;
        }

        // In the host: main window members.
        private static object Call(Form main, string method, params object[] args)
        {
            return main.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public).Invoke(main, args);
        }

        private static bool Yes(Form form)
        {
            if (form.GetType().Name != "MessageBoxForm") return false;
            Host.Print("box", Host.Get<string>(form, "msgbox_text"));
            form.DialogResult = DialogResult.Yes;
            return true;
        }

        public static void Profiles(Form main)
        {
            bool answered = false;
            Host.Answer = form =>
            {
                if (Yes(form)) return true;
                // The dialog is answered once, though it is met again when the box over it closes.
                if (form.GetType().Name != "frmConfigScanProfiles" || answered) return form.GetType().Name == "frmConfigScanProfiles";
                answered = true;
                foreach (string name in new[] { "Day scans", "Night scans" })
                {
                    Host.Click(form, "btnNew");
                    Host.Get<Control>(form, "txtProfileName").Text = name;
                    Host.Get<Control>(form, "cboTable").Text = "INVOICE";
                    Host.Click(form, "btnSave");
                }
                Host.Click(form, "btnDelete");
                Host.Click(form, "btnClose");
                return true;
            };
            Call(main, "ExecuteCommand", "mniAddEditLocalScanProfile");
            foreach (ScanProfile profile in Host.Get<ScanProfiles>(main, "m_ProfileList"))
                Host.Print("profile", profile.ProfileName);
            Host.Print("saved", DbScannerHelper.LoadScanProfiles(false).Count);
        }

        [Fact]
        public void LocalProfiles_AddedAndDeletedInTheirDialog_AreTheMainWindowsProfiles()
        {
            List<string> lines = Run("Profiles");
            Assert.Equal(3, lines.Count);
            Assert.StartsWith("box=Are you sure you want to delete", lines[0]);
            Assert.Equal(new[] { "profile=Day scans", "saved=1" }, lines.GetRange(1, 2));
        }
    }
}
