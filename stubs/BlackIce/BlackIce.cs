// Stand-in for the Black Ice imaging ActiveX controls: AxBITIFFLib.AxBITiff and AxBIDIBLib.AxBIDIB load
// image files into DIB handles (global memory blocks holding a managed Bitmap, Win32.GlobalMemory), and
// AxBIBRW1DLib.AxBiBrw1D finds the 1D barcodes on a DIB and reads them, with ZXing.Net. Code 11,
// Industrial 2 of 5, Matrix 2 of 5 and Plessey have no reader here and are never read.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using ZXing;

namespace BlackIce
{
    internal static class Dib
    {
        /// <summary>A new DIB holding one page of the image file; 0 when the file cannot be read.</summary>
        internal static long Load(string fileName, int page)
        {
            try
            {
                string path = Path.DirectorySeparatorChar == '/' ? fileName.Replace('\\', '/') : fileName;
                using (Image image = Image.FromStream(new MemoryStream(File.ReadAllBytes(path))))
                {
                    image.SelectActiveFrame(FrameDimension.Page, page);
                    return Win32.GlobalMemory.Alloc(new Bitmap(image)).ToInt64();
                }
            }
            catch (Exception)
            {
                return 0;
            }
        }

        internal static Bitmap Get(long hdib)
        {
            return Win32.GlobalMemory.Contents(new IntPtr(hdib)) as Bitmap;
        }
    }
}

namespace AxBITIFFLib
{
    public class AxBITiff : Control
    {
        /// <summary>Loads the given page of a TIFF file into a new DIB; 0 on failure.</summary>
        public long LoadTiffIntoDIB(string fileName, int page, bool flag)
        {
            return BlackIce.Dib.Load(fileName, page);
        }
    }
}

namespace AxBIDIBLib
{
    public class AxBIDIB : Control
    {
        /// <summary>Loads a bitmap file into a new DIB; 0 on failure.</summary>
        public long LoadDIBFromFile(string fileName)
        {
            return BlackIce.Dib.Load(fileName, 0);
        }
    }
}

namespace AxBIBRW1DLib
{
    public class AxBiBrw1D : Control
    {
        /// <summary>Error codes: no image in the DIB, no barcode read, no reader for the type.</summary>
        public const short ErrNoImage = 1, ErrNotFound = 2, ErrNotSupported = 3;

        static readonly BarcodeFormat[] formats = { BarcodeFormat.CODE_39, BarcodeFormat.CODE_128, BarcodeFormat.CODABAR,
            BarcodeFormat.EAN_8, BarcodeFormat.EAN_13, BarcodeFormat.ITF, BarcodeFormat.UPC_A, BarcodeFormat.UPC_E };
        static readonly string[] codings = { "CODE39", "CODE128", "CODABAR", "EAN-8", "EAN-13", "INTERLEAVED 2 FROM 5", "UPC-A", "UPC-E" };

        class Position { public Rectangle Area; public double Orientation; }

        int count;
        Position current = new Position();
        short error;
        string coding = "", value = "";

        /// <summary>The area searched and read; a zero size means the whole image.</summary>
        public short RectLeftTopX { get; set; }
        public short RectLeftTopY { get; set; }
        public short RectHorizontalSize { get; set; }
        public short RectVerticalSize { get; set; }

        /// <summary>
        /// Finds the barcodes in the area and returns a handle to their positions (0 on failure). Each
        /// position is the barcode's extent widened on every side by enlargePercent of its length (at
        /// least 10%); maxAngle 0 looks for horizontal barcodes only.
        /// </summary>
        public int DetectBarCodePositions(long hdib, short dilation, short minimalBars, double minimalSideRatio, double maxDistanceRatio, short enlargePercent, short maxAngle)
        {
            Bitmap image = BlackIce.Dib.Get(hdib);
            if (image == null) { error = ErrNoImage; return 0; }
            Rectangle area = Area(image);
            List<Position> positions = new List<Position>();
            using (Bitmap part = image.Clone(area, PixelFormat.Format24bppRgb))
                foreach (Result result in Reader(maxAngle != 0, formats).DecodeMultiple(part) ?? new Result[0])
                {
                    float left = float.MaxValue, top = float.MaxValue, right = 0, bottom = 0;
                    foreach (ResultPoint point in result.ResultPoints)
                    {
                        left = Math.Min(left, point.X); top = Math.Min(top, point.Y);
                        right = Math.Max(right, point.X); bottom = Math.Max(bottom, point.Y);
                    }
                    int margin = (int)(Math.Max(right - left, bottom - top) * Math.Max((int)enlargePercent, 10) / 100);
                    Rectangle found = Rectangle.FromLTRB((int)left - margin, (int)top - margin, (int)right + margin + 1, (int)bottom + margin + 1);
                    found.Offset(area.Location);
                    found.Intersect(new Rectangle(Point.Empty, image.Size));
                    object orientation;
                    positions.Add(new Position { Area = found, Orientation = result.ResultMetadata != null
                        && result.ResultMetadata.TryGetValue(ResultMetadataType.ORIENTATION, out orientation) ? Convert.ToDouble(orientation) : 0 });
                }
            count = positions.Count;
            error = 0;
            return (int)Win32.GlobalMemory.Alloc(positions).ToInt64();
        }

        public short GetErrCode() { return error; }
        public short GetBarCodeNum() { return (short)count; }

