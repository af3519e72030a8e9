// Stand-in for Infragistics.Win.Printing.UltraPrintDocument: a Windows Forms PrintDocument.
using System.ComponentModel;
using System.Drawing.Printing;

namespace Infragistics.Win.Printing
{
    public partial class UltraPrintDocument : PrintDocument
    {
        public UltraPrintDocument() { }
        public UltraPrintDocument(IContainer container) { if (container != null) container.Add(this); }
    }
}
