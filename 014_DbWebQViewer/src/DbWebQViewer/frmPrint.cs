/*
 * Asks for a server printer name in a single DialogLayout field that PrinterName reads and writes.
 * OK sets OKClicked before closing the form.
 */
using System.Windows.Forms;

namespace DbWebQViewer
{
    /// <summary>Asks for the server printer to print on.</summary>
    public class frmPrint : Form
    {
        private TextBox txtPrinter;

        public bool OKClicked { get; private set; }

        public string PrinterName { get { return txtPrinter.Text; } set { txtPrinter.Text = value; } }

        public frmPrint()
        {
            DialogLayout.Begin(this, "Print Document");
            txtPrinter = DialogLayout.Field(this, "txtPrinter", "Server printer:", 1);
            DialogLayout.OkCancel(this, delegate { OKClicked = true; });
        }
    }
}
