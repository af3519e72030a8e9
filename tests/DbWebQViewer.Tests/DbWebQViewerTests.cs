/*
 * Puts a two-page invoice into a fresh archive and starts a DbWebQ server in the test process on a
 * loopback port. The viewer is opened through its example host with the arguments a DbWebQ page
 * would give. Every test works against the same deposited document and signed-in session, and each
 * of its five stores has its own environment variable pointing under a per-instance temporary
 * root. The tests drive the viewer's private handlers by reflection and check paging, annotations,
 * mail, fax and printing through the files and stores they write. Message boxes are watched and
 * must not appear.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using BitMiracle.LibTiff.Classic;
using DbCSArchive;
using DbWebQViewer;
using TestSupport;
using Xunit;

namespace DbWebQViewer.Tests
{
    /// <summary>
    /// The viewer in its example host against the DbWebQ server stand-in hosted in the test on a
    /// loopback port, with a two-page invoice deposited in a fresh archive, sign-in store, server
    /// store and mail drop.
    /// </summary>
    public class DbWebQViewerTests : IDisposable
    {
        /// <summary>
        /// Spreads concurrent test processes over even ports from 33100 to 33898; a process with id
        /// 1234 gives 1234 % 400 = 34 and so port 33168.
        /// </summary>
        private static readonly int s_port = 33100 + (System.Diagnostics.Process.GetCurrentProcess().Id % 400) * 2;
        private readonly string m_root = Path.Combine(Path.GetTempPath(), "DbWebQViewerTests" + Guid.NewGuid().ToString("N"));
        private readonly DbWebQ.Server m_server = new DbWebQ.Server(s_port);
        private readonly string m_sid;
        private readonly int m_blob;

        public DbWebQViewerTests()
        {
            // Every store the archive, sign-in, server, mail and fax parts use is pointed under
            // the test root before any of them is touched.
            foreach (string store in new[] { "DBLOGIN_STORE", "DBARCHIVE_STORE", "DBWEBQ_STORE", "DBMAPI_MAILDROP", "DBCSFAX_STORE" })
                Environment.SetEnvironmentVariable(store, Path.Combine(m_root, store));
            Directory.CreateDirectory(m_root);
            // The file list passed to the archive is the .dl file's path followed by each page
            // path, each on a new line.
            string list = "";
            // A list file whose header line is "DL" and which names the two page files.
            File.WriteAllText(Path.Combine(m_root, "inv.dl"), "\"DL\"\r\n\"p1.tif\",0,\"\",0\r\n\"p2.tif\",0,\"\",0\r\n");
            for (int i = 1; i <= 2; i++)
            {
                // Page i is (400 + 100 * i) pixels wide, so page 1 is 500 and page 2 is 600 wide;
                // the paging test tells them apart by that.
                using (Bitmap page = new Bitmap(400 + 100 * i, 600))
                {
                    using (Graphics g = Graphics.FromImage(page))
                        g.Clear(Color.White);
                    page.Save(Path.Combine(m_root, "p" + i + ".tif"), ImageFormat.Tiff);
                }
                list += "\n" + Path.Combine(m_root, "p" + i + ".tif");
            }
            File.WriteAllText(Path.Combine(m_root, "inv.tag"), "INVOICE\nINVOICE_NO:INV-7\nSUPPLIER:Acme Ltd\nINVOICE_DATE:01/02/2024\nAMOUNT:99.50\n");
            // Deposits the document through the archive client on localhost port 4000 and keeps
            // the BLOB number it is given for every test.
            int connection = ArchiveClient.DbCSConnect("localhost", 4000), reason = 0, blob = 0;
            Assert.NotEqual(0, ArchiveClient.DbCSLogon(connection, "admin", "admin", ref reason));
            Assert.Equal(0, ArchiveClient.UniversalAddCompoundDocument(connection, Path.Combine(m_root, "inv.tag"), Path.Combine(m_root, "inv.dl") + list, "", 255, "test", ref blob));
            ArchiveClient.DbCSDisconnect(connection);
            m_blob = blob;
            // The session id is taken before the server starts, and every URL the viewer is given
            // carries it.
            m_sid = DbWebQ.Server.Logon("admin", "admin");
            m_server.Start();
        }

        public void Dispose()
        {
            // The server is stopped before the stores are cleared and deleted.
            m_server.Stop();
            foreach (string store in new[] { "DBLOGIN_STORE", "DBARCHIVE_STORE", "DBWEBQ_STORE", "DBMAPI_MAILDROP", "DBCSFAX_STORE" })
                Environment.SetEnvironmentVariable(store, null);
            Directory.Delete(m_root, true);
        }

        /// <summary>The example host with the arguments a DbWebQ page gives for the invoice, shown and loaded.</summary>
        private Form Show()
        {
            // The type value is 255 with the high bit set, cast without overflow checks to int:
            // 0x800000FF gives -2147483393.
            return Show(m_blob, "BLOBTypeValue=" + unchecked((int)(255u | 0x80000000u)));
        }

        /// <summary>The example host with the arguments a DbWebQ page gives for a document of the given type, shown and loaded.</summary>
        private Form Show(int blob, params string[] type)
        {
            // The tags, permissions and links URLs differ only in their DbQCMD command.
            string url = "http://127.0.0.1:" + s_port, alias = "/dbwebq", query = url + alias + "?SID=" + m_sid + "&BLOB=" + blob + "&DbQCMD=";
            Form host = DbWebQViewerHost.Program.CreateHost(new[] { "DbWebQHostURL=" + url, "DbWebQURL=" + alias, "SIDValue=" + m_sid, "DocIdValue=INVOICE",
                "BLOBValue=" + blob, "TagsFileName=" + query + "GETTAGS", "PermsFileName=" + query + "GETPERMS", "LinksFileName=" + query + "GETLINKS" }.Concat(type).ToArray());
            host.Show();
            // Lets queued window messages run so the viewer has loaded its document before the
            // caller looks at it.
            Application.DoEvents();
            return host;
        }

        private static object Field(Form host, string name)
        {
            // The viewer control is taken to be the host's first control, and its private fields
            // are read by name.
            return typeof(uctlViewer).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(host.Controls[0]);
        }

        private static void Call(Form host, string name, params object[] args)
        {
            // Calls a private viewer method by name, so event handlers can be run without
            // clicking.
            typeof(uctlViewer).GetMethod(name, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(host.Controls[0], args);
        }

        [Fact]
        public void ViewsTheTwoPagesOfADepositedDocument()
        {
            using (MessageBoxWatcher boxes = new MessageBoxWatcher())
            using (Form host = Show())
            {
                DbImageViewer.uctlImageViewer front = (DbImageViewer.uctlImageViewer)Field(host, "dbBlobDisplay1");
                // The first page is shown first, and page positions count from 1.
                Assert.Equal(2, Field(host, "m_numsides"));
                Assert.Equal(500, front.ImageWidth);
                Call(host, "tbbtnNext_Click", null, EventArgs.Empty);
                Assert.Equal(2, Field(host, "m_pagepos"));
                Assert.Equal(600, ((DbImageViewer.uctlImageViewer)Field(host, "dbBlobDisplay1")).ImageWidth);
                Call(host, "tbbtnFirst_Click", null, EventArgs.Empty);
                Assert.Equal(1, Field(host, "m_pagepos"));
                Assert.Empty(boxes.Shown);
            }
        }

        [Fact]
        public void AnnotationsAreSavedOnTheServerAndDeletedThere()
        {
            using (MessageBoxWatcher boxes = new MessageBoxWatcher())
            {
                using (Form host = Show())
                    Call(host, "dbBlobDisplay1_AnnotationCreated", new DbImageViewer.Annotation { Left = 10, Top = 20, Width = 50, Height = 30, Text = "Checked\nby me" }, 0);
                using (Form host = Show())
                {
                    IList annotations = ((DocumentAnnotations)Field(host, "m_annotations")).Annotations;
                    DocumentAnnotation saved = Assert.IsType<DocumentAnnotation>(Assert.Single(annotations));
                    Assert.Equal("Checked\nby me", saved.GraphicalData.Text);
                    // A new annotation is stored against page 1, and its user data is the
                    // signed-in user's name.
                    Assert.Equal(1, saved.PageIdx);
                    Assert.Equal("admin", saved.GraphicalData.UserData);
                    Call(host, "Viewer_AnnotationDeleted", saved.GraphicalData, 0);
                }
                using (Form host = Show())
                    Assert.Empty(((DocumentAnnotations)Field(host, "m_annotations")).Annotations);
                Assert.Empty(boxes.Shown);
            }
        }

        [Fact]
        public void ANewAnnotationIsSavedWhileADeletionWithoutItsRightStaysUnsent()
        {
            Directory.CreateDirectory(Path.Combine(m_root, "DBWEBQ_STORE"));
            File.WriteAllText(Path.Combine(m_root, "DBWEBQ_STORE", "permissions.txt"), "*=6112"); // all but delete (2048)
            using (Form host = Show())
                Call(host, "dbBlobDisplay1_AnnotationCreated", new DbImageViewer.Annotation { Text = "A" }, 0);
            using (Form host = Show())
            {
                Call(host, "Viewer_AnnotationDeleted", ((DocumentAnnotation)((DocumentAnnotations)Field(host, "m_annotations")).Annotations[0]).GraphicalData, 0);
                Call(host, "dbBlobDisplay1_AnnotationCreated", new DbImageViewer.Annotation { Text = "B" }, 0);
                // The deletion is not sent and the annotation it named stays in the list, so A and
                // B are both present.
                Assert.Equal(2, ((DocumentAnnotations)Field(host, "m_annotations")).Annotations.Count);
            }
            // A fresh load from the server still finds A and B, so the deletion never reached the
            // server.
            using (Form host = Show())
                Assert.Equal(2, ((DocumentAnnotations)Field(host, "m_annotations")).Annotations.Count);
        }

        [Fact]
        public void ReadsUtf8TextWhoseCharacterStraddlesTwoReads()
        {
            // The two-byte UTF-8 é sits at byte offsets 2047 and 2048, so a 2048-byte read ends
            // between its two bytes and must not break it.
            string text = new string('a', 2047) + "\u00e9";
            using (uctlViewer viewer = new uctlViewer())
                Assert.Equal(text, typeof(uctlViewer).GetMethod("ReadURLStream", BindingFlags.NonPublic | BindingFlags.Instance)
                    .Invoke(viewer, new object[] { new MemoryStream(System.Text.Encoding.UTF8.GetBytes(text)), "", "UTF-8" }));
        }

        [Fact]
        public void EmailsTheDocumentToTheMailDropWithItsPagesAttached()
        {
            using (MessageBoxWatcher boxes = new MessageBoxWatcher())
            using (Form host = Show())
            {
                // Mailing writes one .eml message into the mail drop folder.
                Call(host, "tbbtnMailSplit_Click", null, EventArgs.Empty);
                Assert.Empty(boxes.Shown);
            }
            string mail = File.ReadAllText(Assert.Single(Directory.GetFiles(Environment.GetEnvironmentVariable("DBMAPI_MAILDROP"), "*.eml")));
            Assert.Contains("Subject: DbArchive Request :- Document ID" + m_blob, mail);
            // The attachment body is the base64 text after the filename header and its blank line,
            // and it must decode to a TIFF holding both pages.
            Match attachment = Regex.Match(mail, "filename=\"" + m_blob + ".tif\"\r\n\r\n([A-Za-z0-9+/=\r\n]+)");
            Assert.True(attachment.Success);
            using (Image pages = Image.FromStream(new MemoryStream(Convert.FromBase64String(attachment.Groups[1].Value))))
                Assert.Equal(2, pages.GetFrameCount(FrameDimension.Page));
        }

        [Fact]
        public void FaxesTheDocumentOnTheClientThroughARequestFileForTheFaxClient()
        {
            // The fax client path is read from this registry key; it is set to /bin/true so the
            // fax client succeeds without doing anything, and it is cleared again in finally.
            const string general = @"HKEY_CURRENT_USER\SOFTWARE\VB and VBA Program Settings\dbclient\general";
            Microsoft.Win32.Registry.SetValue(general, "fax_executable_path", "/bin/true");
            try
            {
                using (MessageBoxWatcher boxes = new MessageBoxWatcher())
                using (Form host = Show())
                {
                    Call(host, "tbbtnFaxSplit_Click", null, EventArgs.Empty);
                    Assert.Empty(boxes.Shown);
                }
            }
            finally
            {
                Microsoft.Win32.Registry.SetValue(general, "fax_executable_path", "");
            }
            // The request file for the fax client is written under the temporary folder at
            // DbWebQ/<blob>/req.tmp.
            string[] request = File.ReadAllLines(Path.Combine(Path.GetTempPath(), "DbWebQ", m_blob.ToString(), "req.tmp"));
            // The third line holds the subject with an "a" in front of it.
            Assert.Equal("aDbArchive Request :- Document ID" + m_blob, request[2]);
            // The one line starting with "+" names the attachment, and its backslashes become
            // slashes so the path opens on Unix.
            string attachment = Assert.Single(request, line => line.StartsWith("+")).Substring(1).Replace('\\', '/');
            using (Image pages = Image.FromFile(attachment))
                Assert.Equal(2, pages.GetFrameCount(FrameDimension.Page));
        }

        [Fact]
        public void FaxesAScannedGroup4DocumentOnTheClient()
        {
            // Three scanned pages as `convert page*.png -monochrome -compress Group4` writes them: each one
            // bitonal CCITT Group 4 strip with a white point, which libgdiplus cannot write back.
            string tiff = Path.Combine(m_root, "scan.tif");
            // The pages are written with LibTiff because System.Drawing cannot write these tags;
            // each is 600 by 800 pixels, one bit per sample, one strip and its own directory.
            using (Tiff scan = Tiff.Open(tiff, "w"))
                for (int page = 0; page < 3; page++)
                {
                    scan.SetField(TiffTag.IMAGEWIDTH, 600);
                    scan.SetField(TiffTag.IMAGELENGTH, 800);
                    scan.SetField(TiffTag.BITSPERSAMPLE, 1);
                    scan.SetField(TiffTag.SAMPLESPERPIXEL, 1);
                    scan.SetField(TiffTag.PHOTOMETRIC, Photometric.MINISWHITE);
                    scan.SetField(TiffTag.COMPRESSION, Compression.CCITTFAX4);
                    scan.SetField(TiffTag.ROWSPERSTRIP, 800);
                    scan.SetField(TiffTag.WHITEPOINT, new float[] { 0.3127f, 0.329f });
                    // Each row is 75 bytes, holding 600 one-bit pixels.
                    for (int y = 0; y < 800; y++)
                        scan.WriteScanline(new byte[75], y);
                    scan.WriteDirectory();
                }
            int connection = ArchiveClient.DbCSConnect("localhost", 4000), reason = 0, blob = 0;
            Assert.NotEqual(0, ArchiveClient.DbCSLogon(connection, "admin", "admin", ref reason));
            // This document is deposited as a single document with type 2, and the viewer is shown
            // with that type and with three sides allowed.
            Assert.Equal(0, ArchiveClient.UniversalAddSingleDocument(connection, Path.Combine(m_root, "inv.tag"), tiff, "", 2, "test", ref blob));
            ArchiveClient.DbCSDisconnect(connection);
            const string general = @"HKEY_CURRENT_USER\SOFTWARE\VB and VBA Program Settings\dbclient\general";
            Microsoft.Win32.Registry.SetValue(general, "fax_executable_path", "/bin/true");
            try
            {
                using (MessageBoxWatcher boxes = new MessageBoxWatcher())
                using (Form host = Show(blob, "BLOBTypeValue=2", "MaxNumSides=3"))
                {
                    Call(host, "tbbtnFaxSplit_Click", null, EventArgs.Empty);
                    Assert.Empty(boxes.Shown);
                }
            }
            finally
            {
                Microsoft.Win32.Registry.SetValue(general, "fax_executable_path", "");
            }
            string[] request = File.ReadAllLines(Path.Combine(Path.GetTempPath(), "DbWebQ", blob.ToString(), "req.tmp"));
            string attachment = Assert.Single(request, line => line.StartsWith("+")).Substring(1).Replace('\\', '/');
            // Every page stays 1-bit Group 4, so the fax is about as small as the scan.
            using (Tiff fax = Tiff.Open(attachment, "r"))
            {
                Assert.Equal(3, fax.NumberOfDirectories());
                for (short page = 0; page < 3; page++)
                {
                    fax.SetDirectory(page);
                    Assert.Equal(Compression.CCITTFAX4, (Compression)fax.GetField(TiffTag.COMPRESSION)[0].ToInt());
                    Assert.Equal(1, fax.GetField(TiffTag.BITSPERSAMPLE)[0].ToInt());
                }
            }
            // The fax file must stay under twice the size of the scan, which fails if the pages
            // were widened to more bits.
            Assert.True(new FileInfo(attachment).Length < 2 * new FileInfo(tiff).Length);
        }

        [Fact]
        public void FaxesTheDocumentOnTheServerWithTheCompanyAndSubjectAsTyped()
        {
            // Runs on every idle turn of the message loop; once the fax dialog is visible it fills
            // in its fields and presses its accept button, so the modal dialog closes without user
            // input.
            EventHandler fill = delegate
            {
                foreach (Form form in Application.OpenForms)
                    if (form is frmFax && form.Visible)
                    {
                        frmFax dialog = (frmFax)form;
                        dialog.FaxName = "Ann Lee";
                        dialog.FaxNumber = "555 0101";
                        dialog.Company = "Smith & Sons";
                        dialog.Subject = "Q1 & Q2 invoices";
                        ((Button)dialog.AcceptButton).PerformClick();
                        return;
                    }
            };
            // The handler is added before the dialog can open and removed in finally, so later
            // tests do not get a dialog filled in for them.
            Application.Idle += fill;
            try
            {
                using (MessageBoxWatcher boxes = new MessageBoxWatcher())
                using (Form host = Show())
                {
                    ((DbIniSettings)Field(host, "m_dbinisettings")).FaxType = "server";
                    Call(host, "tbbtnFax_Click", null, EventArgs.Empty);
                    Assert.Empty(boxes.Shown);
                }
            }
            finally
            {
                Application.Idle -= fill;
            }
            // The server fax job writes a fax.txt somewhere under its store, and its company and
            // subject lines must keep the '&' exactly as typed.
            string[] fax = File.ReadAllLines(Assert.Single(Directory.GetFiles(Environment.GetEnvironmentVariable("DBCSFAX_STORE"), "fax.txt", SearchOption.AllDirectories)));
            Assert.Contains("company=Smith & Sons", fax);
            Assert.Contains("subject=Q1 & Q2 invoices", fax);
        }

        [Fact]
        public void PrintsThePagesOfTheDocumentOnTheClient()
        {
            DbPrint.DbPrintHandler printer = new DbPrint.DbPrintHandler();
            // One print reference per page, each a GETBLOBCACHE URL for that page of the invoice.
            for (int page = 1; page <= 2; page++)
                printer.AddPrintRef("http://127.0.0.1:" + s_port + "/dbwebq?DbQCMD=GETBLOBCACHE&SID=" + m_sid + "&BLOB=" + m_blob + "&BLOBTYPE=255&PAGEIDX=" + page, 1);
            // Mono prints only to an installed printer: the page loop of its print engine runs here onto
            // A4 sheets (in hundredths of an inch) whose visible clip is empty, as its printer graphics report it.
            MethodInfo printPage = typeof(PrintDocument).GetMethod("OnPrintPage", BindingFlags.NonPublic | BindingFlags.Instance);
            // Each sheet is an A4 bitmap of 827 by 1169, in hundredths of an inch, with 100
            // margins on every side, so the margin bounds are 627 by 969.
            System.Collections.Generic.List<Bitmap> sheets = new System.Collections.Generic.List<Bitmap>();
            PrintPageEventArgs e;
            using (MessageBoxWatcher boxes = new MessageBoxWatcher())
            {
                do
                {
                    sheets.Add(new Bitmap(827, 1169));
                    using (Graphics g = Graphics.FromImage(sheets[sheets.Count - 1]))
                    {
                        // An empty clip matches what the printer graphics report, and the drawing
                        // must still reach the whole sheet.
                        g.SetClip(Rectangle.Empty);
                        e = new PrintPageEventArgs(g, new Rectangle(100, 100, 627, 969), new Rectangle(0, 0, 827, 1169), null);
                        // OnPrintPage is taken from PrintDocument and called on the handler; the
                        // loop goes on while HasMorePages is set but stops at three sheets, so a
                        // handler that never ends cannot loop forever.
                        printPage.Invoke(printer, new object[] { e });
                    }
                } while (e.HasMorePages && sheets.Count < 3);
                Assert.Empty(boxes.Shown);
            }
            // Two page references give exactly two sheets.
            Assert.Equal(2, sheets.Count);
            // Each white page is stretched over the whole sheet, which is left clear where nothing is drawn.
            foreach (Bitmap sheet in sheets)
            {
                // The pages are white, so a corner that stayed transparent or was drawn dark would
                // fail these checks.
                Assert.Equal(Color.White.ToArgb(), sheet.GetPixel(1, 1).ToArgb());
                Assert.Equal(Color.White.ToArgb(), sheet.GetPixel(sheet.Width - 2, sheet.Height - 2).ToArgb());
            }
        }
    }
}
