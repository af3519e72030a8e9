/*
 * Keeps the dialog open across searches. Find Next raises _findNext with the current text and
 * leaves it to the handler to decide where to search, while Close only closes the form.
 */
using System;
using System.Windows.Forms;
using DbArchiveLib;

namespace DbWebQViewer
{
    /// <summary>Find text dialog: each Find Next raises _findNext with the text; Close ends it.</summary>
    public class frmFind : Form
    {
        private TextBox txtFind;

        public event Common.FindNext _findNext;

        public string FindValue { get { return txtFind.Text; } set { txtFind.Text = value; } }

        public frmFind()
        {
            DialogLayout.Begin(this, "Find Text");
            txtFind = DialogLayout.Field(this, "txtFind", "Find what:", 1);
            AcceptButton = DialogLayout.Button(this, "btnFindNext", "Find Next", 307, delegate
            {
                // Nothing is raised when no handler is attached or the box is empty.
                if (_findNext != null && FindValue != "") _findNext(FindValue);
            });
            CancelButton = DialogLayout.Button(this, "btnClose", "Close", 388, delegate { Close(); });
            // Button does not grow the form, so the 35-pixel button strip is added here, as
            // OkCancel does.
            ClientSize = new System.Drawing.Size(ClientSize.Width, ClientSize.Height + 35);
        }
    }
}
