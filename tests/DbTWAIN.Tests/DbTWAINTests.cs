/*
 * Runs the TWAIN acquisition form against a scanner that takes its sheets from a feeder folder,
 * named by TWAINLIB_SCANNER_DIR. Each test writes barcode pages into that folder, and Acquire
 * shows the form modally with automatic acquisition. Acquire gathers one record per PageEnd2 event
 * and any message boxes, then the tests check the file names, formats, blank-back dropping and
 * barcode results. Two tests call the barcode readers directly on a saved page file instead. Every
 * test gets its own temporary folder, which Dispose deletes after clearing the variable.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using DbAcqCommon;
using TestSupport;
using Xunit;
using ZXing;

namespace DbTWAIN.Tests
{
    public class DbTWAINTests : IDisposable
    {
        /// <summary>
        /// A GUID in the name keeps the folders of separate test instances apart.
        /// </summary>
        private readonly string m_dir = Path.Combine(Path.GetTempPath(), "DbTWAINTests" + Guid.NewGuid().ToString("N"));
        private readonly string m_feeder, m_target;

        public DbTWAINTests()
        {
            m_feeder = Path.Combine(m_dir, "feeder");
            m_target = Path.Combine(m_dir, "target");
            Directory.CreateDirectory(m_feeder);
            Directory.CreateDirectory(m_target);
            // The scanner reads its sheets from this folder, so it must be set before any
            // acquisition starts.
            Environment.SetEnvironmentVariable("TWAINLIB_SCANNER_DIR", m_feeder);
        }

        public void Dispose()
        {
            Environment.SetEnvironmentVariable("TWAINLIB_SCANNER_DIR", null);
            Directory.Delete(m_dir, true);
        }

        // A white page with a barcode of the given format at (200, 150), 600 by 150 pixels; left is
        // where its first bar starts.
        private static Bitmap BarcodePage(BarcodeFormat format, string value)
        {
            int left;
            return BarcodePage(format, value, out left);
        }

        /// <summary>
        /// The page is 1000 by 700 pixels at 200 dpi, so a 600 by 150 barcode drawn at (200, 150)
        /// fits inside it.
        /// </summary>
        private static Bitmap BarcodePage(BarcodeFormat format, string value, out int left)
        {
            Bitmap page = new Bitmap(1000, 700, PixelFormat.Format24bppRgb);
            page.SetResolution(200, 200);
            BarcodeWriter writer = new BarcodeWriter { Format = format, Options = { Width = 600, Height = 150, PureBarcode = true, Margin = 0 } };
            using (Bitmap barcode = writer.Write(value))
            using (Graphics g = Graphics.FromImage(page))
            {
                // Scans the middle row (y = 75) of the barcode image for the first pixel whose red
                // value is 128 or less, which is the first dark bar. With Margin = 0 that is
                // usually x = 0, which gives left = 200 after the page offset below.
                for (left = 0; barcode.GetPixel(left, 75).R > 128; left++) { }
                left += 200;
                // A new Bitmap starts out transparent black, so the page is cleared to white
                // before the barcode goes on it.
                g.Clear(Color.White);
                g.DrawImageUnscaled(barcode, 200, 150);
            }
            return page;
        }

        /// <summary>
        /// One PageEnd2 report. File is "" for a deleted page, and the three lists hold the barcode
        /// values, types and left edges found on that page.
        /// </summary>
        private class Acquired { public string File; public bool Back, Deleted; public List<string> Values, Types; public List<int> Lefts; }

        // Runs frmTWAIN as the acquiring component does, collecting what PageEnd2 reports.
        private List<Acquired> Acquire(bool duplex, bool singlepage, Types.twnPixelType pixeltype, List<KeyValuePair<string, string>> boxes)
        {
            var pages = new List<Acquired>();
            var form = new frmTWAIN();
            // The form gets the temporary folder with a trailing separator, while the target
            // folder below gets a backslash.
            form.AcqSource = new AcqSource { Folder = m_dir + Path.DirectorySeparatorChar };
            form.TWAINProps = new TWAINProps { DeviceDriverName = TwainLib.Twain.SourceName, PixelType = pixeltype, DefaultResolution = true };
            form.BIBarcodeProps = new BIBarcodeProps { BarcodeType = (int)(Types.BIBarcodeType.Code128 | Types.BIBarcodeType.Code39) };
            form.Duplex = duplex;
            form.SinglePage = singlepage;
            form.TargetFolder = m_target + "\\";
            // Page numbering starts at 5, so the first saved page is PG0005 and the sheet that
            // follows is numbered PG0007 in duplex mode.
            form.IndexStart = 5;
            form.WindowState = FormWindowState.Minimized;
            form.AutoExecute = frmTWAIN.AutoExecuteType.AUTO_ACQUIRE;
            // The found-barcode lists are copied when each event fires, so each record keeps that
            // page's results however the form changes the lists later.
            form.PageEnd2 += (file, back, deleted) => pages.Add(new Acquired { File = file, Back = back, Deleted = deleted,
                Values = new List<string>(form.BIFoundBarValue), Types = new List<string>(form.BIFoundBarType), Lefts = new List<int>(form.BIFoundBarLeft) });
            // A 60-second timer closes the form if the acquisition never ends, so ShowDialog
            // cannot hang the test run.
            var stop = new Timer { Interval = 60000 };
            stop.Tick += (s, e) => { stop.Stop(); form.Close(); };
            stop.Start();
            // Every message box shown while the dialog runs is recorded and returned through
            // boxes, which lets the tests assert that none appeared.
            using (var watcher = new MessageBoxWatcher())
            {
                form.ShowDialog();
                boxes.AddRange(watcher.Shown);
            }
            stop.Dispose();
            return pages;
        }

        [Fact]
        public void DuplexAcquisitionSavesNumberedPagesReadsBarcodesAndDropsBlankBacks()
        {
            using (Bitmap sheet = BarcodePage(BarcodeFormat.CODE_128, "ACQ-0001")) sheet.Save(Path.Combine(m_feeder, "sheet1.png"), ImageFormat.Png);
            using (Bitmap sheet = BarcodePage(BarcodeFormat.CODE_39, "BATCH42")) sheet.Save(Path.Combine(m_feeder, "sheet2.png"), ImageFormat.Png);

            var boxes = new List<KeyValuePair<string, string>>();
            // Two sheets scanned duplex in black and white give four reports, each front followed
            // by its blank back.
            List<Acquired> pages = Acquire(true, false, Types.twnPixelType.BW, boxes);

            Assert.Empty(boxes);
            Assert.Equal(4, pages.Count);
            Assert.Equal(new[] { false, true, false, true }, pages.ConvertAll(p => p.Back).ToArray());
            // The back of the first sheet takes number 6 even though it is dropped, so the second
            // front is PG0007.
            Assert.EndsWith("PG0005.TIF", pages[0].File);
            Assert.EndsWith("PG0007.TIF", pages[2].File);
            Assert.True(File.Exists(pages[0].File) && File.Exists(pages[2].File));
            // The white backs fall under the 2500-byte threshold: reported deleted, with no file.
            Assert.True(pages[1].Deleted && pages[3].Deleted);
            Assert.Equal("", pages[1].File);
            Assert.False(File.Exists(Path.Combine(m_target, "PG0006.TIF")));
            Assert.Equal(new[] { "ACQ-0001" }, pages[0].Values.ToArray());
            Assert.Equal(new[] { "CODE128" }, pages[0].Types.ToArray());
            // The barcode is drawn at x = 200, and the reported left edge must fall within 100
            // pixels of it.
            Assert.InRange(pages[0].Lefts[0], 100, 300);
            Assert.Equal(new[] { "BATCH42" }, pages[2].Values.ToArray());
            Assert.Equal(new[] { "CODE39" }, pages[2].Types.ToArray());
        }

        [Fact]
        public void TheFormThatStartsAnAcquisitionIsEnabledAgainAfterIt()
        {
            using (Bitmap sheet = BarcodePage(BarcodeFormat.CODE_128, "ONE")) sheet.Save(Path.Combine(m_feeder, "a.png"), ImageFormat.Png);
            using (Form owner = new Form())
            {
                owner.Show();
                // The acquisition runs while another form is shown; the modal dialog disables that
                // form, and it must be enabled again afterwards.
                Acquire(false, true, Types.twnPixelType.BW, new List<KeyValuePair<string, string>>());
                Assert.True(owner.Enabled);
            }
        }

        [Fact]
        public void SimplexSinglePageInColourGivesOneJpegPage()
        {
            using (Bitmap sheet = BarcodePage(BarcodeFormat.CODE_128, "ONE")) sheet.Save(Path.Combine(m_feeder, "a.png"), ImageFormat.Png);
            using (Bitmap sheet = BarcodePage(BarcodeFormat.CODE_128, "TWO")) sheet.Save(Path.Combine(m_feeder, "b.png"), ImageFormat.Png);

            var boxes = new List<KeyValuePair<string, string>>();
            // With SinglePage set only the first of the two sheets is taken, and colour pages are
            // saved as JPEG instead of TIFF.
            List<Acquired> pages = Acquire(false, true, Types.twnPixelType.RGB, boxes);

            Assert.Single(pages);
            Assert.EndsWith("PG0005.JPG", pages[0].File);
            Assert.True(File.Exists(pages[0].File));
            Assert.False(pages[0].Back || pages[0].Deleted);
            Assert.Equal(new[] { "ONE" }, pages[0].Values.ToArray());
        }

        [Fact]
        public void ASheetWithoutAResolutionIsScannedAtTheScannersDefault()
        {
            // A TIFF without a resolution tag and a PNG without a pHYs chunk (read as 96 dpi, not real),
            // as libgdiplus writes a bitmap of its own.
            using (Bitmap sheet = BarcodePage(BarcodeFormat.CODE_128, "NO-DPI"))
            using (Bitmap bare = new Bitmap(sheet.Width, sheet.Height))
            {
                // The copy is drawn into a bitmap created without SetResolution, so the saved
                // files carry no resolution of their own.
                using (Graphics g = Graphics.FromImage(bare))
                    g.DrawImage(sheet, new Rectangle(0, 0, sheet.Width, sheet.Height));
                bare.Save(Path.Combine(m_feeder, "sheet1.tif"), ImageFormat.Tiff);
                bare.Save(Path.Combine(m_feeder, "sheet2.png"), ImageFormat.Png);
            }

            var boxes = new List<KeyValuePair<string, string>>();
            // Both files must come out at 200 dpi, the resolution the form asks for when
            // DefaultResolution is set.
            List<Acquired> pages = Acquire(false, false, Types.twnPixelType.BW, boxes);

            Assert.Empty(boxes);
            Assert.Equal(2, pages.Count);
            foreach (Acquired page in pages)
            {
                Assert.Equal(new[] { "NO-DPI" }, page.Values.ToArray());
                using (Stream file = File.OpenRead(page.File))
                using (Image scanned = Image.FromStream(file))
                    Assert.Equal(200, scanned.HorizontalResolution);
            }
        }

        [Fact]
        public void EmptyFeederEndsTheAcquisitionWithoutPages()
        {
            var boxes = new List<KeyValuePair<string, string>>();
            // With no sheets in the feeder no PageEnd2 report arrives and nothing is written to
            // the target folder.
            Assert.Empty(Acquire(false, false, Types.twnPixelType.BW, boxes));
            Assert.Empty(Directory.GetFiles(m_target));
        }

        [Fact]
        public void BlackIceReadsTheBarcodesOfTheWantedTypesFromAPageFile()
        {
            string tif = Path.Combine(m_dir, "page.tif"), jpg = Path.Combine(m_dir, "page.jpg");
            int left;
            using (Bitmap page = BarcodePage(BarcodeFormat.CODE_39, "INV-7731", out left))
            {
                ImageHandler.SaveTIFF(page, tif, EncoderValue.CompressionCCITT4);
                ImageHandler.SaveJPEG(page, jpg, 90);
            }
            var barcodes = new BlackIceBarcodes.frmBarcodes();
            foreach (string file in new[] { tif, jpg })
            {
                // The page is read once as a CCITT Group 4 TIFF and once as a quality-90 JPEG,
                // with the Code 39 mask and the same further arguments each time.
                barcodes.GetBarcodes(file, (int)Types.BIBarcodeType.Code39, 3, 5, 25, 38, 10, 20);
                Assert.Equal(new[] { "INV-7731" }, barcodes.BarValue.ToArray());
                Assert.Equal(new[] { "CODE39" }, barcodes.BarType.ToArray());
                // The region found is the barcode widened by at least 10% of its length.
                Assert.InRange(barcodes.BarLeft[0], left - 80, left - 20);
                // The top edge may sit up to 80 pixels above the barcode's top at y = 150 and no
                // lower than its bottom at y = 300.
                Assert.InRange(barcodes.BarTop[0], 150 - 80, 300);
            }
            // A Code 128 mask leaves the Code 39 barcode out; the colour copy's bitmap is removed.
            barcodes.GetBarcodes(tif, (int)Types.BIBarcodeType.Code128, 3, 5, 25, 38, 10, 20);
            Assert.Empty(barcodes.BarValue);
            // A JPEG page is read through a bitmap file saved next to it with ".bmp" appended, and
            // that bitmap must be gone after the call.
            Assert.False(File.Exists(jpg + ".bmp"));
        }

        [Fact]
        public void OcrEngineReadsTheBarcodesOfTheWantedTypesFromAPageFile()
        {
            string tif = Path.Combine(m_dir, "page.tif");
            int left;
            using (Bitmap page = BarcodePage(BarcodeFormat.CODE_128, "DOC 55", out left))
                ImageHandler.SaveTIFF(page, tif, EncoderValue.CompressionCCITT4);
            var engine = new AbFrEngine { EngineDir = Path.Combine(m_dir, "missing") };
            // LoadEngine returns false when the engine folder does not exist.
            Assert.False(engine.LoadEngine());

            // The engine stand-in refuses every serial: the job begins behind that check, with the
            // engine object a licensed GetEngineObject hands out.
            engine.EngineDir = m_dir;
            Assert.False(engine.LoadEngine());
            // The private engine field is filled through reflection with an Engine object made by
            // its non-public constructor, so ExtractBarcodes can run after LoadEngine has returned
            // false.
            typeof(AbFrEngine).GetField("engine", BindingFlags.NonPublic | BindingFlags.Instance)
                .SetValue(engine, Activator.CreateInstance(typeof(FREngine.Engine), true));
            var values = new List<string>(); var types = new List<string>(); var lefts = new List<int>(); var tops = new List<int>();
            // The mask combines Code 128 and EAN-13, and only the Code 128 barcode is on the page.
            engine.BarcodeType = (int)(Types.AbbyyFRBarcodeType.BT_Code128 | Types.AbbyyFRBarcodeType.BT_EAN13);
            Assert.True(engine.ExtractBarcodes(tif, ref values, ref types, ref lefts, ref tops));
            Assert.Equal(new[] { "DOC 55" }, values.ToArray());
            Assert.Equal(new[] { "Code 128" }, types.ToArray());
            // This engine reports type names such as "Code 128", while the BlackIce reader reports
            // "CODE128", and here the left edge may sit at most 40 pixels right of the first bar.
            Assert.InRange(lefts[0], left, left + 40);

            engine.BarcodeType = (int)Types.AbbyyFRBarcodeType.BT_Code39;
            // The same lists are passed again, and values must be empty afterwards, so each call
            // resets the lists rather than adding to what they held.
            Assert.True(engine.ExtractBarcodes(tif, ref values, ref types, ref lefts, ref tops));
            Assert.Empty(values);
            engine.UnloadEngine();
        }
    }
}
