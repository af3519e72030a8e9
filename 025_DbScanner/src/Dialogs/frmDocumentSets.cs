/*
 * The form loads the document sets of one scope through DbScannerHelper, lists them by name in one
 * grid and shows the current set's documents in a second, editable grid that is bound to a
 * DataTable. LoadSets, New and row selection all end in ShowSet, which rebuilds that table and
 * records the set in m_current. Save builds a fresh DocumentSet from the table rows, checks the
 * name and each row, and then updates or adds depending on whether the ID is among the loaded
 * sets. After a successful save or delete, the list is reloaded.
 */
using System;
using System.Data;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using DBQuery.BusinessEntity;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;

namespace DbScanner
{
    /// <summary>
    /// Adds, edits and deletes document sets, the user's own (local) or the environment's
    /// (global): each set lists the documents scanned in one go with their DbArchive
    /// destination, their number of pages and how they are separated.
    /// </summary>
    public partial class frmDocumentSets : BaseForm
    {
        /// <summary>Global (environment) document sets instead of the user's own.</summary>
        public bool IsGlobal;

        /// <summary>
        /// The sets from the last LoadSets. They are used to look up rows by ID, to check for
        /// duplicate names and to decide between add and update. Each reload replaces them.
        /// </summary>
        private DocumentSets m_sets = new DocumentSets();
        /// <summary>
        /// The set on display. It may be a new set that is not yet in m_sets. Save reuses its ID.
        /// </summary>
        private DocumentSet m_current;

        public frmDocumentSets()
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
        }

        private void frmDocumentSets_Load(object sender, EventArgs e)
        {
            this.Text = this.Text + (IsGlobal ? " (Global)" : " (Local)");
            LoadSets(null);
        }

        private void LoadSets(string selectId)
        {
            // A null result becomes an empty collection, so the loop and the Count test below
            // still work.
            m_sets = DbScannerHelper.LoadDocumentSets(IsGlobal) ?? new DocumentSets();
            DataTable table = new DataTable("DocumentSets");
            table.Columns.Add("DocumentSetId", typeof(string));
            table.Columns.Add("Name", typeof(string));
            foreach (DocumentSet set in m_sets)
                table.Rows.Add(set.DocumentSetId, set.Name);
            gvDocumentSets.DataSource = table;
            gvDocumentSets.DisplayLayout.Bands[0].Columns["DocumentSetId"].Hidden = true;
            // The set is chosen in this order: the requested ID if it is still loaded, otherwise
            // the first set, otherwise a blank new one. So there is always a current set. For
            // example, after a delete, LoadSets(null) shows the first remaining set.
            DocumentSet select = selectId == null ? null : m_sets.GetByID(selectId);
            ShowSet(select ?? (m_sets.Count > 0 ? m_sets[0] : NewSet()));
        }

        private DocumentSet NewSet()
        {
            DocumentSet set = new DocumentSet();
            // A fresh GUID is not in m_sets until saved, so Delete ignores the set and Save adds
            // it.
            set.DocumentSetId = Guid.NewGuid().ToString();
            set.Name = "";
            set.IsGlobal = IsGlobal;
            return set;
        }

        private void ShowSet(DocumentSet set)
        {
            m_current = set;
            txtName.Text = set.Name;
            DataTable table = new DataTable("Documents");
            table.Columns.Add("Id", typeof(string));
            table.Columns.Add("Name", typeof(string));
            table.Columns.Add("Destination", typeof(string));
            table.Columns.Add("NumOfPage", typeof(int));
            table.Columns.Add("Separation", typeof(int));
            foreach (DocumentSetDetail detail in set.Documents)
                table.Rows.Add(detail.Id, detail.Name, detail.Destination, detail.NumOfPage, (int)detail.Separation);
            // These defaults fill rows added directly in the grid. The empty Id tells Save to give
            // the row a new GUID.
            table.Columns["Id"].DefaultValue = "";
            table.Columns["NumOfPage"].DefaultValue = 1;
            table.Columns["Separation"].DefaultValue = (int)SeparationType.Barcode;
            gvDocuments.DataSource = table;
            UltraGridBand band = gvDocuments.DisplayLayout.Bands[0];
            band.Columns["Id"].Hidden = true;
            band.Columns["NumOfPage"].Header.Caption = "Pages";
            ValueList destinations = DestinationList();
            // With no session or no document types, the list stays empty and Destination remains
            // free text.
            if (destinations.ValueListItems.Count > 0) band.Columns["Destination"].ValueList = destinations;
            ValueList separations = new ValueList();
            foreach (SeparationType separation in Enum.GetValues(typeof(SeparationType)))
                separations.ValueListItems.Add((int)separation, separation.ToString());
            band.Columns["Separation"].ValueList = separations;
            errorProvider1.Clear();
        }

