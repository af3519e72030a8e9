/*
 * Dialog that collects a server name and port and hands them back to its opener. The caller
 * supplies a Server and an EditMode. Key handlers keep OK enabled only while both boxes hold text,
 * and Validating handlers mark a blank box as required. In Insert mode, OK checks the port with
 * ValidationHelper, writes the trimmed values into the supplied Server, raises OnUpdateServerList
 * with it and closes.
 */
namespace SolviFen.Presentation
{
    using ZALBEREN.Globalization;
    using SolviFen.BusinessEntities;
    using SolviFen.BusinessLogic;
    using SolviFen.Presentation.Helpers;
    using Infragistics.Win;
    using Infragistics.Win.Misc;
    using Infragistics.Win.UltraWinEditors;
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;
    using SyriRia;

    public class ServerView : BaseForm
    {
        private UpdateServerListDelegate _updateServerList;
        private IContainer components = null;
        private UltraLabel lbServerName;
        private UltraLabel lbServerPort;
        private UltraTextEditor txtName;
        private UltraButton btnOK;
        private UltraButton btnCancel;
        private UltraTextEditor txtPort;
        private ErrorProvider errorProvider;
        private EditMode _mode;
        private Server _workingServer;
        private ServerBC _serverBC;

        /// <summary>
        /// The synchronized accessors lock the instance while combining or removing handlers, so
        /// concurrent subscriptions do not overwrite each other.
        /// </summary>
        public event UpdateServerListDelegate OnUpdateServerList
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { this._updateServerList = (UpdateServerListDelegate) System.Delegate.Combine(this._updateServerList, value); }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { this._updateServerList = (UpdateServerListDelegate) System.Delegate.Remove(this._updateServerList, value); }
        }

        /// <summary>
        /// The server passed in is the object that OK fills and sends to subscribers.
        /// </summary>
        public ServerView(Server server, EditMode mode)
        {
            this.InitializeComponent();
            UIFactory.Instance.AddForm(this);
            this._mode = mode;
            this._workingServer = server;
            this._serverBC = new ServerBC();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            base.Close();
        }

        /// <summary>
        /// Nothing happens unless the mode is Insert and both boxes are non-empty. An invalid port
        /// shows an error beside the box and leaves the dialog open with the Server unchanged.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            if ((this._mode == EditMode.Insert) && (!string.IsNullOrEmpty(this.txtName.Text) && !string.IsNullOrEmpty(this.txtPort.Text)))
            {
                if (!ValidationHelper.IsNumberValid(this.txtPort.Text.Trim()))
                {
                    this.errorProvider.SetError(this.txtPort, ValidationHelper.INVALID_FORMAT);
                    return;
                }
                this._workingServer.ServerName = this.txtName.Text.Trim();
                // The conversion follows the IsNumberValid check, and txtPort accepts at most 8
                // characters.
                this._workingServer.ServerPort = Convert.ToInt32(this.txtPort.Text.Trim());
                // Raised before Close, so subscribers run while the dialog is still open.
                this.UpdateServerListEvent(this._workingServer);
                base.Close();
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// KeyPreview lets the form's KeyUp see F1 and F2 before the focused box does, and
        /// AcceptButton and CancelButton map Enter and Esc to OK and Cancel.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            Infragistics.Win.Appearance appearance = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            ComponentResourceManager manager = new ComponentResourceManager(typeof(ServerView));
            this.lbServerName = new UltraLabel();
            this.lbServerPort = new UltraLabel();
            this.txtName = new UltraTextEditor();
            this.btnOK = new UltraButton();
            this.btnCancel = new UltraButton();
            this.txtPort = new UltraTextEditor();
            this.errorProvider = new ErrorProvider(this.components);
            this.txtName.BeginInit();
            this.txtPort.BeginInit();
            ((ISupportInitialize)this.errorProvider).BeginInit();
            base.SuspendLayout();
            appearance.TextVAlignAsString = "Middle";
            this.lbServerName.Appearance = appearance;
            this.lbServerName.Location = new Point(0x18, 11);
            this.lbServerName.Name = "lbServerName";
            this.lbServerName.Size = new Size(0x2f, 0x17);
            this.lbServerName.TabIndex = 0;
            this.lbServerName.Text = "Name";
            appearance2.TextVAlignAsString = "Middle";
            this.lbServerPort.Appearance = appearance2;
            this.lbServerPort.Location = new Point(0x18, 0x29);
            this.lbServerPort.Name = "lbServerPort";
            this.lbServerPort.Size = new Size(0x2f, 0x17);
            this.lbServerPort.TabIndex = 1;
            this.lbServerPort.Text = "Port";
            this.txtName.Location = new Point(0x4d, 12);
            this.txtName.MaxLength = 100;
            this.txtName.Name = "txtName";
            this.txtName.Size = new Size(0xce, 0x15);
            this.txtName.TabIndex = 2;
            this.txtName.Validating += new CancelEventHandler(this.txtName_Validating);
            this.txtName.KeyUp += new KeyEventHandler(this.txtName_KeyUp);
            this.btnOK.Location = new Point(0x4e, 0x4f);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new Size(0x4b, 0x17);
            this.btnOK.TabIndex = 4;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point(0xa1, 0x4f);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(0x4b, 0x17);
            this.btnCancel.TabIndex = 5;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            this.txtPort.Location = new Point(0x4d, 0x2b);
            this.txtPort.MaxLength = 8;
            this.txtPort.Name = "txtPort";
            this.txtPort.Size = new Size(0xce, 0x15);
            this.txtPort.TabIndex = 3;
            this.txtPort.Validating += new CancelEventHandler(this.txtPort_Validating);
            this.txtPort.KeyPress += new KeyPressEventHandler(this.txtPort_KeyPress);
            this.txtPort.KeyUp += new KeyEventHandler(this.txtPort_KeyUp);
            this.errorProvider.BlinkStyle = ErrorBlinkStyle.NeverBlink;
            this.errorProvider.ContainerControl = this;
            base.AcceptButton = this.btnOK;
            base.AutoScaleDimensions = new SizeF(6f, 13f);
            base.AutoScaleMode = AutoScaleMode.Font;
            base.CancelButton = this.btnCancel;
            base.ClientSize = new Size(0x133, 0x72);
            base.Controls.Add(this.txtPort);
            base.Controls.Add(this.btnCancel);
            base.Controls.Add(this.btnOK);
            base.Controls.Add(this.txtName);
            base.Controls.Add(this.lbServerPort);
            base.Controls.Add(this.lbServerName);
            base.FormBorderStyle = FormBorderStyle.FixedSingle;
            base.Icon = (Icon) manager.GetObject("$this.Icon");
            base.KeyPreview = true;
            base.MaximizeBox = false;
            base.MinimizeBox = false;
            base.Name = "ServerView";
            base.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Server";
            base.Load += new EventHandler(this.ServerView_Load);
            base.KeyUp += new KeyEventHandler(this.ServerView_KeyUp);
            this.txtName.EndInit();
            this.txtPort.EndInit();
            ((ISupportInitialize)this.errorProvider).EndInit();
            base.ResumeLayout(false);
            base.PerformLayout();
        }

