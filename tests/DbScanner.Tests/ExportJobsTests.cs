/*
 * Tests the program's silent export, tag validation and batch securing against a sign-in store and
 * an archive store kept under a temporary folder made for each test. The constructor seeds the
 * sign-in store with admin's DbScanner and DbArchive applications, then points the program's
 * registry settings at that folder, keeping the old values so Dispose can put them back and delete
 * the folder. WriteBatch writes one batch with a generated TIFF page. The export test runs
 * DbScanner.exe as a child process and reads its result back through Archive. Dialog tests queue
 * their replies with Answer, which acts from Application.Idle while a modal loop runs.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;
using Microsoft.Win32;
using Xunit;

// The tests set the sign-in store of this process for a while (DBLOGIN_STORE) and the program's settings.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace DbScanner.Tests
{
    /// <summary>
    /// The silent export, tag validation and securing of a batch: a batch written as the program
    /// writes it, with a page from a generated TIFF, on a fresh sign-in store and archive store.
    /// </summary>
    public class ExportJobsTests : IDisposable
    {
        /// <summary>
        /// xUnit builds a new instance for each test, so each test gets its own folder; the "N"
        /// format gives the Guid as 32 hex digits without dashes.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), "DbScannerExport" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Maps each setting name to its value before the test, or null when it had none, for
        /// Dispose to restore. Set each name only once per instance: a second Set would record the
        /// test's own value as the one to restore.
        /// </summary>
        private readonly Dictionary<string, object> saved = new Dictionary<string, object>();
        /// <summary>
        /// Subkey under HKEY_CURRENT_USER that Set and Dispose write to and restore.
        /// </summary>
        private const string Key = @"Software\ExampleVendor\DbScanner";

        public ExportJobsTests()
        {
            Directory.CreateDirectory(Path.Combine(folder, "Batches"));
            Directory.CreateDirectory(Path.Combine(folder, "Exported.Docs"));
            // The process's store is put back at the end of these steps, so only the seeding calls
            // below write into the test's login store.
            string store = Environment.GetEnvironmentVariable("DBLOGIN_STORE");
            Environment.SetEnvironmentVariable("DBLOGIN_STORE", Path.Combine(folder, "login"));
            // Connects to the sign-in server at localhost:32000 and logs on as admin before any
            // application or settings are added.
            SyriRia.DbLoginIf.ConnectToDbLoginServer("localhost", "32000");
            SyriRia.DbLoginIf.DbCSInternalLogon("admin", "admin");
            SyriRia.DbLoginIf.DbCSAddApplicationToEnvironment("Live", "DbScanner");
            SyriRia.DbLoginIf.DbCSAddApplicationToEnvironment("Live", "DbArchive");
            SyriRia.DbLoginIf.DbCSSetUserAppSettingsXML("admin", "Live", "DbScanner", "<DbScanner />");
            SyriRia.DbLoginIf.DbCSSetUserAppSettingsXML("admin", "Live", "DbArchive", "<DbArchive />");
            Environment.SetEnvironmentVariable("DBLOGIN_STORE", store);
            // The program reads its folders and servers from the user's settings: set for the run, then put back.
            Set("Release2", 1);
            // The archive server and port given here are the same localhost:31417 that the
            // validation and archive-export tests connect to.
            Set("DbArchiveServer", "localhost");
            Set("DbArchivePort", 31417);
            // Both export settings share one Export folder. Exported.Docs has a dot in its name,
            // which the silent export test depends on.
            Set("BatchExportToDbArchiveFolder", Path.Combine(folder, "Export"));
            Set("BatchExportToDbCaptureFolder", Path.Combine(folder, "Export"));
            Set("BatchExportedToDbArchiveFolder", Path.Combine(folder, "Exported.Docs"));
            Set("BatchScanningFolder", Path.Combine(folder, "Batches"));
        }

        /// <summary>
        /// Runs once, before the first instance is built, so every test sees the English texts.
        /// </summary>
        static ExportJobsTests()
        {
            // The texts lie beside this assembly; the factories look for them beside the runner.
            System.Reflection.Assembly texts = System.Reflection.Assembly.LoadFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "en-GB", "ZALBEREN.Languages.dll"));
            // Sets the private static resourceManager field of each factory by reflection. The
            // base names select the String and Message resources inside the loaded en-GB assembly.
            typeof(ZALBEREN.Globalization.UIFactory).GetField("resourceManager", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static).SetValue(null, new System.Resources.ResourceManager("ZALBEREN.Languages.String.en-GB", texts));
            typeof(ZALBEREN.Globalization.MessageFactory).GetField("resourceManager", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static).SetValue(null, new System.Resources.ResourceManager("ZALBEREN.Languages.Message.en-GB", texts));
        }

        /// <summary>Answers each dialog the code shows (message boxes aside), in turn, from the modal loop.</summary>
        private static void Answer(params Action<Form>[] answers)
        {
            // next indexes the reply to give next. acted is the form last answered, so repeated
            // idle ticks do not answer it twice.
            int next = 0;
            Form acted = null;
            // Declared null first so that the delegate can remove itself from Application.Idle.
            EventHandler idle = null;
            idle = delegate
            {
                // Only the first visible, unanswered form that is not a message box is answered on
                // each tick, then the handler returns.
                foreach (Form form in Application.OpenForms)
                    if (form.Visible && form != acted && form.GetType().Name != "MessageBoxForm")
                    {
                        acted = form;
                        // When the answered form hides, acted is cleared. A form that is shown
                        // again then takes the next reply.
                        form.VisibleChanged += delegate { if (!form.Visible) acted = null; };
                        // The handler is removed before the last reply runs, so no later form is
                        // touched. If fewer forms appear than replies, it stays registered.
                        if (next == answers.Length - 1) Application.Idle -= idle;
                        answers[next++](form);
                        return;
                    }
            };
            Application.Idle += idle;
        }

        /// <summary>
        /// Sets the Text of the form's private control field with that name, found by reflection.
        /// </summary>
        private static void Type(Form form, string field, string text)
        {
            ((Control)form.GetType().GetField(field, System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(form)).Text = text;
        }

        /// <summary>
        /// Clicks the form's private button field with that name through PerformClick, which raises
        /// its Click event.
        /// </summary>
        private static void Click(Form form, string button)
        {
            ((Button)form.GetType().GetField(button, System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(form)).PerformClick();
        }

        /// <summary>
        /// CreateSubKey opens the key, or creates it if it is missing. Every value is stored as
        /// text, so 31417 is written as "31417".
        /// </summary>
        private void Set(string name, object value)
        {
            using (RegistryKey key = Registry.CurrentUser.CreateSubKey(Key))
            {
                saved[name] = key.GetValue(name);
                key.SetValue(name, value.ToString());
            }
        }

        /// <summary>
        /// A setting that did not exist before is deleted, with no error if it is already gone. Any
        /// other setting gets its old value back.
        /// </summary>
        public void Dispose()
        {
            using (RegistryKey key = Registry.CurrentUser.CreateSubKey(Key))
                foreach (KeyValuePair<string, object> value in saved)
                    if (value.Value == null) key.DeleteValue(value.Key, false);
                    else key.SetValue(value.Key, value.Value);
            // Deletes the temporary folder recursively, taking the login, archive and config
            // stores made under it.
            Directory.Delete(folder, true);
        }

        /// <summary>Writes batch B1 of profile Invoices with one invoice of one page, in the given state, as the scan does.</summary>
        private Batch WriteBatch(BatchState state, string invoiceNo)
        {
            // The four tags, in this order, are the ones the export test expects in the archive
            // line: INVOICE_NO, SUPPLIER, INVOICE_DATE, AMOUNT.
            List<DestinationField> tags = new List<DestinationField>();
            foreach (string[] tag in new[] { new[] { "INVOICE_NO", invoiceNo }, new[] { "SUPPLIER", "Acme Ltd" }, new[] { "INVOICE_DATE", "05/03/2024" }, new[] { "AMOUNT", "125.50" } })
                tags.Add(new DestinationField { FieldName = tag[0], DefaultValue = tag[1] });
            // A single INVOICE table whose destination is DbArchive.
            ScanProfile profile = new ScanProfile { ProfileId = "P1", ProfileName = "Invoices", Destination = DestinationType.DbArchive, SelectedTable = "INVOICE", Tables = new List<DestinationTable> { new DestinationTable { TableName = "INVOICE", DisplayName = "Invoice", Fields = tags } } };
            Batch batch = new Batch { Name = "B1", ProfileName = "Invoices", State = state, ScanUser = "admin" };
            // The batch folder is Batches/B1, and the batch file is written inside it, also named
            // B1.
            batch.Path = Path.Combine(Path.Combine(folder, "Batches"), batch.Name);
            Directory.CreateDirectory(batch.Path);
            // The document is built by ScanJobsTests.ScannedDocument from the batch and the
            // profile.
            Document doc = ScanJobsTests.ScannedDocument(batch, profile, "D1");
            Page page = new Page(doc) { Name = "P1" };
            // This must match the file saved below, or the page would point at no image.
            page.ScanImage.FrontFileName = "P1.TIF";
            // The invoice number is drawn into the image, so batches written with different
            // numbers have different images.
            using (Bitmap image = new Bitmap(200, 100))
            {
                using (Graphics g = Graphics.FromImage(image))
                    g.DrawString("Invoice " + invoiceNo, SystemFonts.DefaultFont, Brushes.Black, 10, 10);
                image.Save(Path.Combine(batch.Path, "P1.TIF"), ImageFormat.Tiff);
            }
            doc.Pages.Add(page);
            batch.Documents.Add(doc);
            string err = "";
            // If the write fails, its error text becomes the assertion message.
            Assert.True(batch.Write(Path.Combine(batch.Path, batch.Name), ref err), err);
            return batch;
        }

        /// <summary>Runs the program with the arguments, as from the command line, and waits for its end.</summary>
        private void RunProgram(params string[] args)
        {
            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DbScanner.exe");
            // Each argument is quoted and joined. For example, ("-uadmin", "-b/tmp/x") becomes
            // "exe" "-uadmin" "-b/tmp/x", so paths with spaces stay one argument.
            ProcessStartInfo psi = new ProcessStartInfo("mono", "\"" + exe + "\" \"" + string.Join("\" \"", args) + "\"");
            psi.UseShellExecute = false;
            psi.WorkingDirectory = Path.GetDirectoryName(exe);
            // These variables are set only for the child process, which uses the test's own login
            // and archive stores. The test process's environment is left unchanged.
            psi.EnvironmentVariables["DBLOGIN_STORE"] = Path.Combine(folder, "login");
            psi.EnvironmentVariables["DBARCHIVE_STORE"] = Path.Combine(folder, "archive");
            // The silent export works in the user's application data: a folder of the test's own.
            psi.EnvironmentVariables["XDG_CONFIG_HOME"] = Path.Combine(folder, "config");
            // Mono's IOMAP setting makes it match file paths without regard to case.
            psi.EnvironmentVariables["MONO_IOMAP"] = "all";
            // A locale with no texts of its own: the program falls back to its English ones.
            psi.EnvironmentVariables["LANG"] = psi.EnvironmentVariables["LC_ALL"] = "C.UTF-8";
            // Waits up to 120000 ms, two minutes. After that the child is killed and the test
            // fails. The exit code is not checked.
            using (Process p = Process.Start(psi))
                if (!p.WaitForExit(120000))
                {
                    p.Kill();
                    Assert.True(false, "the program did not end");
                }
        }

        /// <summary>The archive's documents as "TYPE NAME=value ... pages=n" lines.</summary>
        private List<string> Archive()
        {
            List<string> documents = new List<string>();
            // A missing archive.xml yields an empty list, so the assertions report that nothing
            // was archived instead of throwing.
            string path = Path.Combine(Path.Combine(folder, "archive"), "archive.xml");
            if (!File.Exists(path))
                return documents;
            XmlDocument doc = new XmlDocument();
            doc.Load(path);
            // Takes each DOCUMENT element at any depth. Its TAG children whose names start with
            // ARCH_ are skipped, and PAGE children are counted, giving for example "INVOICE
            // INVOICE_NO=A-100 ... pages=2".
            foreach (XmlElement document in doc.SelectNodes("//DOCUMENT"))
            {
                string line = document.GetAttribute("type");
                foreach (XmlElement tag in document.SelectNodes("TAG"))
                    if (!tag.GetAttribute("name").StartsWith("ARCH_"))
                        line += " " + tag.GetAttribute("name") + "=" + tag.InnerText;
                documents.Add(line + " pages=" + document.SelectNodes("PAGE").Count);
            }
            return documents;
        }

        [Fact]
        public void SilentExport_DepositsTheValidatedBatchToTheArchive_AndMovesItsExportFolder()
        {
            // Validated is the state the silent export picks up in this test.
            WriteBatch(BatchState.Validated, "A-100");
            // Validated in the window, which recorded its edit in the events file.
            Assert.True(DbScannerHelper.BatchRecordEditingEvent("B1", "Tag Validation"));
            // The values match the sign-in server, port and admin account that the constructor
            // seeded. The batch folder follows "-b".
            RunProgram("-slocalhost", "-o32000", "-uadmin", "-padmin", "-b" + Path.Combine(folder, "Batches"));

            // A compound document: its document list and its one image.
            Assert.Equal("INVOICE INVOICE_NO=A-100 SUPPLIER=Acme Ltd INVOICE_DATE=05/03/2024 AMOUNT=125.50 pages=2", string.Join("|", Archive()));
            // The exported folder leaves the export folder for the exported folder, a dot in its path notwithstanding.
            Assert.False(Directory.Exists(Path.Combine(Path.Combine(Path.Combine(folder, "config"), "ExportTemp"), "B1")));
            // Both the document list and the page image must appear in Exported.Docs/B1.
            foreach (string file in new[] { "D1.DL", "P1.TIF" })
                Assert.True(File.Exists(Path.Combine(Path.Combine(Path.Combine(folder, "Exported.Docs"), "B1"), file)), file);
            // The batch left the scanning folder, its lock with it.
            Assert.False(Directory.Exists(Path.Combine(Path.Combine(folder, "Batches"), "B1")));
        }

        [Fact]
        public void ArchiveExport_WhoseDepositToolCannotBeStarted_FailsTheDocumentAndRaisesTheBatchFailure()
        {
            // An export folder holding an empty document list for D1, with nothing else.
            string export = Path.Combine(Path.Combine(folder, "Export"), "B1");
            Directory.CreateDirectory(export);
            File.WriteAllText(Path.Combine(export, "D1.DL"), "");
            // Points at the archive port from the settings. Status is read back after the build.
            DbArchiveExport.DocExportInfo doc = new DbArchiveExport.DocExportInfo { Batch = "B1", DocumentName = "D1", Batch_DocumentName = "B1/D1", Folder = export, PathDocName_DL = Path.Combine(export, "D1.DL"), Server = "localhost", Port = "31417" };
            // BuildToDbcsblobItem works with the helper's static session, so one is set first.
            DbScannerHelper._session = new DBQuery.BusinessEntity.Session();
            string batchName = "B1";
            bool batchFailed = false;
            // No dbcsblob lies beside the test runner, so the tool is not there to start.
            new DbArchiveExport.DocExportManager().BuildToDbcsblobItem(doc, ref batchName, ref batchFailed, new DbArchiveExport.Log(Path.Combine(folder, "DbArchiveExport.log")));
            Assert.Equal("FAILED", doc.Status);
            Assert.True(batchFailed);
        }

        [Fact]
        public void TagValidation_RefusesABadValueWithItsMessage_AndPassesAGoodOne()
        {
            // Connected to the archive as the review window is, with the server's document types.
            string store = Environment.GetEnvironmentVariable("DBLOGIN_STORE");
            // These variables are changed for the test process itself, so the finally block puts
            // back the login store and removes the archive store variable.
            Environment.SetEnvironmentVariable("DBLOGIN_STORE", Path.Combine(folder, "login"));
            Environment.SetEnvironmentVariable("DBARCHIVE_STORE", Path.Combine(folder, "archive"));
            try
            {
                int reason = 0;
                // The connection handle is stored in the helper's static field, where
                // GetServerDocumentTypes and ValidateCurrentCell can reach it.
                DbScannerHelper._hServer = DbCSArchive.ArchiveClient.DbCSConnect("localhost", 31417);
                // A zero result counts as a failed logon; reason is filled by ref.
                Assert.NotEqual(0, DbCSArchive.ArchiveClient.DbCSLogon(DbScannerHelper._hServer, "admin", "admin", ref reason));
                // The session starts with an empty DocumentTypes, which GetServerDocumentTypes
                // then fills from the server.
                DbScannerHelper._session = new DBQuery.BusinessEntity.Session { DocumentTypes = new DBQuery.BusinessEntity.DocumentTypes() };
                DbScannerHelper.GetServerDocumentTypes(DbScannerHelper._hServer);

                // As the review window checks a tag cell: the field's number in its document type.
                int amount = DbScannerHelper.BuildDocumentTypeField("INVOICE").Fields["AMOUNT"].FieldNum;
                // A refusal comes back as a message naming the field; an empty string means the
                // value is accepted.
                string refused = DbScannerHelper.ValidateCurrentCell("lots", amount, "INVOICE");
                Assert.Contains("AMOUNT", refused);
                Assert.Equal("", DbScannerHelper.ValidateCurrentCell("125.50", amount, "INVOICE"));
                // A numeric value can still be refused, as 2000000 is.
                Assert.NotEqual("", DbScannerHelper.ValidateCurrentCell("2000000", amount, "INVOICE"));
            }
            finally
            {
                Environment.SetEnvironmentVariable("DBLOGIN_STORE", store);
                Environment.SetEnvironmentVariable("DBARCHIVE_STORE", null);
            }
        }

        [Fact]
        public void SecureBatch_EncryptsItsImagesWithThePassPhrase_AndOnlyThatPassPhraseGivesThemBack()
        {
            // Checked is the batch state this test secures.
            Batch batch = WriteBatch(BatchState.Checked, "A-200");
            string image = Path.Combine(batch.Path, "P1.TIF");
            // The original bytes are kept to compare after encryption and after decryption.
            byte[] plain = File.ReadAllBytes(image);
            bool cancel = false;
            string err = "";
            // Answer skips message boxes, so a MessageBoxWatcher is in place around each call that
            // may show one.
            using (new TestSupport.MessageBoxWatcher())
            {
                // Queued before the call, since the passphrase dialog runs modally and only the
                // idle handler can fill it in.
                Answer(f => { Type(f, "txtPassPhrase", "open sesame"); Type(f, "txtConfirm", "open sesame"); Type(f, "txtNote", "the usual"); Click(f, "btnOK"); });
                Assert.Equal(1, DbScannerHelper.EncryptBatchProcess(batch, "Secure", 1, ref cancel, ref err));
            }
            Assert.True(DbScannerHelper.BatchEncrypted(batch));
            // The plain image is removed and "~P1.TIF" is left, whose bytes differ from the
            // original.
            Assert.False(File.Exists(image));
            Assert.NotEqual(plain, File.ReadAllBytes(Path.Combine(batch.Path, "~P1.TIF")));
            // Secured, the batch is let go: no lock stays behind.
            LockFile lockFile = new LockFile();
            // The lock is looked up by the program's setting name and the batch name B1.
            Assert.True(lockFile.SetLockBatchId(DbScannerHelper.DbScannerSetting, "B1"));
            Assert.False(lockFile.IsPresent());

            string refused = null;
            using (new TestSupport.MessageBoxWatcher())
            {
                // The first reply gives a wrong passphrase. The second reads the dialog's lblError
                // text, then gives the right passphrase.
                Answer(f => { Type(f, "txtPassPhrase", "guess"); Click(f, "btnOK"); },
                       f => { refused = ((Control)f.GetType().GetField("lblError", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(f)).Text;
                              Type(f, "txtPassPhrase", "open sesame"); Click(f, "btnOK"); });
                Assert.Equal(1, DbScannerHelper.DecryptBatchProcess(batch, ref err));
            }
            Assert.False(string.IsNullOrEmpty(refused));
            Assert.False(DbScannerHelper.BatchEncrypted(batch));
            // Decryption restores the exact original bytes.
            Assert.Equal(plain, File.ReadAllBytes(image));
        }
    }
}
