/*
 * Dialog for picking a destination table from the document types in the current session. OK stores
 * the chosen item's data value in tableName, and Cancel sets it to an empty string.
 */
using System;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using DbScanner.Properties;
using DbScanner.Helpers;
using DBQuery.BusinessEntity;

namespace DbScanner
{
    public partial class frmSelectTable : Form
    {
        public string tableName;
        public frmSelectTable()
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
        }

        private void frmSelectTable_Shown(object sender, EventArgs e)
        {
            // Refilled on every Shown: each item's data value is the document type name and its
            // display text is the display name, and the first item is preselected.
            cboTable.Items.Clear();
            if (DbScannerHelper._session != null && DbScannerHelper._session.DocumentTypes != null)
            {
                foreach (DocumentType doctype in DbScannerHelper._session.DocumentTypes.DocumentTypeList)
                {
                    cboTable.Items.Add(doctype.DocumentTypeName, doctype.DocumentTypeDisplay);
                }
            }
            cboTable.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown;
            if (cboTable.Items.Count > 0) cboTable.SelectedIndex = 0;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Without a selection, tableName keeps its earlier value.
            if (cboTable.SelectedItem == null) return;
            tableName = cboTable.SelectedItem.DataValue.ToString();
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            tableName = "";
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

    }//End of Class
}
