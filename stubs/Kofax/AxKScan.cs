// Stand-in for the Kofax scanning ActiveX control (AxKScanLib.AxKScan). Two channels: a simulated scanner
// ("Simulated Scanner", present when the folder KOFAX_SCAN_FOLDER names exists), whose feeder holds the pages
// of the image files in that folder (in name order, every frame a page; in duplex, two pages a sheet), and a
// file import channel ("File Import"), which reads the file and page the host names in PageStart. Each page is
// rotated, made bitonal when ScanColorMode says so, stored as the storage filter says (TIFF: CCITT4 when bitonal;
// JPG), marked deleted when its stored size is under the delete threshold of its side, handed to the image
// processing control, and written to the PEFileName the host gives in PageEnd.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using BitMiracle.LibTiff.Classic;
using KScanLib;
using KofaxStandIn;

namespace AxKScanLib
{
    public delegate void _DKScanEvents_ErrorEventHandler(object sender, _DKScanEvents_ErrorEvent e);

    public class _DKScanEvents_ErrorEvent
    {
        public int nError;
        public string strError;
        public _DKScanEvents_ErrorEvent(int nError, string strError) { this.nError = nError; this.strError = strError; }
    }

    /// <summary>
    /// In this stub the class derives from Control, is hidden, and handles its actions itself. The
    /// wrapper that aximp generates for an ActiveX control derives from AxHost instead, and the
    /// hosted control carries out each action and raises each event.
    /// </summary>
    public class AxKScan : Control
    {
        private const string ScanChannel = "Simulated Scanner", FileImportChannel = "File Import";
        private static readonly string[] s_filters = { "TIFF", "JPG" };
        private static readonly int[] s_dpis = { 75, 100, 150, 200, 240, 300, 400, 600, 0, 180, 360, 720 };

        private class Side { public int Delete = 2500; public bool DeleteChecked, DeleteEnabled = true, PickingPixels, PickingRect; public float PickingLeft, PickingTop, PickingWidth, PickingHeight; }
        private Side[] m_sides = { new Side(), new Side() };
        private enumAction m_action;
        private string m_psfilename = "";
        private bool m_pause;

        public event EventHandler Idle, PageStart, PageEnd, BatchStart, BatchEnd;
        public event _DKScanEvents_ErrorEventHandler ErrorEvent;

        public AxKScan() { Visible = false; }

        public static string ScanFolder { get { return Environment.GetEnvironmentVariable("KOFAX_SCAN_FOLDER") ?? ""; } }

        public string DeviceAlias { get; set; } = "";
        public enumActiveDevice ActiveDevice { get; set; }
        public enumActiveDialog ActiveDialog { get; set; } = enumActiveDialog.KS_DIALOG_DEVICE;
        public enumDeviceMethod DeviceMethod { get; set; }
        public bool DeviceReserved { get; private set; }
        public bool DeviceBusy { get; private set; }
        public int DeviceStatus { get; private set; }
        public int Err { get; set; }
        public object ImageProcCtl { get; set; }
        public string IniFileName { get; set; } = "";
        public string IniSectionName { get; set; } = "";
        public enumKGIOWriteMode IOWriteMode { get; set; } = enumKGIOWriteMode.KF_AUTONUMBERING;
        public enumScanSideMode ScanSideMode { get; set; }

        public bool DeviceRotateCap { get { return true; } }
        public int IOCompressionCap { get { return (int)(enumKGCompression.KF_RAW | enumKGCompression.KF_G42D | enumKGCompression.KF_G4COLORJPEG | enumKGCompression.KF_G4LZW); } }
        public bool ScanBackCap { get { return IsScanner; } }
        public bool ScanDuplexCap { get { return IsScanner; } }
        public int ScanDpiCap { get { return (int)(enumKGDpi.KS_DPI100 | enumKGDpi.KS_DPI150 | enumKGDpi.KS_DPI200 | enumKGDpi.KS_DPI300 | enumKGDpi.KS_DPI600); } }
        public int ScanSizeCap { get { return int.MaxValue; } }
        public string get_IOStgFltCap(short index) { return index >= 1 && index <= s_filters.Length ? s_filters[index - 1] : ""; }
        public string get_DeviceScanCap(short index) { return index == 1 && Directory.Exists(ScanFolder) ? ScanChannel : ""; }
        public string get_DeviceDiskCap(short index) { return index == 1 ? FileImportChannel : ""; }
        private bool IsScanner { get { return ActiveDevice == enumActiveDevice.KS_SCAN; } }

