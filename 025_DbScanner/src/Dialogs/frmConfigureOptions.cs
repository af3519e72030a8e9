/*
 * Shows the general options kept in DbScannerHelper's static properties in the controls when the
 * dialog loads. On OK it copies the edited values back into those properties and then writes most
 * of them under the DbScannerSetting registry key. Cancel leaves DbScannerHelper untouched, and
 * OkClicked tells the caller which button closed the dialog.
 */
using System;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using DbScanner.Helpers;

namespace DbScanner
{
    /// <summary>
    /// Edits the program's general options held by DbScannerHelper: batch name prefix, clean-up
    /// days of deleted and exported batches, what happens to deleted images, the scan profile
    /// choice at start and batch encryption. OK saves them under the program's registry key.
    /// </summary>
    public partial class frmConfigureOptions : BaseForm
    {
        public frmConfigureOptions()
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
        }

        /// <summary>True when the options were saved with OK.</summary>
        public bool OkClicked { get; private set; }

        private void frmConfigureOptions_Load(object sender, EventArgs e)
        {
            txtBatchPrefix.Text = DbScannerHelper.BatchPrefix;
            numDaysRemoveDeletedBatch.Value = DbScannerHelper.DaysRemoveDeletedBatch;
            numDaysRemoveExportedBatch.Value = DbScannerHelper.DaysRemoveExportedBatch;
            chkMoveDeletedImages.Checked = DbScannerHelper.MoveDeletedImages;
            bool showProfile;
            // The setting is held as text, so any value bool.TryParse rejects, such as null, empty
            // or "yes", leaves the box unchecked; "true" or "True" checks it.
            chkShowScanProfileOnStartup.Checked = bool.TryParse(DbScannerHelper.ShowScanProfileOnStartup, out showProfile) && showProfile;
            chkEnableEncryption.Checked = DbScannerHelper.EnableRC5Encryption;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // The helper is updated first and the registry writes below read back from it, so the
            // stored prefix is the trimmed one: "  B " is saved as "B".
            DbScannerHelper.BatchPrefix = txtBatchPrefix.Text.Trim();
            DbScannerHelper.DaysRemoveDeletedBatch = Convert.ToInt32(numDaysRemoveDeletedBatch.Value);
            DbScannerHelper.DaysRemoveExportedBatch = Convert.ToInt32(numDaysRemoveExportedBatch.Value);
            DbScannerHelper.MoveDeletedImages = chkMoveDeletedImages.Checked;
            // Stored as lowercase text, "true" or "false", which the TryParse on load reads back;
            // MoveDeletedImages goes to the registry as "True" or "False" instead.
            DbScannerHelper.ShowScanProfileOnStartup = chkShowScanProfileOnStartup.Checked.ToString().ToLower();
            DbScannerHelper.EnableRC5Encryption = chkEnableEncryption.Checked;

            string key = DbScannerHelper.DbScannerSetting;
            SyriRia.RegEdit.SaveSetting(key, "BatchPrefix", DbScannerHelper.BatchPrefix);
            SyriRia.RegEdit.SaveSetting(key, "DaysRemoveDeletedBatch", DbScannerHelper.DaysRemoveDeletedBatch);
            SyriRia.RegEdit.SaveSetting(key, "DaysRemoveExportedBatch", DbScannerHelper.DaysRemoveExportedBatch);
            SyriRia.RegEdit.SaveSetting(key, "MoveDeletedImages", DbScannerHelper.MoveDeletedImages.ToString());
            SyriRia.RegEdit.SaveSetting(key, "ShowScanProfileOnStartup", DbScannerHelper.ShowScanProfileOnStartup);

            OkClicked = true;
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        /// <summary>
        /// Only OK writes to DbScannerHelper, so cancelling discards every edit made in the
        /// controls.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            OkClicked = false;
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }
    }
}
