/*
 * Drives the scanner's dialogs in-process. Show opens a form modally and runs an action on the
 * first idle once the form is visible; the action types into private controls and clicks buttons
 * found by reflection. A static constructor prepares shared state once: the English texts, a
 * temporary sign-in store with admin signed in to Live, and the helper's user and environment
 * fields. After a dialog closes, each test reads the result back through DbScannerHelper or the
 * dialog's properties. Some tests call the helper directly, or check auto-validation without
 * showing anything.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Resources;
using System.Windows.Forms;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;
using TestSupport;
using Xunit;
using ZALBEREN.Globalization;

namespace DbScanner.Tests
{
    /// <summary>
    /// The dialogs' own rules, driven as a user does (values typed, buttons clicked) on a fresh
    /// sign-in store where admin is signed in to environment Live, and read back by the code that
    /// uses what the dialog saved.
    /// </summary>
    public class DialogsTests
    {
        /// <summary>
        /// One store serves the whole class and is deleted when the process exits.
        /// </summary>
        private static readonly string store = Path.Combine(Path.GetTempPath(), "DbScannerDialogs" + Guid.NewGuid().ToString("N"));

        // The store again for each test: other classes' tests (which also show dialogs through Show) set their own.
        public DialogsTests()
        {
            Environment.SetEnvironmentVariable("DBLOGIN_STORE", store);
        }

        static DialogsTests()
        {
            // The texts lie beside this assembly; the factories look for them beside the runner.
            Assembly texts = Assembly.LoadFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "en-GB", "ZALBEREN.Languages.dll"));
            // The private static resource managers are replaced, so both factories read the en-GB
            // texts from that assembly.
            typeof(UIFactory).GetField("resourceManager", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, new ResourceManager("ZALBEREN.Languages.String.en-GB", texts));
            typeof(MessageFactory).GetField("resourceManager", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, new ResourceManager("ZALBEREN.Languages.Message.en-GB", texts));

            // Set before signing in, so the connection below uses this class's store.
            Environment.SetEnvironmentVariable("DBLOGIN_STORE", store);
            AppDomain.CurrentDomain.ProcessExit += delegate { if (Directory.Exists(store)) Directory.Delete(store, true); };
            SyriRia.DbLoginIf.ConnectToDbLoginServer("localhost", "32000");
            // Signing admin in and registering DbScanner for Live happen once per process, and the
            // class's tests rely on both.
            SyriRia.DbLoginIf.DbCSInternalLogon("admin", "admin");
            SyriRia.DbLoginIf.DbCSAddApplicationToEnvironment("Live", "DbScanner");
            // The helper's user and environment fields are set directly, since no login dialog
            // runs.
            DbScannerHelper.m_username = "admin";
            DbScannerHelper.m_currEnvironment = "Live";
        }

        private static T Field<T>(Form form, string name)
        {
            // Looks up a private instance field on the form's declared class; a wrong name gives a
            // NullReferenceException.
            return (T)form.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
        }

        private static void Click(Form form, string button)
        {
            Field<Button>(form, button).PerformClick();
        }

        /// <summary>Shows the dialog modally, runs act once it is up, and closes it if act left it open.</summary>
        internal static DialogResult Show(Form form, Action act)
        {
            EventHandler idle = null;
            // Until the form is visible the handler waits; then it removes itself before acting,
            // so act runs once even though Idle keeps firing.
            idle = delegate
            {
                if (!form.Visible) return;
                Application.Idle -= idle;
                act();
                // Closing a form that act left open lets ShowDialog return, so a failing act
                // cannot hang the test.
                if (form.Visible) form.Close();
            };
            Application.Idle += idle;
            // The watcher is active only while the dialog is up, so a box the dialog raises does
            // not wait for a user.
            using (new MessageBoxWatcher())
                return form.ShowDialog();
        }

        [Fact]
        public void ConfigScanProfiles_SavedLocalProfile_IsLoadedBackAndReloadsTheWizard()
        {
            frmConfigScanProfiles dialog = new frmConfigScanProfiles();
            // IsGlobal false makes this a local profile, which is read back below with
            // LoadScanProfiles(false).
            dialog.IsGlobal = false;
            ScanProfiles reloaded = null;
            // The reload event hands over the profiles the wizard should use, and the saved
            // profile's id is expected among them.
            dialog.OnReloadScanScanWizard += delegate(ScanProfiles profiles) { reloaded = profiles; };
            Show(dialog, delegate
            {
                Field<Control>(dialog, "txtProfileName").Text = "Night scans";
                Field<Control>(dialog, "cboTable").Text = "Invoices";
                Field<CheckBox>(dialog, "chkPageCountChecking").Checked = true;
                Click(dialog, "btnSave");
            });

            ScanProfile saved = DbScannerHelper.LoadScanProfiles(false).GetProfileByName("Night scans");
            Assert.NotNull(saved);
            Assert.True(saved.PageCountChecking);
            Assert.Equal("Invoices", saved.SelectedTable);
            // The chosen table also becomes the profile's first table entry.
            Assert.Equal("Invoices", saved.Tables[0].TableName);
            Assert.True(dialog.IsEdited);
            Assert.NotNull(reloaded.GetProfileById(saved.ProfileId));
        }

        [Fact]
        public void DocumentSets_SavedSet_GivesTheScanItsDocumentDetail()
        {
            frmDocumentSets dialog = new frmDocumentSets();
            dialog.IsGlobal = false;
            Show(dialog, delegate
            {
                Field<Control>(dialog, "txtName").Text = "Mortgage";
                Click(dialog, "btnAddDocument");
                // Cells are set directly on the grid's DataTable source; btnAddDocument has just
                // added row 0.
                DataTable rows = (DataTable)Field<Infragistics.Win.UltraWinGrid.UltraGrid>(dialog, "gvDocuments").DataSource;
                rows.Rows[0]["Destination"] = "Deeds";
                rows.Rows[0]["NumOfPage"] = 3;
                rows.Rows[0]["Separation"] = (int)SeparationType.PageNum;
                Click(dialog, "btnSave");
            });

            DocumentSet set = DbScannerHelper.LoadDocumentSets(false).Find(s => s.Name == "Mortgage");
            // Here SelectedTable carries the document set id, which is how GetDocumentSetDetail
            // finds the set for the document id.
            ScanProfile profile = new ScanProfile { SelectedTable = set.DocumentSetId };
            DocumentSetDetail detail = new DocumentSetDetail();
            DbScannerHelper.GetDocumentSetDetail(profile, set.Documents[0].Id, ref detail);
            Assert.Equal("Deeds", detail.Destination);
            Assert.Equal(3, detail.NumOfPage);
            Assert.Equal(SeparationType.PageNum, detail.Separation);
        }

        [Fact]
        public void DocumentSets_EditOfADropDownCellThatHoldsAValue_KeepsTheValue()
        {
            frmDocumentSets dialog = new frmDocumentSets();
            dialog.IsGlobal = false;
            object separation = null;
            Show(dialog, delegate
            {
                Click(dialog, "btnAddDocument");
                Infragistics.Win.UltraWinGrid.UltraGrid grid = Field<Infragistics.Win.UltraWinGrid.UltraGrid>(dialog, "gvDocuments");
                DataTable rows = (DataTable)grid.DataSource;
                rows.Rows[0]["Separation"] = (int)SeparationType.PageNum;
                DataGridView view = grid.Controls.OfType<DataGridView>().Single();
                // The Separation cell is made current, and an edit is begun and ended with no
                // typing; the dropdown has to keep the value it already held.
                view.CurrentCell = view.Rows[0].Cells[view.Columns.Cast<DataGridViewColumn>().Single(c => c.HeaderText == "Separation").Index];
                view.BeginEdit(false);
                view.EndEdit();
                // Read inside the action, while the dialog and its data are still open.
                separation = rows.Rows[0]["Separation"];
            });

            Assert.Equal((int)SeparationType.PageNum, separation);
        }

        [Fact]
        public void GlobalDocumentSets_AfterADelete_TheOthersLoadBack()
        {
            // The environment starts with an empty DocumentSets list, so only the two sets added
            // here exist.
            SyriRia.DbLoginIf.DbCSSetEnvAppXML("Live", "DbScanner", "<DbScanner><CONFIGURATION><DocumentSets /></CONFIGURATION></DbScanner>");
            DocumentSet gone = new DocumentSet { DocumentSetId = "2", Name = "Gone", IsGlobal = true };
            DbScannerHelper.AddDocumentSet(new DocumentSet { DocumentSetId = "1", Name = "Kept", IsGlobal = true });
            DbScannerHelper.AddDocumentSet(gone);
            DbScannerHelper.DeleteDocumentSet(gone);
            // Read again from the environment, as the next start reads them.
            DocumentSets read = (DocumentSets)typeof(DbScannerHelper).GetMethod("LoadGlobalDocumentSets", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, null);
            // LoadGlobalDocumentSets is private and reads from the environment; after the delete
            // only Kept should remain.
            Assert.Equal(new[] { "Kept" }, read.ConvertAll(set => set.Name));
        }

        [Fact]
        public void GlobalScanProfile_AddedWhereTheEnvironmentHasNoConfiguration_LoadsBack()
        {
            // The environment's XML has no CONFIGURATION element, so the add has to create the
            // structure it stores into.
            SyriRia.DbLoginIf.DbCSSetEnvAppXML("Live", "DbScanner", "<DbScanner />");
            ScanProfile profile = new ScanProfile { ProfileId = Guid.NewGuid().ToString(), ProfileName = "Day scans", IsGlobal = true, SelectedTable = "Invoices" };
            Assert.NotNull(DbScannerHelper.AddScanProfile(profile));
            Assert.NotNull(DbScannerHelper.LoadScanProfiles(true).GetProfileById(profile.ProfileId));
        }

        [Fact]
        public void ConfigureServerSetUp_RefusesAPortThatIsNoNumber_ThenSavesTheServers()
        {
            // The program's settings key is moved aside so that the test leaves the user's own alone.
            string programKey = DbScannerHelper.DbScannerSetting;
            // A GUID-named key under the current user is used by this test only and deleted in
            // finally.
            string key = @"Software\ExampleVendor\DbScannerTests" + Guid.NewGuid().ToString("N");
            DbScannerHelper.DbScannerSetting = @"HKEY_CURRENT_USER\" + key;
            try
            {
                frmConfigureServerSetUp dialog = new frmConfigureServerSetUp();
                bool refused = false;
                Show(dialog, delegate
                {
                    Field<Control>(dialog, "txtArchiveServer").Text = "localhost";
                    Field<Control>(dialog, "txtArchivePort").Text = "port";
                    Click(dialog, "btnOK");
                    // A refused port keeps the dialog open with OKProcess false, and both are read
                    // before the port is corrected.
                    refused = dialog.Visible && !dialog.OKProcess;
                    Field<Control>(dialog, "txtArchivePort").Text = "31418";
                    Click(dialog, "btnOK");
                });

                Assert.True(refused);
                Assert.True(dialog.OKProcess);
                Assert.Equal("31418", dialog.ArchivePort);
                // The port is read back from the registry as a number and the server as text.
                Assert.Equal(31418, SyriRia.RegEdit.GetSetting(DbScannerHelper.DbScannerSetting, "DbArchivePort", 0));
                Assert.Equal("localhost", SyriRia.RegEdit.GetSetting(DbScannerHelper.DbScannerSetting, "DbArchiveServer", ""));
            }
            finally
            {
                // The program's key is restored before the test key is deleted, so later tests see
                // the usual setting.
                DbScannerHelper.DbScannerSetting = programKey;
                Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(key, false);
            }
        }

        [Fact]
        public void Encrypt_RefusesAPassPhraseThatIsNotConfirmed()
        {
            frmEncrypt dialog = new frmEncrypt("Securing batch B1", 1, false);
            bool refused = false;
            DialogResult result = Show(dialog, delegate
            {
                Field<Control>(dialog, "txtPassPhrase").Text = "secret";
                Field<Control>(dialog, "txtConfirm").Text = "secrte";
                Click(dialog, "btnOK");
                // A mismatched confirmation leaves the dialog visible; matching texts then close
                // it with OK.
                refused = dialog.Visible;
                Field<Control>(dialog, "txtConfirm").Text = "secret";
                Click(dialog, "btnOK");
            });

            Assert.True(refused);
            Assert.Equal(DialogResult.OK, result);
            Assert.Equal("secret", dialog.PassPhrase);
        }

        [Fact]
        public void AutoValidate_IsNeededOnlyForUnverifiedDocumentsOfProfilesThatLookUp()
        {
            Batch batch = new Batch { Name = "B1", Profile = new ScanProfile { TagValidation = TagValidationType.Auto } };
            // A document already marked VERIFIED_AUTO needs no validation, so a batch holding only
            // it needs none.
            Document verified = new Document(batch) { Name = "D1", lDocVerified = (int)StatusCode.VERIFIED_AUTO };
            batch.Documents.Add(verified);
            frmAutoValidate dialog = new frmAutoValidate();
            dialog.initialObjects = new List<object> { batch };
            Assert.False(dialog.NeedAutoValidate());

            // Adding a document with no verified status makes the check true.
            batch.Documents.Add(new Document(batch) { Name = "D2" });
            Assert.True(dialog.NeedAutoValidate());

            // Switching the profile to Manual makes the check false, even with the unverified
            // document present.
            batch.Profile.TagValidation = TagValidationType.Manual;
            Assert.False(dialog.NeedAutoValidate());
        }
    }
}
