using System;
using System.Collections;
using System.Reflection;
using System.Windows.Forms;
using DbLoginLib;
using SyriRia;

// The name the sign-in checks against the applications of the user's environment.
[assembly: AssemblyProduct("DbScanner")]

namespace DbScanner.Tests
{
    /// <summary>
    /// Test host: gives admin the DbScanner application in environment Live, then starts the
    /// program as a user does and prints what it saw as "name=value" lines. The sign-in dialog
    /// takes the user and password of the command line; message boxes are printed and answered
    /// OK; the main window is described and closed once shown; any other dialog is cancelled.
    /// </summary>
    public static class Host
    {
        private static string[] logon;
        private static string mode;
        private static Form acted;
        private static bool described;
        /// <summary>A job's own answers to the windows it opens (message boxes too): true when it answered.</summary>
        internal static Func<Form, bool> Answer;

        [STAThread]
        public static int Main(string[] args)
        {
            mode = args[0];
            logon = args[1].Split(',');
            Session session = new Session();
            string err = "";
            session.Connect("localhost", "32000", 0x604, 0x302, ref err);
            session.GrantSession("admin", "admin", null, false, ref err);
            // Level 2 gives admin the global (administrator) menus, as ./start seeds it: once, so that a
            // later start keeps the profiles saved in the user's settings.
            System.Text.StringBuilder user = new System.Text.StringBuilder(32000);
            int length = user.Capacity;
            if (DbLoginIf.DbCSGetUserXML("admin", user, ref length) == 0 && !user.ToString().Contains("<DbScanner>"))
            {
                DbLoginIf.DbCSAddApplicationToEnvironment("Live", "DbScanner");
                DbLoginIf.DbCSSetUserAppSettingsXML("admin", "Live", "DbScanner", "<DbScanner><DbScannerAdminLevel>2</DbScannerAdminLevel></DbScanner>");
            }
            session.EndSession();
            RegEdit.SaveSetting(DbScanner.Helpers.DbScannerHelper.DbScannerSetting, "BatchScanningFolder", args[2]);

            // A job's "<job>Before" method answers what the start shows before the main window.
            MethodInfo before = typeof(Host).Assembly.GetType("DbScanner.Tests.MainWindowJobsTests").GetMethod(mode + "Before");
            if (before != null)
                before.Invoke(null, null);
            Application.Idle += Drive;
            Type program = typeof(DbScanner.frmMain).Assembly.GetType("DbScanner.Program");
            program.GetMethod("Main", BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public).Invoke(null, new object[] { new string[0] });
            return 0;
        }

        internal static void Print(string name, object value)
        {
            Console.WriteLine(name + "=" + value);
        }

        internal static T Get<T>(Form form, string field)
        {
            return (T)form.GetType().GetField(field, BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public).GetValue(form);
        }

        internal static void Click(Form form, string button)
        {
            foreach (Control c in form.Controls)
                if (c is Button && c.Text == button)
                {
                    ((Button)c).PerformClick();
                    return;
                }
            Get<Button>(form, button).PerformClick();
        }

        private static void Drive(object sender, EventArgs e)
        {
            Form form = null;
            foreach (Form f in Application.OpenForms)
                if (f.Visible)
                    form = f;
            if (form == null || form == acted)
                return;
            acted = form;
            form.FormClosed -= Closed;
            form.FormClosed += Closed;
            if (Answer != null && Answer(form))
                return;
            switch (form.GetType().Name)
            {
                case "MessageBoxForm":
                    Print("box", Get<string>(form, "msgbox_text"));
                    Click(form, "OK");
                    break;
                case "LoginForm":
                    Get<Control>(form, "txtUsername").Text = logon[0];
                    Get<Control>(form, "txtPassword").Text = logon[1];
                    Click(form, "btnOK");
                    break;
                case "frmMain":
                    // Described once its start (sign-in, settings, batches) has run.
                    Timer timer = new Timer();
                    timer.Interval = 3000;
                    timer.Tick += delegate { timer.Stop(); if (!described) Job(form); described = true; };
                    timer.Start();
                    break;
                default:
                    Print("dialog", form.GetType().Name);
                    form.DialogResult = DialogResult.Cancel;
                    form.Close();
                    break;
            }
        }

        /// <summary>The main window described, or the job of MainWindowJobsTests named instead of "start" run on it, then closed.</summary>
        private static void Job(Form form)
        {
            if (mode == "start")
                Describe(form);
            else
            {
                typeof(Host).Assembly.GetType("DbScanner.Tests.MainWindowJobsTests").GetMethod(mode).Invoke(null, new object[] { form });
                form.Close();
            }
        }

        private static void Describe(Form form)
        {
                    Print("main", form.Text);
                    Print("grid", Get<Control>(form, "gridMain").Visible);
                    Print("thumbnails", Get<Control>(form, "lvwDetail").Visible);
                    Print("rows", Get<Infragistics.Win.UltraWinGrid.UltraGrid>(form, "gridMain").Rows.Count);
                    Infragistics.Win.UltraWinToolbars.UltraToolbarsManager toolbars = Get<Infragistics.Win.UltraWinToolbars.UltraToolbarsManager>(form, "tbmMainToolbar");
                    foreach (Infragistics.Win.UltraWinToolbars.UltraToolbar toolbar in toolbars.Toolbars)
                        Print("toolbar", toolbar.Key);
                    Print("globalProfiles", toolbars.Tools["mniAddEditGlobalScanProfile"].SharedProps.Enabled);
                    form.Close();
        }

        private static void Closed(object sender, FormClosedEventArgs e)
        {
            acted = null;
        }
    }
}
