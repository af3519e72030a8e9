// Stand-in for the OCR engine's recognizer: hands a page image to Debian's tesseract-ocr (tsv
// output: one row per word with block, paragraph, box and confidence) and builds the layout from it.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Linq;

namespace FREngine
{
    internal static class Tesseract
    {
        /// <summary>Words below this confidence (0-100) are suspicious.</summary>
        const double SuspiciousBelow = 60;

        internal static Layout Recognize(Bitmap image, HashSet<string> dictionary)
        {
            Layout layout = new Layout();
            TextBlock block = null;
            Paragraph paragraph = null;
            string lastBlock = null, lastParagraph = null;
            foreach (string line in Run(image).Split('\n').Skip(1))
            {
                // level page block par line word left top width height conf text
                string[] f = line.TrimEnd('\r').Split('\t');
                if (f.Length < 12 || f[0] != "5" || f[11].Trim().Length == 0)
                    continue;
                Rectangle rect = new Rectangle(int.Parse(f[6]), int.Parse(f[7]), int.Parse(f[8]), int.Parse(f[9]));
                if (f[2] != lastBlock)
                {
                    block = new TextBlock(new Region(rect));
                    layout.Blocks.List.Add(block);
                    lastBlock = f[2];
                    lastParagraph = null;
                }
                if (f[3] != lastParagraph)
                {
                    paragraph = new Paragraph();
                    block.Text.Paragraphs.List.Add(paragraph);
                    lastParagraph = f[3];
                }
                block.Region.Rects[0] = Rectangle.Union(block.Region.Rects[0], rect);
                // Characters outside the English alphabet of the language are not recognized: '^'.
                string text = new string(f[11].Trim().Select(c => c >= ' ' && c <= '~' ? c : '^').ToArray());
                paragraph.Words.List.Add(new Word
                {
                    Rect = rect,
                    Text = text,
                    IsSuspicious = double.Parse(f[10], CultureInfo.InvariantCulture) < SuspiciousBelow,
                    IsWordFromDictionary = dictionary.Contains(text.Trim(text.Where(c => !char.IsLetterOrDigit(c)).ToArray())),
                });
            }
            foreach (Block b in layout.Blocks.List)
                foreach (Paragraph p in b.GetAsTextBlock().Text.Paragraphs.List)
                    p.Synthesize();
            return layout;
        }

        static string Run(Bitmap image)
        {
            string png = Path.GetTempFileName();
            try
            {
                image.Save(png, ImageFormat.Png);
                ProcessStartInfo start = new ProcessStartInfo("tesseract", "\"" + png + "\" stdout -l eng tsv")
                {
                    UseShellExecute = false,
                    RedirectStandardOutput = true,
                    RedirectStandardError = true,
                    CreateNoWindow = true,
                };
                using (Process process = Process.Start(start))
                {
                    var errors = process.StandardError.ReadToEndAsync();
                    string output = process.StandardOutput.ReadToEnd();
                    process.WaitForExit();
                    if (process.ExitCode != 0)
                        throw new InvalidOperationException("Recognition failed: " + errors.Result);
                    return output;
                }
            }
            catch (Win32Exception)
            {
                throw new InvalidOperationException("Recognition needs tesseract (Debian package tesseract-ocr).");
            }
            finally
            {
                File.Delete(png);
            }
        }
    }
}
