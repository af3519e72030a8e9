/*
 * Lists the visible fields of the scan profile's destination tables in an editable grid, one row
 * per field. On OK the edited defaults are written back into the same profile object and passed to
 * UpdateScanProfileValue subscribers. OK and Cancel both report to setScanWizardToolbarStatus
 * subscribers before the form closes. ToolbarName, scanMode and Tag are read only when a button is
 * clicked, so they must be set before then.
 */
using System;
using System.Collections;
using System.Data;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using Infragistics.Win.UltraWinGrid;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;

namespace DbScanner
{
    /// <summary>
    /// Scan wizard step: the default tag values the next scan gives its documents, per field of
    /// the scan profile's destinations. OK puts them into the profile and hands it to the main
    /// window; Cancel stops the scan.
    /// </summary>
    public partial class frmTagDefaults : BaseForm
    {
        private ScanProfile m_scanProfile;
        public ScanProfiles m_ProfileList;
        public string ToolbarName;
        public ScanMode scanMode { get; set; }

        public event Ultils.SetScanWizardToolbarStatus setScanWizardToolbarStatus;
        public event Ultils.UpdateScanProfileValue UpdateScanProfileValue;

        public frmTagDefaults(ScanProfile scanProfile)
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
            // The profile is kept as the caller's object, so OK changes its fields in place rather
            // than building a copy.
            m_scanProfile = scanProfile;
        }

        private void frmTagDefaults_Load(object sender, EventArgs e)
        {
            DataTable table = new DataTable("TagDefaults");
            // TableIndex and FieldIndex hold each row's position in Tables and Fields, so OK can
            // find the field again even though hidden fields leave gaps: with fields 0 and 2 shown
            // and 1 hidden, the rows carry 0 and 2.
            table.Columns.Add("TableIndex", typeof(int));
            table.Columns.Add("FieldIndex", typeof(int));
            table.Columns.Add("Destination", typeof(string));
            table.Columns.Add("Field", typeof(string));
            table.Columns.Add("DefaultValue", typeof(string));
            if (m_scanProfile != null && m_scanProfile.Tables != null)
            {
                this.Text = this.Text + " - " + m_scanProfile.ProfileName;
                for (int t = 0; t < m_scanProfile.Tables.Count; t++)
                {
                    DestinationTable destination = m_scanProfile.Tables[t];
                    for (int f = 0; f < destination.Fields.Count; f++)
                    {
                        DestinationField field = destination.Fields[f];
                        // Hidden fields get no row, so OK leaves their default values unchanged.
                        if (field.Hide) continue;
                        // An empty display name falls back to the table or field name.
                        table.Rows.Add(t, f, destination.DisplayName == "" ? destination.TableName : destination.DisplayName,
                            field.DisplayName == "" ? field.FieldName : field.DisplayName, field.DefaultValue);
                    }
                }
            }
            gvTagDefaults.DataSource = table;
            UltraGridBand band = gvTagDefaults.DisplayLayout.Bands[0];
            // Only DefaultValue stays editable; the index columns are hidden and the names are
            // read-only.
            band.Columns["TableIndex"].Hidden = true;
            band.Columns["FieldIndex"].Hidden = true;
            band.Columns["Destination"].CellActivation = Activation.NoEdit;
            band.Columns["Field"].CellActivation = Activation.NoEdit;
            band.Columns["DefaultValue"].Header.Caption = "Default value";
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Commits the cell still being edited, so its text reaches the DataTable before the
            // rows are read.
            gvTagDefaults.UpdateData();
            DataTable table = (DataTable)gvTagDefaults.DataSource;
            if (m_scanProfile != null)
            {
                foreach (DataRow row in table.Rows)
                {
                    // Convert.ToString turns a cleared cell (DBNull) into an empty string instead
                    // of failing the cast.
                    m_scanProfile.Tables[(int)row["TableIndex"]].Fields[(int)row["FieldIndex"]].DefaultValue = Convert.ToString(row["DefaultValue"]);
                }
                if (UpdateScanProfileValue != null) UpdateScanProfileValue(m_scanProfile);
            }
            this.DialogResult = DialogResult.OK;
            // DialogResult is set first because SetScanWizardToolbarStatus copies it into the
            // parameters.
            SetScanWizardToolbarStatus();
            this.Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            SetScanWizardToolbarStatus();
            this.Close();
        }

        /// <summary>Tells the main window how this wizard step ended.</summary>
        private void SetScanWizardToolbarStatus()
        {
            Hashtable hasParam = new Hashtable();
            hasParam.Add("ToolbarName", this.ToolbarName);
            hasParam.Add("dlgResult", this.DialogResult);
            // The "Close" entry carries whatever the form's Tag holds.
            hasParam.Add("Close", this.Tag);
            hasParam.Add("ScanMode", this.scanMode);
            if (setScanWizardToolbarStatus != null) setScanWizardToolbarStatus(hasParam);
        }
    }
}
