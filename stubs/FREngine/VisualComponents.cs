// Stand-in for the OCR engine's Visual Components (ActiveX controls and their .NET wrappers): a
// synchronizer that keeps a document viewer, image viewer, zoom viewer, text editor and text
// validator on the same document and page, each built on Windows Forms controls.
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using AxFineReaderVisualComponents;
using FREngine;

namespace FineReaderVisualComponents
{
    /// <summary>The component object behind an Ax control (what GetOcx returns).</summary>
    public class Ocx
    {
        internal AxViewer Host;
    }

    public class DocumentViewer : Ocx { }
    public class ImageViewer : Ocx { }
    public class ZoomViewer : Ocx { }
    public class TextEditor : Ocx { }
    public class TextValidator : Ocx { }

    public class ComponentSynchronizer
    {
        readonly Ocx[] views = new Ocx[5];
        FRDocument document;
        int pageIndex;

        public DocumentProcessingParams ProcessingParams { get; } = new DocumentProcessingParams();

        public FRDocument Document
        {
            get { return document; }
            set
            {
                if (document != null)
                    document.OnPageProcessed -= PageProcessed;
                document = value;
                if (document != null)
                    document.OnPageProcessed += PageProcessed;
                PageIndex = 0;
            }
        }

        /// <summary>The page every view shows.</summary>
        public int PageIndex
        {
            get { return pageIndex; }
            set { pageIndex = value; RefreshViews(); }
        }

        public DocumentViewer DocumentViewer { get { return (DocumentViewer)views[0]; } set { Attach(0, value); } }
        public ImageViewer ImageViewer { get { return (ImageViewer)views[1]; } set { Attach(1, value); } }
        public ZoomViewer ZoomViewer { get { return (ZoomViewer)views[2]; } set { Attach(2, value); } }
        public TextEditor TextEditor { get { return (TextEditor)views[3]; } set { Attach(3, value); } }
        public TextValidator TextValidator { get { return (TextValidator)views[4]; } set { Attach(4, value); } }

        void Attach(int slot, Ocx view)
        {
            if (views[slot] != null)
                views[slot].Host.Sync = null;
            views[slot] = view;
            if (view != null)
            {
                view.Host.Sync = this;
                view.Host.ShowPage();
            }
        }

        internal FRPage Page
        {
            get { return document != null && pageIndex < document.Pages.Count ? document.Pages[pageIndex] : null; }
        }

        internal void RefreshViews()
        {
            foreach (Ocx view in views)
                if (view != null)
                    view.Host.ShowPage();
        }

        void PageProcessed(FRDocument sender, int index, PageProcessingStageEnum stage)
        {
            if (index == pageIndex)
                RefreshViews();
        }
    }
}

namespace AxFineReaderVisualComponents
{
    using FineReaderVisualComponents;

    public delegate void OnProgressEventHandler(int percentage, ref bool cancel);

    public abstract class AxViewer : UserControl, ISupportInitialize
    {
        internal ComponentSynchronizer Sync;
        readonly Ocx ocx;

        protected AxViewer(Ocx ocx)
        {
            this.ocx = ocx;
            ocx.Host = this;
        }

        public event OnProgressEventHandler onProgress;

        public AxHost.State OcxState { get; set; }

        /// <summary>A locked view takes no input.</summary>
        public bool Locked { get { return !Enabled; } set { Enabled = !value; } }

        public object GetOcx() { return ocx; }

        public void BeginInit() { }
        public void EndInit() { }

        internal abstract void ShowPage();

        protected bool Progress(int percentage)
        {
            bool cancel = false;
            if (onProgress != null)
                onProgress(percentage, ref cancel);
            return cancel;
        }

        protected T Add<T>(T control) where T : Control
        {
            control.Dock = DockStyle.Fill;
            Controls.Add(control);
            return control;
        }

        /// <summary>A copy of the current page image, so a closed document leaves nothing disposed on screen.</summary>
        protected Image PageImage()
        {
            FRPage page = Sync == null ? null : Sync.Page;
            return page == null ? null : new Bitmap(page.Image);
        }

        protected static void Replace(PictureBox box, Image image)
        {
            Image old = box.Image;
            box.Image = image;
            if (old != null)
                old.Dispose();
        }
    }

    /// <summary>Lists the pages of the document; picking one moves every view to it.</summary>
    public class AxDocumentViewer : AxViewer
    {
        readonly ListBox pages;

