/*
 * Fills the DbArchive and DbCapture server name and port boxes from DbScannerHelper when the
 * dialog is shown. On OK it validates them, copies them into DbScannerHelper and writes all four
 * under the DbScannerSetting registry key. Validation stops at the first bad field, marks only
 * that one and leaves the dialog open. OKProcess is reset to false on each showing and becomes
 * true only after a successful OK.
 */
using System;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using DbScanner.Helpers;

namespace DbScanner
{
    /// <summary>
    /// Edits the DbArchive and DbCapture server names and ports. OK puts them into DbScannerHelper
    /// and saves them under the program's registry key; the callers then reconnect (and, on
    /// Cancel, put back the values they kept).
    /// </summary>
    public partial class frmConfigureServerSetUp : BaseForm
    {
        public frmConfigureServerSetUp()
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
        }

        /// <summary>True when the dialog was closed with OK.</summary>
        public bool OKProcess { get; private set; }

        /// <summary>The DbArchive server name entered.</summary>
        public string ArchiveServer
        {
            get { return txtArchiveServer.Text.Trim(); }
        }

        /// <summary>The DbArchive port entered, as text.</summary>
        public string ArchivePort
        {
            get { return txtArchivePort.Text.Trim(); }
        }

        private void frmConfigureServerSetUp_Shown(object sender, EventArgs e)
        {
            OKProcess = false;
            txtArchiveServer.Text = DbScannerHelper.DbArchiveServer;
            txtArchivePort.Text = DbScannerHelper.DbArchivePort.ToString();
            txtCaptureServer.Text = DbScannerHelper.DbCaptureServer;
            // A stored capture port of zero or less is shown as 31450, while the archive port has
            // no such fallback and may show 0.
            txtCapturePort.Text = DbScannerHelper.DbCapturePort > 0 ? DbScannerHelper.DbCapturePort.ToString() : "31450";
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Clears marks left by an earlier failed attempt, so only the field failing now is
            // flagged.
            errorProvider1.Clear();
            int archivePort, capturePort;
            // ArchiveServer is already trimmed, so a name made only of spaces also counts as
            // missing.
            if (ArchiveServer == "")
            {
                errorProvider1.SetError(txtArchiveServer, MessageFactory.GetString("Msg_Required_Field"));
                return;
            }
            // A port must parse as an int greater than zero: "8080" passes, while "0", "-1" or
            // "80a" are refused.
            if (!int.TryParse(ArchivePort, out archivePort) || archivePort <= 0)
            {
                errorProvider1.SetError(txtArchivePort, MessageFactory.GetString("ServerPort_Illegal"));
                return;
            }
            if (!int.TryParse(txtCapturePort.Text.Trim(), out capturePort) || capturePort <= 0)
            {
                errorProvider1.SetError(txtCapturePort, MessageFactory.GetString("ServerPort_Illegal"));
                return;
            }

            // Reached only when all three checks pass. The registry writes then read the helper
            // values just set here, so the trimmed names and parsed ports are what get stored.
            DbScannerHelper.DbArchiveServer = ArchiveServer;
            DbScannerHelper.DbArchivePort = archivePort;
            DbScannerHelper.DbCaptureServer = txtCaptureServer.Text.Trim();
            DbScannerHelper.DbCapturePort = capturePort;
            SyriRia.RegEdit.SaveSetting(DbScannerHelper.DbScannerSetting, "DbArchiveServer", DbScannerHelper.DbArchiveServer);
            SyriRia.RegEdit.SaveSetting(DbScannerHelper.DbScannerSetting, "DbArchivePort", DbScannerHelper.DbArchivePort);
            SyriRia.RegEdit.SaveSetting(DbScannerHelper.DbScannerSetting, "DbCaptureServer", DbScannerHelper.DbCaptureServer);
            SyriRia.RegEdit.SaveSetting(DbScannerHelper.DbScannerSetting, "DbCapturePort", DbScannerHelper.DbCapturePort);

            OKProcess = true;
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            OKProcess = false;
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }
    }
}
