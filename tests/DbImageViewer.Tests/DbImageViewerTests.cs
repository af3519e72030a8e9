/*
 * Builds three single-page TIFF files in a new temp folder and a 400 by 300 viewer on a shown
 * form. It then checks the viewer's paging, rotation, zoom, band zoom and annotations, and the two
 * ways ImageProcessor joins TIFF pages. The nested Viewer replays mouse and key input straight
 * into the viewer's handlers. Join makes multi-page files, and Compressions reads each page's
 * compression back with LibTiff. xUnit builds a new instance for each test, so each test gets its
 * own folder, pages and form, and Dispose removes them.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using BitMiracle.LibTiff.Classic;
using Xunit;

namespace DbImageViewer.Tests
{
    public class DbImageViewerTests : IDisposable
    {
        // The viewer with its mouse and key handlers open to the tests.
        private class Viewer : uctlImageViewer
        {
            /// <summary>
            /// Sends a press at the first point, one move to the second and a release there, so the
            /// viewer sees a single jump rather than a path; equal points make a plain click.
            /// </summary>
            public void Drag(int x1, int y1, int x2, int y2)
            {
                OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, x1, y1, 0));
                OnMouseMove(new MouseEventArgs(MouseButtons.Left, 0, x2, y2, 0));
                OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, x2, y2, 0));
            }

            /// <summary>
            /// The click count of 2 is what marks the event as a double click.
            /// </summary>
            public void DoubleClick(int x, int y) { OnMouseDoubleClick(new MouseEventArgs(MouseButtons.Left, 2, x, y, 0)); }

            public void Press(Keys key) { OnKeyDown(new KeyEventArgs(key)); }
        }

        /// <summary>
        /// A GUID in the name keeps the folders of separate test instances apart.
        /// </summary>
        private readonly string m_dir = Path.Combine(Path.GetTempPath(), "DbImageViewerTests" + Guid.NewGuid().ToString("N"));
        private readonly Form m_form = new Form();
        private readonly Viewer m_viewer = new Viewer();
        private readonly List<string> m_pages = new List<string>();

        public DbImageViewerTests()
        {
            // Three single pages, 300, 320 and 340 wide, each with a black square at the top left.
            Directory.CreateDirectory(m_dir);
            for (int i = 0; i < 3; i++)
            {
                // Each page is 20 pixels wider than the one before, so a width read back tells
                // which page the viewer shows.
                using (Bitmap page = new Bitmap(300 + 20 * i, 200))
                {
                    using (Graphics g = Graphics.FromImage(page))
                    {
                        g.Clear(Color.White);
                        g.FillRectangle(Brushes.Black, 0, 0, 40, 40);
                    }
                    m_pages.Add(Path.Combine(m_dir, "p" + i + ".tif"));
                    page.Save(m_pages[i], ImageFormat.Tiff);
                }
            }
            m_form.ClientSize = new Size(400, 300);
            // The viewer fills the client area exactly, the 400 by 300 view that the fit,
            // band-zoom and centring numbers below are worked out against.
            m_viewer.Bounds = new Rectangle(0, 0, 400, 300);
            m_form.Controls.Add(m_viewer);
            m_form.Show();
        }

        public void Dispose()
        {
            m_form.Dispose();
            Directory.Delete(m_dir, true);
        }

        /// <summary>
        /// Joins the given files in order into a new, randomly named TIFF with the given
        /// compression, then checks that the processor's list holds only the output file.
        /// </summary>
        private string Join(EncoderValue compression, params string[] files)
        {
            ImageProcessor processor = new ImageProcessor();
            processor.FileNames.AddRange(files);
            string dst = Path.Combine(m_dir, Guid.NewGuid().ToString("N") + ".tif");
            processor.JoinTIFFImages(dst, compression);
            Assert.Equal(new[] { dst }, processor.FileNames);
            return dst;
        }

        /// <summary>
        /// Returns one compression per page, in page order. Tiff.Open leaves the first directory
        /// current, so the do-while reads it before ReadDirectory moves on, and the loop ends when
        /// ReadDirectory returns false after the last page.
        /// </summary>
        private static Compression[] Compressions(string file)
        {
            List<Compression> list = new List<Compression>();
            using (Tiff tif = Tiff.Open(file, "r"))
            {
                do
                {
                    list.Add((Compression)tif.GetField(TiffTag.COMPRESSION)[0].ToInt());
                } while (tif.ReadDirectory());
            }
            return list.ToArray();
        }

        [Fact]
        public void OpensThreePageTiff_AndMovesThroughItsPages()
        {
            string file = Join(EncoderValue.CompressionLZW, m_pages.ToArray());
            string err = "";
            m_viewer.MultiPage = true;

            Assert.True(m_viewer.OpenImage(file, ref err));
            Assert.Equal(3, m_viewer.PagesCount);
            Assert.Equal(300, m_viewer.ImageWidth);
            m_viewer.PageIdx = 1;
            Assert.Equal(320, m_viewer.ImageWidth);
            // An index past the last page is clamped, so 7 on a three-page file lands on 2, the
            // 340-wide page.
            m_viewer.PageIdx = 7;
            Assert.Equal(2, m_viewer.PageIdx);
            Assert.Equal(340, m_viewer.ImageWidth);

            // Turning MultiPage off leaves only the first page: one page, 300 wide.
            m_viewer.MultiPage = false;
            Assert.Equal(1, m_viewer.PagesCount);
            Assert.Equal(300, m_viewer.ImageWidth);
            // Closing clears both the file name and the page count.
            m_viewer.CloseImage();
            Assert.Equal("", m_viewer.FileName);
            Assert.Equal(0, m_viewer.PagesCount);
        }

        [Fact]
        public void RotatesAndZooms()
        {
            m_viewer.FileName = m_pages[0];
            // ActualSize shows the image at scale 1, so the scroll area equals the 300 by 200
            // page.
            m_viewer.ActualSize();
            Assert.Equal(new Size(300, 200), m_viewer.AutoScrollMinSize);

            // A clockwise turn swaps the scroll area's sides to 200 by 300.
            m_viewer.Rotate(true);
            Assert.Equal(uctlImageViewer.RotationEnums.eRT90Clockwise, m_viewer.Rotation);
            Assert.Equal(new Size(200, 300), m_viewer.AutoScrollMinSize);
            m_viewer.ZoomBy(2f);
            // Zooming by 0 leaves the scale as it was, so the factor of 2 stands: 200 by 300
            // doubles to 400 by 600.
            m_viewer.ZoomBy(0f);
            Assert.Equal(new Size(400, 600), m_viewer.AutoScrollMinSize);
            // Two counter-clockwise turns from 90 pass through 0 to 270, and ImageWidth still
            // gives the page's own 300 although the turned page shows 200 wide.
            m_viewer.Rotate(false);
            m_viewer.Rotate(false);
            Assert.Equal(uctlImageViewer.RotationEnums.eRT270Clockwise, m_viewer.Rotation);
            Assert.Equal(300, m_viewer.ImageWidth);

            // Fitting the turned 200 by 300 page into 400 by 300 takes the smaller ratio, 1 rather
            // than 400/200=2, so the height stays 300.
            m_viewer.FitPage = true;
            Assert.Equal(300, m_viewer.AutoScrollMinSize.Height);
            m_viewer.Rotation = uctlImageViewer.RotationEnums.Clockwise0;
            // Fit to width turns FitPage off; the width is 400, less a vertical scroll bar's width
            // when one is shown.
            m_viewer.FitToWidth();
            Assert.False(m_viewer.FitPage);
            Assert.InRange(m_viewer.AutoScrollMinSize.Width, 400 - SystemInformation.VerticalScrollBarWidth, 400);
        }

        [Fact]
        public void ZoomBand_RaisesZoomRegionDrawn_OnlyWhenBanding()
        {
            int drawn = 0;
            m_viewer.ZoomRegionDrawn += delegate { drawn++; };
            m_viewer.FileName = m_pages[0];
            m_viewer.ActualSize();

            m_viewer.BandingMode = uctlImageViewer.BandingEnums.NoBanding;
            m_viewer.Drag(100, 100, 200, 150);
            Assert.Equal(0, drawn);

            m_viewer.BandingMode = uctlImageViewer.BandingEnums.BandDrawn;
            // A 2 by 2 band is too small to count and raises no event.
            m_viewer.Drag(100, 100, 102, 102);
            Assert.Equal(0, drawn);
            // The band scale is the smaller of 400/100=4 and 300/50=6, which takes 300 by 200 to
            // 1200 by 800.
            m_viewer.Drag(100, 100, 200, 150);
            Assert.Equal(1, drawn);
            // A band 100 wide and 50 high filling a 400 by 300 view: four times larger.
            Assert.Equal(new Size(1200, 800), m_viewer.AutoScrollMinSize);
        }

        [Fact]
        public void Annotation_IsCreatedMovedEditedAndDeleted()
        {
            var created = new List<int>();
            var edited = new List<string>();
            var deleted = new List<int>();
            // The handlers record the index, or for edits the position and text, so the order of
            // events can be checked.
            m_viewer.AnnotationCreated += (a, i) => created.Add(i);
            m_viewer.AnnotationEdited += (a, i) => edited.Add(a.Left + "," + a.Top + "," + a.Text);
            m_viewer.AnnotationDeleted += (a, i) => deleted.Add(i);
            m_viewer.FileName = m_pages[0];
            m_viewer.ActualSize();
            m_viewer.DisplayAnnotations = true;
            m_viewer.NoteBackColor = Color.Pink;

            // The 300 by 200 page is centred in the 400 by 300 view, so it starts at 50,50.
            m_viewer.BandingMode = uctlImageViewer.BandingEnums.CreateAnnotation;
            // Screen 60,60 to 110,90 maps to image 10,10 with a size of 50 by 30 once the 50,50
            // offset is taken off.
            m_viewer.Drag(60, 60, 110, 90);
            Assert.Equal(new[] { 0 }, created);
            Annotation annot = m_viewer.Annotations[0];
            Assert.Equal(new Rectangle(10, 10, 50, 30), new Rectangle(annot.Left, annot.Top, annot.Width, annot.Height));
            Assert.Equal((int)uctlImageViewer.AnnotationEnum.Default, annot.Type);
            Assert.Equal(Color.Pink, annot.BackColor);

            m_viewer.BandingMode = uctlImageViewer.BandingEnums.SelectAnnotation;
            // A drag from inside the note by 10 and 5 moves it from 10,10 to 20,15 and raises an
            // edit with empty text.
            m_viewer.Drag(70, 70, 80, 75);
            // The point 80,75 lies inside the moved note, screen 70 to 120 across and 65 to 95
            // down, so the double click opens a TextBox as the viewer's only child control.
            m_viewer.DoubleClick(80, 75);
            TextBox editor = Assert.IsType<TextBox>(Assert.Single(m_viewer.Controls));
            editor.Text = "Checked";
            // A click in an empty corner closes and removes the editor and raises a second edit
            // that carries the typed text.
            m_viewer.Drag(390, 290, 390, 290);
            Assert.Empty(m_viewer.Controls);
            Assert.Equal(new[] { "20,15,", "20,15,Checked" }, edited);

            // A zero-length drag on the note selects it without moving it, so no third edit is
            // raised.
            m_viewer.Drag(80, 75, 80, 75);
            m_viewer.Press(Keys.Delete);
            Assert.Equal(new[] { 0 }, deleted);
            Assert.Empty(m_viewer.Annotations);
            Assert.Equal(2, edited.Count);
        }

        [Fact]
        public void JoinTIFFImages_WritesEveryPageInTheGivenCompression()
        {
            // CCITT group 4 codes two colours only, which suits pages that are pure black and
            // white and lets their pixels be checked exactly.
            string file = Join(EncoderValue.CompressionCCITT4, m_pages.ToArray());

            Assert.Equal(new[] { Compression.CCITTFAX4, Compression.CCITTFAX4, Compression.CCITTFAX4 }, Compressions(file));
            using (Image img = Image.FromFile(file))
            {
                // Frame 2 is the third page, 340 wide; 5,5 lies inside the 40 by 40 black square
                // and 100,100 lies outside it.
                img.SelectActiveFrame(FrameDimension.Page, 2);
                Assert.Equal(340, img.Width);
                using (Bitmap page = new Bitmap(img))
                {
                    Assert.Equal(Color.Black.ToArgb(), page.GetPixel(5, 5).ToArgb());
                    Assert.Equal(Color.White.ToArgb(), page.GetPixel(100, 100).ToArgb());
                }
            }
        }

        [Fact]
        public void JoinTIFFImagesUsingTifMulti_KeepsEachPagesCompression()
        {
            ImageProcessor processor = new ImageProcessor();
            // The inputs are a one-page CCITT4 file and a two-page LZW file.
            processor.FileNames.Add(Join(EncoderValue.CompressionCCITT4, m_pages[0]));
            processor.FileNames.Add(Join(EncoderValue.CompressionLZW, m_pages[1], m_pages[2]));
            // SaveRawFile writes the stream's bytes to raw.tif; the four-page result shows that
            // this file joins as the last input.
            using (MemoryStream ms = new MemoryStream(File.ReadAllBytes(m_pages[0])))
                processor.SaveRawFile(ms, Path.Combine(m_dir, "raw.tif"));
            string dst = Path.Combine(m_dir, "multi.tif");

            processor.JoinTIFFImagesUsingTifMulti(dst);

            Assert.Equal(new[] { dst }, processor.FileNames);
            // Each page keeps its own compression, in input order.
            Assert.Equal(new[] { Compression.CCITTFAX4, Compression.LZW, Compression.LZW, Compression.NONE }, Compressions(dst));

            // After the join the list holds only multi.tif, so adding a missing file makes the
            // next join throw IOException.
            processor.FileNames.Add(Path.Combine(m_dir, "missing.tif"));
            Assert.Throws<IOException>(() => processor.JoinTIFFImagesUsingTifMulti(Path.Combine(m_dir, "bad.tif")));
        }

        [Fact]
        public void Loading_FailsOnBadData_AndTakesOtherFormatsAsOnePage()
        {
            string err = "";
            Assert.False(m_viewer.OpenImage(Path.Combine(m_dir, "missing.tif"), ref err));
            Assert.NotEqual("", err);
            // Four bytes that make no image are refused and leave no image loaded, width 0.
            Assert.False(m_viewer.LoadBitmapFromStream(new MemoryStream(new byte[] { 1, 2, 3, 4 })));
            Assert.Equal(0, m_viewer.ImageWidth);

            m_viewer.MultiPage = true;
            using (MemoryStream png = new MemoryStream())
            {
                using (Bitmap page = new Bitmap(30, 20))
                    page.Save(png, ImageFormat.Png);
                // Rewound so that loading reads the PNG from its first byte.
                png.Position = 0;
                Assert.True(m_viewer.LoadBitmapFromStream(png));
            }
            // The PNG loads as one page even with MultiPage on, and a stream load leaves FileName
            // empty.
            Assert.Equal(1, m_viewer.PagesCount);
            Assert.Equal(30, m_viewer.ImageWidth);
            Assert.Equal("", m_viewer.FileName);
        }
    }
}