        /// <summary>Makes position n of the structure the current one.</summary>
        public bool GetBarCodePositionStructValues(int positions, short n)
        {
            List<Position> list = Win32.GlobalMemory.Contents(new IntPtr(positions)) as List<Position>;
            if (list == null || n < 0 || n >= list.Count) return false;
            current = list[n];
            return true;
        }

        /// <summary>Corners of the current position, inclusive.</summary>
        public short GetLeftTopX() { return (short)current.Area.Left; }
        public short GetLeftTopY() { return (short)current.Area.Top; }
        public short GetRightBottomX() { return (short)(current.Area.Right - 1); }
        public short GetRightBottomY() { return (short)(current.Area.Bottom - 1); }
        public double GetOrientation() { return current.Orientation; }

        public void FreeBarCodePositionStruct(int positions)
        {
            if (positions != 0) Win32.GlobalMemory.GlobalFree(new IntPtr(positions));
        }

        /// <summary>Reads a barcode of any type in the area: 0 when read, else an error code.</summary>
        public int AutomaticReadSkewedBarCode(long hdib) { return Read(hdib, formats); }
        public string GetCoding() { return coding; }
        public string GetBarcodeValue() { return value; }
        public string GetBuffer() { return value; }

        // Readers of one type each, in the area.
        public int ReadSkewedCodabarBarCode(long hdib) { return Read(hdib, BarcodeFormat.CODABAR); }
        public int ReadSkewedCode11BarCode(long hdib) { return NotSupported(); }
        public int ReadSkewedCode128BarCode(long hdib) { return Read(hdib, BarcodeFormat.CODE_128); }
        public int ReadSkewedCode39BarCode(long hdib) { return Read(hdib, BarcodeFormat.CODE_39); }
        public int ReadSkewedEAN13BarCode(long hdib) { return Read(hdib, BarcodeFormat.EAN_13); }
        public int ReadSkewedEAN8BarCode(long hdib) { return Read(hdib, BarcodeFormat.EAN_8); }
        public int ReadSkewedIndustrial25BarCode(long hdib) { return NotSupported(); }
        public int ReadSkewedInterleaved25BarCode(long hdib) { return Read(hdib, BarcodeFormat.ITF); }
        public int ReadSkewedMatrix25BarCode(long hdib) { return NotSupported(); }
        public int ReadSkewedPlesseyBarCode(long hdib) { return NotSupported(); }
        public int ReadSkewedUPCABarCode(long hdib) { return Read(hdib, BarcodeFormat.UPC_A); }
        public int ReadSkewedUPCEBarCode(long hdib) { return Read(hdib, BarcodeFormat.UPC_E); }
        public int ReadHorVerCodabarBarCode(long hdib) { return Read(hdib, BarcodeFormat.CODABAR); }
        public int ReadHorVerCode11BarCode(long hdib) { return NotSupported(); }
        public int ReadHorVerCode128BarCode(long hdib) { return Read(hdib, BarcodeFormat.CODE_128); }
        public int ReadHorVerCode39BarCode(long hdib) { return Read(hdib, BarcodeFormat.CODE_39); }
        public int ReadHorVerEAN13BarCode(long hdib) { return Read(hdib, BarcodeFormat.EAN_13); }
        public int ReadHorVerEAN8BarCode(long hdib) { return Read(hdib, BarcodeFormat.EAN_8); }
        public int ReadHorVerIndustrial25BarCode(long hdib) { return NotSupported(); }
        public int ReadHorVerInterleaved25BarCode(long hdib) { return Read(hdib, BarcodeFormat.ITF); }
        public int ReadHorVerMatrix25BarCode(long hdib) { return NotSupported(); }
        public int ReadHorVerPlesseyBarCode(long hdib) { return NotSupported(); }
        public int ReadHorVerUPCABarCode(long hdib) { return Read(hdib, BarcodeFormat.UPC_A); }
        public int ReadHorVerUPCEBarCode(long hdib) { return Read(hdib, BarcodeFormat.UPC_E); }

        int NotSupported()
        {
            coding = value = "";
            return error = ErrNotSupported;
        }

        int Read(long hdib, params BarcodeFormat[] wanted)
        {
            coding = value = "";
            Bitmap image = BlackIce.Dib.Get(hdib);
            if (image == null) return error = ErrNoImage;
            Result result;
            using (Bitmap part = image.Clone(Area(image), PixelFormat.Format24bppRgb))
                result = Reader(true, wanted).Decode(part);
            if (result == null) return error = ErrNotFound;
            coding = codings[Array.IndexOf(formats, result.BarcodeFormat)];
            value = result.Text;
            return error = 0;
        }

        Rectangle Area(Bitmap image)
        {
            Rectangle whole = new Rectangle(Point.Empty, image.Size);
            if (RectHorizontalSize <= 0 || RectVerticalSize <= 0) return whole;
            Rectangle area = new Rectangle(RectLeftTopX, RectLeftTopY, RectHorizontalSize, RectVerticalSize);
            area.Intersect(whole);
            return area.IsEmpty ? whole : area;
        }

        static BarcodeReader Reader(bool rotate, BarcodeFormat[] wanted)
        {
            BarcodeReader reader = new BarcodeReader { AutoRotate = rotate };
            reader.Options.TryHarder = true;
            reader.Options.PossibleFormats = new List<BarcodeFormat>(wanted);
            return reader;
        }
    }
}
