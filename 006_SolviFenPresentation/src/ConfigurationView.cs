/*
 * Lists the servers known to ServerBC in an editable combo and fills the port from a selected
 * server or a default. On OK it checks the entry and raises the event with a new Server built from
 * the trimmed name and port.
 */
namespace SolviFen.Presentation
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    using ZALBEREN.Globalization;
    using Infragistics.Win.Misc;
    using Infragistics.Win.UltraWinEditors;
    using SolviFen.BusinessEntities;
    using SolviFen.BusinessLogic;
    using SolviFen.Presentation.Helpers;

    /// <summary>
    /// Chooses the fax server to connect to: a known server from the comms list or a name and
    /// port typed in. OK raises OnServerDataUpdated; at start-up (EventMode.System) always, from
    /// the Communications menu (Mannual) only when the server changed.
    /// </summary>
    public class ConfigurationView : BaseForm
    {
        private string _serverName;
        private string _serverPort;
        /// <summary>
        /// Decides in btnOK_Click whether an unchanged entry still raises OnServerDataUpdated.
        /// </summary>
        private EventMode _eventMode;
        private UltraLabel lbServerName;
        private UltraLabel lbServerPort;
        private UltraComboEditor cbServerName;
        private UltraTextEditor txtPort;
        private UltraButton btnOK;
        private UltraButton btnCancel;

        public event ServerDataUpdated OnServerDataUpdated;

        public ConfigurationView(string serverName, string serverPort, EventMode eventMode)
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
            _serverName = serverName;
            _serverPort = serverPort;
            _eventMode = eventMode;
        }

        protected override void PopulateData()
        {
            Server[] servers = new ServerBC().GetAll();
            if (servers != null)
                foreach (Server server in servers) cbServerName.Items.Add(server, server.ServerName);
            cbServerName.Text = _serverName;
            // An empty or "0" port is shown as DEFAULT_PORT, so the box never starts empty.
            txtPort.Text = string.IsNullOrEmpty(_serverPort) || _serverPort == "0" ? SolviFenConstants.DEFAULT_PORT.ToString() : _serverPort;
        }

        private void cbServerName_SelectionChanged(object sender, EventArgs e)
        {
            // Only a chosen list entry that holds a Server changes the port; otherwise the port is
            // left as it is.
            Server server = cbServerName.SelectedItem == null ? null : cbServerName.SelectedItem.DataValue as Server;
            if (server != null) txtPort.Text = server.ServerPort.ToString();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            string name = cbServerName.Text.Trim();
            // A blank name and a port that fails IsNumberValid give the same message, and the
            // dialog stays open.
            if (string.IsNullOrEmpty(name) || !ValidationHelper.IsNumberValid(txtPort.Text.Trim()))
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Server_IllegalServerName"));
                return;
            }
            // The trimmed text is compared with the stored strings, so a stored port of "0" shown
            // as the default counts as a change; in Mannual mode OK then raises the event even
            // with the same name.
            if (_eventMode == EventMode.System || name != _serverName || txtPort.Text.Trim() != _serverPort)
            {
                if (OnServerDataUpdated != null)
                    OnServerDataUpdated(new Server(name, Convert.ToInt32(txtPort.Text.Trim())));
            }
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ConfigurationView));
            this.lbServerName = new UltraLabel();
            this.lbServerPort = new UltraLabel();
            this.cbServerName = new UltraComboEditor();
            this.txtPort = new UltraTextEditor();
            this.btnOK = new UltraButton();
            this.btnCancel = new UltraButton();
            this.SuspendLayout();
            this.lbServerName.Location = new Point(16, 15);
            this.lbServerName.Name = "lbServerName";
            this.lbServerName.Size = new Size(60, 17);
            this.lbServerName.Text = "Server";
            this.lbServerPort.Location = new Point(16, 43);
            this.lbServerPort.Name = "lbServerPort";
            this.lbServerPort.Size = new Size(60, 17);
            this.lbServerPort.Text = "Port";
            this.cbServerName.Location = new Point(80, 12);
            this.cbServerName.Name = "cbServerName";
            this.cbServerName.Size = new Size(190, 21);
            this.cbServerName.TabIndex = 0;
            this.cbServerName.SelectionChanged += new EventHandler(this.cbServerName_SelectionChanged);
            this.txtPort.Location = new Point(80, 40);
            this.txtPort.MaxLength = 8;
            this.txtPort.Name = "txtPort";
            this.txtPort.Size = new Size(80, 21);
            this.txtPort.TabIndex = 1;
            this.txtPort.KeyPress += new KeyPressEventHandler(ValidationHelper.Number_KeyPress);
            this.btnOK.Location = new Point(114, 75);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new Size(75, 23);
            this.btnOK.TabIndex = 2;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point(195, 75);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(75, 23);
            this.btnCancel.TabIndex = 3;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(286, 110);
            this.Controls.Add(this.lbServerName);
            this.Controls.Add(this.lbServerPort);
            this.Controls.Add(this.cbServerName);
            this.Controls.Add(this.txtPort);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.Icon = ((Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ConfigurationView";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Fax Server";
            this.ResumeLayout(false);
        }
    }
}
