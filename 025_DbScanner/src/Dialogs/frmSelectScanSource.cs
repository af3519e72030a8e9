using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using DbScanner.Helpers;

namespace DbScanner
{
    /// <summary>
    /// Picks one of the scan sources defined in the sources folder for a scan source slot.
    /// </summary>
    public partial class frmSelectScanSource : BaseForm
    {
        public frmSelectScanSource()
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
        }

        /// <summary>The source the slot has when the dialog opens and, after OK, the source chosen.</summary>
        public string SelectedSource { get; set; }

        private void frmSelectScanSource_Load(object sender, EventArgs e)
        {
            cboSource.Items.Clear();
            List<string> sources = dbImageAcquire1.GetSources(DbScannerHelper.SourceFolder);
            foreach (string source in sources)
            {
                cboSource.Items.Add(source, source);
            }
            int index = sources.IndexOf(SelectedSource ?? "");
            cboSource.SelectedIndex = index >= 0 ? index : (sources.Count > 0 ? 0 : -1);
            btnOK.Enabled = sources.Count > 0;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            if (cboSource.SelectedItem == null) return;
            SelectedSource = cboSource.SelectedItem.DataValue.ToString();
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
