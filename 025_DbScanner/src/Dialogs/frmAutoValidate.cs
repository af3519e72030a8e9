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
    /// Before tag validation: lists the selected documents whose profile validates tags
    /// automatically (server lookup: Auto or Both) and that are not verified yet, and asks whether
    /// to go on. A page stands for its document, a batch for all its documents.
    /// </summary>
    public partial class frmAutoValidate : BaseForm
    {
        /// <summary>The selection of the main window: batches, documents or pages.</summary>
        public List<object> initialObjects = new List<object>();

        public frmAutoValidate()
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
        }

        /// <summary>True when at least one selected document still needs the automatic validation.</summary>
        public bool NeedAutoValidate()
        {
            return DocumentsToValidate().Count > 0;
        }

        private List<Document> DocumentsToValidate()
        {
            List<Document> documents = new List<Document>();
            foreach (object item in initialObjects ?? new List<object>())
            {
                Batch batch = item as Batch;
                Document document = item as Document;
                Page page = item as Page;
                if (page != null) document = page.ParentDocument;
                List<Document> candidates = batch != null ? batch.Documents : new List<Document>();
                if (document != null) candidates.Add(document);
                foreach (Document doc in candidates)
                {
                    if (!documents.Contains(doc) && NeedsAutoValidation(doc)) documents.Add(doc);
                }
            }
            return documents;
        }

        private static bool NeedsAutoValidation(Document doc)
        {
            Batch batch = doc.ParentBatch;
            if (batch == null || batch.Profile == null || batch.State == BatchState.Validated) return false;
            TagValidationType validation = batch.Profile.TagValidation;
            return (validation == TagValidationType.Auto || validation == TagValidationType.Both)
                && doc.lDocVerified != (int)StatusCode.VERIFIED_SUCCESS
                && doc.lDocVerified != (int)StatusCode.VERIFIED_AUTO
                && doc.DestinationType != DestinationType.Indeterminate;
        }

        private void frmAutoValidate_Load(object sender, EventArgs e)
        {
            DataTable table = new DataTable("AutoValidate");
            table.Columns.Add("Batch", typeof(string));
            table.Columns.Add("Document", typeof(string));
            table.Columns.Add("Destination", typeof(string));
            table.Columns.Add("Validation", typeof(string));
            foreach (Document doc in DocumentsToValidate())
            {
                table.Rows.Add(doc.ParentBatch.Name, doc.DisplayName, doc.DestinationName, doc.ParentBatch.Profile.TagValidation.ToString());
            }
            gvDocuments.DataSource = table;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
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
