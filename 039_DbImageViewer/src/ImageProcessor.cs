/*
 * Gathers image files in a list and writes them as one multi-page TIFF through LibTiff.Net, or
 * cuts one page out of a TIFF. SaveRawFile stores each downloaded stream and appends its path.
 * Either join method then writes every page of every listed file, in list order, to the
 * destination and replaces the list with that one path. JoinTIFFImages decodes through GDI+ and
 * encodes again, while JoinTIFFImagesUsingTifMulti and SavePage copy raw scanlines through
 * CopyPage using the tags in s_pagetags.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using BitMiracle.LibTiff.Classic;

namespace DbImageViewer
{
    /// <summary>
    /// Collects downloaded page files and joins them into one multi-page TIFF. The files are
    /// left as they are; after a join FileNames holds the joined file only.
    /// </summary>
    public class ImageProcessor
    {
        private List<string> m_filenames = new List<string>();

        public List<string> FileNames
        {
            get { return m_filenames; }
        }

        // Writes the stream's bytes to the file unchanged and adds the file to FileNames.
        public void SaveRawFile(Stream stream, string filename)
        {
            using (FileStream fs = new FileStream(filename, FileMode.Create, FileAccess.Write))
                stream.CopyTo(fs);
            m_filenames.Add(filename);
        }

        /// <summary>
        /// Decodes every page of every file (any image format) and writes them in order to
        /// dstpath with the given compression. CCITT3, CCITT4 and RLE pages are made black and
        /// white (black below half brightness); CompressionNone and LZW keep colour.
        /// </summary>
        public void JoinTIFFImages(string dstpath, EncoderValue compression)
        {
            // Mode "w" creates or truncates dstpath. The list is replaced only after the using
            // block, so an exception on any page leaves FileNames as it was.
            using (Tiff dst = Open(dstpath, "w"))
            {
                foreach (string file in m_filenames)
                {
                    // The whole file is read into memory, and the stream stays open while the
                    // image is in use, as Image.FromStream requires.
                    using (MemoryStream ms = new MemoryStream(File.ReadAllBytes(file)))
                    using (Image img = Image.FromStream(ms))
                    {
                        // Images without a page dimension count as one page. For the others, each
                        // frame is selected in turn and copied into a new Bitmap at its own size.
                        bool pages = Array.IndexOf(img.FrameDimensionsList, FrameDimension.Page.Guid) >= 0;
                        int count = pages ? img.GetFrameCount(FrameDimension.Page) : 1;
                        for (int i = 0; i < count; i++)
                        {
                            if (pages) img.SelectActiveFrame(FrameDimension.Page, i);
                            using (Bitmap page = new Bitmap(img))
                                WritePage(dst, page, compression, img.HorizontalResolution, img.VerticalResolution);
                        }
                    }
                }
            }
            m_filenames.Clear();
            m_filenames.Add(dstpath);
        }

        /// <summary>
        /// Copies the pages of the TIFF files to dstpath line by line, each page keeping its own
        /// compression, depth and resolution (nothing is decoded to colour and re-reduced).
        /// </summary>
        public void JoinTIFFImagesUsingTifMulti(string dstpath)
        {
            using (Tiff dst = Open(dstpath, "w"))
            {
                foreach (string file in m_filenames)
                {
                    using (Tiff src = Open(file, "r"))
                    {
                        // A freshly opened TIFF already stands on its first directory, so each
                        // page is copied before ReadDirectory moves on; the loop ends when no
                        // further page exists.
                        do
                        {
                            CopyPage(src, dst, file);
                        } while (src.ReadDirectory());
                    }
                }
            }
            m_filenames.Clear();
            m_filenames.Add(dstpath);
        }

        /// <summary>
        /// Writes page index (from 0) of the TIFF file srcpath to dstpath as a one-page TIFF,
        /// copied line by line so that it keeps its compression, depth and resolution.
        /// </summary>
        public static void SavePage(string srcpath, int index, string dstpath)
        {
            using (Tiff src = Open(srcpath, "r"))
            {
                // Example: index 2 on a two-page file fails with "has no page 3", and dstpath is
                // never opened.
                if (!src.SetDirectory((short)index))
                    throw new IOException("TIFF file " + srcpath + " has no page " + (index + 1));
                using (Tiff dst = Open(dstpath, "w"))
                    CopyPage(src, dst, srcpath);
            }
        }

        private static Tiff Open(string path, string mode)
        {
            Tiff tif = Tiff.Open(path, mode);
            if (tif == null)
                throw new IOException("Cannot open TIFF file " + path);
            return tif;
        }

        private static void WritePage(Tiff dst, Bitmap page, EncoderValue compression, float xres, float yres)
        {
            int w = page.Width, h = page.Height;
            // The three fax-style encodings take one bit per pixel, so those pages are reduced;
            // every other value keeps 24-bit colour.
            bool bilevel = compression == EncoderValue.CompressionCCITT3 || compression == EncoderValue.CompressionCCITT4 || compression == EncoderValue.CompressionRle;
            dst.SetField(TiffTag.SUBFILETYPE, FileType.PAGE);
            dst.SetField(TiffTag.IMAGEWIDTH, w);
            dst.SetField(TiffTag.IMAGELENGTH, h);
            dst.SetField(TiffTag.PLANARCONFIG, PlanarConfig.CONTIG);
            // One strip holds the whole page, and SUBFILETYPE PAGE marks the directory as a page
            // of a multi-page document.
            dst.SetField(TiffTag.ROWSPERSTRIP, h);
            if (xres > 0 && yres > 0)
            {
                dst.SetField(TiffTag.XRESOLUTION, xres);
                dst.SetField(TiffTag.YRESOLUTION, yres);
                dst.SetField(TiffTag.RESOLUTIONUNIT, ResUnit.INCH);
            }
            if (bilevel)
            {
                dst.SetField(TiffTag.BITSPERSAMPLE, 1);
                dst.SetField(TiffTag.SAMPLESPERPIXEL, 1);
                // MINISWHITE makes a set bit black, which matches the bits set by the threshold
                // loop below.
                dst.SetField(TiffTag.PHOTOMETRIC, Photometric.MINISWHITE);
                dst.SetField(TiffTag.COMPRESSION, compression == EncoderValue.CompressionCCITT4 ? Compression.CCITTFAX4 : compression == EncoderValue.CompressionCCITT3 ? Compression.CCITTFAX3 : Compression.CCITTRLE);
            }
            else
            {
                dst.SetField(TiffTag.BITSPERSAMPLE, 8);
                dst.SetField(TiffTag.SAMPLESPERPIXEL, 3);
                dst.SetField(TiffTag.PHOTOMETRIC, Photometric.RGB);
                dst.SetField(TiffTag.COMPRESSION, compression == EncoderValue.CompressionNone ? Compression.NONE : Compression.LZW);
            }

            // LockBits with Format24bppRgb returns every pixel as three bytes in blue, green, red
            // order, whatever the page's own format, with rows Stride bytes apart.
            BitmapData data = page.LockBits(new Rectangle(0, 0, w, h), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb);
            try
            {
                byte[] bgr = new byte[data.Stride];
                // Example: a page 10 pixels wide needs (10+7)/8 = 2 bytes a line when bilevel, or
                // 30 bytes in RGB.
                byte[] line = new byte[bilevel ? (w + 7) / 8 : w * 3];
                for (int y = 0; y < h; y++)
                {
                    System.Runtime.InteropServices.Marshal.Copy(data.Scan0 + y * data.Stride, bgr, 0, data.Stride);
                    // Bits are OR-ed in, so the line must start at zero on every row.
                    Array.Clear(line, 0, line.Length);
                    for (int x = 0; x < w; x++)
                    {
                        // The weights sum to 1000, so the threshold is a brightness of 128 out of
                        // 255. Pure red (255,0,0) gives 76245 and turns black; mid grey 128 gives
                        // exactly 128000 and stays white. Pixel 10 sets mask 0x20 in byte 1.
                        byte b = bgr[x * 3], g = bgr[x * 3 + 1], r = bgr[x * 3 + 2];
                        if (!bilevel)
                        {
                            line[x * 3] = r;
                            line[x * 3 + 1] = g;
                            line[x * 3 + 2] = b;
                        }
                        else if (r * 299 + g * 587 + b * 114 < 128000)
                            line[x >> 3] |= (byte)(0x80 >> (x & 7));
                    }
                    dst.WriteScanline(line, y);
                }
            }
            finally
            {
                page.UnlockBits(data);
            }
            // Closes this page's directory, so the next page's fields go into a new one.
            dst.WriteDirectory();
        }

        /// <summary>
        /// Tags copied from each source page. Absent ones are skipped, so the new page keeps the
        /// old page's encoding and layout.
        /// </summary>
        private static readonly TiffTag[] s_pagetags =
        {
            TiffTag.IMAGEWIDTH, TiffTag.IMAGELENGTH, TiffTag.BITSPERSAMPLE, TiffTag.SAMPLESPERPIXEL,
            TiffTag.COMPRESSION, TiffTag.PHOTOMETRIC, TiffTag.FILLORDER, TiffTag.PLANARCONFIG,
            TiffTag.ROWSPERSTRIP, TiffTag.XRESOLUTION, TiffTag.YRESOLUTION, TiffTag.RESOLUTIONUNIT,
            TiffTag.T4OPTIONS, TiffTag.T6OPTIONS, TiffTag.PREDICTOR, TiffTag.COLORMAP,
            TiffTag.EXTRASAMPLES, TiffTag.SAMPLEFORMAT, TiffTag.ORIENTATION
        };

        private static void CopyPage(Tiff src, Tiff dst, string file)
        {
            if (src.IsTiled())
                throw new IOException("Tiled TIFF pages cannot be joined: " + file);
            foreach (TiffTag tag in s_pagetags)
            {
                // GetField returns null for a tag the page lacks. Present values are unwrapped to
                // plain objects for SetField.
                FieldValue[] value = src.GetField(tag);
                if (value != null)
                    dst.SetField(tag, Array.ConvertAll(value, v => v.Value));
            }
            dst.SetField(TiffTag.SUBFILETYPE, FileType.PAGE);

            int h = src.GetField(TiffTag.IMAGELENGTH)[0].ToInt();
            FieldValue[] planar = src.GetField(TiffTag.PLANARCONFIG);
            FieldValue[] spp = src.GetField(TiffTag.SAMPLESPERPIXEL);
            // With separate planes, each sample is its own run of lines. An RGB page stored
            // SEPARATE is copied as three passes of h lines; any other page is copied in one pass.
            int planes = planar != null && (PlanarConfig)planar[0].ToInt() == PlanarConfig.SEPARATE && spp != null ? spp[0].ToInt() : 1;
            byte[] line = new byte[src.ScanlineSize()];
            for (short s = 0; s < planes; s++)
            {
                for (int y = 0; y < h; y++)
                {
                    // Lines are written in order from 0. A failed read or write stops the copy and
                    // reports the 0-based line number.
                    if (!src.ReadScanline(line, y, s) || !dst.WriteScanline(line, y, s))
                        throw new IOException("Cannot copy line " + y + " of " + file);
                }
            }
            dst.WriteDirectory();
        }
    }
}
