// Stand-in for GfxConv.dll: tells PCX, TIFF and BMP files apart by their headers and converts them to
// BMP, decoding PCX itself (GDI+ does not read it). Results as the callers read them: 1 done, 0 not.
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;

namespace GfxConv
{
    public static class Converter
    {
        public const int GFX_UNKNOWN = 0, GFX_PCX = 1, GFX_TIF = 2, GFX_BMP = 3;

        /// <summary>A path as the callers give it, with backslashes.</summary>
        internal static string Local(string path)
        {
            return path == null ? null : path.Replace('\\', Path.DirectorySeparatorChar);
        }

        public static int get_file_type(string name)
        {
            name = Local(name);
            byte[] head = new byte[4];
            try
            {
                using (FileStream file = File.OpenRead(name))
                    if (file.Read(head, 0, 4) < 4) return GFX_UNKNOWN;
            }
            catch (Exception) { return GFX_UNKNOWN; }
            if (head[0] == 0x0A && head[1] <= 5 && head[2] == 1) return GFX_PCX;
            if ((head[0] == 'I' && head[1] == 'I' && head[2] == 42) || (head[0] == 'M' && head[1] == 'M' && head[3] == 42)) return GFX_TIF;
            if (head[0] == 'B' && head[1] == 'M') return GFX_BMP;
            return GFX_UNKNOWN;
        }

        /// <summary>Writes src as a BMP to dest; a failure is written to logName when one is given.</summary>
        public static int convert_to_BMP(string src, string dest, string logName)
        {
            src = Local(src);
            dest = Local(dest);
            try
            {
                using (Bitmap image = get_file_type(src) == GFX_PCX ? ReadPcx(File.ReadAllBytes(src)) : new Bitmap(src))
                    image.Save(dest, ImageFormat.Bmp);
                return 1;
            }
            catch (Exception e)
            {
                if (!string.IsNullOrEmpty(logName)) File.AppendAllText(logName, src + ": " + e.Message + Environment.NewLine);
                return 0;
            }
        }

        /// <summary>Decodes a run-length PCX of 1 to 4 planes of 1 bit, or 1 (palette) or 3 (RGB) planes of 8 bits.</summary>
        static Bitmap ReadPcx(byte[] data)
        {
            int bits = data[3], planes = data[65], bytesPerLine = BitConverter.ToUInt16(data, 66);
            int width = BitConverter.ToUInt16(data, 8) - BitConverter.ToUInt16(data, 4) + 1;
            int height = BitConverter.ToUInt16(data, 10) - BitConverter.ToUInt16(data, 6) + 1;
            if ((bits != 1 || planes > 4) && (bits != 8 || (planes != 1 && planes != 3)))
                throw new NotSupportedException("PCX with " + planes + " planes of " + bits + " bits");
            byte[] lines = new byte[bytesPerLine * planes * height];
            for (int i = 128, o = 0; o < lines.Length && i < data.Length; )
            {
                int count = 1;
                byte value = data[i++];
                if ((value & 0xC0) == 0xC0) { count = value & 0x3F; value = data[i++]; }
                while (count-- > 0 && o < lines.Length) lines[o++] = value;
            }
            Bitmap image = new Bitmap(width, height, PixelFormat.Format24bppRgb);
            for (int y = 0; y < height; y++)
                for (int x = 0; x < width; x++)
                {
                    int row = y * bytesPerLine * planes;
                    Color colour;
                    if (bits == 8 && planes == 3)
                        colour = Color.FromArgb(lines[row + x], lines[row + bytesPerLine + x], lines[row + 2 * bytesPerLine + x]);
                    else if (bits == 8)
                    {
                        int p = data.Length - 768 + 3 * lines[row + x];
                        colour = Color.FromArgb(data[p], data[p + 1], data[p + 2]);
                    }
                    else
                    {
                        int index = 0;
                        for (int plane = 0; plane < planes; plane++)
                            index |= ((lines[row + plane * bytesPerLine + x / 8] >> (7 - x % 8)) & 1) << plane;
                        colour = planes == 1 ? (index == 1 ? Color.White : Color.Black)
                            : Color.FromArgb(data[16 + 3 * index], data[17 + 3 * index], data[18 + 3 * index]);
                    }
                    image.SetPixel(x, y, colour);
                }
            return image;
        }
    }
}
