/*
 * Loads one image into a viewer and collects text in a read-only box below it. LoadFile and
 * AppendText both write to that box, so load errors and caller text appear together in call order.
 */
using System;
using System.Windows.Forms;
using DbImageViewer;

namespace DbAcquire
{
    /// <summary>
    /// Shows one acquired page fitted to the window, with the text the caller appends (file name and the
    /// barcodes found) below it.
    /// </summary>
    internal class frmPreview : System.Windows.Forms.Form
    {
        private uctlImageViewer viewer;
        private TextBox txtInfo;
        private Button btnClose;

        public frmPreview()
        {
            InitializeComponent();
            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);
        }

        public void LoadFile(string filename)
        {
            string errormessage = "";
            // A false return carries its reason in errormessage. The reason gets a line break, so
            // the next appended text starts on a new line.
            if (!viewer.OpenImage(filename, ref errormessage))
                txtInfo.AppendText(errormessage + "\r\n");
        }

        public void AppendText(string text)
        {
            txtInfo.AppendText(text);
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void InitializeComponent()
        {
            this.viewer = new DbImageViewer.uctlImageViewer();
            this.txtInfo = new System.Windows.Forms.TextBox();
            this.btnClose = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // viewer
            // 
            this.viewer.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.viewer.FitPage = true;
            this.viewer.Location = new System.Drawing.Point(12, 12);
            this.viewer.Name = "viewer";
            this.viewer.Size = new System.Drawing.Size(460, 440);
            // 
            // txtInfo
            // 
            this.txtInfo.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.txtInfo.Location = new System.Drawing.Point(12, 460);
            this.txtInfo.Multiline = true;
            this.txtInfo.Name = "txtInfo";
            this.txtInfo.ReadOnly = true;
            this.txtInfo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtInfo.Size = new System.Drawing.Size(379, 100);
            // 
            // btnClose
            // 
            this.btnClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Location = new System.Drawing.Point(397, 537);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 23);
            this.btnClose.Text = "Close";
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // frmPreview
            // 
            this.CancelButton = this.btnClose;
            this.ClientSize = new System.Drawing.Size(484, 572);
            this.Controls.Add(this.viewer);
            this.Controls.Add(this.txtInfo);
            this.Controls.Add(this.btnClose);
            this.Name = "frmPreview";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Preview";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