        [Category("Device")] public short ScanColorMode { get; set; } = (short)enumContants.KS_BITONAL;
        [Category("Device")] public short ScanDpi { get; set; } = (short)enumKGDpi.KS_DPI200;
        [Category("Device")] public short ScanCustomRes { get; set; } = 200;
        [Category("Device")] public short ScanSize { get; set; } = (short)enumKGSize.KS_SIZE_A4;
        [Category("Device")] public short ScanSource { get; set; } = (short)enumKGScanSource.KF_AUTOMATICFEEDER;
        [Category("Device")] public bool ScanDuplex { get; set; }
        [Category("Device")] public bool ScanBack { get; set; }
        [Category("Device")] public enumKGRotate DeviceRotate { get; set; }
        [Category("Side")] public int DeviceDelete { get { return m_sides[(int)ScanSideMode].Delete; } set { m_sides[(int)ScanSideMode].Delete = value; } }
        [Category("Side")] public bool DeviceDeleteChecked { get { return m_sides[(int)ScanSideMode].DeleteChecked; } set { m_sides[(int)ScanSideMode].DeleteChecked = value; } }
        [Category("Side")] public bool DeviceDeleteEnabled { get { return m_sides[(int)ScanSideMode].DeleteEnabled; } set { m_sides[(int)ScanSideMode].DeleteEnabled = value; } }
        [Category("Side")] public bool DevicePickingPixels { get { return m_sides[(int)ScanSideMode].PickingPixels; } set { m_sides[(int)ScanSideMode].PickingPixels = value; } }
        [Category("Side")] public bool DevicePickingRect { get { return m_sides[(int)ScanSideMode].PickingRect; } set { m_sides[(int)ScanSideMode].PickingRect = value; } }
        [Category("Side")] public float DevicePickingLeft { get { return m_sides[(int)ScanSideMode].PickingLeft; } set { m_sides[(int)ScanSideMode].PickingLeft = value; } }
        [Category("Side")] public float DevicePickingTop { get { return m_sides[(int)ScanSideMode].PickingTop; } set { m_sides[(int)ScanSideMode].PickingTop = value; } }
        [Category("Side")] public float DevicePickingWidth { get { return m_sides[(int)ScanSideMode].PickingWidth; } set { m_sides[(int)ScanSideMode].PickingWidth = value; } }
        [Category("Side")] public float DevicePickingHeight { get { return m_sides[(int)ScanSideMode].PickingHeight; } set { m_sides[(int)ScanSideMode].PickingHeight = value; } }
        [Category("Storage")] public string IOStgFlt { get; set; } = "TIFF";
        [Category("Storage")] public int IOCompression { get; set; } = (int)enumKGCompression.KF_G42D;
        public string IOStgFltExt { get { return IOStgFlt == "JPG" ? "JPG" : "TIF"; } }

        public string PSFileName { get { return m_psfilename; } set { m_psfilename = value ?? ""; PSPage = 1; } }
        public short PSPage { get; set; }
        public short PSPageCount { get { return (short)LoadPages(PSFileName, -1).Count; } }
        public bool PEFront { get; private set; }
        public bool PEDelete { get; private set; }
        public string PEFileName { get; set; } = "";

        public enumAction Action
        {
            get { return m_action; }
            set
            {
                m_action = value;
                switch (value)
                {
                    case enumAction.KS_RSRVACQUIRE: CheckChannel(); DeviceReserved = true; break;
                    case enumAction.KS_RSRVRELEASE: DeviceReserved = false; break;
                    case enumAction.KS_RESET: CheckChannel(); Reset(); break;
                    case enumAction.KS_PAUSE: m_pause = true; break;
                    case enumAction.KS_PRESCANSTATUS: CheckReserved(); DeviceStatus = 0; break;
                    case enumAction.KS_ACQIMAGES: CheckReserved(); Acquire(); break;
                    case enumAction.KS_DO_OPENDIALOG:
                        if (ActiveDialog == enumActiveDialog.KS_DIALOG_DEVICE)
                            Settings.Edit(this, DeviceAlias + " properties", "Device", "Side");
                        else
                            Settings.Edit(this, DeviceAlias + " storage format", "Storage");
                        break;
                    case enumAction.KS_DO_READDEVICESETTINGS: Sides(true); Settings.Read(this, IniFileName, IniSectionName, "", "Device", "Storage"); break;
                    case enumAction.KS_DO_WRITEDEVICESETTINGS: Sides(false); Settings.Write(this, IniFileName, IniSectionName, "", "Device", "Storage"); break;
                }
            }
        }

