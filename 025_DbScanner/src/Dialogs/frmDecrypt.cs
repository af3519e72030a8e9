using System;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using DbScanner.BusinessEntities;

namespace DbScanner
{
    /// <summary>
    /// Asks for the pass phrase of a secured batch, showing the note left when it was secured.
    /// The caller tries the pass phrase and, when it is wrong, shows the dialog again after SetError.
    /// </summary>
    public partial class frmDecrypt : BaseForm
    {
        public frmDecrypt(Batch batch)
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
            this.Text = this.Text + " - " + batch.Name;
        }

        /// <summary>The note saved beside the secured batch.</summary>
        public string Note
        {
            get { return txtNote.Text; }
            set { txtNote.Text = value; }
        }

        /// <summary>The pass phrase entered (after OK).</summary>
        public string PassPhrase
        {
            get { return txtPassPhrase.Text; }
        }

        /// <summary>Shows why the last pass phrase was refused.</summary>
        public void SetError(string message)
        {
            lblError.Text = message;
        }

        private void frmDecrypt_Shown(object sender, EventArgs e)
        {
            txtPassPhrase.Text = "";
            txtPassPhrase.Focus();
        }

        private void txtPassPhrase_TextChanged(object sender, EventArgs e)
        {
            if (txtPassPhrase.Text.Length > 0) lblError.Text = "";
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            if (txtPassPhrase.Text.Length == 0)
            {
                lblError.Text = MessageFactory.GetString("Msg_Required_Field");
                return;
            }
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }
    }
}
