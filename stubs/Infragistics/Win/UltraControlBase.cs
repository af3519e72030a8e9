// Stand-in for Infragistics.Win.UltraControlBase: the common base of the grid, list view and other composite controls (drag and drop code holds them by it).
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public partial class UltraControlBase : Control, ISupportInitialize
    {
        public bool UseAppStyling { get; set; } = true;

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }
}
