using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using BitMiracle.LibTiff.Classic;

namespace DbAcqCommon
{
    /// <summary>
    /// Encapsulates image cache used by the scan page and scan document.  
    /// Includes image loading and caching functions and image compression handling capabilities.
    /// </summary>
    public class ImageHandler
    {
        #region Data

        List<string> m_filenames = new List<string>();

        #endregion

        /// <summary>
        /// Gets the cached local temporary files that were created.  These are the page files.
        /// </summary>
        public List<string> FileNames
        {
            get { return m_filenames; }
        }
        /// <summary>
        /// Checks if image files are loaded and ready for access.  Empty files will consider cached files not present
        /// </summary>
        /// <returns>true if there exists one or more file names, false otherwise</returns>
        public bool ImagesCached()
        {
            bool bret = false;

            // Returns true only when at least one page file name is held.
            if (m_filenames.Count > 0)
                bret = true;
            return bret;
        }
        private bool TryCreateFolder(string folder)
        {
            // An existing folder counts as success without any further checks.
            if (!System.IO.Directory.Exists(folder))
            {
                try
                {
                    System.IO.Directory.CreateDirectory(folder);
                }
                catch (System.Exception exc)
                {
                    Globals.LogErrorMessage(exc.ToString());
                    return false;
                }
            }
            return true;
        }
        private bool TryCopyFile(string sourcefile, string targetfile, List<string> filenames)
        {
            try
            {
                // File.Copy without overwrite throws when the target already exists. In that case
                // the copy is reported as failed and the name is not added.
                File.Copy(sourcefile, targetfile);
                filenames.Add(targetfile);
            }
            catch (System.Exception exc)
            {
                Globals.LogErrorMessage(exc.ToString());
                System.Windows.Forms.MessageBox.Show(exc.Message, "Import Image", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            return true;
        }
        /// <summary>
        /// Copies the specified original file and image to the folder indicated, 
        /// creating files of same data with names as specific by the parameters
        /// </summary>
        /// <param name="sourcename">Original full path of image file being copied</param>
        /// <param name="targetfolder">The encapsulating target folder for copied images</param>
        /// <param name="targetprefix">The copied image name prefix</param>
        /// <param name="targetidxfrom">The staring index to pad as suffix in copied image names</param>
        /// <param name="pagecount">The number of pages as multi-page image size metadata</param>
        /// <returns>true of all copies were OK</returns>
        public bool CopyImage(string sourcename, string targetfolder, string targetprefix, int targetidxfrom, int pagecount)
        {
            return CopyImage(sourcename, targetfolder, targetprefix, targetidxfrom, pagecount, ref m_filenames);
        }
        /// <summary>
        /// Copies the specified original file and image to the folder indicated, 
        /// creating files of same data with names as specific by the parameters
        /// </summary>
        /// <param name="sourcename">Original full path of image file being copied</param>
        /// <param name="targetfolder">The encapsulating target folder for copied images</param>
        /// <param name="targetprefix">The copied image name prefix</param>
        /// <param name="targetidxfrom">The staring index to pad as suffix in copied image names</param>
        /// <param name="pagescount">The number of pages as multi-page image size metadata</param>
        /// <param name="outfilenames">List that is cleared before the copy and receives the copied file names</param>
        /// <returns>true of all copies were OK</returns>
        public bool CopyImage(string sourcename, string targetfolder, string targetprefix, int targetidxfrom, int pagescount, ref List<string> outfilenames)
        {
            FrameDimension dimensions = null;
            Image bmpsource = null;
            int pagescountsource = 0;
            string strerrmsg = "";
            Bitmap bmppage = null;
            string targetname = "";
            string extstring = "";
            int lastdot;

            // Target names are built by plain concatenation below, so the folder must end in a
            // separator first.
            Globals.AppendTrailingDirSeparators(ref targetfolder);

            bool bOK = TryCreateFolder(targetfolder);
            if (!bOK)
            {
                System.Windows.Forms.MessageBox.Show("Unable to create image target folder", "Copy Image", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            // The list is cleared before the source is checked, so it is empty after any later
            // failure. In the five-argument overload this is the cache list itself, and its names
            // are dropped without deleting the files.
            outfilenames.Clear();

            bOK = File.Exists(sourcename);
            if (!bOK)
            {
                System.Windows.Forms.MessageBox.Show("File does not exist", "Copy Image", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            // lastdot > 0 and the length check exclude a leading or trailing dot. With no usable
            // dot, extstring stays empty and the target name ends in ".".
            lastdot = sourcename.LastIndexOf('.');
            if (lastdot > 0 && lastdot < sourcename.Length - 1)
            {
                extstring = sourcename.Substring(lastdot + 1);
            }
            // A ".tiff" source produces targets ending in the first three letters, keeping the
            // source's case, for example ".tif" or ".TIF".
            if (extstring.ToUpper() == "TIFF")
                extstring = extstring.Substring(0, 3);

            bOK = TryCreateImage(sourcename, ref bmpsource, ref dimensions, ref pagescountsource, ref strerrmsg);
            if (!bOK)
            {
                System.Windows.Forms.MessageBox.Show(strerrmsg, "Copy Image", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            // Pages are saved only when TryCreateImage reported at least one frame.
            bOK = pagescountsource > 0;
            if (!bOK)
            {
                System.Windows.Forms.MessageBox.Show("File format is incorrect", "Copy Image", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                ClearImage(ref bmpsource);
                return false;
            }

            if (pagescountsource == 1)  // just copy the whole file
            {
                targetname = targetfolder + targetprefix + Globals.PaddedFileIndexTo4(targetidxfrom) + "." + extstring;
                // Image.FromFile keeps the source file locked until the image is disposed, so it
                // is released before the file is copied.
                ClearImage(ref bmpsource);        // done, closes any open image file handles upto the garbage collector
                bOK = TryCopyFile(sourcename, targetname, outfilenames);
                if (!bOK)
                    return false;
            }
            else
            {
                // A pagescount of 1 means only the first page of a multi-page source is saved. Any
                // other value saves every page.
                if (pagescount == 1)  // we are not to copy images whole
                    pagescountsource = 1;
                for (int i = 0; i < pagescountsource; i++)
                {
                    // Page i is named from targetidxfrom + i. With targetidxfrom 7 and three
                    // pages, the files get indices 7, 8 and 9.
                    int targetidx = i + targetidxfrom;
                    targetname = targetfolder + targetprefix + Globals.PaddedFileIndexTo4(targetidx) + "." + extstring;

                    bOK = TrySelectActiveFrame(bmpsource, dimensions, i, ref strerrmsg);
                    if (!bOK)
                    {
                        System.Windows.Forms.MessageBox.Show(strerrmsg, "Open Image Pane", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        return false;
                    }
                    try
                    {
                        // bmpsource is typed Image, so this calls the private overload, which
                        // saves the selected frame black and white at half brightness. The static
                        // Bitmap overload, which converts to bitonal first, is not used here.
                        SaveTIFF(bmpsource, targetname, EncoderValue.CompressionCCITT4);

                        // A name is recorded only if the file now exists. Pages saved before a
                        // later failure stay on disk and in the list; Dispose removes those of
                        // the handler's own list.
                        bOK = File.Exists(targetname);
                        if (bOK)
                            outfilenames.Add(targetname);
                    }
                    catch (System.Exception exc)
                    {
                        Globals.LogErrorMessage(exc.ToString());
                        System.Windows.Forms.MessageBox.Show(exc.Message, "Save Tif Image",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        return false;
                    }
                    ClearBitmap(ref bmppage);
                }
                ClearImage(ref bmpsource);  // closes all open image file handles for garbage collector (minor handled leak by MS .NET GDI)
            }
            return true;
        }
        private void ClearImage(ref Image image)
        {
            if (image != null)
            {
                image.Dispose();        // try not to rely on finalize or gc
                image = null;
            }
        }
        private void ClearBitmap(ref Bitmap bitmap)
        {
            if (bitmap != null)             // this does not always happen
            {
                bitmap.Dispose();           // try not to rely on finalize or gc
                bitmap = null;
            }
        }
        private bool TryCreateImage(string filename, ref Image image, ref FrameDimension framedimensions, ref int pagescount, ref string strerrmsg)
        {
            System.Exception exc;

            try
            {
                image = Image.FromFile(filename.Replace('\\', Path.DirectorySeparatorChar));
            }
            catch (System.Exception exc1)    // assuming general exception as ImageAnimator exceptions are not well documented
            {
                exc = exc1;
                Globals.LogErrorMessage(exc.ToString());
                strerrmsg = String.Format("Unable to interpret file compression!\n\r{0}", exc.ToString());
                return false;
            }

            framedimensions = null;
            try
            {
                // A failure here does not return. The message is set, but the outcome is decided
                // by the frame count below.
                framedimensions = new FrameDimension(image.FrameDimensionsList[0]);
            }
            catch (System.Exception exc1)
            {
                exc = exc1;
                Globals.LogErrorMessage(exc.ToString());
                strerrmsg = String.Format("Unable to interpret file compression!\n\r{0}", exc.ToString());
            }

            int nCount = 0;
            try
            {
                nCount = image.GetFrameCount(framedimensions);  // return value of 1 when there is only one page
            }
            catch (System.Exception exc1)
            {
                exc = exc1;
                Globals.LogErrorMessage(exc.ToString());
                strerrmsg = String.Format("Unable to interpret file compression!\n\r{0}", exc.ToString());
                return false;
            }

            // A count of zero or less is treated as unreadable, and pagescount is left unchanged.
            if (nCount <= 0)
            {
                strerrmsg = "Unable to deduce number of image pages";
                return false;
            }
            else
            {
                pagescount = nCount;      
                return true;                // this is it, path through each image page only
            }
        }
        private bool TrySelectActiveFrame(Image image, FrameDimension framedimensions, int pageidx, ref string strerrmsg)
        {
            try
            {
                image.SelectActiveFrame(framedimensions, pageidx);
            }
            catch (System.Exception exc1)
            {
                Globals.LogErrorMessage(exc1.ToString());
                strerrmsg = String.Format("Unable to interpret file compression!\n\r{0}", exc1.ToString());
                return false;
            }
            return true;
        }
        private bool TryCreateBitmap(Image image, ref Bitmap bitmap, FrameDimension framedimensions, int pageidx, ref string strerrmsg)
        {
            System.Exception exc;

            try
            {
                image.SelectActiveFrame(framedimensions, pageidx);
            }
            catch (System.Exception exc1)
            {
                exc = exc1;
                Globals.LogErrorMessage(exc.ToString());
                strerrmsg = String.Format("Unable to interpret file compression!\n\r{0}", exc.ToString());
                return false;
            }

            try
            {
                bitmap = new Bitmap(image);
            }
            catch (System.Exception exc1)
            {
                exc = exc1;
                Globals.LogErrorMessage(exc.ToString());
                strerrmsg = String.Format("Unable to interpret file compression!\n\r{0}", exc.ToString());
                return false;
            }
            return true;
        }
        private void SaveTIFF(Image bmp, string outfile, EncoderValue tiffcompression)
        {
            // Throwing when no TIFF encoder is found leaves the caller's catch to log and report
            // the failure.
            ImageCodecInfo codecinfo = getCodecForstring("image/tiff");

            if (codecinfo == null)
            {
                throw new Exception("Unable to save to TIFF compression");
            }

            try
            {
                EncoderParameters encoderparameters = new EncoderParameters(1);

                System.Drawing.Imaging.Encoder encodercompression = System.Drawing.Imaging.Encoder.Compression;
                EncoderParameter encoder = new EncoderParameter(encodercompression, (long)tiffcompression);
                encoderparameters.Param[0] = encoder;

                SaveBitonalTIFF(bmp, outfile, tiffcompression);
            }
            catch (System.Exception exc)
            {
                Globals.LogErrorMessage(exc.ToString());
                throw new Exception("Save TIFF format failed, " + exc.ToString());
            }
        }
        /// <summary>
        /// Static utility function to generate JPEG page images from bitmap images
        /// </summary>
        /// <param name="bmp">The source system bitmap of an image file page</param>
        /// <param name="outfile">The output file path</param>
        /// <param name="quality">The output compression quality of JPEG bit rate</param>
        public static void SaveJPEG(Bitmap bmp, string outfile, int quality)
        {
            ImageCodecInfo codecinfo = getCodecForstring("image/jpeg");

            if (codecinfo == null)
            {
                throw new Exception("Unable to save to specified JPEG compression");
            }

            try
            {
                EncoderParameters encoderparameters = new EncoderParameters(1);

                System.Drawing.Imaging.Encoder encodercompression = System.Drawing.Imaging.Encoder.Quality;
                // The JPEG encoder takes Quality in the range 0 to 100, passed as a long.
                EncoderParameter encoder = new EncoderParameter(encodercompression, (long)quality);
                encoderparameters.Param[0] = encoder;

                bmp.Save(outfile.Replace('\\', Path.DirectorySeparatorChar), codecinfo, encoderparameters);
            }
            catch (System.Exception exc)
            {
                Globals.LogErrorMessage(exc.ToString());
                throw new Exception("Save JPEG format failed, " + exc.ToString());   
            }
        }
        /// <summary>
        /// Static utility function to generate TIFF page images from bitmap images
        /// </summary>
        /// <param name="bmp">The source system bitmap of an image file page</param>
        /// <param name="outfile">The output file path</param>
        /// <param name="tiffcompression">The output compression technology to use</param>
        public static void SaveTIFF(Bitmap bmp, string outfile, EncoderValue tiffcompression)
        {
            ImageCodecInfo codecinfo = getCodecForstring("image/tiff");

            if (codecinfo == null)
            {
                throw new Exception("Unable to save to TIFF compression");
            }

            try
            {
                EncoderParameters encoderparameters = new EncoderParameters(1);

                System.Drawing.Imaging.Encoder encodercompression = System.Drawing.Imaging.Encoder.Compression;
                EncoderParameter encoder = new EncoderParameter(encodercompression, (long)tiffcompression);
                encoderparameters.Param[0] = encoder;

                // The CCITT compressions are intended for 1-bit images, so every input is
                // converted to bitonal first. The converted copy is disposed after saving.
                Bitmap bonitalbmp = ConvertToBitonal(bmp);
                SaveBitonalTIFF(bonitalbmp, outfile, tiffcompression);
                bonitalbmp.Dispose();
            }
            catch (System.Exception exc)
            {
                throw new Exception("Save TIFF format failed, " + exc.ToString());
            }
        }
        /// <summary>
        /// Writes the page as a black and white TIFF (black below half brightness) with CCITT group 3
        /// or 4 compression through LibTiff.NET, as the GDI+ of Mono has no CCITT encoder.
        /// </summary>
        private static void SaveBitonalTIFF(Image page, string outfile, EncoderValue tiffcompression)
        {
            using (Bitmap bmp = new Bitmap(page))
            using (Tiff tif = Tiff.Open(outfile.Replace('\\', Path.DirectorySeparatorChar), "w"))
            {
                if (tif == null)
                    throw new IOException("Unable to create " + outfile);
                tif.SetField(TiffTag.IMAGEWIDTH, bmp.Width);
                tif.SetField(TiffTag.IMAGELENGTH, bmp.Height);
                tif.SetField(TiffTag.BITSPERSAMPLE, 1);
                tif.SetField(TiffTag.SAMPLESPERPIXEL, 1);
                tif.SetField(TiffTag.PHOTOMETRIC, Photometric.MINISWHITE);
                tif.SetField(TiffTag.COMPRESSION, tiffcompression == EncoderValue.CompressionCCITT3 ? Compression.CCITTFAX3 : Compression.CCITTFAX4);
                tif.SetField(TiffTag.ROWSPERSTRIP, bmp.Height);
                if (page.HorizontalResolution > 0 && page.VerticalResolution > 0)
                {
                    tif.SetField(TiffTag.XRESOLUTION, page.HorizontalResolution);
                    tif.SetField(TiffTag.YRESOLUTION, page.VerticalResolution);
                    tif.SetField(TiffTag.RESOLUTIONUNIT, ResUnit.INCH);
                }
                BitmapData data = bmp.LockBits(new Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb);
                byte[] row = new byte[data.Stride];
                for (int y = 0; y < bmp.Height; y++)
                {
                    System.Runtime.InteropServices.Marshal.Copy(data.Scan0 + y * data.Stride, row, 0, data.Stride);
                    byte[] line = new byte[(bmp.Width + 7) / 8];
                    for (int x = 0; x < bmp.Width; x++)
                        if (row[x * 3] + row[x * 3 + 1] + row[x * 3 + 2] < 384)
                            line[x >> 3] |= (byte)(0x80 >> (x & 7));
                    tif.WriteScanline(line, y);
                }
                bmp.UnlockBits(data);
            }
        }
        /// <summary>
        /// Converts the provided image to a bionalized image by applying bonital transformation and threshold algorithms to the image
        /// Use to support TIFF compression of 1-channel pixel formats
        /// </summary>
        /// <param name="original">The input bitmap RGB formatted bitmap</param>
        /// <returns>The output bitmap bonital single channel pixel-formatted bitmap for TIFF compression</returns>
        public static Bitmap ConvertToBitonal(Bitmap original)
        {
            Bitmap source = null;

            // LockBits below reads the source as 32bppArgb with 4 bytes per pixel, so any other
            // format is first redrawn into a 32bppArgb copy at the same resolution.
            if (original.PixelFormat != PixelFormat.Format32bppArgb)
            {
                source = new Bitmap(original.Width, original.Height, PixelFormat.Format32bppArgb);
                source.SetResolution(original.HorizontalResolution, original.VerticalResolution);
                using (System.Drawing.Graphics g = Graphics.FromImage(source))
                {
                    g.DrawImageUnscaled(original, 0, 0);
                }
            }
            else
            {
                source = original;
            }

            // Lock source bitmap in memory
            BitmapData sourceData = source.LockBits(new Rectangle(0, 0, source.Width, source.Height),
                ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb);

            // Copy image data to binary array
            int imageSize = sourceData.Stride * sourceData.Height;
            byte[] sourceBuffer = new byte[imageSize];
            System.Runtime.InteropServices.Marshal.Copy(sourceData.Scan0, sourceBuffer, 0, imageSize);

            // Unlock source bitmap
            source.UnlockBits(sourceData);

            // Create destination bitmap
            Bitmap destination = new Bitmap(source.Width, source.Height, PixelFormat.Format1bppIndexed);
            // The resolution is taken from the original, so the output keeps the scan's DPI even
            // when a converted copy was used.
            destination.SetResolution(original.HorizontalResolution, original.VerticalResolution);

            // Lock destination bitmap in memory
            BitmapData destinationData = destination.LockBits(new Rectangle(0, 0, destination.Width, destination.Height),
                ImageLockMode.WriteOnly, PixelFormat.Format1bppIndexed);

            // Create destination buffer
            imageSize = destinationData.Stride * destinationData.Height;
            byte[] destinationBuffer = new byte[imageSize];

            int sourceIndex = 0;
            int destinationIndex = 0;
            int pixelTotal = 0;
            byte destinationValue = 0;
            // pixelValue is the bit mask for the current pixel within a destination byte. It
            // starts at 128, so the first pixel of each group of eight goes in the most
            // significant bit, as Format1bppIndexed requires.
            int pixelValue = 128;
            int height = source.Height;
            int width = source.Width;
            int threshold = 500;

            // Iterate lines
            for (int y = 0; y < height; y++)
            {
                // Each row restarts at its own stride offset in both buffers. Destination rows are
                // padded to 4 bytes, and the padding bytes stay zero.
                sourceIndex = y * sourceData.Stride;
                destinationIndex = y * destinationData.Stride;
                destinationValue = 0;
                pixelValue = 128;

                // Iterate pixels
                for (int x = 0; x < width; x++)
                {
                    // Compute pixel brightness (i.e. total of Red, Green, and Blue values)
                    pixelTotal = sourceBuffer[sourceIndex] + sourceBuffer[sourceIndex + 1] + sourceBuffer[sourceIndex + 2];
                    // In memory a 32bppArgb pixel is stored as blue, green, red, alpha, so this
                    // sums the three colour bytes and ignores alpha. The maximum is 765; a total
                    // above 500 sets the bit. For example, 200+180+150 = 530 sets it, and
                    // 160+160+160 = 480 leaves it clear.
                    if (pixelTotal > threshold)
                    {
                        destinationValue += (byte)pixelValue;
                    }
                    if (pixelValue == 1)
                    {
                        destinationBuffer[destinationIndex] = destinationValue;
                        destinationIndex++;
                        destinationValue = 0;
                        pixelValue = 128;
                    }
                    else
                    {
                        pixelValue >>= 1;
                    }
                    sourceIndex += 4;
                }
                // This flushes a partly filled last byte of the row. For a width of 10, the first
                // byte is written after 8 pixels, and the remaining 2 pixels sit in the top two
                // bits of a second byte that is written here.
                if (pixelValue != 128)
                {
                    destinationBuffer[destinationIndex] = destinationValue;
                }
            }

            // Copy binary image data to destination bitmap
            System.Runtime.InteropServices.Marshal.Copy(destinationBuffer, 0, destinationData.Scan0, imageSize);

            // Unlock destination bitmap
            destination.UnlockBits(destinationData);

            // The caller owns the returned bitmap and must dispose it.
            return destination;
        }
        /// <summary>
        /// Disposal of temporary local image files in cached list, files will delete.  Returns no error
        /// </summary>
        public void Dispose()
        {
            // A file that cannot be deleted is logged and skipped, so the remaining files are
            // still attempted.
            foreach (string srcfile in m_filenames)
            {
                try
                {
                    System.IO.File.Delete(srcfile);
                }
                catch (System.Exception exc)
                {
                    Globals.LogErrorMessage(exc.ToString());
                }
            }
            // The list is cleared even when some deletions failed, so those files are no longer
            // tracked.
            m_filenames.Clear();
        }

        private static ImageCodecInfo getCodecForstring(string type)
        {
            ImageCodecInfo[] info = ImageCodecInfo.GetImageEncoders();

            for (int i = 0; i < info.Length; i++)
            {
                // The MIME type is matched without regard to case. Null is returned when no
                // installed encoder matches, and callers throw on null.
                if (info[i].MimeType.ToUpper() == type.ToUpper())
                {
                    return info[i];
                }
            }

            return null;
        }
    }
}