        private void ServerView_KeyUp(object sender, KeyEventArgs e)
        {
            if ((e.KeyCode == Keys.F1) || (e.KeyCode == Keys.F2))
            {
                // Both keys open help, passing the key name, "F1" or "F2", as the context key.
                string contextKey = e.KeyCode.ToString();
                HelpFile.GetHelp(this, "14", "", contextKey);
                e.Handled = true;
            }
        }

        private void ServerView_Load(object sender, EventArgs e)
        {
            this.txtName.Focus();
            // Run once on load so OK starts disabled when the boxes start empty.
            this.UpdateControlsAfterFaxVerify();
        }

        private void txtName_KeyUp(object sender, KeyEventArgs e)
        {
            this.UpdateControlsAfterFaxVerify();
        }

        private void txtName_Validating(object sender, CancelEventArgs e)
        {
            // When both boxes are empty, every error icon is cleared, so leaving an untouched
            // dialog shows no warnings. Otherwise only this box's own error is set or cleared, and
            // e.Cancel is never set, so focus still moves.
            if (string.IsNullOrEmpty(this.txtName.Text) && string.IsNullOrEmpty(this.txtPort.Text))
            {
                this.errorProvider.Clear();
            }
            else if (!string.IsNullOrEmpty(this.txtName.Text))
            {
                this.errorProvider.SetError(this.txtName, string.Empty);
            }
            else
            {
                this.errorProvider.SetError(this.txtName, ValidationHelper.REQUIRED_FIELD);
            }
        }

        private void txtPort_KeyPress(object sender, KeyPressEventArgs e)
        {
            ValidationHelper.Number_KeyPress(sender, e);
        }

        private void txtPort_KeyUp(object sender, KeyEventArgs e)
        {
            this.UpdateControlsAfterFaxVerify();
        }

        private void txtPort_Validating(object sender, CancelEventArgs e)
        {
            // Same rules as txtName_Validating, applied to the port box.
            if (string.IsNullOrEmpty(this.txtName.Text) && string.IsNullOrEmpty(this.txtPort.Text))
            {
                this.errorProvider.Clear();
            }
            else if (!string.IsNullOrEmpty(this.txtPort.Text))
            {
                this.errorProvider.SetError(this.txtPort, string.Empty);
            }
            else
            {
                this.errorProvider.SetError(this.txtPort, ValidationHelper.REQUIRED_FIELD);
            }
        }

        private void UpdateControlsAfterFaxVerify()
        {
            // Whitespace counts as text here, so OK can be enabled by blanks even though
            // btnOK_Click trims the values before use.
            if (!string.IsNullOrEmpty(this.txtName.Text) && !string.IsNullOrEmpty(this.txtPort.Text))
            {
                this.btnOK.Enabled = true;
            }
            else
            {
                this.btnOK.Enabled = false;
            }
        }

        private void UpdateServerListEvent(Server server)
        {
            // Null when nobody has subscribed, in which case OK just closes.
            if (this._updateServerList != null)
            {
                this._updateServerList(server);
            }
        }
    }
}
