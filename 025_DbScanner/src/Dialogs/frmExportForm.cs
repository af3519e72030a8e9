using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using DbArchiveExport;
using DbScanner.Helpers;

namespace DbScanner
{
    /// <summary>
    /// Shows the documents waiting in the export folders and exports them to their servers
    /// (DbArchive deposit or DbCapture queue), updating each row's status as it goes.
    /// </summary>
    public partial class frmExportForm : BaseForm
    {
        /// <summary>The documents found in the export folders.</summary>
        public List<DocExportInfo> list = new List<DocExportInfo>();

        public frmExportForm()
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
        }

        /// <summary>A grid row: the document's fields as properties, read again at each DataBind.</summary>
        private class ExportRow
        {
            private readonly DocExportInfo info;
            public ExportRow(DocExportInfo info) { this.info = info; }
            public string Batch { get { return info.Batch; } }
            public string Document { get { return info.DocumentName; } }
            public string Server { get { return info.ServerType + " " + info.Server + ":" + info.Port; } }
            public string Profile { get { return info.ScanProfile; } }
            public int Pages { get { return info.Pages; } }
            public string Status { get { return info.Status; } }
        }

        private void frmExportForm_Load(object sender, EventArgs e)
        {
            gvExportList.DataSource = list.ConvertAll(info => new ExportRow(info));
        }

        private void btnExport_Click(object sender, EventArgs e)
        {
            if (list.Count == 0) return;
            btnExport.Enabled = false;
            Cursor = Cursors.WaitCursor;
            try
            {
                Log log = new Log(Path.Combine(Path.GetDirectoryName(list[0].Folder.TrimEnd('\\', '/')) ?? "", "DbArchiveExport.log"));
                DbScannerHelper.ProcessExport(list, new DocExportManager(), gvExportList, log);
            }
            finally
            {
                Cursor = Cursors.Default;
            }
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }
    }
}
