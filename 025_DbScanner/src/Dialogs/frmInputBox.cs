using System;
using System.Windows.Forms;
using ZALBEREN.Globalization;

namespace DbScanner
{
    /// <summary>
    /// Asks for one value (a new name, a number of pages, a reason). The callers show it again
    /// after SetError when the value is refused, so the form keeps its value and shows the error
    /// until the user edits the value.
    /// </summary>
    public partial class frmInputBox : BaseForm
    {
        public frmInputBox(string caption, string prompt)
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
            this.Text = caption;
            lblPrompt.Text = prompt;
        }

        /// <summary>The value shown when the dialog opens and, after OK, the value entered.</summary>
        public string UpdatedValue
        {
            get { return txtValue.Text.Trim(); }
            set { txtValue.Text = value; }
        }

        /// <summary>Shows why the last value was refused; the caller then shows the dialog again.</summary>
        public void SetError(string message)
        {
            lblError.Text = message;
        }

        private void frmInputBox_Shown(object sender, EventArgs e)
        {
            txtValue.Focus();
            txtValue.SelectAll();
        }

        private void txtValue_TextChanged(object sender, EventArgs e)
        {
            lblError.Text = "";
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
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
