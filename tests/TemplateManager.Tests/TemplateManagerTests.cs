/*
 * Runs the template manager end to end against a server started inside the test process, working
 * on a fresh copy of the sample folders. The constructor copies the files, writes the registry and
 * environment settings, starts the host and opens a session with the Invoices profile selected.
 * Every test then calls TplClient or drives the query dialog through that one session. Dispose
 * undoes these steps in reverse order. Search wraps one dialog-style condition and returns sorted
 * "primary/secondary" strings, so each test can compare whole result sets at once.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.ServiceModel;
using System.Threading;
using System.Windows.Forms;
using DbCapCommon;
using DbLoginInterface;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using TestSupport;
using Xunit;

namespace TemplateManager.Tests
{
    /// <summary>
    /// The template manager against a capture server hosted in the test on a loopback port, on a
    /// copy of the sample profile and template folders (024_TemplateManager/sample): VAT primaries
    /// GB123456 (secondaries 31 and 32) and DE987654, company number primary 01234567. The session
    /// is opened as the program's start opens it.
    /// </summary>
    public class TemplateManagerTests : IDisposable
    {
        private const string REG = @"HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture Server\Default";
        /// <summary>
        /// Gives each test process its own even port between 32900 and 33698, so parallel runs on
        /// one machine are unlikely to collide. For example, process id 1234 gives 1234 % 400 = 34,
        /// and 32900 + 68 = 32968.
        /// </summary>
        private static readonly int s_port = 32900 + (System.Diagnostics.Process.GetCurrentProcess().Id % 400) * 2;
        /// <summary>
        /// A new GUID for each test instance keeps the copied folders of separate tests apart.
        /// Dispose deletes this folder.
        /// </summary>
        private readonly string m_root = Path.Combine(Path.GetTempPath(), "TemplateManagerTests" + Guid.NewGuid().ToString("N"));
        private readonly ServiceHost m_host;
        private readonly wcfClientService m_connection = new wcfClientService();
        private readonly object m_session;

        public TemplateManagerTests()
        {
            foreach (string f in Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample"), "*", SearchOption.AllDirectories))
            {
                // Removes the sample folder prefix and puts m_root in its place, so the folder
                // tree is kept. For example, base\sample\profiles\a.xml becomes
                // m_root\profiles\a.xml.
                string to = m_root + f.Substring(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample").Length);
                Directory.CreateDirectory(Path.GetDirectoryName(to));
                File.Copy(f, to);
            }
            Directory.CreateDirectory(Path.Combine(m_root, "queue"));
            // These registry values are written before the host is started at ServerWCF below.
            Microsoft.Win32.Registry.SetValue(REG, "QueueDir", Path.Combine(m_root, "queue"));
            Microsoft.Win32.Registry.SetValue(REG, "ProfileDir", Path.Combine(m_root, "profiles"));
            Microsoft.Win32.Registry.SetValue(REG, "TemplateDir", Path.Combine(m_root, "templates"));
            Microsoft.Win32.Registry.SetValue(REG, "UseDatabase", "0");
            Microsoft.Win32.Registry.SetValue(REG, "CheckBackProcessor", "0");
            Environment.SetEnvironmentVariable("DBLOGIN_STORE", Path.Combine(m_root, "dblogin"));
            foreach (Assembly a in new[] { typeof(AccessLevels).Assembly, typeof(RalneMex.ClientInteractive).Assembly })
            {
                string perms = Path.Combine(Path.GetDirectoryName(a.Location), "DbCapPerms.xml");
                // The copy happens only when the file is missing, so an existing DbCapPerms.xml
                // beside an assembly is never overwritten.
                if (!File.Exists(perms)) File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DbCapPerms.xml"), perms);
            }
            string err = "";
            // On failure, err is passed to Assert.True as the message, so the server's own error
            // text shows up in the test output. The later asserts use the same pattern.
            Assert.True(RalneMex.wcfServerService.ServerWCF("localhost", s_port, ref m_host, ref err), err);

            // Logs in as admin and stores the app settings, which allow the Invoices profile at
            // Level5. It then logs off and disconnects, so the command client below starts its own
            // connection.
            SyriRia.DbLoginIf.ConnectToDbLoginServer("localhost", "32000");
            SyriRia.DbLoginIf.DbCSInternalLogon("admin", "admin");
            SyriRia.DbLoginIf.DbCSSetUserAppSettingsXML("admin", "Live", "DbCapture",
                "<DbCapture><ProfilesAllowed>Invoices</ProfilesAllowed><AccessLevel>Level5</AccessLevel></DbCapture>");
            SyriRia.DbLoginIf.DbCSLogoff();
            SyriRia.DbLoginIf.DisconnectFromDbLoginServer();
            Assert.True(DbLoginCmdClient.Connect("localhost", "32000", 0x010200, 0x008100, ref err), err);
            Assert.True(DbLoginCmdClient.GrantSession("admin", "admin", null, ref err), err);
            object filetransfer = null;
            int version = 0;
            string[] profile = null;
            AccessLevel access = new AccessLevel();
            // This is a static flag, so a fault left by an earlier test in the same process is
            // cleared before connecting.
            ClientIf.ConnectionFaulted = false;
            // The calls must run in this order. ConnectWcf fills m_session, which every later call
            // needs. TrySetLogonTokenEx takes the SID from the session granted at GrantSession.
            // The profile can only be selected once the session is logged on.
            Assert.True(m_connection.ConnectWcf("localhost", ref m_session, ref filetransfer, s_port, ref version, ref err), err);
            Assert.True(ClientIf.TryEngineInit(m_session, "Live", 1, 101, false, "localhost", s_port, ref err), err);
            Assert.True(ClientIf.TrySetLogonTokenEx(m_session, "", "localhost", "32000", DbLoginCmdClient.GetSID(ref err), 0, 0, ref access, ref err), err);
            Assert.True(ClientIf.TryDbLISelectProfileByName(m_session, "Invoices", ref profile, ref err), err);
        }

        public void Dispose()
        {
            string err = "";
            // Teardown runs in reverse of set-up. The host is closed only after the session and
            // connection close, and the temp folder is deleted last.
            ClientIf.TryCloseSession(m_session, ref err);
            m_connection.Close();
            DbLoginCmdClient.LogOff();
            DbLoginCmdClient.Disconnect(ref err);
            m_host.Close();
            Environment.SetEnvironmentVariable("DBLOGIN_STORE", null);
            Directory.Delete(m_root, true);
        }

        /// <summary>"primary/secondary" of each template found, sorted; one condition as the dialog builds it.</summary>
        private List<string> Search(string type, string name, string op, string value, bool structure = false)
        {
            List<TemplateKey> keys;
            string err = "";
            List<string> names = new List<string>(), ops = new List<string>(), values = new List<string>();
            // A null name sends empty condition lists, so only the type restricts the search.
            if (name != null) { names.Add(name); ops.Add(op); values.Add(value); }
            Assert.True(TplClient.Search(m_session, "Invoices", type, names, ops, values, structure, out keys, ref err), err);
            // A primary has an empty SecondaryID, so it shows as "GB123456/". Ordinal sorting puts
            // it before "GB123456/31".
            List<string> found = keys.ConvertAll(k => k.PrimaryID + "/" + k.SecondaryID);
            found.Sort(StringComparer.Ordinal);
            return found;
        }

        [Fact]
        public void Search_FindsTheSeededTemplates_ByEachCriterion()
        {
            // The "##ALL##" type returns templates of every type: the three primaries and both
            // secondaries.
            Assert.Equal(new[] { "01234567/", "DE987654/", "GB123456/", "GB123456/31", "GB123456/32" }, Search("##ALL##", null, null, null));
            Assert.Equal(new[] { "GB123456/", "GB123456/31", "GB123456/32" }, Search("1", "PRIMARYIDENTIFIER", "BEGINS", "GB1"));
            Assert.Equal(new[] { "GB123456/31" }, Search("1", "DETECTIONTEXT", "BEGINS", "acme n"));
            Assert.Equal(new[] { "DE987654/" }, Search("1", "USERDATA", "BEGINS", "Brandt"));
            Assert.Equal(new[] { "DE987654/", "GB123456/31" }, Search("1", "USER", "BEGINS", "clerk"));
            // With the structure flag set, a match in GB123456/31 also brings in its primary and
            // its sibling 32.
            Assert.Equal(new[] { "DE987654/", "GB123456/", "GB123456/31", "GB123456/32" }, Search("1", "USER", "BEGINS", "clerk", true));
            Assert.Equal(new[] { "GB123456/", "GB123456/31", "GB123456/32" }, Search("1", "NUMBEROFSECONDARIES", ">", "0"));
            Assert.Equal(new[] { "01234567/" }, Search("2", null, null, null));

            List<TemplateKey> keys;
            string err = "";
            Assert.True(TplClient.Search(m_session, "Invoices", "1", new List<string> { "PRIMARYIDENTIFIER" }, new List<string> { "=" },
                new List<string> { "GB123456" }, false, out keys, ref err), err);
            // An exact "=" match on GB123456 returns the primary and both secondaries. Find then
            // picks them out by SecondaryID.
            TemplateKey primary = keys.Find(k => k.SecondaryID == ""), secondary = keys.Find(k => k.SecondaryID == "31");
            Assert.Equal(new object[] { "Acme Ltd", "admin", "", "1", "VAT", "GB", 2 },
                new object[] { primary.UserData, primary.UserName, primary.DetectionText, primary.TemplateType, primary.TemplateCatagory, primary.Country, primary.NumSecondaries });
            Assert.Equal(new object[] { "Acme north", "clerk", "Acme North Branch" }, new object[] { secondary.UserData, secondary.UserName, secondary.DetectionText });
            // An unknown detection type makes the search return false and sets err to the message
            // checked below.
            Assert.False(TplClient.Search(m_session, "Invoices", "7", new List<string>(), new List<string>(), new List<string>(), false, out keys, ref err));
            Assert.Equal("Unable to find template detection type 7", err);
        }

        [Fact]
        public void Delete_RemovesASecondary_LeavesItsPrimary_ThenThePrimaryTakesTheRest()
        {
            string err = "", gb = Path.Combine(m_root, "templates", "Invoices", "1", "GB", "12", "34", "56");
            // Deleting secondary 31 returns 1. The expected effect is that its directory goes away
            // while the primary's GB123456.000 file stays.
            Assert.Equal(1, TplClient.DeleteTemplate(m_session, "admin", "Invoices", "1", "GB123456", "31", ref err));
            Assert.Equal(new[] { "GB123456/", "GB123456/32" }, Search("1", "PRIMARYIDENTIFIER", "BEGINS", "GB"));
            Assert.False(Directory.Exists(Path.Combine(gb, "1f")));
            Assert.True(File.Exists(Path.Combine(gb, "GB123456.000")));

            // Deleting the same secondary again returns 0 and reports it as not found in err.
            Assert.Equal(0, TplClient.DeleteTemplate(m_session, "admin", "Invoices", "1", "GB123456", "31", ref err));
            Assert.Equal("Unable to find template identifier 31", err);

            // An empty secondary id deletes the primary. Secondary 32 and the whole GB folder go
            // with it, while DE987654 stays.
            Assert.Equal(1, TplClient.DeleteTemplate(m_session, "admin", "Invoices", "1", "GB123456", "", ref err));
            Assert.Empty(Search("1", "PRIMARYIDENTIFIER", "BEGINS", "GB"));
            Assert.False(Directory.Exists(Path.Combine(m_root, "templates", "Invoices", "1", "GB")));
            Assert.Equal(new[] { "DE987654/" }, Search("1", null, null, null));
        }

        private static T Field<T>(object form, string name)
        {
            // GetType().GetField only searches the form's own runtime type with these flags. A
            // misspelled name gives null, which fails here with a NullReferenceException.
            return (T)form.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
        }

        private static void Click(Form form, string tool)
        {
            UltraToolbarsManager manager = Field<UltraToolbarsManager>(form, "ultraToolbarsManager1");
            // Invokes the protected OnToolClick method through reflection, so the dialog's tool
            // handler runs without real mouse input.
            typeof(UltraToolbarsManager).GetMethod("OnToolClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(manager, new object[] { manager.Tools[tool] });
        }

        [Fact]
        public void Dialog_ListsTheTypes_SearchesAndDeletesTheSelection()
        {
            using (MessageBoxWatcher boxes = new MessageBoxWatcher())
            {
                frmdbctQuery form = new frmdbctQuery();
                form.RemoteClient = m_session;
                form.ProfileName = "Invoices";
                form.UserName = "admin";
                form.AllowDelete = true;
                form.Show();
                Infragistics.Win.UltraWinEditors.UltraComboEditor types = Field<Infragistics.Win.UltraWinEditors.UltraComboEditor>(form, "ucbTemplateType");
                // Pumps messages for up to 5 seconds (100 × 50 ms) until the type combo has been
                // filled.
                for (int i = 0; i < 100 && types.Items.Count == 0; i++) { Application.DoEvents(); Thread.Sleep(50); }
                Assert.Equal(3, types.Items.Count);
                Assert.Equal("VAT number", types.Text);

                Field<Control>(form, "utxtPrimaryId").Text = "GB1";
                Click(form, "tbiSearch");
                UltraGrid grid = Field<UltraGrid>(form, "gvSearchResults");
                Assert.Equal(3, grid.Rows.Count);

                grid.Selected.Rows.Clear();
                foreach (UltraGridRow row in grid.Rows)
                    if ((string)row.Cells[2].Value == "31") grid.Selected.Rows.Add(row);
                Click(form, "tbiDelete");
                // The delete drops one of the three rows. The watcher must also have recorded the
                // confirmation box.
                Assert.Equal(2, grid.Rows.Count);
                Assert.Contains(boxes.Shown, b => b.Key == "Are you sure you want to delete selection?");
                form.Close();
            }
        }
    }
}
