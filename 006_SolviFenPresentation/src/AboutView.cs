/*
 * Fills a fixed dialog with the running assembly's product name and version, and a four-line block
 * of licence, DLL, server and node details.
 */
namespace SolviFen.Presentation
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Reflection;
    using System.Windows.Forms;
    using ZALBEREN.Globalization;
    using Infragistics.Win.Misc;
    using SolviFen.BusinessEntities;
    using SolviFen.Presentation.Helpers;

    /// <summary>
    /// Program version, licensee, DLL and server versions and the connected server.
    /// </summary>
    public class AboutView : BaseForm
    {
        private UltraLabel lbProduct;
        private UltraLabel lbDetails;
        private UltraButton btnOK;

        public AboutView()
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
        }

        protected override void PopulateData()
        {
            Assembly assembly = Assembly.GetExecutingAssembly();
            lbProduct.Text = Application.ProductName + " " + assembly.GetName().Version;
            Server server = SolviFenConstants.DefaultServer;
            // When no default server is set the third line is empty, so the block shows a blank
            // line between the DLL and node lines.
            lbDetails.Text = string.Join(Environment.NewLine, new string[] {
                LicenseHelper.CompanyName + " " + LicenseHelper.LicenceNumber,
                "DbCSFax DLL " + SolviFenConstants.DllVersionNo,
                server == null ? string.Empty : server.ServerName + ":" + server.ServerPort + " (" + SolviFenConstants.ServerVersionNo + ")",
                "Node " + SolviFenConstants.NodeIdentify });
        }

        /// <summary>
        /// OK is both AcceptButton and CancelButton, so Enter and Esc both close the dialog with
        /// DialogResult.OK.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(AboutView));
            this.lbProduct = new UltraLabel();
            this.lbDetails = new UltraLabel();
            this.btnOK = new UltraButton();
            this.SuspendLayout();
            this.lbProduct.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold);
            this.lbProduct.Location = new Point(16, 12);
            this.lbProduct.Name = "lbProduct";
            this.lbProduct.Size = new Size(300, 20);
            this.lbDetails.Location = new Point(16, 40);
            this.lbDetails.Name = "lbDetails";
            this.lbDetails.Size = new Size(300, 70);
            this.btnOK.DialogResult = DialogResult.OK;
            this.btnOK.Location = new Point(241, 118);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new Size(75, 23);
            this.btnOK.Text = "OK";
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnOK;
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(332, 152);
            this.Controls.Add(this.lbProduct);
            this.Controls.Add(this.lbDetails);
            this.Controls.Add(this.btnOK);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.Icon = ((Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AboutView";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "About";
            this.ResumeLayout(false);
        }
    }
}
