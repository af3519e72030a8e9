using System;
using System.Windows.Forms;
using ZALBEREN.Globalization;

namespace DbLogin.AdminConsole
{
    /// <summary>
    /// Asks for one line of text under the given title and prompt.
    /// </summary>
    public partial class InputForm : FormBase
    {
        /// <summary>
        /// The text entered, trimmed; set when the dialog closes with OK.
        /// </summary>
        public string ReturnValue { get; set; }

        public InputForm(string title, string prompt)
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
            Text = title;
            lblPrompt.Text = prompt;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Empty text is not an answer: the dialog stays open.
            if (txtValue.Text.Trim().Length == 0)
            {
                return;
            }
            ReturnValue = txtValue.Text.Trim();
            DialogResult = DialogResult.OK;
        }
    }
}
