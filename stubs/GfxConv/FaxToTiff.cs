// Stand-in for fax2tif.dll: turns a fax file fetched from the fax server into a TIFF. The server
// stand-in keeps each document as it was sent, so an image is re-saved as TIFF (a TIFF is copied with
// all its pages) and a text document is set on a fax-width page. Returns 0 when done, as the caller reads it.
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;

namespace GfxConv
{
    public static class FaxToTiff
    {
        public static int Fax2Tif(string faxName, string tifName)
        {
            faxName = Converter.Local(faxName);
            tifName = Converter.Local(tifName);
            try
            {
                int type = Converter.get_file_type(faxName);
                if (type == Converter.GFX_TIF)
                    File.Copy(faxName, tifName, true);
                else if (type != Converter.GFX_UNKNOWN)
                {
                    string bmp = tifName + ".bmp";
                    if (Converter.convert_to_BMP(faxName, bmp, null) == 0) return 1;
                    using (Bitmap image = new Bitmap(bmp)) image.Save(tifName, ImageFormat.Tiff);
                    File.Delete(bmp);
                }
                else
                {
                    Bitmap page = null;
                    try { page = new Bitmap(faxName); }
                    catch (ArgumentException) { page = TextPage(File.ReadAllText(faxName)); }
                    using (page) page.Save(tifName, ImageFormat.Tiff);
                }
                return 0;
            }
            catch (Exception)
            {
                return 1;
            }
        }

        // A page 1728 dots wide (the fax line) at 200 dpi, A4 high.
        static Bitmap TextPage(string text)
        {
            Bitmap page = new Bitmap(1728, 2292);
            page.SetResolution(200, 200);
            using (Graphics g = Graphics.FromImage(page))
            using (Font font = new Font(FontFamily.GenericMonospace, 10))
            {
                g.Clear(Color.White);
                g.DrawString(text, font, Brushes.Black, new RectangleF(100, 100, 1528, 2092));
            }
            return page;
        }
    }
}
