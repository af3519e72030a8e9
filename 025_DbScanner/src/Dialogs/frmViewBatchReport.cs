/*
 * Shows a report for the named batches. On load, the form titles itself with the batch names and
 * reloads the profile log so that its actual counts reflect the batches loaded now. It then fills
 * two labels from the first log entry that lists one of those batches as invalid. Finally it binds
 * a grid to a table with one row per document of each loaded batch and skips names that are not
 * loaded.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;

namespace DbScanner
{
    /// <summary>
    /// Reports on batches: the expected and actual batch, document and page counts of their
    /// profile log (page count checking) and, for each document, its destination, its pages
    /// against the pages expected and its verification state.
    /// </summary>
    public partial class frmViewBatchReport : BaseForm
    {
        private List<string> m_batchNames;

        public frmViewBatchReport(List<string> batchNames)
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
            // A null list becomes an empty one, so Load and BuildReport can loop over it without
            // checks.
            m_batchNames = batchNames ?? new List<string>();
        }

        private void frmViewBatchReport_Load(object sender, EventArgs e)
        {
            this.Text = MessageFactory.GetString("View_Batch_Report") + " - " + string.Join(", ", m_batchNames.ToArray());
            // The log must be reloaded before the lookup, because GetProfileLogByBatch reads
            // m_profilesLog.
            DbScannerHelper.GetAllProfilesLog();

            ProfileLog log = null;
            foreach (string name in m_batchNames)
            {
                // Once an entry is found, later names are not looked up, so the first batch with
                // an entry decides the counts.
                if (log == null && DbScannerHelper.m_profilesLog != null) log = DbScannerHelper.GetProfileLogByBatch(name);
            }
            if (log != null)
            {
                // The label's current text is the format string, so the counts go wherever its
                // placeholders sit.
                lblExpected.Text = String.Format(lblExpected.Text, log.ExpBatch, log.ExpDoc, log.ExpPage);
                lblActual.Text = String.Format(lblActual.Text, log.ActBatch, log.ActDoc, log.ActPage);
            }
            else
            {
                lblExpected.Text = "";
                lblActual.Text = "";
            }
            gvReport.DataSource = BuildReport();
        }

        /// <summary>One row per document of the named batches that are loaded.</summary>
        private DataTable BuildReport()
        {
            DataTable table = new DataTable("Report");
            table.Columns.Add("Batch", typeof(string));
            table.Columns.Add("Document", typeof(string));
            table.Columns.Add("Destination", typeof(string));
            table.Columns.Add("Pages", typeof(int));
            table.Columns.Add("PagesExpected", typeof(int));
            table.Columns.Add("Status", typeof(string));
            foreach (string name in m_batchNames)
            {
                Batch batch = DbScannerHelper.Batches.Find(b => b.Name == name);
                if (batch == null) continue;
                foreach (Document doc in batch.Documents)
                {
                    // The values follow the column order above; a code with no named StatusCode
                    // member shows as its number.
                    table.Rows.Add(batch.Name, doc.DisplayName, doc.DestinationName, doc.Pages.Count,
                        doc.PagesToExpect, ((StatusCode)doc.GetDocVerificationCode()).ToString());
                }
            }
            return table;
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }
    }
}
