using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;

namespace ZALBEREN.CustomControls
{
    /// <summary>
    /// A grid that keeps the user's layout (column order, widths, hidden columns) in a file of the
    /// user's application data folder and restores it each time the grid lays out its columns.
    /// </summary>
    public class UltraGridCustom : UltraGrid
    {
        public UltraGridCustom()
        {
            InitializeLayout += new InitializeLayoutEventHandler(UltraGridCustom_InitializeLayout);
        }

        public UltraGridCustom(IContainer container)
            : this()
        {
            if (container != null) container.Add(this);
        }

        /// <summary>
        /// File name of the saved layout; empty means the layout is neither saved nor restored.
        /// </summary>
        public string LayoutFile { get; set; }

        /// <summary>
        /// Hides the group-by box above the rows.
        /// </summary>
        public bool HideGroupPanel
        {
            get { return DisplayLayout.GroupByBox.Hidden; }
            set { DisplayLayout.GroupByBox.Hidden = value; }
        }

        private string LayoutPath
        {
            get { return Path.Combine(Application.LocalUserAppDataPath, LayoutFile); }
        }

        public void SaveLayout()
        {
            if (!string.IsNullOrEmpty(LayoutFile)) DisplayLayout.SaveAsXml(LayoutPath);
        }

        private void UltraGridCustom_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            if (!string.IsNullOrEmpty(LayoutFile) && File.Exists(LayoutPath)) e.Layout.LoadFromXml(LayoutPath);
        }
    }
}
