// Stand-in for the OCR engine's document model: FRDocument with its pages, layout blocks,
// paragraphs, words and character parameters, progress events, RTF export and barcode extraction.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Text;
using ZXing;

namespace FREngine
{
    public delegate void FRDocumentProgressHandler(FRDocument sender, int percentage, ref bool cancel);
    public delegate void FRDocumentPageProcessedHandler(FRDocument sender, int pageIndex, PageProcessingStageEnum stage);

    public class FRDocument
    {
        internal FRDocument(Engine engine) { }

        public event FRDocumentProgressHandler OnProgress;
        public event FRDocumentPageProcessedHandler OnPageProcessed;

        public FRPages Pages { get; } = new FRPages();
        public bool DocumentStructureOutOfDate { get; internal set; }

        /// <summary>Adds every frame of the image file as a page.</summary>
        public void AddImageFile(string fileName, object preprocessingParams, object frameIndices)
        {
            using (Image image = Image.FromStream(new MemoryStream(File.ReadAllBytes(FREngineDll.LocalPath(fileName)))))
            {
                int frames = image.GetFrameCount(FrameDimension.Page);
                for (int i = 0; i < frames; i++)
                {
                    image.SelectActiveFrame(FrameDimension.Page, i);
                    Pages.List.Add(new FRPage(this, new Bitmap(image)));
                }
            }
        }

        /// <summary>Recognizes every page; a handler that sets cancel stops before the next page.</summary>
        public void Process(PageProcessingParams pageProcessingParams, object synthesisParams, object recognitionParams)
        {
            TextLanguage language = pageProcessingParams == null ? null : pageProcessingParams.RecognizerParams.TextLanguage;
            HashSet<string> dictionary = (language ?? PredefinedLanguages.English()).LoadWords();
            for (int i = 0; i < Pages.Count; i++)
            {
                if (Progress(i * 100 / Pages.Count))
                    return;
                Pages[i].Recognize(dictionary);
                if (OnPageProcessed != null)
                    OnPageProcessed(this, i, PageProcessingStageEnum.PPS_TEXT_RECOGNITION_COMPLETE);
            }
            Progress(100);
        }

        /// <summary>Rebuilds the text of the given pages from their (edited) words.</summary>
        public void SynthesizePages(LongsCollection pageIndices, SynthesisParamsForDocument synthesisParams)
        {
            foreach (int index in pageIndices.List)
                Pages[index].Synthesize();
            DocumentStructureOutOfDate = false;
        }

        /// <summary>
        /// This stub ignores the format and exportParams arguments and always writes an ASCII RTF
        /// file holding only the paragraph text of text blocks; the engine it imitates writes the
        /// file in the format that the format argument selects.
        /// </summary>
        public void Export(string fileName, FileExportFormatEnum format, object exportParams)
        {
            StringBuilder rtf = new StringBuilder(@"{\rtf1\ansi\deff0{\fonttbl{\f0 Times New Roman;}}" + "\n");
            for (int i = 0; i < Pages.Count; i++)
            {
                if (Progress(i * 100 / Pages.Count))
                    return;
                if (i > 0)
                    rtf.Append(@"\page" + "\n");
                foreach (Block block in Pages[i].Layout.Blocks.List)
                    if (block.Type == BlockTypeEnum.BT_Text)
                        foreach (Paragraph paragraph in block.GetAsTextBlock().Text.Paragraphs.List)
                            rtf.Append(RtfEscape(paragraph.Text)).Append(@"\par" + "\n");
            }
            File.WriteAllText(FREngineDll.LocalPath(fileName), rtf.Append("}").ToString(), Encoding.ASCII);
            Progress(100);
        }

        public void Close()
        {
            foreach (FRPage page in Pages.List)
                page.Image.Dispose();
            Pages.List.Clear();
        }

        bool Progress(int percentage)
        {
            bool cancel = false;
            if (OnProgress != null)
                OnProgress(this, percentage, ref cancel);
            return cancel;
        }

        static string RtfEscape(string text)
        {
            StringBuilder escaped = new StringBuilder();
            foreach (char c in text)
            {
                if (c == '\\' || c == '{' || c == '}')
                    escaped.Append('\\').Append(c);
                else if (c > 127)
                    escaped.Append(@"\u").Append((int)(short)c).Append('?');
                else
                    escaped.Append(c);
            }
            return escaped.ToString();
        }
    }

    public class FRPage
    {
        readonly FRDocument document;

        internal FRPage(FRDocument document, Bitmap image)
        {
            this.document = document;
            Image = image;
        }

        internal Bitmap Image { get; private set; }
        public Layout Layout { get; private set; } = new Layout();
        public bool PageStructureOutOfDate { get; private set; }

        internal void Recognize(HashSet<string> dictionary)
        {
            Layout = Tesseract.Recognize(Image, dictionary);
        }

        /// <summary>Marks the page for synthesis after a word was changed.</summary>
        internal void WordChanged()
        {
            PageStructureOutOfDate = true;
            document.DocumentStructureOutOfDate = true;
        }

        internal void Synthesize()
        {
            foreach (Block block in Layout.Blocks.List)
                if (block.Type == BlockTypeEnum.BT_Text)
                    foreach (Paragraph paragraph in block.GetAsTextBlock().Text.Paragraphs.List)
                        paragraph.Synthesize();
            PageStructureOutOfDate = false;
        }

