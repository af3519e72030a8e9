/*
 * Drives the console's administration dialogs the way a user would, one public job per scenario,
 * each starting with SignIn as the administrator. A job first queues with On the steps for each
 * dialog, keyed by form name and in the order the dialogs open, then opens the top dialog with
 * ShowDialog. Steps reach controls and members by name through Get, Set, Click, Call and Tool, and
 * BoxAnswer sets the reply to the next message box. Results go out through Print and are often
 * read back afterwards from the business classes, the native interface or the store file, to check
 * what was kept.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using DbLogin.AdminConsole;
using DbLogin.BusinessEntities;
using DbLogin.BusinessLogic;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinTree;
using SyriRia;
using ZALBEREN.Globalization;
using static DbLoginAdminConsole.Tests.Host;
using Constants = DbLogin.CommonUtils.Constants;

namespace DbLoginAdminConsole.Tests
{
    /// <summary>
    /// The administration dialogs (users, passwords, environments, applications, tokens, groups,
    /// plug-ins) driven as a user does, signed in as the administrator the way the console is.
    /// </summary>
    public static class AdminJobs
    {
        /// <summary>
        /// The connection is made and the client ID set before the internal logon, which signs in
        /// as admin for every later call.
        /// </summary>
        private static void SignIn()
        {
            UIFactory.SetLocalization();
            DbLoginIf.StartIF();
            DbLoginIf.ConnectToDbLoginServer("localhost", "32000");
            DbLoginIf.SetClientID(Constants.ClientMaxBufferSize, Constants.ServerMaxBufferSize);
            DbLoginIf.DbCSInternalLogon("admin", "admin");
            // The template record that UserBC.AddUser copies new users' settings from.
            DbLoginIf.DbCSAddUser("default_user");
        }

        private static void AddUser(string name)
        {
            // New users get MustChange set, which the password settings job reads back as true.
            new UserBC().AddUser(new UserInfo { UserName = name, Password = "secret1", ForeName = "", SurName = "", Email = "", MustChange = true });
        }

        private static void SelectRow(Form form, string grid, string column, string value)
        {
            // Clears the selection first so that only matching rows end up selected; every row
            // whose cell text equals the value is selected, and none if nothing matches. Appending
            // an empty string turns a null cell into empty text.
            UltraGrid g = Get<UltraGrid>(form, grid);
            g.Selected.Rows.Clear();
            foreach (UltraGridRow row in g.Rows)
                if (row.Cells[column].Value + "" == value)
                    row.Selected = true;
        }

        private static void PrintRows(Form form, string grid, params string[] columns)
        {
            // Prints one row line per grid row, with the named cells' texts joined by spaces in
            // the order given.
            foreach (UltraGridRow row in Get<UltraGrid>(form, grid).Rows)
            {
                List<string> values = new List<string>();
                foreach (string column in columns)
                    values.Add(row.Cells[column].Value + "");
                Print("row", string.Join(" ", values.ToArray()));
            }
        }

        public static void UserDetails(string[] args)
        {
            SignIn();
            // The two UserInformation handlers below answer the add and then the edit, in that
            // order.
            On("UserManagement", f =>
            {
                Call(f, "AddUser");
                PrintRows(f, "gvUsers", "UserName", "Email", "AccountType");
                SelectRow(f, "gvUsers", "UserName", "jdoe");
                Call(f, "EditUser");
                Print("forename", new UserBC().GetUserByUserName("jdoe").ForeName);
                SelectRow(f, "gvUsers", "UserName", "jdoe");
                Call(f, "DeleteUsers");
                PrintRows(f, "gvUsers", "UserName");
                f.Close();
            });
            On("UserInformation", f =>
            {
                Set(f, "tbxUsername", "jdoe");
                Set(f, "tbxEmail", "jdoe@example.org");
                Set(f, "tbxPassword", "secret1");
                Set(f, "txtConfirmPassword", "secret1");
                Click(f, "btnUpdate");
            });
            On("UserInformation", f => { Set(f, "tbxForename", "Jane"); Click(f, "btnUpdate"); });
            // Opening UserManagement starts the chain, and its dialog result is printed once the
            // steps have closed it.
            using (Form form = new UserManagement())
                Print("result", form.ShowDialog());
        }

        public static void UserLevel(string[] args)
        {
            SignIn();
            // The grid is printed with its level column after the add, to check that the typed
            // level arrives there.
            On("UserManagement", f => { Call(f, "AddUser"); PrintRows(f, "gvUsers", "UserName", "UserLevel"); f.Close(); });
            On("UserInformation", f =>
            {
                Set(f, "tbxUsername", "erin");
                Set(f, "tbxEmail", "erin@example.org");
                Set(f, "tbxPassword", "secret1");
                Set(f, "txtConfirmPassword", "secret1");
                Set(f, "txtLevel", "7");
                Click(f, "btnUpdate");
            });
            using (Form form = new UserManagement())
                form.ShowDialog();
            Print("stored", new UserBC().GetUserByUserName("erin").UserLevel);
        }

        public static void PasswordSettings(string[] args)
        {
            SignIn();
            AddUser("jdoe");
            On("UserPasswordSetting", f =>
            {
                // The states are printed before any change, as the dialog shows them for the two
                // users together.
                Print("shown", Get<CheckBox>(f, "chkNeverExpires").CheckState + " " + Get<CheckBox>(f, "chkMustChange").CheckState + " " + Get<CheckBox>(f, "chkCannotChange").CheckState);
                // Only never-expires is set; the other two boxes are left as shown.
                Get<CheckBox>(f, "chkNeverExpires").CheckState = CheckState.Checked;
                Click(f, "btnOK");
            });
            using (Form form = new UserPasswordSetting(new List<string> { "admin", "jdoe" }))
                form.ShowDialog();
            foreach (string name in new[] { "admin", "jdoe" })
            {
                UserInfo settings = new UserBC().GetUserPasswordSettingsByUserName(name);
                Print(name, settings.NeverExpires + " " + settings.MustChange + " " + settings.CannotChange);
            }
        }

        public static void PasswordRules(string[] args)
        {
            SignIn();
            On("PasswordRulesManagement", f =>
            {
                // Three required character groups do not fit a length of 2, so this OK should be
                // refused with an error on the group count field.
                Get<UltraNumericEditor>(f, "txtMinLength").Value = 2;
                Get<UltraNumericEditor>(f, "txtMinGroupTypes").Value = 3;
                Click(f, "btnOK");
                Print("refused", Get<ErrorProvider>(f, "errorProvider1").GetError(Get<Control>(f, "txtMinGroupTypes")));
                // Raising the length to 6 lets the second OK save.
                Get<UltraNumericEditor>(f, "txtMinLength").Value = 6;
                Click(f, "btnOK");
            });
            using (Form form = new PasswordRulesManagement())
                form.ShowDialog();
            // The buffer's capacity of 100 is passed by reference as its length.
            StringBuilder rules = new StringBuilder(100);
            int length = rules.Capacity;
            DbLoginIf.DbCSGetPWRules(rules, ref length);
            Print("rules", rules);
        }

        public static void Environments(string[] args)
        {
            SignIn();
            // Used gets a stored setting for admin, so the delete loop finds it in use.
            new ServerBC().AddEnvironment("Used", "in use");
            DbLoginIf.DbCSSetUserAppBranchXML("admin", "Used", "DbLogin", @"Passwords\MustChange", 1, "<MustChange>0</MustChange>");
            On("EnvironmentManagement", f =>
            {
                Get<UltraTree>(f, "utEnvironments").GetNodeByKey("Live").Selected = true;
                Call(f, "CopyEnvironmentData");
                // Each environment is tried in turn: Live and Used are refused with a message, and
                // the copy is confirmed and deleted.
                foreach (string env in new[] { "Live", "Used", "Copy1" })
                {
                    SelectRow(f, "ugEnvironments", "Name", env);
                    Call(f, "DeleteEnvironmentData");
                }
                f.Close();
            });
            On("CopyEnvironment", f =>
            {
                // The lower-case name hits the existing Live and is refused; Copy1 is then
                // accepted.
                Set(f, "txtName", "live");
                Click(f, "btnOK");
                Print("refused", Get<ErrorProvider>(f, "error").GetError(Get<Control>(f, "txtName")));
                Set(f, "txtName", "Copy1");
                Click(f, "btnOK");
                Print("copied", string.Join(",", new ServerBC().GetApplicationsByEnvironment("Copy1").ToArray()) + " " + new ServerBC().GetApplicationVersion("Copy1", "DbLogin"));
            });
            using (Form form = new EnvironmentManagement())
                form.ShowDialog();
            Print("environments", string.Join(",", new ServerBC().GetEnvironmentNames().ToArray()));
        }

        private static string WriteSchema(string folder, string version)
        {
            // The two schemas have the same content, one MyApp element with an optional integer
            // Timeout, so only the file name, MyApp_ plus the version, tells them apart.
            string file = Path.Combine(folder, "MyApp_" + version + ".xsd");
            File.WriteAllText(file, "<xs:schema xmlns:xs=\"http://www.w3.org/2001/XMLSchema\"><xs:element name=\"MyApp\"><xs:complexType><xs:sequence>" +
                "<xs:element name=\"Timeout\" type=\"xs:int\" minOccurs=\"0\"/></xs:sequence></xs:complexType></xs:element></xs:schema>");
            return file;
        }

        public static void Applications(string[] args)
        {
            SignIn();
            string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            string v1 = WriteSchema(folder, "1.0"), v2 = WriteSchema(folder, "2.0");
            On("ImportAppSchema", f =>
            {
                // Both files are imported at once, separated by ';', then 1.0 again, which is
                // refused as already imported, then a file that does not exist.
                Set(f, "txtFile", v1 + ";" + v2);
                Click(f, "btnImport");
                Set(f, "txtFile", v1);
                Click(f, "btnImport");
                Set(f, "txtFile", Path.Combine(folder, "none_1.0.xsd"));
                Click(f, "btnImport");
                PrintRows(f, "gvSchemas", "Name", "Version");
                f.Close();
            });
            using (Form form = new ImportAppSchema())
                form.ShowDialog();
            // Live is set to MyApp 1.0, so the update dialog has a current version to start from.
            DbLoginIf.SetApplicationSchema("Live", "MyApp", "1.0");
            On("UpdateApplicationFromSchema", f =>
            {
                Print("current", Get<Control>(f, "txtCurrentVersion").Text);
                Click(f, "btnOK");
            });
            // The update dialog gets its environment and selected application before it is shown.
            UpdateApplicationFromSchema update = new UpdateApplicationFromSchema();
            update.CurrentEnvironment = "Live";
            update.SelectedApplication = new ApplicationInfo { Name = "MyApp", Version = "1.0" };
            Print("result", update.ShowDialog());
            update.Dispose();
            // Right after the update, the user settings editor offers Live's new version.
            On("UserOptionsEdit", f =>
            {
                // With the Live root selected, the add application tool leads to the dialog that
                // lists what can be added.
                Get<UltraTree>(f, "tvSettings").GetNodeByKey("tRoot_Live").Selected = true;
                Tool(f, "tbManager", "tbiAddApplication");
                f.Close();
            });
            On("AddApplicationDialog", f =>
            {
                foreach (ValueListItem item in Get<UltraComboEditor>(f, "uceApplicationToAdd").Items)
                    Print("offered", item.DisplayText);
                Click(f, "btnCancel");
            });
            // UserNames is set before SelectedUsers, which is built from it.
            using (UserOptionsEdit edit = new UserOptionsEdit())
            {
                edit.UserNames = new List<string> { "admin" };
                edit.SelectedUsers = new UserBC().GetFullUserDataFromUserList(edit.UserNames);
                edit.ShowDialog();
            }
            Print("version", new ServerBC().GetApplicationVersion("Live", "MyApp"));
            Directory.Delete(folder, true);
        }

        /// <summary>The settings editor: French is picked for admin's DefaultLanguage, then the tree is rebuilt.</summary>
        public static void Language(string[] args)
        {
            SignIn();
            // An English default is stored first, so the edit to French is a real change.
            DbLoginIf.DbCSSetUserAppSettingsXML("admin", "Live", "DbLogin", "<DbLogin><DefaultLanguage>en-GB</DefaultLanguage></DbLogin>");
            On("UserOptionsEdit", f =>
            {
                UltraGrid grid = Get<UltraGrid>(f, "gvOptions");
                // Every row named DefaultLanguage gets fr-FR, and the tree is then rebuilt so that
                // its node text follows the grid.
                foreach (UltraGridRow row in grid.Rows)
                    if (row.Cells["Name"].Value + "" == "DefaultLanguage")
                    {
                        grid.ActiveCell = row.Cells["Value"];
                        row.Cells["Value"].Value = "fr-FR";
                    }
                Call(f, "BuildTree");
                Print("node", Get<UltraTree>(f, "tvSettings").GetNodeByKey("tRoot_Live_DbLogin_DefaultLanguage").Text);
                Click(f, "btnSave");
            });
            using (UserOptionsEdit edit = new UserOptionsEdit())
            {
                edit.UserNames = new List<string> { "admin" };
                edit.SelectedUsers = new UserBC().GetFullUserDataFromUserList(edit.UserNames);
                edit.ShowDialog();
            }
            // The stored value is read back through UserBC after the dialog has closed with Save.
            Print("stored", new UserBC().GetOptions("admin", "Live", "DbLogin")["DefaultLanguage"]);
        }

        public static void Tokens(string[] args)
        {
            SignIn();
            Form owner = new Form();
            On("AccessToken", f =>
            {
                PrintRows(f, "gvTokens", "Token", "NamedLimit", "NamedInUse", "PoolInUse");
                // The first token row is selected before allocating.
                Get<UltraGrid>(f, "gvTokens").Rows[0].Selected = true;
                Click(f, "btnAllocate");
                Click(f, "btnLoggedOnUsers");
                f.Close();
            });
            On("AllocateToken", f =>
            {
                // The allocation is refused with no named tokens, and the answer No to the save
                // prompt lets Cancel close the dialog.
                Click(f, "btnCopyLeft");
                Click(f, "btnSave");
                BoxAnswer = "No";
                Click(f, "btnCancel");
            });
            On("LoggedOnUsers", f =>
            {
                PrintRows(f, "gvLUS", "USERNAME", "CLIENT");
                // The list is printed before and after rebuilding and clearing old connections.
                Click(f, "btnRebuild");
                Click(f, "btnClearOldConnections");
                PrintRows(f, "gvLUS", "USERNAME", "CLIENT");
                f.Close();
            });
            using (Form form = new AccessToken())
                form.ShowDialog(owner);
            owner.Dispose();
        }

        /// <summary>
        /// Named allocation behind the licence check: the token is handed in as a licensed server
        /// would report it, with a named limit of 2.
        /// </summary>
        public static void NamedTokens(string[] args)
        {
            SignIn();
            AddUser("jdoe");
            AddUser("clerk");
            // The token is built here with the client ID that SignIn passes to SetClientID and a
            // named limit of 2, and each dialog below is given it.
            TokenInfo token = new TokenInfo { CID = (int)Constants.ClientMaxBufferSize, DisplayName = Constants.ApplicationName, NamedAllocLimit = 2 };
            On("AllocateToken", f =>
            {
                UltraListView users = Get<UltraListView>(f, "lvUsers");
                users.SelectedItems.Clear();
                // Two users, up to the limit, are moved over and saved.
                users.SelectedItems.Add(users.Items["admin"]);
                users.SelectedItems.Add(users.Items["jdoe"]);
                Click(f, "btnCopyLeft");
                Click(f, "btnSave");
            });
            On("AllocateToken", f =>
            {
                UltraListView users = Get<UltraListView>(f, "lvUsers");
                users.SelectedItems.Clear();
                // A third user goes over the limit of 2 and is refused on save.
                users.SelectedItems.Add(users.Items["clerk"]);
                Click(f, "btnCopyLeft");
                Click(f, "btnSave");
                // Answering Cancel to the save prompt keeps the dialog open, so its DialogResult
                // is still None; answering No then closes it.
                BoxAnswer = "Cancel";
                Click(f, "btnCancel");
                Print("kept", f.DialogResult);
                BoxAnswer = "No";
                Click(f, "btnCancel");
            });
            // The dialog opens twice, matching the two AllocateToken handlers in order, and each
            // result is printed under its step.
            foreach (string step in new[] { "allocate", "one more" })
                using (AllocateToken form = new AllocateToken { SelectedToken = token })
                    Print(step, form.ShowDialog());
            XmlDocument store = new XmlDocument();
            // The store file comes from the folder named by DBLOGIN_STORE; each CAL element under
            // an account prints that account's user name, client ID and count.
            store.Load(Path.Combine(Environment.GetEnvironmentVariable("DBLOGIN_STORE"), "dblogin.xml"));
            foreach (XmlElement cal in store.SelectNodes("//ACCOUNTS/*/CAL"))
                Print("stored", cal.ParentNode.SelectSingleNode("USER/USERNAME").InnerText + " " + cal.GetAttribute("cid") + " " + cal.GetAttribute("count"));
        }

        public static void Groups(string[] args)
        {
            SignIn();
            AddUser("jdoe");
            On("ManageGroups", f =>
            {
                // Add leads to the name prompt and the member editor that are handled below, and
                // OK then closes the list.
                Click(f, "btnAdd");
                Click(f, "btnOK");
            });
            On("InputForm", f => { Set(f, "txtValue", "Clerks"); Click(f, "btnOK"); });
            On("EditGroupUsers", f =>
            {
                // Lists every user key offered, including the two that SignIn creates.
                Print("users", string.Join(",", Array.ConvertAll(Get<UltraListView>(f, "lvUsers").Items.All, i => i.Key)));
                UltraListView users = Get<UltraListView>(f, "lvUsers");
                users.SelectedItems.Add(users.Items["jdoe"]);
                Click(f, "btnAdd");
                Click(f, "btnOK");
            });
            using (Form owner = new Form())
            using (Form form = new ManageGroups())
                form.ShowDialog(owner);
            // The groups are read back from the native interface as XML.
            Print("groups", DbLoginIf.GetGroupsXML());
        }

        /// <summary>The plug-in loading of the main form, on the program's plugins folder as it is.</summary>
        public static void Plugins(string[] args)
        {
            SignIn();
            string plugins = Path.Combine(Application.StartupPath, "plugins");
            // Any argument makes the job build the plugins folder itself and remove it again at
            // the end.
            if (args.Length > 0)
            {
                // A library that holds no extension.
                Directory.CreateDirectory(plugins);
                File.Copy(typeof(DbLIF).Assembly.Location, Path.Combine(plugins, "DbLIF.dll"), true);
            }
            MainForm main = new MainForm();
            Call(main, "LoadExtensionModules");
            // The form's extension count is read after loading.
            Print("extensions", Get<int>(main, "extensionCount"));
            main.Dispose();
            if (args.Length > 0)
                Directory.Delete(plugins, true);
        }
    }
}
