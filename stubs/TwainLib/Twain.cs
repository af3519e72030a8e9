// Stand-in for the TWAIN wrapper (TwainLib.Twain over the TWAIN source manager) with one simulated
// source: a sheet-fed duplex scanner whose feeder holds the image files (TIF, JPG, PNG, BMP, GIF) of the
// folder named by the environment variable TWAINLIB_SCANNER_DIR, in name order. Each file is a sheet:
// its first frame is the front, its second frame (or a white page when it has none) the back; a file
// without a resolution counts as 200 dpi, the scanner's default. Pages are
// handed over as DIB handles whose global memory block holds a managed Bitmap (Win32.GlobalMemory).
// As a real source does, the source posts its events (transfer ready, close) to the window given to
// LibraryInit; PassMessage recognises them.
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace TwainLib
{
    public enum TwainCommand { Not, CloseRequest, CloseOk, DeviceEvent, TransferReady }

    /// <summary>One transferred page: a DIB handle (freed by the receiver) and its resolution.</summary>
    public delegate void PageEnd(IntPtr hbitmap, int resx, int resy);

    public class Twain
    {
        public const string ScannerFolderVariable = "TWAINLIB_SCANNER_DIR";
        public const string SourceName = "Simulated TWAIN Scanner";
        const float DefaultDpi = 200;

        // The messages the source posts to the application window.
        const int MsgTransferReady = 0x7E01, MsgCloseOk = 0x7E02;

        IntPtr hwnd;
        bool enabled;
        short pages = -1;
        bool color = true;

        public event PageEnd PageEnd;

        public short Resolution { get; set; }
        public short PixelType { get; set; }
        public short PageSize { get; set; }
        public bool DefaultResolution { get; set; }
        public bool DefaultPixelType { get; set; }
        public bool DefaultPageSize { get; set; }
        public bool DefaultDuplex { get; set; }
        public bool DefaultFeederEnabled { get; set; }
        public bool ForceToInches { get; set; }
        public short FeederEnabled { get; set; }
        public short ShowUI { get; set; }

        /// <summary>True while the open source scans both sides.</summary>
        public bool DuplexEnabled { get; private set; }

        /// <summary>No source manager: the scanner folder is not set.</summary>
        public bool TwainDrvUnavailable { get; private set; }

        static string Folder { get { return Environment.GetEnvironmentVariable(ScannerFolderVariable); } }

        public bool LibraryInit(IntPtr hwndp)
        {
            hwnd = hwndp;
            TwainDrvUnavailable = string.IsNullOrEmpty(Folder);
            return !TwainDrvUnavailable;
        }

        /// <summary>The source's own selection dialog: there is one source, which becomes the selected one.</summary>
        public void SelectSource()
        {
        }

        public bool SelectSource(string name)
        {
            return !TwainDrvUnavailable && string.Equals(name, SourceName, StringComparison.OrdinalIgnoreCase);
        }

        public bool GetDefaultSource(ref string name)
        {
            if (TwainDrvUnavailable) return false;
            name = SourceName;
            return true;
        }

        public bool GetSources(ArrayList sources)
        {
            if (TwainDrvUnavailable) return false;
            sources.Add(SourceName);
            return true;
        }

        /// <summary>Opens the source's settings only: the simulated source has none, so it closes at once with OK.</summary>
        public int Setup()
        {
            if (TwainDrvUnavailable) return 0;
            enabled = true;
            return Post(MsgCloseOk) ? 1 : 0;
        }

        /// <summary>
        /// Enables the source for pages transfers (-1 all sheets in the feeder, else that many pages),
        /// both sides when duplex is 1; without colour, pages come in black and white. Returns 0 when
        /// the feeder is empty.
        /// </summary>
        public int Acquire(short pages, short duplex, bool color, string folder)
        {
            if (TwainDrvUnavailable || Sheets().Length == 0) return 0;
            this.pages = pages;
            this.color = color;
            DuplexEnabled = duplex == 1;
            enabled = true;
            return Post(MsgTransferReady) ? 1 : 0;
        }

        public TwainCommand PassMessage(ref Message m)
        {
            if (!enabled || m.HWnd != hwnd) return TwainCommand.Not;
            if (m.Msg == MsgTransferReady) return TwainCommand.TransferReady;
            if (m.Msg == MsgCloseOk) return TwainCommand.CloseOk;
            return TwainCommand.Not;
        }

        /// <summary>Scans the sheets in the feeder, raising PageEnd for every page.</summary>
        public void TransferPictures()
        {
            int count = 0;
            foreach (string file in Sheets())
            {
                using (Image sheet = Image.FromStream(new MemoryStream(File.ReadAllBytes(file))))
                {
                    int frames = sheet.GetFrameCount(FrameDimension.Page);
                    for (int side = 0; side < (DuplexEnabled ? 2 : 1); side++)
                    {
                        if (pages > 0 && count == pages) return;
                        Bitmap page;
                        if (side < frames)
                        {
                            sheet.SelectActiveFrame(FrameDimension.Page, side);
                            page = Scan(sheet);
                        }
                        else
                            page = Scan(null, sheet.Width, sheet.Height, Dpi(sheet, sheet.HorizontalResolution), Dpi(sheet, sheet.VerticalResolution));
                        count++;
                        if (PageEnd != null)
                            PageEnd(Win32.GlobalMemory.Alloc(page), (int)page.HorizontalResolution, (int)page.VerticalResolution);
                        else
                            page.Dispose();
                    }
                }
            }
        }

        public void CloseSrc()
        {
            enabled = false;
            DuplexEnabled = false;
        }

        static string[] Sheets()
        {
            string[] files = Directory.GetFiles(Folder);
            Array.Sort(files, StringComparer.OrdinalIgnoreCase);
            return Array.FindAll(files, f => Array.IndexOf(new[] { ".tif", ".tiff", ".jpg", ".jpeg", ".png", ".bmp", ".gif" }, Path.GetExtension(f).ToLowerInvariant()) >= 0);
        }

        Bitmap Scan(Image side)
        {
            return Scan(side, side.Width, side.Height, Dpi(side, side.HorizontalResolution), Dpi(side, side.VerticalResolution));
        }

        // libgdiplus gives a PNG without a resolution 96 dpi, without the HasRealDpi flag: no resolution.
        static float Dpi(Image image, float dpi)
        {
            return (image.Flags & (int)ImageFlags.HasRealDpi) != 0 ? dpi : 0;
        }

        /// <summary>One side at the set resolution and pixel type (0 black and white, 1 grey, 2 colour); a null side is white.</summary>
        Bitmap Scan(Image side, int width, int height, float dpix, float dpiy)
        {
            // A sheet without a resolution is taken at the scanner's default resolution.
            if (dpix <= 0 || dpiy <= 0) dpix = dpiy = DefaultDpi;
            float scale = DefaultResolution || Resolution <= 0 ? 1 : Resolution / dpix;
            Bitmap page = new Bitmap(Math.Max(1, (int)(width * scale)), Math.Max(1, (int)(height * dpiy / dpix * scale)), PixelFormat.Format24bppRgb);
            page.SetResolution(dpix * scale, dpix * scale);
            using (Graphics g = Graphics.FromImage(page))
            {
                g.Clear(Color.White);
                if (side != null) g.DrawImage(side, 0, 0, page.Width, page.Height);
            }
            int type = !color ? 0 : DefaultPixelType ? 2 : PixelType;
            if (type == 2) return page;
            BitmapData data = page.LockBits(new Rectangle(0, 0, page.Width, page.Height), ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb);
            byte[] pixels = new byte[data.Stride * data.Height];
            Marshal.Copy(data.Scan0, pixels, 0, pixels.Length);
            for (int y = 0; y < data.Height; y++)
                for (int x = 0; x < data.Width; x++)
                {
                    int i = y * data.Stride + x * 3;
                    int grey = (pixels[i] * 114 + pixels[i + 1] * 587 + pixels[i + 2] * 299) / 1000;
                    if (type == 0) grey = grey < 128 ? 0 : 255;
                    pixels[i] = pixels[i + 1] = pixels[i + 2] = (byte)grey;
                }
            Marshal.Copy(pixels, 0, data.Scan0, pixels.Length);
            page.UnlockBits(data);
            return page;
        }

        [DllImport("user32.dll")]
        static extern bool PostMessage(IntPtr hwnd, int msg, IntPtr wparam, IntPtr lparam);

        /// <summary>Posts a source event to the application window (Mono's Windows Forms queue, else user32).</summary>
        bool Post(int msg)
        {
            Type xplatui = typeof(Control).Assembly.GetType("System.Windows.Forms.XplatUI");
            if (xplatui == null)
                return PostMessage(hwnd, msg, IntPtr.Zero, IntPtr.Zero);
            Type msgType = typeof(Control).Assembly.GetType("System.Windows.Forms.Msg");
            MethodInfo post = xplatui.GetMethod("PostMessage", BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public,
                null, new[] { typeof(IntPtr), msgType, typeof(IntPtr), typeof(IntPtr) }, null);
            return (bool)post.Invoke(null, new object[] { hwnd, Enum.ToObject(msgType, msg), IntPtr.Zero, IntPtr.Zero });
        }
    }
}
