using System;
using System.Drawing;

namespace DbImageViewer
{
    /// <summary>
    /// A note or highlight drawn over one image page. Position and size are in pixels of the
    /// page as stored (before the viewer's rotation); Type is a uctlImageViewer.AnnotationEnum
    /// value.
    /// </summary>
    public class Annotation
    {
        public int Left { get; set; }
        public int Top { get; set; }
        public int Width { get; set; }
        public int Height { get; set; }
        public int Type { get; set; } = (int)uctlImageViewer.AnnotationEnum.Default;
        public Color BackColor { get; set; } = Color.Yellow;
        public Color ForeColor { get; set; } = Color.Black;
        public string FontName { get; set; } = "Arial";
        public int FontSize { get; set; } = 20;
        public string Text { get; set; } = "";
        public string Name { get; set; } = "";
        public string Date { get; set; } = "";
        public string Time { get; set; } = "";
        public string UserData { get; set; } = "";
        // Drawn see-through (the viewer's HighlightAlpha) rather than opaque.
        public bool Highlight { get; set; }

        internal Rectangle Bounds
        {
            get { return new Rectangle(Left, Top, Width, Height); }
        }
    }
}
