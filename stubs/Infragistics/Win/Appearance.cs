// Stand-in for Infragistics.Win.Appearance: the look values the screens set; the controls read colours, font and image from it.
using System.Drawing;

namespace Infragistics.Win
{
    public partial class AppearanceBase
    {
        public Color BackColor { get; set; }
        public Color BackColor2 { get; set; }
        public Color BorderColor { get; set; }
        public Color ForeColor { get; set; }
        public GradientStyle BackGradientStyle { get; set; }
        public GradientAlignment BackGradientAlignment { get; set; }
        /// <summary>
        /// In this stub, only a value that is an Image is ever shown, through GetImage or a strip
        /// item; Infragistics also takes an integer index into an image list here.
        /// </summary>
        public object Image { get; set; }
        public HAlign ImageHAlign { get; set; }
        public VAlign ImageVAlign { get; set; }
        public ImageBackgroundStyle ImageBackgroundStyle { get; set; }
        public HAlign TextHAlign { get; set; }
        public VAlign TextVAlign { get; set; }
        public TextTrimming TextTrimming { get; set; }
        public FontData FontData { get; } = new FontData();

        public string TextHAlignAsString { get { return TextHAlign.ToString(); } set { TextHAlign = (HAlign)System.Enum.Parse(typeof(HAlign), value, true); } }
        public string TextVAlignAsString { get { return TextVAlign.ToString(); } set { TextVAlign = (VAlign)System.Enum.Parse(typeof(VAlign), value, true); } }

        /// <summary>The image as an Image, when one is set as such.</summary>
        public Image GetImage() { return Image as Image; }

        /// <summary>Copies the set colours, font style and image onto a Windows Forms control.</summary>
        public void ApplyTo(System.Windows.Forms.Control control)
        {
            if (BackColor != Color.Empty) control.BackColor = BackColor;
            if (ForeColor != Color.Empty) control.ForeColor = ForeColor;
            if (FontData.Bold == DefaultableBoolean.True) control.Font = new Font(control.Font, control.Font.Style | FontStyle.Bold);
        }
    }

    public partial class Appearance : AppearanceBase
    {
        public Appearance() { }
        public Appearance(string key) { Key = key; }
        public string Key { get; set; }
    }

    public partial class FontData
    {
        public DefaultableBoolean Bold { get; set; }
        public DefaultableBoolean Italic { get; set; }
        public DefaultableBoolean Underline { get; set; }
        public string Name { get; set; }
        public float SizeInPoints { get; set; }
        public string BoldAsString { get { return Bold.ToString(); } set { Bold = (DefaultableBoolean)System.Enum.Parse(typeof(DefaultableBoolean), value, true); } }
    }
}
