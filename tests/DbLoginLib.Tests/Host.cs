/*
 * Runs one DbLogin library job in a separate process: args[0] names the job, args[1] gives
 * user,password, and each later argument is one dialog answer. Main connects a Session, then
 * either handles logon and mustchange through GrantSession and its dialog, or logs on first and
 * shows the job's form. Drive, hooked to Application.Idle, finds the topmost visible form and
 * fills it from the answer queue; acted and Closed keep a form from being handled twice while it
 * stays open. Results go to standard output as name=value lines.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using SyriRia;

// The name the login library checks against the applications of the user's environments.
[assembly: AssemblyProduct("DbLogin")]

namespace DbLoginLib.Tests
{
    /// <summary>
    /// Test host: connects and logs on as the programs do, runs one job with its dialog and prints
    /// what it saw as "name=value" lines. Dialogs are driven from Application.Idle: each showing of
    /// a dialog takes the next answer ("a,b,c") from the command line, sets its controls and clicks
    /// OK; with no answer left it clicks Cancel. Message boxes are printed and answered OK.
    /// </summary>
    public static class Host
    {
        /// <summary>
        /// Filled from args[2] onwards before any dialog can open; each entry is one comma-split
        /// answer, so "Test,default" becomes {Test, default}.
        /// </summary>
        private static readonly Queue<string[]> answers = new Queue<string[]>();
        /// <summary>
        /// The form Drive last handled. Idle fires repeatedly, and this keeps a form that is still
        /// open from being filled again.
        /// </summary>
        private static Form acted;

        [STAThread]
        public static int Main(string[] args)
        {
            for (int i = 2; i < args.Length; i++)
                answers.Enqueue(args[i].Split(','));
            Application.Idle += Drive;
            Session session = new Session();
            string err = "";
            // A failed connect is printed and the job goes on.
            if (!session.Connect("localhost", "32000", 0x604, 0x302, ref err))
                Print("error", err);
            // "clerk,pw" splits into two parts; "," gives two empty strings, which sends logon to
            // the dialog.
            string[] logon = args[1].Split(',');
            Hashtable ht = new Hashtable();
            switch (args[0])
            {
                case "logon":       // user,password ("" for the dialog)
                    // The fourth argument is true only for an empty user name, the case that uses
                    // the dialog, which Drive fills from the answers.
                    Print("granted", session.GrantSession(logon[0], logon[1], null, logon[0] == "", ref err));
                    Print("error", err);
                    Print("user", session.GetUserName());
                    // Prints only whether a SID exists, before and after EndSession.
                    Print("sid", session.GetSID() != "");
                    session.EndSession();
                    Print("sid after end", session.GetSID() != "");
                    return 0;
                case "mustchange":  // the admin makes user logon[0] with password logon[1], who must change it
                    DbLoginIf.DbCSAddUser(logon[0]);
                    // Each admin change is printed only when its result is non-zero.
                    Admin(DbLoginIf.DbCSSetUserPassword(logon[0], logon[1]));
                    Admin(DbLoginIf.DbCSSetUserAppSettingsXML(logon[0], "Live", "DbLogin", "<DbLogin><Passwords><MustChange>1</MustChange></Passwords></DbLogin>"));
                    // Logs on through the dialog; answers queued after the login one are left for
                    // any further dialogs the logon shows.
                    Print("granted", session.GrantSession("", "", null, true, ref err));
                    Print("error", err);
                    return 0;
            }
            // The remaining jobs log on without a dialog and need a granted session for their
            // form.
            session.GrantSession(logon[0], logon[1], null, false, ref err);
            string env = session.GetCurEvn();
            switch (args[0])
            {
                case "password":
                    // ChangePassword shows frmChangePassword, which Drive fills. Afterwards the
                    // session is ended, connected again and logged on with CurPassword, so new
                    // password= tells whether the store accepts the password the session now
                    // holds.
                    Print("changed", session.ChangePassword(logon[0]));
                    session.EndSession();
                    session.Connect("localhost", "32000", 0x604, 0x302, ref err);
                    Print("new password", session.GrantSession(logon[0], session.CurPassword, null, false, ref err));
                    break;
                case "environment": // the admin adds environment Test with the DbLogin application for admin
                    // Done in the logged-on session before the form opens, so Test is there to
                    // choose.
                    DbLoginIf.DbCSAddEnvironment("Test");
                    DbLoginIf.DbCSAddApplicationToEnvironment("Test", "DbLogin");
                    DbLoginIf.DbCSSetUserAppSettingsXML(logon[0], "Test", "DbLogin", "<DbLogin />");
                    ht.Add("UserName", logon[0]);
                    ht.Add("CurrEnv", env);
                    ht.Add("DefaultEnv", session.GetCurDefaultEnv());
                    ht.Add("CurrLanguage", "");
                    frmChangeEnvironment frmEnv = new frmChangeEnvironment(ht);
                    // The form reports the chosen environment through this event; current and
                    // default are then read back from the session.
                    frmEnv.changeEnvironment += delegate (string name) { Print("chosen", name); };
                    frmEnv.ShowDialog();
                    Print("current", session.GetCurEvn());
                    Print("default", session.GetCurDefaultEnv());
                    break;
                case "language":
                    ht.Add("UserName", logon[0]);
                    ht.Add("EnvName", env);
                    ht.Add("CurrLanguage", "");
                    // Each entry is code^label, and entries are separated by commas.
                    ht.Add("LanguageList", "UseWindowsDefault^Use Windows default,en-GB^English (United Kingdom),en-US^English (United States)");
                    ht.Add("DefaultLanguage", session.GetCurLanguage(env));
                    frmChangeLanguage frmLanguage = new frmChangeLanguage(ht);
                    frmLanguage.changeLanguage += delegate (string name) { Print("chosen", name); };
                    frmLanguage.ShowDialog();
                    Print("language", session.GetCurLanguage(env));
                    break;
                case "status":
                    ht.Add("UserName", session.GetUserName());
                    ht.Add("CurEnvName", env);
                    ht.Add("DefaultEnvName", session.GetCurDefaultEnv());
                    ht.Add("CurrLanguage", "en-GB");
                    ht.Add("DefaultLanguage", session.GetCurLanguage(env));
                    // Drive prints this form's labels and closes it with btnOK.
                    new frmCurrentStatus(ht).ShowDialog();
                    break;
            }
            // Ends the session for every job except logon and mustchange, which return earlier.
            session.EndSession();
            return 0;
        }

        // An administrator's change to the store, made as the admin console makes it.
        private static void Admin(int result)
        {
            // Zero is success; any other code is printed as the library's message text.
            if (result != 0)
                Print("admin error", DbLoginIf.ConvertErrorToString(result));
        }

        private static void Print(string name, object value)
        {
            Console.WriteLine(name + "=" + value);
        }

        private static T Get<T>(Form form, string field)
        {
            // Looks only at non-public instance fields declared on the form's own type; an unknown
            // name gives a null FieldInfo and throws.
            return (T)form.GetType().GetField(field, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
        }

        /// <summary>
        /// Searches the form's top-level controls by caption first, which is how a message box's OK
        /// is found, then falls back to a field of that name.
        /// </summary>
        private static void Click(Form form, string button)
        {
            foreach (Control c in form.Controls)
                if (c is Button && c.Text == button)
                {
                    ((Button)c).PerformClick();
                    return;
                }
            Get<Button>(form, button).PerformClick();
        }

        /// <summary>
        /// Takes the last visible form in Application.OpenForms as the one on top.
        /// </summary>
        private static void Drive(object sender, EventArgs e)
        {
            Form form = null;
            foreach (Form f in Application.OpenForms)
                if (f.Visible)
                    form = f;
            if (form == null || form == acted)
                return;
            acted = form;
            // Removing the handler first means a form shown again gets one Closed handler, not
            // two.
            form.FormClosed -= Closed;
            form.FormClosed += Closed;
            string kind = form.GetType().Name;
            if (kind == "MessageBoxForm")
            {
                Print("box", Get<string>(form, "msgbox_text"));
                Click(form, "OK");
                return;
            }
            if (kind == "frmCurrentStatus")
            {
                foreach (string label in new[] { "lblUserName", "lblCurEnvironment", "lblDefaultEnvironment", "lblCurLanguage", "lblDefaultLanguage" })
                    Print(label, Get<Control>(form, label).Text);
                Click(form, "btnOK");
                return;
            }
            // Each answer is one try; a dialog still open after OK refused it and takes the next.
            while (form.Visible && form.DialogResult != DialogResult.OK)
            {
                // With no answers left the dialog is cancelled, so a job with too few answers
                // still finishes.
                if (answers.Count == 0)
                {
                    Click(form, "btnCancel");
                    return;
                }
                string[] a = answers.Dequeue();
                switch (kind)
                {
                    // A login takes one answer per showing and leaves the loop at once, unlike the
                    // other dialogs.
                    case "LoginForm":
                        Get<Control>(form, "txtUsername").Text = a[0];
                        Get<Control>(form, "txtPassword").Text = a[1];
                        Click(form, "btnOK");
                        return;
                    case "frmChangePassword":
                        Get<Control>(form, "tbxOldPassword").Text = a[0];
                        Get<Control>(form, "tbxPassword").Text = a[1];
                        Get<Control>(form, "tbxConfirm").Text = a[2];
                        break;
                    case "frmChangeEnvironment":
                        Get<ComboBox>(form, "cbEnvironment").Text = a[0];
                        // Only the word default checks the box; any other second part leaves it
                        // clear.
                        Get<CheckBox>(form, "chkDefaultEnvironment").Checked = a[1] == "default";
                        break;
                    case "frmChangeLanguage":
                        // Value takes the language code, such as en-GB, not its label.
                        Get<Infragistics.Win.UltraWinEditors.UltraComboEditor>(form, "cbLanguage").Value = a[0];
                        Get<CheckBox>(form, "chkDefaultLanguage").Checked = a[1] == "default";
                        break;
                }
                Click(form, "btnOK");
                // On a refused change, each box with an error-provider message is printed as
                // refused= before the next answer is tried.
                if (kind == "frmChangePassword" && form.DialogResult != DialogResult.OK)
                {
                    ErrorProvider errors = Get<ErrorProvider>(form, "errorProvider");
                    foreach (string box in new[] { "tbxOldPassword", "tbxPassword", "tbxConfirm" })
                        if (errors.GetError(Get<Control>(form, box)) != "")
                            Print("refused", errors.GetError(Get<Control>(form, box)));
                }
            }
        }

        private static void Closed(object sender, FormClosedEventArgs e)
        {
            // Clearing it lets the next form, or this one shown again, be handled.
            acted = null;
        }
    }
}