        public AxDocumentViewer() : base(new DocumentViewer())
        {
            pages = Add(new ListBox());
            pages.SelectedIndexChanged += delegate
            {
                if (Sync != null && pages.SelectedIndex >= 0 && pages.SelectedIndex != Sync.PageIndex)
                    Sync.PageIndex = pages.SelectedIndex;
            };
        }

        internal override void ShowPage()
        {
            int count = Sync == null || Sync.Document == null ? 0 : Sync.Document.Pages.Count;
            if (pages.Items.Count != count)
            {
                pages.Items.Clear();
                for (int i = 0; i < count && !Progress(i * 100 / count); i++)
                    pages.Items.Add("Page " + (i + 1));
            }
            if (count > 0 && Sync.PageIndex < pages.Items.Count)
                pages.SelectedIndex = Sync.PageIndex;
        }
    }

    /// <summary>The whole page, fitted to the view.</summary>
    public class AxImageViewer : AxViewer
    {
        readonly PictureBox picture;

        public AxImageViewer() : base(new ImageViewer())
        {
            picture = Add(new PictureBox { SizeMode = PictureBoxSizeMode.Zoom });
        }

        internal override void ShowPage() { Replace(picture, PageImage()); }
    }

    /// <summary>The page at actual size, scrolled.</summary>
    public class AxZoomViewer : AxViewer
    {
        readonly PictureBox picture;

        public AxZoomViewer() : base(new ZoomViewer())
        {
            AutoScroll = true;
            picture = new PictureBox { SizeMode = PictureBoxSizeMode.AutoSize };
            Controls.Add(picture);
        }

        internal override void ShowPage() { Replace(picture, PageImage()); }
    }

    /// <summary>The recognized text of the page, a paragraph a line.</summary>
    public class AxTextEditor : AxViewer
    {
        readonly RichTextBox text;

        public AxTextEditor() : base(new TextEditor())
        {
            text = Add(new RichTextBox { ReadOnly = true });
        }

        internal override void ShowPage()
        {
            List<string> lines = new List<string>();
            FRPage page = Sync == null ? null : Sync.Page;
            if (page != null)
                foreach (Block block in page.Layout.Blocks.List)
                    if (block.Type == BlockTypeEnum.BT_Text)
                        foreach (Paragraph paragraph in block.GetAsTextBlock().Text.Paragraphs.List)
                            lines.Add(paragraph.Text);
            text.Lines = lines.ToArray();
        }
    }

    /// <summary>Spell check: lists the suspicious and non-dictionary words of the document and replaces
    /// the chosen one with the text typed; the page then needs synthesis.</summary>
    public class AxTextValidator : AxViewer
    {
        readonly ListBox words;
        readonly TextBox replacement;
        readonly List<KeyValuePair<FRPage, Word>> found = new List<KeyValuePair<FRPage, Word>>();

        public AxTextValidator() : base(new TextValidator())
        {
            words = Add(new ListBox());
            replacement = new TextBox { Dock = DockStyle.Bottom };
            Button replace = new Button { Text = "Replace", Dock = DockStyle.Bottom };
            Controls.Add(replacement);
            Controls.Add(replace);
            words.SelectedIndexChanged += delegate
            {
                if (words.SelectedIndex >= 0)
                    replacement.Text = found[words.SelectedIndex].Value.Text;
            };
            replace.Click += delegate { ReplaceWord(words.SelectedIndex, replacement.Text); };
        }

        internal override void ShowPage() { }

        /// <summary>Collects the words to check from the whole document.</summary>
        public void Spell(object parameters)
        {
            found.Clear();
            words.Items.Clear();
            if (Sync == null || Sync.Document == null)
                return;
            foreach (FRPage page in Sync.Document.Pages.List)
                foreach (Block block in page.Layout.Blocks.List)
                    if (block.Type == BlockTypeEnum.BT_Text)
                        foreach (Paragraph paragraph in block.GetAsTextBlock().Text.Paragraphs.List)
                            foreach (Word word in paragraph.Words.List)
                                if (word.IsSuspicious || !word.IsWordFromDictionary)
                                {
                                    found.Add(new KeyValuePair<FRPage, Word>(page, word));
                                    words.Items.Add(word.Text);
                                }
        }

        internal void ReplaceWord(int index, string text)
        {
            if (index < 0 || text.Length == 0)
                return;
            found[index].Value.Text = text;
            found[index].Value.IsSuspicious = false;
            found[index].Key.WordChanged();
            words.Items[index] = text;
        }
    }
}
