/*
 * xUnit tests that run the acquisition library on real files under a temporary folder made for
 * each test instance. Pages are drawn with System.Drawing, with a block of noise and optionally a
 * Code 39 barcode written by ZXing, and scan sources are saved as ScanSource.xml in numbered
 * Acquire folders. The tests then call DbImageAcquire, ImageHandler or the Black Ice reader and
 * check the returned pages, the file names and the files on disk. A MessageBoxWatcher around each
 * acquisition asserts that no message box was shown. The static constructor points UIFactory at
 * the en-GB text assembly before any test runs, and the last test drives modal dialogs from a
 * timer-based Driver.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Resources;
using System.Windows.Forms;
using Timer = System.Windows.Forms.Timer;
using DbAcqCommon;
using DbImageViewer;
using Microsoft.Win32;
using TestSupport;
using Xunit;
using ZALBEREN.Globalization;
using ZXing;

namespace DbAcquire.Tests
{
    public class DbAcquireTests : IDisposable
    {
        /// <summary>
        /// A new GUID is drawn per class instance, and xUnit makes one instance per test, so no two
        /// tests share a folder; Dispose deletes it recursively.
        /// </summary>
        private readonly string m_dir = Path.Combine(Path.GetTempPath(), "DbAcquireTests" + Guid.NewGuid().ToString("N"));
        private readonly string m_sources, m_target;
        private readonly DbImageAcquire m_acquire = new DbImageAcquire();

        static DbAcquireTests()
        {
            // UIFactory looks for the texts beside the test runner (Application.StartupPath); they lie beside this
            // assembly, and are loaded from here as a host program loads them from its own folder.
            Assembly texts = Assembly.LoadFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "en-GB", "ZALBEREN.Languages.dll"));
            // Sets UIFactory's private static field by reflection, so renaming that field makes
            // GetField return null and SetValue throw.
            typeof(UIFactory).GetField("resourceManager", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, new ResourceManager("ZALBEREN.Languages.String.en-GB", texts));
        }

        public DbAcquireTests()
        {
            m_sources = Path.Combine(m_dir, "sources");
            m_target = Path.Combine(m_dir, "target");
            // Only the sources folder is made here; the Black Ice test creates m_target itself
            // before writing into it.
            Directory.CreateDirectory(m_sources);
        }

        public void Dispose()
        {
            m_acquire.Dispose();
            // Clears the feeder folder set by the Kofax test so that it does not carry over to
            // later tests in the same process.
            Environment.SetEnvironmentVariable("KOFAX_SCAN_FOLDER", null);
            Directory.Delete(m_dir, true);
        }

        // A page with a block of noise (so that it is never taken for a blank page), and a Code 39 barcode when given.
        private static Bitmap Page(string barcode)
        {
            Bitmap page = new Bitmap(600, 800);
            // Seeded with the width (600), so every page gets the same noise and each run draws
            // identical pages.
            Random random = new Random(page.Width);
            using (Graphics g = Graphics.FromImage(page))
            {
                g.Clear(Color.White);
                // 4000 squares of 2 x 2 fall in x 50..551 and y 400..701, while the barcode drawn
                // at (100, 100) with height 120 ends at y 220, so the two never overlap.
                for (int i = 0; i < 4000; i++)
                    g.FillRectangle(Brushes.Black, 50 + random.Next(500), 400 + random.Next(300), 2, 2);
                if (barcode != null)
                    using (Bitmap bars = new BarcodeWriter { Format = BarcodeFormat.CODE_39, Options = { Width = 400, Height = 120 } }.Write(barcode))
                        g.DrawImage(bars, 100, 100);
            }
            return page;
        }

        private static Bitmap Blank()
        {
            Bitmap page = new Bitmap(600, 800);
            using (Graphics g = Graphics.FromImage(page))
                g.Clear(Color.White);
            return page;
        }

        private void SaveSource(AcqSource source)
        {
            // The folder number is one more than the count already there: the first source goes in
            // Acquire1, and the file import test writes its DbFileImport.xml there on that basis.
            string folder = Path.Combine(m_sources, "Acquire" + (Directory.GetDirectories(m_sources).Length + 1));
            Directory.CreateDirectory(folder);
            string error = "";
            Assert.True(source.SaveXML(Path.Combine(folder, "ScanSource.xml"), ref error), error);
        }

        /// <summary>
        /// Cuts after the last backslash or slash, so names compare alike whichever separator a
        /// path uses; with neither, LastIndexOfAny gives -1 and the whole string is kept.
        /// </summary>
        private static string Name(string path) { return path.Substring(path.LastIndexOfAny(new[] { '\\', '/' }) + 1); }

        [Fact]
        public void ErrorLogFolderThatCannotBeMadeGivesNoLogFile()
        {
            // The fixed DbAcquire temp folder is moved aside under a unique name and a file put in
            // its place so the folder cannot be made; the finally block restores it even when the
            // assertion fails.
            string folder = Path.Combine(Path.GetTempPath(), "DbAcquire"), aside = folder + Guid.NewGuid().ToString("N");
            if (Directory.Exists(folder)) Directory.Move(folder, aside);
            File.WriteAllText(folder, "");
            try { Assert.Null(Globals.GetTempFileName("Error", ".log", "DbAcquire")); }
            finally { File.Delete(folder); if (Directory.Exists(aside)) Directory.Move(aside, folder); }
        }

        [Fact]
        public void FileImportSplitsMultiPageTiffsIntoNumberedPagesAndDropsBlankOnes()
        {
            string inbox = Path.Combine(m_dir, "inbox"), done = Path.Combine(m_dir, "done");
            Directory.CreateDirectory(inbox);
            ImageProcessor join = new ImageProcessor();
            // Three pages with a blank one in the middle, joined through PNG files into one
            // multipage CCITT4 TIFF.
            Bitmap[] pages = { Page(null), Blank(), Page(null) };
            for (int i = 0; i < pages.Length; i++)
            {
                pages[i].Save(Path.Combine(m_dir, i + ".png"), ImageFormat.Png);
                join.FileNames.Add(Path.Combine(m_dir, i + ".png"));
            }
            join.JoinTIFFImages(Path.Combine(m_dir, "batch.tif"), EncoderValue.CompressionCCITT4);
            SaveSource(new AcqSource { Name = "Import", AcquistionType = Types.AcquisitionType.ACQ_FILEIMPORT, FileImportSource = inbox, PostImportSource = done });
            string error = "";
            new FileImportProps { DeleteFrontPageEnabled = true, FrontDeleteThreshold = 1000 }.SaveXML(Path.Combine(m_sources, "Acquire1", "DbFileImport.xml"), ref error);

            List<string> names = new List<string>();
            // The same TIFF is imported twice to show that numbering carries on across imports:
            // each run takes three numbers and the blank page's number is not used by a file,
            // giving PG0001 and PG0003, then PG0004 and PG0006.
            for (int run = 0; run < 2; run++)
            {
                File.Copy(Path.Combine(m_dir, "batch.tif"), Path.Combine(inbox, "batch" + run + ".tif"));
                List<Page> acquired;
                using (MessageBoxWatcher boxes = new MessageBoxWatcher())
                {
                    acquired = m_acquire.ImageAcquire(m_sources, "Import", false, false, false, m_target, false);
                    Assert.Empty(boxes.Shown);
                }
                Assert.Equal(new[] { false, true, false }, acquired.Select(p => p.FrontDiscarded));
                Assert.All(acquired, p => Assert.Equal("batch" + run + ".tif", Name(p.SourceFileName)));
                names.AddRange(acquired.Where(p => !p.FrontDiscarded).Select(p => Name(p.FrontFileName)));
                // After each run the inbox must be empty and the file must sit in the post-import
                // folder under its own name.
                Assert.Empty(Directory.GetFiles(inbox));
                Assert.True(File.Exists(Path.Combine(done, "batch" + run + ".tif")));
            }
            Assert.Equal(new[] { "PG0001.tif", "PG0003.tif", "PG0004.tif", "PG0006.tif" }, names);
            // The files on disk must be exactly the kept pages, so a PG file for a discarded blank
            // page would fail this.
            Assert.Equal(names, Directory.GetFiles(m_target, "PG*").Select(Name).OrderBy(n => n));
        }

        [Fact]
        public void CopyImageFillsTheCallersListWithTheCopiedPages()
        {
            ImageProcessor join = new ImageProcessor();
            for (int i = 0; i < 2; i++)
            {
                using (Bitmap page = Page(null))
                    page.Save(Path.Combine(m_dir, i + ".png"), ImageFormat.Png);
                join.FileNames.Add(Path.Combine(m_dir, i + ".png"));
            }
            join.JoinTIFFImages(Path.Combine(m_dir, "two.tif"), EncoderValue.CompressionCCITT4);
            ImageHandler handler = new ImageHandler();
            // The list starts with a stale entry so that the assertions show CopyImage replaces
            // the caller's list: after the first call it holds only PG0001.png.
            List<string> copied = new List<string> { "stale" };
            using (MessageBoxWatcher boxes = new MessageBoxWatcher())
            {
                Assert.True(handler.CopyImage(Path.Combine(m_dir, "0.png"), m_target, "PG", 1, 0, ref copied));
                Assert.Equal(new[] { "PG0001.png" }, copied.Select(Name));
                // Start number 2 with a two-page TIFF gives PG0002.tif and PG0003.tif, and the
                // list again holds only this call's pages.
                Assert.True(handler.CopyImage(Path.Combine(m_dir, "two.tif"), m_target, "PG", 2, 0, ref copied));
                Assert.Equal(new[] { "PG0002.tif", "PG0003.tif" }, copied.Select(Name));
                Assert.Empty(boxes.Shown);
            }
            // The handler's own FileNames list is expected to stay empty after both copies.
            Assert.Empty(handler.FileNames);
        }

        [Fact]
        public void FileImportTakesTheFolderInNameOrder()
        {
            string inbox = Path.Combine(m_dir, "inbox");
            Directory.CreateDirectory(inbox);
            string[] names = { "p01.tif", "p02.tif", "p03.tif", "p04.tif", "p05.tif", "p06.tif" };
            // Written last name first, the folder lists them in an order of its own.
            using (Bitmap page = Page(null))
                foreach (string name in Enumerable.Reverse(names))
                    page.Save(Path.Combine(inbox, name), ImageFormat.Tiff);
            SaveSource(new AcqSource { Name = "Import", AcquistionType = Types.AcquisitionType.ACQ_FILEIMPORT, FileImportSource = inbox, PostImportSource = Path.Combine(m_dir, "done") });

            List<Page> acquired;
            using (MessageBoxWatcher boxes = new MessageBoxWatcher())
            {
                acquired = m_acquire.ImageAcquire(m_sources, "Import", false, false, false, m_target, false);
                Assert.Empty(boxes.Shown);
            }
            // The names differ only in zero-padded digits, so name order and ordinal order agree.
            Assert.Equal(names, acquired.Select(p => Name(p.SourceFileName)));
        }

        [Fact]
        public void KofaxScannerAcquiresDuplexSheetsWithTheirBarcodes()
        {
            string feeder = Path.Combine(m_dir, "feeder");
            Directory.CreateDirectory(feeder);
            Bitmap[] sheets = { Page("DOC42"), Blank(), Page(null), Page(null) };
            for (int i = 0; i < sheets.Length; i++)
                sheets[i].Save(Path.Combine(feeder, "page" + i + ".png"), ImageFormat.Png);
            // The four images make two duplex sheets: a barcode front with a blank back, then two
            // noise pages.
            Environment.SetEnvironmentVariable("KOFAX_SCAN_FOLDER", feeder);
            // The Kofax runtime is found through the registration of its two controls.
            string runtime = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Kofax.dll");
            foreach (string clsid in new[] { "{84BCAF04-5BB5-11CF-96D7-00AA004A32FB}", "{FACE0300-0008-11CF-AFBE-00AA006B77CB}" })
                using (RegistryKey key = Registry.ClassesRoot.CreateSubKey(@"CLSID\" + clsid + @"\InprocServer32"))
                    key.SetValue("", runtime);
            SaveSource(new AcqSource { Name = "Scanner", AcquistionType = Types.AcquisitionType.ACQ_KOFAX, KofaxChannelName = "Simulated Scanner" });

            List<Page> acquired;
            using (MessageBoxWatcher boxes = new MessageBoxWatcher())
            {
                // This overload returns the sheet count, 2 for the four images.
                Assert.Equal(2, m_acquire.ImageAcquire(m_sources, "Scanner", true, true, false, m_target, false, out acquired));
                Assert.Empty(boxes.Shown);
            }
            // The blank back of the first sheet leaves no file behind its number's place: the
            // second sheet's sides are PG0002 and PG0003.
            Assert.Equal("PG0001.TIF", Name(acquired[0].FrontFileName));
            Assert.True(acquired[0].BackDiscarded);
            Barcode barcode = Assert.Single(acquired[0].FrontBarcodes);
            Assert.Equal("DOC42", barcode.Value);
            Assert.Equal("Code39", barcode.Type);
            // The barcode was drawn at x = 100, so its reported left edge must fall in 90..200,
            // allowing some slack.
            Assert.InRange(barcode.Left, 90, 200);
            Assert.Equal(new[] { "PG0002.TIF", "PG0003.TIF" }, new[] { Name(acquired[1].FrontFileName), Name(acquired[1].BackFileName) });
            Assert.Empty(acquired[1].FrontBarcodes);
            using (Bitmap stored = new Bitmap(Path.Combine(m_target, "PG0002.TIF")))
                Assert.Equal(new Size(600, 800), stored.Size);
        }

        [Fact]
        public void BlackIceReadsTheBarcodeOfAColourPageNamedWithABackslash()
        {
            // Acquired pages are named <target folder>\PG####.<ext>, as in the file import above.
            Directory.CreateDirectory(m_target);
            using (Bitmap page = Page("JPG7"))
                page.Save(Path.Combine(m_target, "PG0001.jpg"), ImageFormat.Jpeg);
            using (BlackIceBarcodes.frmBarcodes reader = new BlackIceBarcodes.frmBarcodes())
            {
                // The path is joined with a backslash even where the platform separator is '/', so
                // the reader has to accept it.
                reader.GetBarcodes(m_target + "\\PG0001.jpg", (int)Types.BIBarcodeType.Code39, 3, 5, 25, 38, 10, 20);
                Assert.Equal(new[] { "JPG7" }, reader.BarValue);
            }
        }

        // Runs the steps one after the other from a Windows Forms timer, which ticks inside modal dialogs (but not
        // inside its own tick): each step is tried on every tick until it returns true.
        private sealed class Driver : IDisposable
        {
            private readonly Queue<Func<bool>> m_steps;
            private readonly Timer m_timer = new Timer { Interval = 50 };

            public Driver(params Func<bool>[] steps)
            {
                m_steps = new Queue<Func<bool>>(steps);
                // A step that returns false stays at the head and is tried again on the next tick;
                // there is no timeout, so the steps wait as long as the dialogs stay open.
                m_timer.Tick += delegate { if (m_steps.Count > 0 && m_steps.Peek()()) m_steps.Dequeue(); };
                m_timer.Start();
            }

            /// <summary>
            /// Steps not yet done; the test expects 0 once ManageSources returns.
            /// </summary>
            public int Left { get { return m_steps.Count; } }

            public void Dispose() { m_timer.Dispose(); }
        }

        private static Form Shown(string formtype)
        {
            // Matches by type name, so the test needs no reference to the form classes, and takes
            // the last visible one listed.
            return Application.OpenForms.Cast<Form>().LastOrDefault(f => f.GetType().Name == formtype && f.Visible);
        }

        /// <summary>
        /// Searches nested controls too; a name that matches nothing throws, as index 0 of an empty
        /// array is out of range.
        /// </summary>
        private static T Find<T>(Form form, string name) where T : Control { return (T)form.Controls.Find(name, true)[0]; }

        private static Func<bool> Click(string formtype, string button, Func<Form, bool> ready = null)
        {
            return delegate
            {
                Form form = Shown(formtype);
                // The step waits until the form exists, its ready check holds and the button can
                // take focus, which needs it visible and enabled.
                if (form == null || (ready != null && !ready(form)) || !Find<Button>(form, button).CanSelect)
                    return false;
                // Posted, so that a dialog the click opens does not run inside this tick.
                form.BeginInvoke(new Action(Find<Button>(form, button).PerformClick));
                return true;
            };
        }

        private static bool SelectSource(ListView sources, string name)
        {
            ListViewItem item = sources.Items.Cast<ListViewItem>().FirstOrDefault(i => i.Text == name);
            if (item != null)
                item.Selected = true;
            // The item is selected on each try, but the step is ready only once the list holds
            // exactly two sources, that is after the copy.
            return item != null && sources.Items.Count == 2;
        }

        [Fact]
        public void SourcesAreCreatedCopiedAndDeletedInTheSourcesManager()
        {
            Func<bool> confirm = delegate
            {
                Form box = Shown("MessageBoxForm");
                // Ampersands are removed because the button text may carry a mnemonic marker such
                // as &Yes.
                Button yes = box == null ? null : box.Controls.OfType<Button>().FirstOrDefault(b => b.Text.Replace("&", "") == "Yes");
                if (yes != null)
                    box.BeginInvoke(new Action(yes.PerformClick));
                return yes != null;
            };
            List<string> afterCopy = null;
            // The timer must run before ManageSources, which shows the dialogs modally: accept the
            // new source, copy it, accept the copy named (2), record the names, delete (1) and
            // confirm, then close once one source remains.
            using (Driver driver = new Driver(
                // An empty sources folder opens the new source dialog at once, with a generated name.
                Click("frmdbacScanSourceConfig", "cmdOK", f => Find<TextBox>(f, "txtName").Text == "File Import Source(1)"),
                Click("frmdbacScanSourcesConfig", "btnCopy", f => Find<ListView>(f, "lvSources").Items.Count == 1),
                Click("frmdbacScanSourceCopy", "btnOK", f => Find<TextBox>(f, "txtName").Text == "File Import Source(2)"),
                delegate { afterCopy = m_acquire.GetSources(m_sources); return true; },
                Click("frmdbacScanSourcesConfig", "btnDelete", f => SelectSource(Find<ListView>(f, "lvSources"), "File Import Source(1)")),
                confirm,
                Click("frmdbacScanSourcesConfig", "btnClose", f => Find<ListView>(f, "lvSources").Items.Count == 1)))
            {
                m_acquire.ManageSources(m_sources, false);
                Assert.Equal(0, driver.Left);
            }
            // Taken between the copy and the delete, so both names must be listed; the order is
            // not checked.
            Assert.Equal(new[] { "File Import Source(1)", "File Import Source(2)" }, afterCopy.OrderBy(n => n));
            Assert.Equal(new[] { "File Import Source(2)" }, m_acquire.GetSources(m_sources));
            // The one folder left must hold a DbFileImport.xml, which this test never writes
            // itself.
            Assert.True(File.Exists(Path.Combine(Assert.Single(Directory.GetDirectories(m_sources)), "DbFileImport.xml")));
        }
    }
}
