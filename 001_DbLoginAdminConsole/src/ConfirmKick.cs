/*
 * Modal confirmation dialog that shows a read-only list of what is about to be kicked, with a
 * checkbox for including server logons. The caller sets the public fields before showing it. They
 * are copied into the controls when the form is shown. OK writes the checkbox state back into
 * includeServer and returns DialogResult.OK.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using SyriRia;
using ZALBEREN.Globalization;

namespace DbLogin.AdminConsole
{
    public class ConfirmKick : Form
    {
        private IContainer components;
        private UltraPanel ultraPanel1;
        private UltraCheckEditor uceServer;
        private UltraTextEditor txtKickList;
        private UltraButton btnOK;
        private UltraButton btnCancel;

        /// <summary>
        /// These fields are read only in ConfirmKick_Shown, so they must be set before the dialog
        /// is shown. With disableServer true, the checkbox only displays includeServer.
        /// </summary>
        public string kickList = "";
        public bool disableServer = true;
        public bool includeServer;

        public ConfirmKick()
        {
            InitializeComponent();

            UIFactory.Instance.AddForm(this);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.ultraPanel1 = new UltraPanel();
            this.btnOK = new UltraButton();
            this.btnCancel = new UltraButton();
            this.uceServer = new UltraCheckEditor();
            this.txtKickList = new UltraTextEditor();
            this.ultraPanel1.ClientArea.SuspendLayout();
            this.ultraPanel1.SuspendLayout();
            ((ISupportInitialize)(this.txtKickList)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraPanel1
            // 
            this.ultraPanel1.ClientArea.Controls.Add(this.btnOK);
            this.ultraPanel1.ClientArea.Controls.Add(this.btnCancel);
            this.ultraPanel1.ClientArea.Controls.Add(this.uceServer);
            this.ultraPanel1.Dock = DockStyle.Bottom;
            this.ultraPanel1.Location = new Point(0, 157);
            this.ultraPanel1.Name = "ultraPanel1";
            this.ultraPanel1.Size = new Size(532, 41);
            this.ultraPanel1.TabIndex = 0;
            this.ultraPanel1.Text = "ultraPanel1";
            // 
            // btnOK
            // 
            this.btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnOK.Location = new Point(364, 7);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new Size(75, 25);
            this.btnOK.TabIndex = 7;
            this.btnOK.Text = "&Ok";
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point(445, 7);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(75, 25);
            this.btnCancel.TabIndex = 6;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            // 
            // uceServer
            // 
            this.uceServer.Location = new Point(12, 9);
            this.uceServer.Name = "uceServer";
            this.uceServer.Size = new Size(346, 20);
            this.uceServer.TabIndex = 0;
            this.uceServer.Text = "Include server logons (#)";
            // 
            // txtKickList
            // 
            this.txtKickList.Dock = DockStyle.Fill;
            this.txtKickList.Location = new Point(0, 0);
            this.txtKickList.Multiline = true;
            this.txtKickList.Name = "txtKickList";
            this.txtKickList.ReadOnly = true;
            this.txtKickList.Size = new Size(532, 157);
            this.txtKickList.TabIndex = 1;
            // 
            // ConfirmKick
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(532, 198);
            this.ControlBox = false;
            this.Controls.Add(this.txtKickList);
            this.Controls.Add(this.ultraPanel1);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.Name = "ConfirmKick";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Are you sure you wish to kick the following?";
            this.Shown += new EventHandler(this.ConfirmKick_Shown);
            this.ultraPanel1.ClientArea.ResumeLayout(false);
            this.ultraPanel1.ResumeLayout(false);
            ((ISupportInitialize)(this.txtKickList)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.OK;
            // Cancel leaves includeServer at whatever value the caller supplied.
            includeServer = uceServer.Checked;
            this.Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            this.Close();
        }

        private void ConfirmKick_Shown(object sender, EventArgs e)
        {
            uceServer.Checked = includeServer;
            uceServer.Enabled = !disableServer;
            txtKickList.Text = kickList;
        }
    }
}
