/*
 * Acts as the child process for the mail admin tests. Main reads HOST_JOB, prepares settings, and
 * either starts the real program on its command line or opens one dialog directly. Drive is hooked
 * to Application.Idle before anything is shown; for each newly visible form it fills fields,
 * clicks buttons or toolbar tools, and prints what it finds through Print. The acted field keeps
 * Drive from handling the same open form twice. Private controls are reached by reflection through
 * Get, so the field names used here must match the forms' own.
 */
using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using DbMailAdmin.Forms;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using SyriRia;
using ZALBEREN.Globalization;

// The product name the sign-in checks.
[assembly: AssemblyProduct("DbMailAdmin")]

namespace DbMailAdmin.Tests
{
    /// <summary>
    /// Test host: runs the job that env HOST_JOB names and prints what it saw as "name=value"
    /// lines; the command line stays the program's own (a log to load). Dialogs are driven from
    /// Application.Idle; message boxes are printed and answered OK.
    /// </summary>
    public static class Host
    {
        /// <summary>
        /// Holds the form Drive last acted on; it is reset when that form closes, so a later form,
        /// or the same form shown again, is driven.
        /// </summary>
        private static Form acted;

        [STAThread]
        public static int Main(string[] args)
        {
            // Subscribed before any form exists, so the first idle of the first dialog is already
            // handled.
            Application.Idle += Drive;
            // Split on '|': job[0] picks the case, and the rest are its parameters, e.g.
            // "ftp|/etc/dbmail.ini|localhost:2121|mail|pw" gives path, server, user and password.
            string[] job = Environment.GetEnvironmentVariable("HOST_JOB").Split('|');
            if (job[0] == "filter" || job[0] == "datefilter")
            {
                // The admin may use DbMail in Live, and DbMailAdmin is configured: no first run.
                DbLoginIf.ConnectToDbLoginServer("localhost", "32000");
                DbLoginIf.DbCSAddApplicationToEnvironment("Live", "DbMail");
                DbLoginIf.DbCSSetUserAppSettingsXML("admin", "Live", "DbMail", "<DbMail />");
                Microsoft.Win32.Registry.SetValue(@"HKEY_CURRENT_USER\Software\ElviRa\DbMailAdmin\Settings", "INI File Name", "dbmail.ini");
                // Runs the program's own entry point with the unchanged command line, so the
                // test's log path is loaded as the program normally loads it.
                typeof(MainForm).Assembly.EntryPoint.Invoke(null, new object[] { args });
                return 0;
            }
            // The texts are loaded here because the remaining paths create dialogs directly and
            // never run the program's entry point.
            UIFactory.SetLocalization();
            MessageFactory.Instance.InitializeResource();
            if (job[0] == "location")
            {
                // location|option set: Configure DbMailAdmin with no settings yet (Local); prints what OK kept, then drops it.
                Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(@"Software\ElviRa\DbMailAdmin", false);
                // ShowDialog returns only after Drive clicks btnOk, so the registry read below
                // sees what OK saved.
                new DBMailAdminConfigurationForm(false).ShowDialog();
                Print("DbMail Location", Microsoft.Win32.Registry.GetValue(@"HKEY_CURRENT_USER\Software\ElviRa\DbMailAdmin\Settings", "DbMail Location", null));
                // Deleting the key again leaves no settings for the next run; the false argument
                // keeps a missing key from throwing.
                Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(@"Software\ElviRa\DbMailAdmin", false);
                return 0;
            }
            // ini|path (local) or ftp|path|server|user|password
            (job[0] == "ini" ? new DBMailPropertiesForm(job[1], false) : new DBMailPropertiesForm(job[1], job[2], job[3], job[4], false, true)).ShowDialog();
            return 0;
        }

        private static void Print(string name, object value)
        {
            // Every result goes through here, because the tests keep only lines that hold '='.
            Console.WriteLine(name + "=" + value);
        }

        // The subjects of the log rows the grid shows.
        private static string Subjects(UltraGrid grid, Func<UltraGridRow, bool> shown)
        {
            // Builds e.g. "Invoice 42;" from the rows the predicate keeps, in grid order; an empty
            // string means no row passed.
            string subjects = "";
            foreach (UltraGridRow row in grid.Rows)
                if (shown(row))
                    subjects += ((MailInfo)row.ListObject).Subject + ";";
            return subjects;
        }

