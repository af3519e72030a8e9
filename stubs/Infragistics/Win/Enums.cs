// Stand-in for Infragistics.Win: the shared enums the screens set (look only, stored by the controls).
namespace Infragistics.Win
{
    public enum DefaultableBoolean { Default, True, False }
    public enum AutoCompleteMode { Default, None, Append, Suggest, SuggestAppend }
    public enum UIElementBorderStyle { Default, None, Solid, Inset, Raised, Dashed, Dotted, InsetSoft, RaisedSoft, Etched, Rounded1, Rounded, TwoColor, WindowsVista, OutsetSoft }
    public enum GradientStyle { Default, None, Vertical, Horizontal, BackwardDiagonal, ForwardDiagonal, Elliptical, Rectangular, Circular, VerticalBump, HorizontalBump, GlassTop37, GlassTop50 }
    public enum GradientAlignment { Default, Element, Container, Client, Form }
    public enum DropDownStyle { Default, DropDown, DropDownList }
    public enum TextTrimming { Default, None, Character, Word, EllipsisCharacter, EllipsisWord, EllipsisPath }
    public enum HeaderStyle { Default, Standard, XPThemed, WindowsXPCommand, WindowsVista }
    public enum ButtonDisplayStyle { Always, OnMouseEnter, OnMouseHover, OnRowActivate, OnCellActivate, Never }
    public enum HAlign { Default, Left, Center, Right }
    public enum VAlign { Default, Top, Middle, Bottom }
    public enum ToolTipImage { Default, None, Info, Warning, Error, Custom }
    public enum ToolTipDisplayStyle { Default, Standard, BalloonTip, Office2007 }
    public enum ImageBackgroundStyle { Default, Centered, Stretched, Tiled }
    public enum ValueListDisplayStyle { Default, DisplayText, DataValue, Picture, DisplayTextAndPicture }
    public enum EmbeddableElementDisplayStyle { Default, Standard, Office2000, OfficeXP, Office2003, VisualStudio2005, Office2007, WindowsVista }
}
