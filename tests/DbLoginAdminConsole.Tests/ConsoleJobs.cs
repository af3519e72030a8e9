/*
 * Holds the jobs the console host runs by name. Each job queues, with On and in the order the
 * forms will appear, what to do on each form, then starts the console; the host performs a step
 * when its form comes on top. Steps print what they read as name=value lines, which ConsoleTests
 * compares. Store changes a job needs before the console starts go through Seed, which talks to
 * the server directly, and so does the password check in Session after the console has returned.
 */
using System;
using System.Text;
using System.Xml;
using System.Windows.Forms;
using DbLogin.AdminConsole;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinListView;
using SyriRia;
using Infragistics.Win.UltraWinStatusBar;
using ZALBEREN.Infrastructure.Common.RegistryUtils;
using static DbLoginAdminConsole.Tests.Host;

namespace DbLoginAdminConsole.Tests
{
    /// <summary>
    /// The console's jobs as a user does them from the start, run by the host.
    /// </summary>
    public static class ConsoleJobs
    {
        /// <summary>
        /// Prints one row= line per grid row, holding its user, environments and applications
        /// separated by spaces; a null cell adds nothing to the line.
        /// </summary>
        private static void PrintGrid(Form main)
        {
            foreach (UltraGridRow row in Get<UltraGrid>(main, "gvUserSettings").Rows)
                Print("row", row.Cells["UserName"].Value + " " + row.Cells["EnvironmentList"].Value + " " + row.Cells["ApplicationList"].Value);
        }

        /// <summary>No server saved: the server is asked for, then the administrator signs in.</summary>
        public static void Start(string[] args)
        {
            RegistryHelper.SaveSetting(string.Empty, RegKey.RK_SERVERNAME, "");
            // ConsoleTests expects a box= line naming this first server, so it is refused with a
            // message box, and the next ConfigureConnection step answers the dialog when it is
            // shown again.
            On("ConfigureConnection", f => { Set(f, "txtServer", "db.example.org"); Set(f, "txtPort", "32000"); Click(f, "btnOK"); });
            On("ConfigureConnection", f => { Set(f, "txtServer", "localhost"); Click(f, "btnOK"); });
            // Queued after both connection steps, since steps run strictly in queue order and the
            // sign-in dialog comes after a server is chosen.
            Login("admin", "admin");
            On("MainForm", main =>
            {
                UltraStatusBar bar = Get<UltraStatusBar>(main, "usbMain");
                Print("user", bar.Panels[0].Text);
                Print("server", bar.Panels[1].Text);
                PrintGrid(main);
                // Read after the console has been used, so it shows which of the two servers was
                // kept; the tests expect the one that answered.
                Print("saved", RegistryHelper.GetSettingString(string.Empty, RegKey.RK_SERVERNAME, ""));
                main.Close();
            });
            // Unlike RunConsole, starts the console with the steps in the order queued above,
            // without saving a server first.
            StartProgram();
        }

        /// <summary>Seeds environment Test with user clerk, and typist with no environment.</summary>
        private static void SeedUsers()
        {
            // Runs before the console is started, so the grid loads these users on its first fill.
            Seed(() =>
            {
                DbLoginIf.DbCSAddEnvironment("Test");
                DbLoginIf.DbCSAddApplicationToEnvironment("Test", "DbLogin");
                DbLoginIf.DbCSAddUser("clerk");
                DbLoginIf.DbCSSetUserAppSettingsXML("clerk", "Test", "DbLogin", "<DbLogin />");
                DbLoginIf.DbCSAddUser("typist");
            });
        }

        private static void Check(UltraListView list, string key)
        {
            // Checking an item changes the grid's filter, and checks add up: after Test and then
            // 0, both stay checked.
            list.Items[key].CheckState = CheckState.Checked;
        }

