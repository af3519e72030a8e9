/*
 * Collects To, Subject and Message through text boxes laid out by DialogLayout, and the caller
 * reads them through the properties. OKClicked stays false unless OK is pressed, because Cancel,
 * Esc or closing the window only closes the form.
 */
using System.Windows.Forms;

namespace DbWebQViewer
{
    /// <summary>Asks for the address, subject and message of a server side email.</summary>
    public class frmEmail : Form
    {
        private TextBox txtTo;
        private TextBox txtSubject;
        private TextBox txtMessage;

        public bool OKClicked { get; private set; }

        public string To { get { return txtTo.Text; } set { txtTo.Text = value; } }
        public string Subject { get { return txtSubject.Text; } set { txtSubject.Text = value; } }
        public string Message { get { return txtMessage.Text; } set { txtMessage.Text = value; } }

        public frmEmail()
        {
            DialogLayout.Begin(this, "EMail Document");
            txtTo = DialogLayout.Field(this, "txtTo", "To:", 1);
            txtSubject = DialogLayout.Field(this, "txtSubject", "Subject:", 1);
            // Six lines make this box multiline with a vertical scroll bar.
            txtMessage = DialogLayout.Field(this, "txtMessage", "Message:", 6);
            DialogLayout.OkCancel(this, delegate { OKClicked = true; });
        }
    }
}