        static readonly int[] barcodeTypes = { 1, 2, 4, 8, 0x10, 0x20, 0x40, 0x80, 0x800, 0x8000, 0x10000, 0x20000, 0x40000 };
        static readonly BarcodeFormat[] barcodeFormats = { BarcodeFormat.CODE_39, BarcodeFormat.ITF, BarcodeFormat.EAN_13,
            BarcodeFormat.CODE_128, BarcodeFormat.EAN_8, BarcodeFormat.PDF_417, BarcodeFormat.CODABAR, BarcodeFormat.UPC_E,
            BarcodeFormat.CODE_93, BarcodeFormat.AZTEC, BarcodeFormat.DATA_MATRIX, BarcodeFormat.QR_CODE, BarcodeFormat.UPC_A };

        /// <summary>Adds a barcode block for every barcode of the wanted types found on the page.</summary>
        public void ExtractBarcodes(BarcodeParams barcodeParams, ObjectsExtractionParams extractionParams)
        {
            BarcodeReader reader = new BarcodeReader { AutoRotate = barcodeParams.Orientation != 0 };
            reader.Options.TryHarder = true;
            reader.Options.PossibleFormats = new List<BarcodeFormat>();
            for (int i = 0; i < barcodeTypes.Length; i++)
                if ((barcodeParams.Type & barcodeTypes[i]) != 0)
                    reader.Options.PossibleFormats.Add(barcodeFormats[i]);
            Result[] results = reader.Options.PossibleFormats.Count == 0 ? null : reader.DecodeMultiple(Image);
            foreach (Result result in results ?? new Result[0])
            {
                float left = float.MaxValue, top = float.MaxValue, right = 0, bottom = 0;
                foreach (ResultPoint point in result.ResultPoints)
                {
                    left = Math.Min(left, point.X); top = Math.Min(top, point.Y);
                    right = Math.Max(right, point.X); bottom = Math.Max(bottom, point.Y);
                }
                Rectangle rect = Rectangle.FromLTRB((int)left, (int)top, (int)right, (int)bottom);
                int type = barcodeTypes[Array.IndexOf(barcodeFormats, result.BarcodeFormat)];
                Layout.Blocks.List.Add(new BarcodeBlock(new Region(rect), result.Text, type));
            }
        }
    }

    public interface ILayout { LayoutBlocks Blocks { get; } }

    public class Layout : ILayout
    {
        internal Layout() { }
        public LayoutBlocks Blocks { get; } = new LayoutBlocks();
    }

    public class Region
    {
        internal readonly List<Rectangle> Rects = new List<Rectangle>();
        internal Region(Rectangle rect) { Rects.Add(rect); }

        public int get_Left(int index) { return Rects[index].Left; }
        public int get_Top(int index) { return Rects[index].Top; }
    }

    public interface IBlock
    {
        BlockTypeEnum Type { get; }
        Region Region { get; }
        TextBlock GetAsTextBlock();
        TableBlock GetAsTableBlock();
        BarcodeBlock GetAsBarcodeBlock();
    }

    public class Block : IBlock
    {
        internal Block(BlockTypeEnum type, Region region) { Type = type; Region = region; }

        public BlockTypeEnum Type { get; private set; }
        public Region Region { get; private set; }
        public TextBlock GetAsTextBlock() { return (TextBlock)this; }
        public TableBlock GetAsTableBlock() { return (TableBlock)this; }
        public BarcodeBlock GetAsBarcodeBlock() { return (BarcodeBlock)this; }
    }

    public class TextBlock : Block
    {
        internal TextBlock(Region region) : base(BlockTypeEnum.BT_Text, region) { }
        public Text Text { get; } = new Text();
    }

    public class TableBlock : Block
    {
        internal TableBlock(Region region) : base(BlockTypeEnum.BT_Table, region) { }
        public TableCells Cells { get; } = new TableCells();
    }

    public class TableCell
    {
        public Block Block { get; internal set; }
    }

    public class BarcodeBlock : Block
    {
        internal BarcodeBlock(Region region, string text, int type) : base(BlockTypeEnum.BT_Barcode, region)
        {
            Text = text;
            BarcodeType = type;
        }

        public string Text { get; private set; }
        public int BarcodeType { get; private set; }
    }

    public class Text
    {
        public Paragraphs Paragraphs { get; } = new Paragraphs();
    }

    public class Paragraph
    {
        public Words Words { get; } = new Words();
        /// <summary>The words joined by single spaces, as of the last recognition or synthesis.</summary>
        public string Text { get; private set; } = "";

        internal void Synthesize()
        {
            List<string> texts = new List<string>();
            foreach (Word word in Words.List)
                texts.Add(word.Text);
            Text = string.Join(" ", texts);
        }

        /// <summary>Box and suspicion of the character at index of Text; a space gets the gap after its word.</summary>
        public void GetCharParams(int index, CharParams charParams)
        {
            int start = 0;
            foreach (Word word in Words.List)
            {
                Rectangle r = word.Rect;
                int length = word.Text.Length;
                if (index < start + length)
                {
                    int k = index - start;
                    charParams.Set(word.IsSuspicious, r.Left + r.Width * k / length, r.Top, r.Left + r.Width * (k + 1) / length, r.Bottom);
                    return;
                }
                if (index == start + length)
                {
                    charParams.Set(false, r.Right, r.Top, r.Right, r.Bottom);
                    return;
                }
                start += length + 1;
            }
            throw new ArgumentOutOfRangeException("index");
        }
    }

    public class Word
    {
        internal Rectangle Rect;
        internal bool IsSuspicious;

        public string Text { get; internal set; }
        public bool IsWordFromDictionary { get; internal set; }
    }

    public class CharParams
    {
        internal CharParams() { }

        public bool IsSuspicious { get; private set; }
        public int Left { get; private set; }
        public int Top { get; private set; }
        public int Right { get; private set; }
        public int Bottom { get; private set; }

        internal void Set(bool suspicious, int left, int top, int right, int bottom)
        {
            IsSuspicious = suspicious; Left = left; Top = top; Right = right; Bottom = bottom;
        }
    }
}