        /// <summary>The user grid for all, for environment Test, and for no environment.</summary>
        public static void Filter(string[] args)
        {
            SeedUsers();
            On("MainForm", main =>
            {
                UltraListView envs = Get<UltraListView>(main, "lvEnvironments");
                PrintGrid(main);
                Check(envs, "Test");
                Print("filter", "Test");
                PrintGrid(main);
                // Key 0 is the list's no-environment entry, shown as <NONE>; with Test still
                // checked, the grid holds users of either.
                Check(envs, "0");
                Print("filter", "Test,<NONE>");
                PrintGrid(main);
                main.Close();
            });
            RunConsole("admin", "admin");
        }
    
        /// <summary>
        /// Opens a user as a double click on the row would, by calling the grid's handler directly;
        /// Value + "" turns a null cell into an empty string, so the comparison cannot throw.
        /// </summary>
        private static void SelectUser(Form main, string user)
        {
            UltraGrid grid = Get<UltraGrid>(main, "gvUserSettings");
            foreach (UltraGridRow row in grid.Rows)
                if (row.Cells["UserName"].Value + "" == user)
                    Call(main, "gvUserSettings_DoubleClickRow", grid, new DoubleClickRowEventArgs(row, RowArea.Cell));
        }

        /// <summary>User settings: admin is made application admin of DbLogin in Live and saved.</summary>
        public static void Settings(string[] args)
        {
            // Tool does not return while the settings editor is open, and the UserOptionsEdit step
            // below runs inside it, so the XML is read after Save; that is why ApplicationAdmin
            // prints last.
            On("MainForm", main =>
            {
                SelectUser(main, "admin");
                Tool(main, "tbiUserSettings");
                // The length passed by reference starts at the buffer's capacity, 32000.
                StringBuilder xml = new StringBuilder(32000);
                int length = xml.Capacity;
                DbLoginIf.DbCSGetUserAppSettingsXML("admin", "Live", "DbLogin", xml, ref length);
                // Finds the first ApplicationAdmin element at any depth; if there is none, the job
                // prints none rather than failing.
                XmlNode admin = new XmlDocument { InnerXml = xml.ToString() }.SelectSingleNode("//ApplicationAdmin");
                Print("ApplicationAdmin", admin == null ? "none" : admin.InnerText);
                main.Close();
            });
            On("UserOptionsEdit", f =>
            {
                Print("environment", Get<Control>(f, "uceEnvironments").Text);
                Print("application", Get<Control>(f, "uceApplications").Text);
                Tool(f, "tbManager", "tbiMakeUserAppAdmin");
                Click(f, "btnSave");
            });
            RunConsole("admin", "admin");
        }

        /// <summary>Current status, about, change password and exit from the menu.</summary>
        public static void Session(string[] args)
        {
            // Each Tool call opens a dialog whose own step, queued below in the same order,
            // answers it before the next call runs.
            On("MainForm", main =>
            {
                Tool(main, "btnCurrentStatus");
                Tool(main, "mniAbout");
                Tool(main, "mniChangePassword");
                Tool(main, "mniExit");
                // After the exit command the main form should no longer be visible; the tests
                // expect True.
                Print("closed", !main.Visible);
            });
            On("frmCurrentStatus", f =>
            {
                Print("status", Get<Control>(f, "lblUserName").Text + " " + Get<Control>(f, "lblCurEnvironment").Text);
                Click(f, "btnOK");
            });
            On("AboutBox", f =>
            {
                Print("about", Get<Control>(f, "lblProductName").Text);
                Click(f, "btnOK");
            });
            On("frmChangePassword", f =>
            {
                Set(f, "tbxOldPassword", "admin");
                Set(f, "tbxPassword", "secret2");
                Set(f, "tbxConfirm", "secret2");
                Click(f, "btnOK");
            });
            RunConsole("admin", "admin");
            // Runs after the console has returned: a logon with the new password that returns 0
            // prints True, showing the change reached the store.
            Seed(() => Print("new password", DbLoginIf.DbCSInternalLogon("admin", "secret2") == 0));
        }
    }
}
