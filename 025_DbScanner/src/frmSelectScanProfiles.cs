/*
 * Dialog for choosing one scan profile. On load it fills a grid from LoadScanProfiles with one
 * unchecked Select box per profile, and the CellChange handler keeps at most one box checked. OK
 * looks up the checked row's hidden ProfileId in the same loaded list and exposes the result as
 * SelectedProfile.
 */
using System;
using System.Text;
using System.Windows.Forms;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;
using Infragistics.Win.UltraWinGrid;
using System.Data;
using ZALBEREN.Globalization;

namespace DbScanner
{
    public partial class frmSelectScanProfiles : BaseForm
    {
        private ScanProfiles profileList;
        public frmSelectScanProfiles()
        {
            InitializeComponent();
        }
        
        #region Public property
        public string ScanSource { get; set; }
        public ScanProfile SelectedProfile { get; set;  }

        #endregion

        #region Form events
        private void frmSelectScanProfiles_Load(object sender, EventArgs e)
        {
            // ScanSource is appended to the translated title, so it must be set before the form
            // loads.
            this.Text = UIFactory.GetString("frmSelectScanProfiles.Text") + ScanSource;
            BuildProfileList();
        }
        #endregion

        #region GridEvent

        private void gvScanProfiles_CellChange(object sender, CellEventArgs e)
        {
            if (e.Cell.Column.Key == "Select")
            {
                string value = e.Cell.Text;
                // Cell.Text holds the value being entered. When a box is checked, every row is
                // cleared and this one is re-checked; unchecking leaves all boxes clear.
                if (value=="True")
                {
                    foreach (UltraGridRow row in gvScanProfiles.Rows)
                    {
                        row.Cells["Select"].Value = false;
                    }
                    e.Cell.Value = true;
                }
            }
        }
        #endregion
        #region Button events
        private void btnOK_Click(object sender, EventArgs e)
        {
            string id = "";
            foreach (UltraGridRow row in gvScanProfiles.Rows)
            {
                // If more than one row were checked, the last one wins. With none checked, or an
                // empty grid, id stays empty and SelectedProfile becomes null.
                if ((bool)row.Cells["Select"].Value)
                {
                    id = row.Cells["ProfileId"].Value.ToString();
                }
            }
            if (id != "")
            {
                SelectedProfile = profileList.GetProfileById(id);
            }
            else
            {
                SelectedProfile = null;
            }
            Close();
        }
        /// <summary>
        /// Cancel leaves SelectedProfile as it was.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }
        #endregion
        #region Methods
        public void BuildProfileList()
        {
            profileList = DbScannerHelper.LoadScanProfiles(false);
            // With no profiles the grid gets no data source, but the form is still registered with
            // UIFactory.
            if (profileList == null || profileList.Count == 0)
            {
                UIFactory.Instance.AddForm(this);
                return;
            }
            DataTable datasource = new DataTable("Profile");
            datasource.Columns.Add("ProfileId", typeof(string));
            datasource.Columns.Add("Name", typeof(string));
            datasource.Columns.Add("DefaultSource", typeof(string));
            datasource.Columns.Add("Select", typeof(bool));
            foreach (ScanProfile pro in profileList)
            {
                DataRow row = datasource.NewRow();
                row["ProfileId"] = pro.ProfileId;
                row["Name"] = pro.ProfileName;
                row["DefaultSource"] = pro.DefaultScanSource;
                row["Select"] = false;
                datasource.Rows.Add(row);
            }            
            this.gvScanProfiles.DataSource = datasource;
            UIFactory.Instance.AddForm(this);
        }
        #endregion
    }
}
