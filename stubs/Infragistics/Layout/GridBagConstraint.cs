// Stand-in for Infragistics.Win.Layout: the grid-bag placement of a control (cell, span, fill, anchor).
namespace Infragistics.Win.Layout
{
    public enum FillType { None, Horizontal, Vertical, Both }
    public enum AnchorType { Center, North, NorthEast, East, SouthEast, South, SouthWest, West, NorthWest }

    public partial class GridBagConstraint
    {
        public int OriginX { get; set; }
        public int OriginY { get; set; }
        public int SpanX { get; set; } = 1;
        public int SpanY { get; set; } = 1;
        public float WeightX { get; set; }
        public float WeightY { get; set; }
        public FillType Fill { get; set; }
        public AnchorType Anchor { get; set; }
        public System.Windows.Forms.Padding Insets { get; set; }
    }
}