        private void Sides(bool read)
        {
            enumScanSideMode mode = ScanSideMode;
            foreach (enumScanSideMode side in new[] { enumScanSideMode.KS_SCANSINGLESIDE, enumScanSideMode.KS_SCANDOUBLESIDE })
            {
                ScanSideMode = side;
                if (read)
                    Settings.Read(this, IniFileName, IniSectionName, side.ToString(), "Side");
                else
                    Settings.Write(this, IniFileName, IniSectionName, side.ToString(), "Side");
            }
            ScanSideMode = mode;
        }

        private void CheckChannel()
        {
            string channel = ActiveDevice == enumActiveDevice.KS_SCAN ? get_DeviceScanCap(1) : get_DeviceDiskCap(1);
            if (!string.Equals(channel, DeviceAlias, StringComparison.OrdinalIgnoreCase))
                throw new InvalidOperationException("Device not found: " + DeviceAlias);
        }

        private void CheckReserved()
        {
            if (!DeviceReserved)
                throw new InvalidOperationException("Device not reserved");
            if (DeviceBusy)
                throw new InvalidOperationException("Device busy");
        }

        private void Reset()
        {
            AxKScan defaults = new AxKScan();
            foreach (PropertyDescriptor p in TypeDescriptor.GetProperties(this))
                if (p.Category == "Device" || p.Category == "Storage")
                    p.SetValue(this, p.GetValue(defaults));
            m_sides = new[] { new Side(), new Side() };
        }

        /// <summary>The pages of an image file (all when index is negative), as bitmaps that hold no file open.</summary>
        private static List<Bitmap> LoadPages(string filename, int index)
        {
            List<Bitmap> pages = new List<Bitmap>();
            if (!File.Exists(filename))
                return pages;
            using (Image image = Image.FromStream(new MemoryStream(File.ReadAllBytes(filename))))
            {
                int count = image.GetFrameCount(FrameDimension.Page);
                for (int i = 0; i < count; i++)
                {
                    if (index >= 0 && i != index)
                        continue;
                    image.SelectActiveFrame(FrameDimension.Page, i);
                    Bitmap page = new Bitmap(image);
                    page.SetResolution(image.HorizontalResolution, image.VerticalResolution);
                    pages.Add(page);
                }
            }
            return pages;
        }

        private List<Bitmap> LoadFeeder()
        {
            List<Bitmap> pages = new List<Bitmap>();
            List<string> files = new List<string>(Directory.GetFiles(ScanFolder));
            files.Sort(StringComparer.OrdinalIgnoreCase);
            foreach (string file in files)
                if (Array.IndexOf(new[] { ".TIF", ".TIFF", ".JPG", ".JPEG", ".PNG", ".BMP", ".GIF" }, Path.GetExtension(file).ToUpperInvariant()) >= 0)
                    pages.AddRange(LoadPages(file, -1));
            bool duplex = ScanDuplex && ScanDuplexCap;
            if (duplex && pages.Count % 2 == 1)
            {
                Bitmap back = new Bitmap(pages[pages.Count - 1].Width, pages[pages.Count - 1].Height);
                using (Graphics g = Graphics.FromImage(back))
                    g.Clear(Color.White);
                pages.Add(back);
            }
            return pages;
        }

        private void Acquire()
        {
            bool fileimport = ActiveDevice == enumActiveDevice.KS_FILEIMPORT;
            bool batch = DeviceMethod == enumDeviceMethod.KF_METHODBATCH;
            bool duplex = !fileimport && ScanDuplex && ScanDuplexCap;
            List<Bitmap> feeder = fileimport ? null : LoadFeeder();
            int fed = 0;
            m_pause = false;
            PSFileName = "";
            DeviceBusy = true;
            try
            {
                if (batch && BatchStart != null)
                    BatchStart(this, EventArgs.Empty);
                while (!m_pause)
                {
                    Bitmap page;
                    if (fileimport)
                    {
                        if (PageStart != null)
                            PageStart(this, EventArgs.Empty);
                        if (PSFileName == "")
                            break;
                        List<Bitmap> pages = LoadPages(PSFileName, PSPage - 1);
                        if (pages.Count == 0)
                            throw new FileNotFoundException("Cannot read page " + PSPage + " of " + PSFileName, PSFileName);
                        page = pages[0];
                        PEFront = true;
                    }
                    else
                    {
                        if (fed == feeder.Count)
                        {
                            if (ScanSource == (short)enumKGScanSource.KF_AUTOMATICFEEDER && ErrorEvent != null)
                                ErrorEvent(this, new _DKScanEvents_ErrorEvent((int)enumError.KS_ADF_PAPEROUT, "Paper out"));
                            break;
                        }
                        if (PageStart != null)
                            PageStart(this, EventArgs.Empty);
                        page = feeder[fed];
                        PEFront = !duplex || fed % 2 == 0;
                    }
                    fed++;
                    ScanPage(page);
                    if (Idle != null)
                        Idle(this, EventArgs.Empty);
                    bool sheetdone = PEFront && !duplex || !PEFront;
                    if (!batch && sheetdone && (fileimport || ScanSource != (short)enumKGScanSource.KF_AUTOMATICFEEDER))
                        break;
                }
            }
            finally
            {
                DeviceBusy = false;
            }
            if (batch && BatchEnd != null)
                BatchEnd(this, EventArgs.Empty);
        }

