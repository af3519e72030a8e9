using System;
using System.Windows.Forms;
using ZALBEREN.Globalization;

namespace DbScanner
{
    /// <summary>
    /// Asks for the pass phrase that secures a batch (entered twice) and the note kept beside the
    /// secured batch. When several batches are secured in one run, "apply to all" lets the same
    /// pass phrase and note secure the rest without asking again.
    /// </summary>
    public partial class frmEncrypt : BaseForm
    {
        /// <param name="caption">The window title: which batch is secured.</param>
        /// <param name="encLevel">The DbArchive encryption level the batch is secured under.</param>
        /// <param name="multipleBatches">Whether the run secures several batches (shows "apply to all").</param>
        public frmEncrypt(string caption, int encLevel, bool multipleBatches)
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
            this.Text = caption;
            chkApplyToAll.Visible = multipleBatches;
        }

        /// <summary>The pass phrase entered (after OK).</summary>
        public string PassPhrase
        {
            get { return txtPassPhrase.Text; }
        }

        /// <summary>The note saved beside the secured batch; the callers preset the user name.</summary>
        public string PassNote
        {
            get { return txtNote.Text; }
            set { txtNote.Text = value; }
        }

        /// <summary>Use the same pass phrase and note for the remaining batches of the run.</summary>
        public bool ApplyToAll
        {
            get { return chkApplyToAll.Visible && chkApplyToAll.Checked; }
        }

        private void frmEncrypt_Shown(object sender, EventArgs e)
        {
            // Each batch of a run gets its own entry: the pass phrase is never shown again.
            txtPassPhrase.Text = "";
            txtConfirm.Text = "";
            lblError.Text = "";
            txtPassPhrase.Focus();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            if (txtPassPhrase.Text.Length == 0)
            {
                lblError.Text = MessageFactory.GetString("Msg_Required_Field");
                txtPassPhrase.Focus();
                return;
            }
            if (txtPassPhrase.Text != txtConfirm.Text)
            {
                lblError.Text = MessageFactory.GetString("PASSWORD_NOTMATCH");
                txtConfirm.Focus();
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
