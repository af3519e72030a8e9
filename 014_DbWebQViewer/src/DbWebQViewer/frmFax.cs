/*
 * Gathers fax details in five stacked fields built by DialogLayout. The properties read and write
 * the text boxes directly, so values set before the form is shown appear as defaults. OKClicked
 * becomes true only through the OK button, and the caller checks it before using the fields.
 */
using System.Windows.Forms;

namespace DbWebQViewer
{
    /// <summary>Asks for the recipient, number, company, subject and message of a server side fax.</summary>
    public class frmFax : Form
    {
        private TextBox txtName;
        private TextBox txtNumber;
        private TextBox txtCompany;
        private TextBox txtSubject;
        private TextBox txtMessage;

        public bool OKClicked { get; private set; }

        public string FaxName { get { return txtName.Text; } set { txtName.Text = value; } }
        public string FaxNumber { get { return txtNumber.Text; } set { txtNumber.Text = value; } }
        public string Company { get { return txtCompany.Text; } set { txtCompany.Text = value; } }
        public string Subject { get { return txtSubject.Text; } set { txtSubject.Text = value; } }
        public string Message { get { return txtMessage.Text; } set { txtMessage.Text = value; } }

        public frmFax()
        {
            // Each Field call places its row under the previous one, so reordering these calls
            // reorders the rows. The buttons go under the last row.
            DialogLayout.Begin(this, "Fax Document");
            txtName = DialogLayout.Field(this, "txtName", "Name:", 1);
            txtNumber = DialogLayout.Field(this, "txtNumber", "Fax number:", 1);
            txtCompany = DialogLayout.Field(this, "txtCompany", "Company:", 1);
            txtSubject = DialogLayout.Field(this, "txtSubject", "Subject:", 1);
            txtMessage = DialogLayout.Field(this, "txtMessage", "Message:", 6);
            DialogLayout.OkCancel(this, delegate { OKClicked = true; });
        }
    }
}