        private void ScanPage(Bitmap page)
        {
            page.RotateFlip(new[] { RotateFlipType.RotateNoneFlipNone, RotateFlipType.Rotate90FlipNone, RotateFlipType.Rotate180FlipNone, RotateFlipType.Rotate270FlipNone }[(int)DeviceRotate]);
            int dpibit = Array.IndexOf(s_dpis, 0);
            for (int i = 0; i < s_dpis.Length; i++)
                if (ScanDpi == 1 << i)
                    dpibit = i;
            float dpi = ScanDpi == (short)enumKGDpi.KS_DPICUSTOM ? ScanCustomRes : s_dpis[dpibit] > 0 ? s_dpis[dpibit] : page.HorizontalResolution;
            page.SetResolution(dpi, dpi);
            bool bitonal = ScanColorMode == (short)enumContants.KS_BITONAL;
            byte[] stored = Store(page, bitonal);
            enumScanSideMode mode = ScanSideMode;
            ScanSideMode = PEFront ? enumScanSideMode.KS_SCANSINGLESIDE : enumScanSideMode.KS_SCANDOUBLESIDE;
            PEDelete = DeviceDeleteEnabled && DeviceDeleteChecked && stored.Length < DeviceDelete;
            ScanSideMode = mode;
            AxKimgpLib.AxKImgp imgp = ImageProcCtl as AxKimgpLib.AxKImgp;
            if (imgp != null)
                imgp.ProcessPage(page);
            PEFileName = "";
            if (PageEnd != null)
                PageEnd(this, EventArgs.Empty);
            if (!PEDelete && PEFileName != "")
                File.WriteAllBytes(PEFileName, stored);
        }

        /// <summary>The page as the storage filter writes it: CCITT4 TIFF for bitonal pages, else JPEG or LZW TIFF.</summary>
        private byte[] Store(Bitmap page, bool bitonal)
        {
            MemoryStream output = new MemoryStream();
            if (IOStgFlt == "JPG")
                page.Save(output, ImageFormat.Jpeg);
            else if (!bitonal)
                page.Save(output, ImageFormat.Tiff);
            else
            {
                using (Tiff tiff = Tiff.ClientOpen("page", "w", output, new TiffStream()))
                {
                    tiff.SetField(TiffTag.IMAGEWIDTH, page.Width);
                    tiff.SetField(TiffTag.IMAGELENGTH, page.Height);
                    tiff.SetField(TiffTag.BITSPERSAMPLE, 1);
                    tiff.SetField(TiffTag.SAMPLESPERPIXEL, 1);
                    tiff.SetField(TiffTag.PHOTOMETRIC, Photometric.MINISWHITE);
                    tiff.SetField(TiffTag.COMPRESSION, IOCompression == (int)enumKGCompression.KF_RAW ? Compression.NONE : Compression.CCITTFAX4);
                    tiff.SetField(TiffTag.ROWSPERSTRIP, page.Height);
                    tiff.SetField(TiffTag.XRESOLUTION, page.HorizontalResolution);
                    tiff.SetField(TiffTag.YRESOLUTION, page.VerticalResolution);
                    tiff.SetField(TiffTag.RESOLUTIONUNIT, ResUnit.INCH);
                    BitmapData data = page.LockBits(new Rectangle(0, 0, page.Width, page.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb);
                    int[] row = new int[page.Width];
                    byte[] line = new byte[(page.Width + 7) / 8];
                    for (int y = 0; y < page.Height; y++)
                    {
                        System.Runtime.InteropServices.Marshal.Copy(data.Scan0 + y * data.Stride, row, 0, page.Width);
                        Array.Clear(line, 0, line.Length);
                        for (int x = 0; x < page.Width; x++)
                        {
                            Color c = Color.FromArgb(row[x]);
                            if (c.R * 299 + c.G * 587 + c.B * 114 < 128000)
                                line[x >> 3] |= (byte)(0x80 >> (x & 7));
                        }
                        tiff.WriteScanline(line, y);
                    }
                    page.UnlockBits(data);
                }
            }
            return output.ToArray();
        }
    }
}
