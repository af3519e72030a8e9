/*
 * A small modal dialog that asks for two text values, labelled as server name and port. The caller
 * sets Title, Value1 and Value2, shows the dialog modally and reads the values back when OkClicked
 * is true. The red error line is visible from the start, and ErrorLableVisible hides or shows it,
 * so the caller can show the dialog again with the message after a rejected entry.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DbDeposit
{
    /// <summary>
    /// Asks for the archive server's name (Value1) and port (Value2).
    /// </summary>
    public class frmInput : Form
    {
        private Label lblValue1 = new Label();
        private Label lblValue2 = new Label();
        private Label lblError = new Label();
        private TextBox txtValue1 = new TextBox();
        private TextBox txtValue2 = new TextBox();
        private Button btnOK = new Button();
        private Button btnCancel = new Button();

        public frmInput()
        {
            lblValue1.Text = "Server name:";
            lblValue1.SetBounds(12, 16, 90, 20);
            txtValue1.SetBounds(108, 13, 180, 20);
            lblValue2.Text = "Server port:";
            lblValue2.SetBounds(12, 46, 90, 20);
            txtValue2.SetBounds(108, 43, 80, 20);
            lblError.ForeColor = Color.Red;
            lblError.Text = "Please enter a server name and port.";
            lblError.SetBounds(12, 72, 276, 20);
            btnOK.Text = "OK";
            btnOK.SetBounds(132, 98, 75, 25);
            // OK sets OkClicked before it sets DialogResult, and setting DialogResult closes a
            // modal dialog; Cancel, Escape and the close box leave OkClicked unset.
            btnOK.Click += delegate { OkClicked = true; DialogResult = DialogResult.OK; };
            btnCancel.Text = "Cancel";
            btnCancel.SetBounds(213, 98, 75, 25);
            btnCancel.DialogResult = DialogResult.Cancel;
            Controls.AddRange(new Control[] { lblValue1, txtValue1, lblValue2, txtValue2, lblError, btnOK, btnCancel });
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(300, 135);
            Name = "frmInput";
        }

        public string Title { get { return Text; } set { Text = value; } }
        public string Value1 { get { return txtValue1.Text; } set { txtValue1.Text = value; } }
        public string Value2 { get { return txtValue2.Text; } set { txtValue2.Text = value; } }

        /// <summary>Set when the dialog was closed with OK.</summary>
        public bool OkClicked { get; private set; }

        /// <summary>
        /// Nothing else hides lblError, so the caller must call this with false to show the dialog
        /// without the message.
        /// </summary>
        public void ErrorLableVisible(bool visible)
        {
            lblError.Visible = visible;
        }
    }
}
