// Stand-in for Infragistics.Win.IGControls: the styled context menu and its items, as plain Windows Forms menus.
using System.Windows.Forms;

namespace Infragistics.Win.IGControls
{
    public enum MenuStyle { Default, Office2000, OfficeXP, VisualStudio2005 }

    public partial class IGContextMenu : ContextMenu
    {
        public MenuStyle Style { get; set; }
        public ImageList ImageList { get; set; }
    }

    public partial class IGMenuItem : MenuItem
    {
        public IGMenuItem() { }
        public IGMenuItem(string text) : base(text) { }
    }
}
