/*
 * Drives the batch review window, the page count check, the batch report and the capture export
 * against sign-in and archive servers on localhost, with a temporary folder set as the batch
 * scanning folder. The constructor points both stores under that folder, signs in, connects to the
 * archive and loads its document types into the helper's static state; Dispose restores the
 * scanning folder, clears the store variables and deletes the folder. Most tests write batch B1
 * through WriteBatch, which saves it and reads it back into the helper's batch list. Each window
 * is then opened modally and worked from an Application.Idle handler that runs once the window is
 * visible, removes itself and closes the window. Private members of the forms and the toolbar
 * manager are reached by reflection.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using Xunit;

namespace DbScanner.Tests
{
    /// <summary>
    /// The review window and the page count check, driven as a user does on a batch written as
    /// the scan writes it, on a fresh sign-in store and archive store.
    /// </summary>
    public class ReviewJobsTests : IDisposable
    {
        /// <summary>
        /// The Guid in "N" format makes the name unique, and xUnit builds a new instance for each
        /// test, so each test gets a folder of its own.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), "DbScannerReview" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Read before the constructor changes it, so Dispose can put the static setting back for
        /// the tests that run afterwards.
        /// </summary>
        private readonly string batchFolder = DbScannerHelper.BatchScanningFolder;

        public ReviewJobsTests()
        {
            // The Batches subfolder must exist before it becomes the scanning folder that
            // WriteBatch and ReadBatches use.
            Directory.CreateDirectory(Path.Combine(folder, "Batches"));
            // Both store variables point under the temporary folder and are cleared again in
            // Dispose, so the stores go with the folder.
            Environment.SetEnvironmentVariable("DBLOGIN_STORE", Path.Combine(folder, "login"));
            Environment.SetEnvironmentVariable("DBARCHIVE_STORE", Path.Combine(folder, "archive"));
            // The sign-in server takes its port as a string, while the archive connection below
            // takes an int.
            SyriRia.DbLoginIf.ConnectToDbLoginServer("localhost", "32000");
            SyriRia.DbLoginIf.DbCSInternalLogon("admin", "admin");
            // Both applications are added to the same "Live" environment for the admin user signed
            // in above.
            SyriRia.DbLoginIf.DbCSAddApplicationToEnvironment("Live", "DbScanner");
            SyriRia.DbLoginIf.DbCSAddApplicationToEnvironment("Live", "DbArchive");
            DbScannerHelper.BatchScanningFolder = Path.Combine(folder, "Batches");
            // Connected to the archive, as the main window is after sign-in, with its document types.
            int reason = 0;
            DbScannerHelper._hServer = DbCSArchive.ArchiveClient.DbCSConnect("localhost", 31417);
            Assert.NotEqual(0, DbCSArchive.ArchiveClient.DbCSLogon(DbScannerHelper._hServer, "admin", "admin", ref reason));
            // An empty DocumentTypes collection is in place before GetServerDocumentTypes runs on
            // the new handle.
            DbScannerHelper._session = new DBQuery.BusinessEntity.Session { DocumentTypes = new DBQuery.BusinessEntity.DocumentTypes() };
            DbScannerHelper.GetServerDocumentTypes(DbScannerHelper._hServer);
            DbScannerHelper.isConnectDbArchive = true;
        }

        /// <summary>
        /// Runs once, before the first test instance is built.
        /// </summary>
        static ReviewJobsTests()
        {
            // The texts lie beside this assembly; the factories look for them beside the runner.
            Assembly texts = Assembly.LoadFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "en-GB", "ZALBEREN.Languages.dll"));
            // Static fields are set with a null target; the resource names follow the satellite
            // assembly's en-GB naming.
            typeof(ZALBEREN.Globalization.UIFactory).GetField("resourceManager", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, new System.Resources.ResourceManager("ZALBEREN.Languages.String.en-GB", texts));
            typeof(ZALBEREN.Globalization.MessageFactory).GetField("resourceManager", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, new System.Resources.ResourceManager("ZALBEREN.Languages.Message.en-GB", texts));
        }

        /// <summary>
        /// Undoes the constructor's static and environment changes first, then removes the folder
        /// with everything the test wrote.
        /// </summary>
        public void Dispose()
        {
            DbScannerHelper.BatchScanningFolder = batchFolder;
            Environment.SetEnvironmentVariable("DBLOGIN_STORE", null);
            Environment.SetEnvironmentVariable("DBARCHIVE_STORE", null);
            Directory.Delete(folder, true);
        }

        /// <summary>
        /// Looks up public or non-public instance fields by name; an unknown name makes GetField
        /// return null, and GetValue then throws NullReferenceException.
        /// </summary>
        private static T Field<T>(object form, string name)
        {
            return (T)form.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public).GetValue(form);
        }

        /// <summary>
        /// Finds only non-public instance methods; the params array is passed straight to Invoke as
        /// the method's arguments.
        /// </summary>
        private static void Call(object form, string method, params object[] args)
        {
            form.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, args);
        }

        /// <summary>Types the text into the grid's editor of the cell in edit mode.</summary>
        private static void Type(Control grid, string text)
        {
            // Searches depth first; return ends only the current level, so after a nested call the
            // loop goes on with the siblings.
            foreach (Control c in grid.Controls)
            {
                if (c is TextBox && c.Visible) { c.Text = text; return; }
                Type(c, text);
            }
        }

        /// <summary>Writes batch B1 of profile Invoices (to the archive's document type INVOICE, or to
        /// capture): one invoice of two pages, as the scan does, its tags the profile's defaults.</summary>
        private Batch WriteBatch(DestinationType destination = DestinationType.DbArchive)
        {
            // These become both the profile table's fields and, by their defaults, the document's
            // tags; tests index grid rows by this order (1 SUPPLIER, 2 INVOICE_DATE, 3 AMOUNT).
            List<DestinationField> tags = new List<DestinationField>();
            foreach (string[] tag in new[] { new[] { "INVOICE_NO", "A-100" }, new[] { "SUPPLIER", "Acme Ltd" }, new[] { "INVOICE_DATE", "05/03/2024" }, new[] { "AMOUNT", "125.50" } })
                tags.Add(new DestinationField { FieldName = tag[0], DefaultValue = tag[1] });
            // SelectedTable matches the only table's name; page count checking and manual tag
            // validation are on.
            ScanProfile profile = new ScanProfile { ProfileId = "P1", PageCountChecking = true, ProfileName = "Invoices", Destination = destination, TagValidation = TagValidationType.Manual, SelectedTable = "INVOICE", Tables = new List<DestinationTable> { new DestinationTable { TableName = "INVOICE", DisplayName = "Invoice", Fields = tags } } };
            // The batch starts in the Checked state.
            Batch batch = new Batch { Name = "B1", Id = "B1", ProfileName = "Invoices", Profile = profile, State = BatchState.Checked, ScanUser = "admin" };
            batch.Path = Path.Combine(Path.Combine(folder, "Batches"), batch.Name);
            Directory.CreateDirectory(batch.Path);
            // Made through the main window so the document gets the same setup as a scanned one.
            Document doc = ScanJobsTests.ScannedDocument(batch, profile, "D1");
            // Two pages, P1 and P2, each with a 200 by 100 TIFF of its own in the batch folder.
            for (int n = 1; n <= 2; n++)
            {
                Page page = new Page(doc) { Name = "P" + n };
                page.ScanImage.FrontFileName = "P" + n + ".TIF";
                using (Bitmap image = new Bitmap(200, 100))
                {
                    using (Graphics g = Graphics.FromImage(image))
                        g.DrawString("Page " + n, SystemFonts.DefaultFont, Brushes.Black, 10, 10);
                    image.Save(Path.Combine(batch.Path, page.ScanImage.FrontFileName), ImageFormat.Tiff);
                }
                doc.Pages.Add(page);
            }
            batch.Documents.Add(doc);
            string err = "";
            // The batch file lies in the batch folder under the batch's name, so Batches/B1/B1;
            // err carries the reason into the assertion message.
            Assert.True(batch.Write(Path.Combine(batch.Path, batch.Name), ref err), err);
            // Read back as the main window reads the batch folder, with the user's profiles.
            DbScannerHelper.UserScanProfiles = new ScanProfiles { profile };
            Assert.True(DbScannerHelper.ReadBatches(false, false));
            // The grid gives each batch its profile.
            DbScannerHelper.Batches.ForEach(b => b.Profile = DbScannerHelper.FindProfile(b.ProfileName));
            // Returns B1 out of the list CopyList gives, not the object that was written.
            return DbScannerHelper.CopyList(DbScannerHelper.Batches).Find(b => b.Name == "B1");
        }

        [Fact]
        public void Review_StepsThroughBothPages_AndSavesAnEditedTag()
        {
            Batch batch = WriteBatch();
            // Opened for tag validation as the scan wizard opens it.
            frmViewBatch review = new frmViewBatch { batches = new List<Batch> { batch }, m_ProfileList = new ScanProfiles { batch.Profile }, IsValidated = true, viewImageMode = ViewImageMode.Document, ToolbarName = "tbiTagValidation" };
            List<string> captions = new List<string>();
            string typed = null;
            // Declared before it is assigned so the delegate can remove itself from
            // Application.Idle.
            EventHandler idle = null;
            idle = delegate
            {
                // Idle can fire before the modal window is shown; the handler then waits for a
                // later call.
                if (!review.Visible) return;
                // Removed first so the steps run only once, though more Idle events follow.
                Application.Idle -= idle;
                UltraToolbarsManager tools = Field<UltraToolbarsManager>(review, "tbmMain");
                // Calls the manager's non-public OnToolClick with the tool, as a click on the
                // toolbar does.
                Action<string> click = key => typeof(UltraToolbarsManager).GetMethod("OnToolClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(tools, new object[] { tools.Tools[key] });
                captions.Add(review.Text);
                // Front, then Next: the caption should go from page 1 to page 2.
                click("tbiFront");
                click("tbiNext");
                captions.Add(review.Text);
                // A date typed day first, then the amount; "." and "n" go into the cell, not to the next page.
                UltraGrid grid = Field<UltraGrid>(review, "gvwTableDetail");
                // Row 2 is INVOICE_DATE by WriteBatch's tag order.
                grid.ActiveCell = grid.Rows[2].Cells["DefaultValue"];
                grid.PerformAction(UltraGridAction.EnterEditMode);
                Type(grid, "01/11/2026");
                grid.PerformAction(UltraGridAction.ExitEditMode);
                grid.ActiveCell = grid.Rows[3].Cells["DefaultValue"];
                grid.PerformAction(UltraGridAction.EnterEditMode);
                Type(grid, "99.00");
                // The form's own KeyPress handler gets the key while the AMOUNT cell is still in
                // edit mode.
                Call(review, "frmViewBatch_KeyPress", review, new KeyPressEventArgs('n'));
                typed = grid.ActiveCell.Text;
                // First takes the window back to page 1 before it is closed.
                click("tbiFirst");
                captions.Add(review.Text);
                review.Close();
            };
            Application.Idle += idle;
            // The watcher is active only while the dialog runs.
            using (new TestSupport.MessageBoxWatcher())
                review.ShowDialog();

            // One caption per step: opened, after Front and Next, after First.
            Assert.Equal(new[] { "B1 - D1 - Page 1 of 2 - Tag Validation", "B1 - D1 - Page 2 of 2 - Tag Validation", "B1 - D1 - Page 1 of 2 - Tag Validation" }, captions);
            Assert.Equal("99.00", typed);
            // A fresh batch read from the file shows what the window saved, not what it holds in
            // memory.
            Batch saved = new Batch { Name = "B1", Path = batch.Path };
            string err = "";
            Assert.True(saved.Get(Path.Combine(batch.Path, "B1"), false, ref err), err);
            Assert.Equal("99.00", saved.Documents[0].DestinationFields.Find(f => f.FieldName == "AMOUNT").DefaultValue);
            // The date, typed in the user's format (day first under ./start and ./test), is kept in the batch file day first.
            Assert.Equal(new DateTime(2026, 11, 1), DateTime.Parse(saved.Documents[0].DestinationFields.Find(f => f.FieldName == "INVOICE_DATE").DefaultValue, new System.Globalization.CultureInfo("en-GB")));
        }

        [Fact]
        public void Review_WhoseBatchFileCannotBeWritten_SaysSoAndStaysOnTheEditedPage()
        {
            // Same batch as the first test, but its file cannot be rewritten.
            Batch batch = WriteBatch();
            // The batch file's temporary copy cannot be made: a folder holds its name.
            Directory.CreateDirectory(Path.Combine(batch.Path, "B1.tmp"));
            // Set up for tag validation as in the first test.
            frmViewBatch review = new frmViewBatch { batches = new List<Batch> { batch }, m_ProfileList = new ScanProfiles { batch.Profile }, IsValidated = true, viewImageMode = ViewImageMode.Document, ToolbarName = "tbiTagValidation" };
            string caption = null;
            EventHandler idle = null;
            idle = delegate
            {
                if (!review.Visible) return;
                Application.Idle -= idle;
                UltraToolbarsManager tools = Field<UltraToolbarsManager>(review, "tbmMain");
                UltraGrid grid = Field<UltraGrid>(review, "gvwTableDetail");
                // Row 3 is AMOUNT; it is left in edit mode when Next is clicked.
                grid.ActiveCell = grid.Rows[3].Cells["DefaultValue"];
                grid.PerformAction(UltraGridAction.EnterEditMode);
                Type(grid, "99.00");
                // Next after an edit that cannot be saved; the caption read right after shows
                // whether the page changed.
                typeof(UltraToolbarsManager).GetMethod("OnToolClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(tools, new object[] { tools.Tools["tbiNext"] });
                caption = review.Text;
                review.Close();
            };
            Application.Idle += idle;
            // Kept in a variable so its Shown record can be read after the using block has ended.
            TestSupport.MessageBoxWatcher boxes = new TestSupport.MessageBoxWatcher();
            using (boxes)
            using (review)
                review.ShowDialog();
            Assert.Equal("B1 - D1 - Page 1 of 2 - Tag Validation", caption);
            // Exactly one message box during the whole dialog.
            Assert.Single(boxes.Shown);
            // Backslashes become slashes so the key compares with a path Path.Combine builds where
            // '/' is the separator.
            Assert.StartsWith(Path.Combine(batch.Path, "B1"), boxes.Shown[0].Key.Replace('\\', '/'));
        }

        [Fact]
        public void RelegateToThePreviousDocument_WhoseBatchFileCannotBeWritten_LeavesTheBatchListedUnmerged()
        {
            // Page 2 scanned as a second document, D2.
            Batch batch = WriteBatch();
            // D2 is made the same way as D1 and takes D1's second page, leaving each document one
            // page.
            Document second = ScanJobsTests.ScannedDocument(batch, batch.Profile, "D2");
            second.Pages.Add(batch.Documents[0].Pages[1]);
            batch.Documents[0].Pages.RemoveAt(1);
            batch.Documents.Add(second);
            string err = "";
            // The two-document batch is rewritten before the temporary-copy folder exists, so this
            // write succeeds.
            Assert.True(batch.Write(Path.Combine(batch.Path, batch.Name), ref err), err);
            // Read again so the helper's list holds B1 with D1 and D2.
            Assert.True(DbScannerHelper.ReadBatches(false, false));
            DbScannerHelper.Batches.ForEach(b => b.Profile = DbScannerHelper.FindProfile(b.ProfileName));
            // From here on, writing the batch file fails.
            Directory.CreateDirectory(Path.Combine(batch.Path, "B1.tmp"));
            // D2 viewed alone, as the main window opens a document.
            batch = DbScannerHelper.CopyList(DbScannerHelper.Batches).Find(b => b.Name == "B1");
            // The window gets a batch holding only D2, so the previous document is absent from its
            // list.
            batch.Documents.RemoveAll(d => d.Name != "D2");
            // Opened for viewing, not for tag validation.
            frmViewBatch review = new frmViewBatch { batches = new List<Batch> { batch }, m_ProfileList = new ScanProfiles { batch.Profile }, viewImageMode = ViewImageMode.Document, toolName = "tbiViewImage" };
            EventHandler idle = null;
            idle = delegate
            {
                if (!review.Visible) return;
                Application.Idle -= idle;
                UltraToolbarsManager tools = Field<UltraToolbarsManager>(review, "tbmMain");
                // Relegating D2 to the previous document needs the batch file to be written.
                typeof(UltraToolbarsManager).GetMethod("OnToolClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(tools, new object[] { tools.Tools["tbiRelegateToPreDoc"] });
                review.Close();
            };
            Application.Idle += idle;
            TestSupport.MessageBoxWatcher boxes = new TestSupport.MessageBoxWatcher();
            using (boxes)
            using (review)
                review.ShowDialog();
            // One message box, and the helper's list still has both documents in their order.
            Assert.Single(boxes.Shown);
            Assert.Equal(new[] { "D1", "D2" }, DbScannerHelper.Batches.Find(b => b.Name == "B1").Documents.ConvertAll(d => d.Name));
        }

        [Fact]
        public void Review_OfADocumentWithATagItsTypeLacks_ShowsTheTypesTags()
        {
            Batch batch = WriteBatch();
            // PO_REF is in the document's tags but not in the profile table's fields.
            batch.Documents[0].DestinationFields.Insert(0, new DestinationField { FieldName = "PO_REF", DefaultValue = "7" });
            frmViewBatch review = new frmViewBatch { batches = new List<Batch> { batch }, m_ProfileList = new ScanProfiles { batch.Profile }, viewImageMode = ViewImageMode.Document, toolName = "tbiViewImage" };
            List<string> names = new List<string>();
            EventHandler idle = null;
            idle = delegate
            {
                // Once the window is up and any message box it showed is answered.
                if (!review.Visible || Application.OpenForms.Count > 1) return;
                // Runs only after the window is up and no other form, such as a message box, is
                // open.
                Application.Idle -= idle;
                // Reads the Name column of each grid row in order.
                foreach (UltraGridRow row in Field<UltraGrid>(review, "gvwTableDetail").Rows)
                    names.Add(row.Cells["Name"].Text);
                review.Close();
            };
            Application.Idle += idle;
            using (new TestSupport.MessageBoxWatcher())
                review.ShowDialog();
            // The grid lists the table's four fields in profile order and leaves PO_REF out.
            Assert.Equal(new[] { "INVOICE_NO", "SUPPLIER", "INVOICE_DATE", "AMOUNT" }, names);
        }

        [Fact]
        public void Review_OfADocumentWhoseDestinationIsDecidedLater_ChecksOnlyItsArchiveDate()
        {
            // A profile whose destination is decided later, its table one the archive has no type of.
            Batch batch = WriteBatch(DestinationType.Indeterminate);
            // A destination name the archive has no document type of.
            batch.Documents[0].DestinationName = "Unsorted";
            // Only two tags: ARCH_DATE with text that is not a date, and REFERENCE.
            batch.Documents[0].DestinationFields = new List<DestinationField> { new DestinationField { FieldName = "ARCH_DATE", DefaultValue = "not a date" }, new DestinationField { FieldName = "REFERENCE", DefaultValue = "R1" } };
            frmViewBatch review = new frmViewBatch { batches = new List<Batch> { batch }, m_ProfileList = new ScanProfiles { batch.Profile }, viewImageMode = ViewImageMode.Document, toolName = "tbiViewImage" };
            List<string> errors = new List<string>();
            EventHandler idle = null;
            idle = delegate
            {
                // Waits, as in the previous test, for the window to be up with no other form open.
                if (!review.Visible || Application.OpenForms.Count > 1) return;
                Application.Idle -= idle;
                // DataRow.GetColumnError returns an empty string for a column without an error, so
                // each row adds a string.
                foreach (UltraGridRow row in Field<UltraGrid>(review, "gvwTableDetail").Rows)
                    errors.Add(((System.Data.DataRowView)row.ListObject).Row.GetColumnError("DefaultValue"));
                review.Close();
            };
            Application.Idle += idle;
            TestSupport.MessageBoxWatcher boxes = new TestSupport.MessageBoxWatcher();
            using (boxes)
                review.ShowDialog();
            // Neither tag raises a message box.
            Assert.Empty(boxes.Shown);
            // Only ARCH_DATE is marked; REFERENCE has no error.
            Assert.Equal(new[] { "Invalid date", "" }, errors);
        }

        [Fact]
        public void Review_TakesAsDatesOnlyTheTagsItsProfileEntersAsDates()
        {
            Batch batch = WriteBatch();
            // Only INVOICE_DATE is marked as a date input in the profile.
            batch.Profile.Tables[0].Fields.Find(f => f.FieldName == "INVOICE_DATE").InputType = FieldInputType.Date;
            Document doc = batch.Documents[0];
            // The document is handed straight to the form, which is never shown, so its batch is
            // set here.
            doc.ParentBatch = batch;
            using (frmViewBatch review = new frmViewBatch { batches = new List<Batch> { batch }, m_ProfileList = new ScanProfiles { batch.Profile }, document = doc })
            {
                // IsDateField is private and is called once per tag.
                MethodInfo isDate = typeof(frmViewBatch).GetMethod("IsDateField", BindingFlags.NonPublic | BindingFlags.Instance);
                // By tag order INVOICE_NO, SUPPLIER, INVOICE_DATE, AMOUNT, only the third is a
                // date; without the input type no other name counts.
                Assert.Equal(new object[] { false, false, true, false }, doc.DestinationFields.ConvertAll(f => isDate.Invoke(review, new object[] { f })));
            }
        }
    
        [Fact]
        public void ScanWithAnArchiveProfile_NamesItsDocumentType_AndTheBatchStaysListed()
        {
            // Read back as the main window lists the batch folder.
            Document doc = WriteBatch().Documents[0];
            // The enum value's name, a colon and the table: "DbArchive:INVOICE".
            Assert.Equal(DestinationType.DbArchive + ":INVOICE", doc.DestinationId);
            Assert.Equal("A-100", doc.DestinationFields.Find(f => f.FieldName == "INVOICE_NO").DefaultValue);
        }

        [Fact]
        public void Lookup_FromTheReviewToolbar_OffersTheArchivesSuppliersInTheTagsDropDown()
        {
            // Two invoices of other suppliers in the archive.
            string tags = Path.Combine(folder, "tags.txt"), image = Path.Combine(folder, "page.tif");
            // A 10 by 10 TIFF is the image of both archived documents.
            new Bitmap(10, 10).Save(image, ImageFormat.Tiff);
            foreach (string supplier in new[] { "Acme Ltd", "Bolt plc" })
            {
                // A tags file of the document type, then NAME:value lines; both supplier names
                // have 8 characters, so both invoices are numbered X-8.
                File.WriteAllText(tags, "INVOICE\nINVOICE_NO:X-" + supplier.Length + "\nSUPPLIER:" + supplier + "\nINVOICE_DATE:01/02/2024\nAMOUNT:10.00");
                int blob = 0;
                // A return of 0 counts as success; blob is filled by reference.
                Assert.Equal(0, DbCSArchive.ArchiveClient.UniversalAddSingleDocument(DbScannerHelper._hServer, tags, image, null, 2, "test", ref blob));
            }
            Batch batch = WriteBatch();
            // The document's SUPPLIER is emptied so the lookup has a value to offer.
            batch.Documents[0].DestinationFields.Find(f => f.FieldName == "SUPPLIER").DefaultValue = "";
            // The table keeps only two fields, both marked as passing the server lookup.
            batch.Profile.Tables[0].Fields = new List<DestinationField> { new DestinationField { FieldName = "INVOICE_NO", PassedServerLookup = true }, new DestinationField { FieldName = "SUPPLIER", PassedServerLookup = true } };
            // The lookup handle is the same connection the constructor opened.
            DbScannerHelper.m_handleServer = DbScannerHelper._hServer;
            frmViewBatch review = new frmViewBatch { batches = new List<Batch> { batch }, m_ProfileList = new ScanProfiles { batch.Profile }, IsValidated = true, viewImageMode = ViewImageMode.Document, ToolbarName = "tbiTagValidation" };
            List<string> choices = new List<string>();
            EventHandler idle = null;
            idle = delegate
            {
                if (!review.Visible) return;
                Application.Idle -= idle;
                UltraToolbarsManager tools = Field<UltraToolbarsManager>(review, "tbmMain");
                // The lookup tool, clicked once the window is visible.
                typeof(UltraToolbarsManager).GetMethod("OnToolClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(tools, new object[] { tools.Tools["tbiExecuteLookup"] });
                // The supplier's cell offers the archive's suppliers and shows the first.
                UltraGridCell cell = Field<UltraGrid>(review, "gvwTableDetail").Rows[1].Cells["DefaultValue"];
                // The cell's text first, then every first-column value of its drop-down's table.
                choices.Add(cell.Text);
                foreach (System.Data.DataRow row in ((System.Data.DataTable)((UltraDropDown)cell.ValueList).DataSource).Rows)
                    choices.Add(row[0].ToString());
                review.Close();
            };
            Application.Idle += idle;
            using (new TestSupport.MessageBoxWatcher())
                review.ShowDialog();
            // The cell shows Acme Ltd, and the drop-down holds both suppliers in that order.
            Assert.Equal(new[] { "Acme Ltd", "Acme Ltd", "Bolt plc" }, choices);
        }

        [Fact]
        public void ExportToDbCapture_TakesServerAndPortFromTheSLFile_AndWithoutALicensedSessionTheDocumentFails()
        {
            // A capture destination, with the server and port the batch records.
            Batch batch = WriteBatch(DestinationType.DbCapture);
            batch.ServerName = "localhost";
            batch.ServerPort = 31450;
            // The helper's configured server and port are kept and restored in finally, since they
            // are static.
            string exportFolder = Path.Combine(folder, "ToCapture"), server = DbScannerHelper.DbCaptureServer;
            int port = DbScannerHelper.DbCapturePort;
            // Export writes the batch into the export folder, where the export manager then looks
            // for it.
            Assert.True(batch.Export(exportFolder));
            // The export log lies in the export folder; each document writes its own log under the
            // batch's subfolder.
            DbArchiveExport.Log log = new DbArchiveExport.Log(Path.Combine(exportFolder, "DbCaptureExport.log"));
            // D1's log, read and removed on each pass.
            string docLog = Path.Combine(exportFolder, "B1", "D1.LOG");
            try
            {
                // Another capture server than the one configured: refused before any call to it.
                // The configured one: the document goes to its profile, which no licensed session can select here.
                foreach (int configured in new[] { 31451, 31450 })
                {
                    // Each pass configures localhost with a different port; 31451 differs from the
                    // batch's 31450.
                    DbScannerHelper.DbCaptureServer = "localhost";
                    DbScannerHelper.DbCapturePort = configured;
                    // Each pass scans the export folder afresh with empty lists and takes the
                    // first document found.
                    DbArchiveExport.DocExportInfo doc = new DbArchiveExport.DocExportManager().ScanExportDirectory(new List<DbArchiveExport.DocExportInfo>(), new List<Batch>(), exportFolder, log, false)[0];
                    new DbArchiveExport.DocExportManager().ProcessDocument(doc, "B1", new DirectoryInfo(doc.Folder), log);
                    Assert.Equal("FAILED", doc.Status);
                    // A port other than the batch's fails on the connection; the batch's own port
                    // fails at profile selection.
                    Assert.Contains(configured == 31451 ? "Unable to connect to server localhost" : "SelectProfile", File.ReadAllText(docLog));
                    // Removed so the next pass reads only its own log.
                    File.Delete(docLog);
                }
            }
            finally
            {
                // Restored even when an assertion in the loop fails.
                DbScannerHelper.DbCaptureServer = server;
                DbScannerHelper.DbCapturePort = port;
            }
            // The batch stays in the export folder for a later try.
            Assert.True(File.Exists(Path.Combine(exportFolder, "B1", "D1.SL")));
        }

        /// <summary>The page count check of the batch: the user reads the counts (actual ones, then the
        /// expected pages entered last), enters the expected pages and clicks OK.</summary>
        private string CheckPageCount(Batch batch, string expectedPages, out string actual)
        {
            // ViewEnteredValues set to "1" shows the values entered last; the result of OK is left
            // in the form's Tag.
            frmPageCountChecking check = new frmPageCountChecking(new System.Collections.Hashtable { { "ViewEnteredValues", "1" } }) { lstSelectedBatch = new List<Batch> { batch } };
            string shown = null;
            // Show runs the delegate while the dialog is up.
            DialogsTests.Show(check, delegate
            {
                // The actual batch, document and page counts, comma separated, then the expected
                // page box.
                shown = Field<Control>(check, "txtActBatch").Text + "," + Field<Control>(check, "txtActDocument").Text + "," + Field<Control>(check, "txtActPage").Text + " expected " + Field<Control>(check, "txtExpPage").Text;
                // The expected pages are typed, then OK is clicked, which ends the dialog.
                Field<Control>(check, "txtExpPage").Text = expectedPages;
                Field<Infragistics.Win.Misc.UltraButton>(check, "btnOK").PerformClick();
            });
            actual = shown;
            // The form's Tag holds the result text.
            return (string)check.Tag;
        }

        [Fact]
        public void PageCountCheck_MarksTheBatchInvalidOrChecked_AndTheReportShowsTheEnteredCounts()
        {
            Batch batch = WriteBatch();
            // The scan logs the new batch with the counts it found.
            DbScannerHelper.UpdateLogBatch("B1");
            string actual;

            // Three pages expected against two actual fails.
            Assert.Equal("FAILED", CheckPageCount(batch, "3", out actual));
            // Before any entry, the expected box shows two pages.
            Assert.Equal("1,1,2 expected 2", actual);
            // The failed check marks B1 Invalid in the helper's list.
            Assert.Equal(BatchState.Invalid, DbScannerHelper.Batches.Find(b => b.Name == "B1").State);

            // The entered values are shown again; two pages expected pass the check.
            Assert.Equal("OK", CheckPageCount(batch, "2", out actual));
            // The second check shows the 3 entered the first time.
            Assert.Equal("1,1,2 expected 3", actual);
            // Read from the file to show that the passing check saved the Checked state.
            Batch saved = new Batch { Name = "B1", Path = batch.Path };
            string err = "";
            Assert.True(saved.Get(Path.Combine(batch.Path, "B1"), false, ref err), err);
            Assert.Equal(BatchState.Checked, saved.State);

            // The report for B1 alone.
            frmViewBatchReport report = new frmViewBatchReport(new List<string> { "B1" });
            string expected = null, rows = null;
            DialogsTests.Show(report, delegate
            {
                // Expected and actual labels, joined for one comparison.
                expected = Field<Control>(report, "lblExpected").Text + " | " + Field<Control>(report, "lblActual").Text;
                System.Data.DataTable table = (System.Data.DataTable)Field<UltraGrid>(report, "gvReport").DataSource;
                // The row count, then the first row's items comma separated.
                rows = table.Rows.Count + ":" + string.Join(",", table.Rows[0].ItemArray);
            });
            // The entered two pages appear as expected, beside the actual counts.
            Assert.Equal("Expected: 1 batch(es), 1 document(s), 2 page(s) | Actual: 1 batch(es), 1 document(s), 2 page(s)", expected);
            // One row, for D1 of B1 with document type INVOICE and two pages.
            Assert.Equal("1:B1,D1,INVOICE,2,0,NOT_VERIFIED", rows);
        }
    }
}
