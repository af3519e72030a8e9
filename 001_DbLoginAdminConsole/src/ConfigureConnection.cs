/*
 * Edits the DbLogin server name and port. On load the fields come from `Server` if the caller set
 * it, else from the saved default, else they are blank. OK checks the input, sets `IsDirty` and
 * builds a new `Server`. The caller reads both properties after a result of OK.
 */
using System;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using DbLogin.BusinessEntities;
using DbLogin.BusinessLogic;

namespace DbLogin.AdminConsole
{
    /// <summary>
    /// Asks for the DbLogin server name and port, starting from the saved server.
    /// </summary>
    public partial class ConfigureConnection : FormBase
    {
        #region Properties
        /// <summary>
        /// True when the server or port differs from the one shown when the dialog opened.
        /// </summary>
        public bool IsDirty { get; set; }
        public ServerInfo Server { get; set; }
        #endregion

        private DbLogin.CommonUtils.Constants Constants = new DbLogin.CommonUtils.Constants();

        public ConfigureConnection()
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
        }

        protected override void OnLoad(EventArgs e)
        {
            // Each fallback is used only when the one before it is null.
            ServerInfo server = Server ?? new ServerBC().GetDefault() ?? new ServerInfo();
            txtServer.Text = server.Name;
            txtPort.Text = server.Port + string.Empty;
            base.OnLoad(e);
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Clears the marks left by an earlier click.
            errorProvider1.Clear();
            int port;
            if (txtServer.Text.Trim().Length == 0)
            {
                errorProvider1.SetError(txtServer, Constants.FIELD_REQUIRED);
                return;
            }
            // Accepts trimmed values from 1 to 65535: " 8080 " passes, while "0" or "70000" mark
            // the field.
            if (!int.TryParse(txtPort.Text.Trim(), out port) || port <= 0 || port > 65535)
            {
                errorProvider1.SetError(txtPort, Constants.FIELDNUMERIC_REQUIRED);
                return;
            }
            ServerInfo old = new ServerBC().GetDefault() ?? new ServerInfo();
            // Compared with the saved default as read now, using the trimmed name; changing only
            // the port from 1433 to 1434 gives true.
            IsDirty = (old.Name != txtServer.Text.Trim() || old.Port != port);
            Server = new ServerInfo();
            Server.Name = txtServer.Text.Trim();
            Server.Port = port;
            // Setting `DialogResult` closes the modal dialog. The button has no result of its own,
            // so invalid input keeps the dialog open.
            DialogResult = DialogResult.OK;
        }

        private void ConfigureConnection_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.F1)
            {
                SyriRia.HelpFile.GetHelp(this, "18", "", e.KeyCode.ToString());
                e.Handled = true;
            }
        }
    }
}