        /// <summary>The DbArchive document types, when connected.</summary>
        private static ValueList DestinationList()
        {
            ValueList list = new ValueList();
            if (DbScannerHelper._session != null && DbScannerHelper._session.DocumentTypes != null)
                foreach (DocumentType docType in DbScannerHelper._session.DocumentTypes.DocumentTypeList)
                    list.ValueListItems.Add(docType.DocumentTypeName, docType.DocumentTypeDisplay);
            return list;
        }

        private void gvDocumentSets_AfterRowActivate(object sender, EventArgs e)
        {
            if (gvDocumentSets.ActiveRow == null) return;
            DocumentSet set = m_sets.GetByID(gvDocumentSets.ActiveRow.Cells["DocumentSetId"].Value.ToString());
            // Reactivating the set already shown skips the rebuild; rebuilding would reload
            // set.Documents and drop unsaved grid edits.
            if (set != null && set != m_current) ShowSet(set);
        }

        private void btnNew_Click(object sender, EventArgs e)
        {
            ShowSet(NewSet());
            txtName.Focus();
        }

        private void btnAddDocument_Click(object sender, EventArgs e)
        {
            DataTable table = (DataTable)gvDocuments.DataSource;
            // Select() with no filter leaves out Deleted rows, so with 3 current rows the new row
            // is named "Document 4".
            table.Rows.Add("", "Document " + (table.Select().Length + 1), "", 1, (int)SeparationType.Barcode);
        }

        private void btnRemoveDocument_Click(object sender, EventArgs e)
        {
            DataRowView row = gvDocuments.ActiveRow == null ? null : gvDocuments.ActiveRow.ListObject as DataRowView;
            // Delete marks a loaded row as Deleted, and Save skips such rows.
            if (row != null) row.Delete();
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            errorProvider1.Clear();
            // This commits the cell still being edited into the DataTable before the rows are
            // read.
            gvDocuments.UpdateData();
            string name = txtName.Text.Trim();
            if (name == "")
            {
                errorProvider1.SetError(txtName, MessageFactory.GetString("Msg_Required_Field"));
                return;
            }
            // The name comparison is exact. The set's own ID is excluded, so saving a set under
            // its unchanged name passes.
            DocumentSet sameName = m_sets.Find(s => s.Name == name);
            if (sameName != null && sameName.DocumentSetId != m_current.DocumentSetId)
            {
                errorProvider1.SetError(txtName, MessageFactory.GetString("Msg_Value_Duplicated"));
                return;
            }

            DocumentSet set = new DocumentSet();
            set.DocumentSetId = m_current.DocumentSetId;
            set.Name = name;
            set.IsGlobal = IsGlobal;
            foreach (DataRow row in ((DataTable)gvDocuments.DataSource).Rows)
            {
                if (row.RowState == DataRowState.Deleted) continue;
                DocumentSetDetail detail = new DocumentSetDetail();
                detail.Id = Convert.ToString(row["Id"]);
                // Rows added in the grid carry the empty default Id and receive a GUID here.
                if (detail.Id == "") detail.Id = Guid.NewGuid().ToString();
                detail.Name = Convert.ToString(row["Name"]).Trim();
                detail.Destination = Convert.ToString(row["Destination"]).Trim();
                // A missing page count becomes 0, which fails the check below only for PageNum
                // separation.
                detail.NumOfPage = row["NumOfPage"] is int ? (int)row["NumOfPage"] : 0;
                detail.Separation = row["Separation"] is int ? (SeparationType)(int)row["Separation"] : SeparationType.Barcode;
                // One invalid row stops the whole save, and nothing is sent.
                if (detail.Name == "" || detail.Destination == "" || (detail.Separation == SeparationType.PageNum && detail.NumOfPage < 1))
                {
                    errorProvider1.SetError(gvDocuments, MessageFactory.GetString("DATA_CORRECTION_MESSAGE"));
                    return;
                }
                set.Documents.Add(detail);
            }

            DocumentSets saved = m_sets.GetDocumentSetIndex(set.DocumentSetId) > -1
                ? DbScannerHelper.UpdateDocumentSet(set)
                : DbScannerHelper.AddDocumentSet(set);
            // A null result leaves the form as it is, with the user's edits still shown.
            if (saved != null) LoadSets(set.DocumentSetId);
        }

        private void btnDelete_Click(object sender, EventArgs e)
        {
            // A set that was never saved is not in m_sets, so there is nothing to delete.
            if (m_current == null || m_sets.GetDocumentSetIndex(m_current.DocumentSetId) < 0) return;
            if (MessageBoxEx.ShowYesNoConfirmation(MessageFactory.GetString("DeleteOfConfirmation_Message_One")) != DialogResult.Yes)
                return;
            if (DbScannerHelper.DeleteDocumentSet(m_current) != null) LoadSets(null);
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }
    }
}
