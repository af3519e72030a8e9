using System;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;

namespace DbScanner
{
    /// <summary>
    /// Picks a scan source slot ("ScanSource1" or "ScanSource2") and the scan profile assigned to
    /// it, and whether that slot becomes the active source.
    /// </summary>
    public partial class frmScanProfileSelection : BaseForm
    {
        private ScanProfiles profileList;

        public frmScanProfileSelection()
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
        }

        /// <summary>The profile of the slot when the dialog opens and, after OK, the profile chosen.</summary>
        public ScanProfile SelectedProfile { get; set; }

        /// <summary>"ScanSource1" or "ScanSource2".</summary>
        public string SelectedScanSource { get; set; }

        /// <summary>Whether the chosen slot becomes the active scan source.</summary>
        public bool IsActiveSource { get; private set; }

        private void frmScanProfileSelection_Load(object sender, EventArgs e)
        {
            cboScanSource.Items.Clear();
            cboScanSource.Items.Add("ScanSource1", String.Format(MessageFactory.GetString("ScanSource"), "1") + SourceName(DbScannerHelper.ScanSource1));
            cboScanSource.Items.Add("ScanSource2", String.Format(MessageFactory.GetString("ScanSource"), "2") + SourceName(DbScannerHelper.ScanSource2));
            cboScanSource.SelectedIndex = SelectedScanSource == "ScanSource2" ? 1 : 0;

            cboProfile.Items.Clear();
            profileList = DbScannerHelper.LoadScanProfiles(false) ?? new ScanProfiles();
            foreach (ScanProfile profile in profileList)
            {
                cboProfile.Items.Add(profile.ProfileId, profile.ProfileName);
            }
            int index = SelectedProfile == null ? -1 : profileList.GetProfileIndex(SelectedProfile.ProfileId);
            cboProfile.SelectedIndex = index >= 0 ? index : (profileList.Count > 0 ? 0 : -1);
            chkActiveSource.Checked = true;
        }

        private static string SourceName(string source)
        {
            return string.IsNullOrEmpty(source) ? "" : String.Format(" ({0})", source);
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            SelectedScanSource = cboScanSource.SelectedItem.DataValue.ToString();
            SelectedProfile = cboProfile.SelectedItem == null ? null : profileList.GetProfileById(cboProfile.SelectedItem.DataValue.ToString());
            IsActiveSource = chkActiveSource.Checked;
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }
    }
}