        private static T Get<T>(Form form, string field)
        {
            // With these flags GetField sees only private instance fields declared on the form's
            // own class, not those of base classes; a wrong name yields null and then a
            // NullReferenceException.
            return (T)form.GetType().GetField(field, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
        }

        private static void Drive(object sender, EventArgs e)
        {
            // Takes the last visible form in OpenForms, the most recently opened one, such as a
            // message box over its owner.
            Form form = null;
            foreach (Form f in Application.OpenForms)
                if (f.Visible)
                    form = f;
            // Idle fires many times while a form waits, and returning here keeps each form from
            // being driven again.
            if (form == null || form == acted)
                return;
            acted = form;
            form.FormClosed += delegate { acted = null; };
            switch (form.GetType().Name)
            {
                case "MessageBoxForm":
                    // Prints the box's private message text, then clicks its buttons to close it.
                    Print("box", Get<string>(form, "msgbox_text"));
                    foreach (Control c in form.Controls)
                        if (c is Button)
                            ((Button)c).PerformClick();
                    break;
                case "LoginForm":
                    // The login form is filled with admin/admin, the account the fresh store
                    // starts with.
                    Get<Control>(form, "txtUsername").Text = "admin";
                    Get<Control>(form, "txtPassword").Text = "admin";
                    Get<Button>(form, "btnOK").PerformClick();
                    break;
                case "MainForm":
                    UltraGrid grid = Get<UltraGrid>(form, "gvMailInfo");
                    if (Environment.GetEnvironmentVariable("HOST_JOB") == "datefilter")
                    {
                        // Typed into the Date column's cell of the filter row (the grid's first view row).
                        DataGridView view = (DataGridView)grid.Controls[0];
                        DataGridViewColumn date = null;
                        foreach (DataGridViewColumn c in view.Columns)
                            if (c.Tag == grid.DisplayLayout.Bands[0].Columns["ReceivedDate"])
                                date = c;
                        foreach (string text in new[] { ">=25/11/2026", "<05/11/2026", "25/11/2026", "<=25/11/2026" })
                        {
                            // Each text replaces the previous one in the same cell, so each
                            // printed list reflects one filter, not a combination.
                            view.Rows[0].Cells[date.Index].Value = text;
                            // Filtered rows are read through IsFilteredOut, whereas the toolbar
                            // case reads Hidden.
                            Print(text, Subjects(grid, row => !row.IsFilteredOut));
                        }
                        form.Close();
                        break;
                    }
                    UltraToolbarsManager tools = Get<UltraToolbarsManager>(form, "tbmMain");
                    // OnToolClick is non-public, so it is invoked by reflection with the tool to
                    // act as a user's click.
                    MethodInfo click = typeof(UltraToolbarsManager).GetMethod("OnToolClick", BindingFlags.NonPublic | BindingFlags.Instance);
                    // mniShowOk is pressed twice to capture both of its states.
                    foreach (string key in new[] { "btnShowFail", "mniShowOk", "mniShowOk" })
                    {
                        click.Invoke(tools, new object[] { tools.Tools[key] });
                        Print(key, Subjects(grid, row => !row.Hidden));
                    }
                    form.Close();
                    break;
                case "DBMailAdminConfigurationForm":
                    // A mouse click on the option set's item: the press and the release that its radio button gets.
                    Control item = Get<Control>(form, Environment.GetEnvironmentVariable("HOST_JOB").Split('|')[1]).Controls[0];
                    // 0x201 and 0x202 are the Win32 left-button down and up messages; wParam 1
                    // marks the left button held, and lParam 0x40004 packs x 4 and y 4 into its
                    // low and high words.
                    MethodInfo wndProc = typeof(Control).GetMethod("WndProc", BindingFlags.NonPublic | BindingFlags.Instance);
                    wndProc.Invoke(item, new object[] { Message.Create(item.Handle, 0x201, (IntPtr)1, (IntPtr)0x40004) });
                    wndProc.Invoke(item, new object[] { Message.Create(item.Handle, 0x202, IntPtr.Zero, (IntPtr)0x40004) });
                    // The Enabled states are printed after the click, so they show what the choice
                    // switched on.
                    foreach (string box in new[] { "txtServer", "txtUnixServer", "txtUsername", "txtPassword" })
                        Print(box, Get<Control>(form, box).Enabled);
                    // OK saves the location, which Main reads from the registry after the dialog
                    // closes.
                    Get<Button>(form, "btnOk").PerformClick();
                    break;
                case "DBMailPropertiesForm":
                    foreach (string box in new[] { "txtHostname", "txtUsername", "txtPassword" })
                        Print(box, Get<Control>(form, box).Text);
                    Print("cbStore", Get<CheckBox>(form, "cbStore").Checked);
                    // An administrator address that is no address is refused first.
                    Get<Control>(form, "txtMailAddress").Text = "postmaster";
                    Get<Button>(form, "btnOk").PerformClick();
                    // The first OK has to keep the form open with the refusal on the error
                    // provider, and it is read before the address is corrected.
                    Print("refused", Get<ErrorProvider>(form, "err").GetError(Get<Control>(form, "txtMailAddress")));
                    Get<Control>(form, "txtMailAddress").Text = "postmaster@example.org";
                    Get<Control>(form, "txtPassword").Text = "n3w pass";
                    // The second OK, with a valid address and the new password, saves the INI and
                    // closes the form.
                    Get<Button>(form, "btnOk").PerformClick();
                    break;
            }
        }
    }
}
