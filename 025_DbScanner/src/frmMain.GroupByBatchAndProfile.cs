/*
 * Rebuilds the shared m_BatchesDataSet as a tree of related tables, binds it to gridMain and lays
 * out the grid bands, either as batches over documents over pages or with profiles on top of that
 * chain. Both methods take the same steps in the same order: record the view mode, move the
 * group-by combo box without raising its value-changed event, reattach the tables and relations,
 * call FillData, bind the grid, select the first row if none is active, then set up each band's
 * columns. The band indexes used afterwards match the order in which tables and relations were
 * added, so the same table sits at a different band index in each method.
 */
namespace DbScanner
{
    using Infragistics.Win;
    using Infragistics.Win.UltraWinGrid;
    using Infragistics.Win.UltraWinToolbars;
    using System.Data;
    using System.Windows.Forms;

    public partial class frmMain : Form
    {
        private void GroupByBatch()
        {
            this.m_ViewMode = GroupBy.Batch;
            ToolbarsEventManager eventManager = this.tbmMainToolbar.EventManager;
            // The event is switched off only while SelectedIndex is set, so moving the combo box
            // from code does not raise the toolbar's value-changed event; it is switched back on
            // straight after.
            eventManager.SetEnabled(ToolbarEventIds.ToolValueChanged, false);
            ComboBoxTool tool = this.tbmMainToolbar.Tools["cboGroupBy"] as ComboBoxTool;
            // Index 0 of cboGroupBy stands for batch grouping and index 1 for profile grouping.
            tool.SelectedIndex = 0;
            eventManager.SetEnabled(ToolbarEventIds.ToolValueChanged, true);
            // The same DataTable fields are re-added on every regroup, and a DataTable can belong
            // to only one DataSet, so the dataset is emptied first. Relations are cleared before
            // tables because a table still used by a relation cannot be removed.
            this.m_BatchesDataSet.Reset();
            this.m_BatchesDataSet.Relations.Clear();
            this.m_BatchesDataSet.Tables.Clear();
            // The relations below look tables up by name, so these fields must carry the table
            // names "Batch", "Document" and "Page".
            this.m_BatchesDataSet.Tables.Add(this.m_BatchTable);
            this.m_BatchesDataSet.Tables.Add(this.m_DocumentTable);
            this.m_BatchesDataSet.Tables.Add(this.m_PageTable);
            // This overload also creates a unique constraint on the parent column and a foreign
            // key on the child column. Each Document.BatchId must then match an existing Batch
            // row, and BatchId must be unique within Batch.
            this.m_BatchesDataSet.Relations.Add("Batch_Document", this.m_BatchesDataSet.Tables["Batch"].Columns["BatchId"], this.m_BatchesDataSet.Tables["Document"].Columns["BatchId"]);
            this.m_BatchesDataSet.Relations.Add("Document_Page", this.m_BatchesDataSet.Tables["Document"].Columns["DocumentId"], this.m_BatchesDataSet.Tables["Page"].Columns["DocumentId"]);
           
            // Rows are loaded after the relations exist, so the new constraints apply to them as
            // they are added.
            FillData();
            
            // The grid is bound after the data is filled, and it builds bands 0, 1 and 2 from the
            // Batch, Document and Page hierarchy that the relations define.
            this.gridMain.DataSource = this.m_BatchesDataSet;

            // The first row becomes active and selected only when the grid has rows and nothing is
            // active yet. An empty grid is left with no selection.
            if (this.gridMain.Rows.Count > 0 && this.gridMain.ActiveRow == null)
            {
                this.gridMain.ActiveRow = this.gridMain.Rows[0];
                this.gridMain.Selected.Rows.Add(this.gridMain.ActiveRow);
            }
            // The false argument means ascending order, so batches are ordered by Status even
            // though that column is hidden further down.
            gridMain.DisplayLayout.Bands[0].SortedColumns.Add("Status", false);
            gridMain.DisplayLayout.Bands[0].Columns["BatchId"].Hidden = true;
            // Captions are looked up by resource key through MessageFactory, so the header text
            // follows the current language strings.
            this.gridMain.DisplayLayout.Bands[0].Columns["ProfileId"].Header.Caption = ZALBEREN.Globalization.MessageFactory.GetString("Profile");
            gridMain.DisplayLayout.Bands[0].Columns["ProfileId"].CellActivation = Activation.NoEdit;
           // The raw DestinationId is hidden, and the Destinations column beside it is the one
           // shown.
           gridMain.DisplayLayout.Bands[0].Columns["DestinationId"].Hidden = true;
            this.gridMain.DisplayLayout.Bands[0].Columns["Destinations"].Header.Caption = ZALBEREN.Globalization.MessageFactory.GetString("Destination");
            gridMain.DisplayLayout.Bands[0].Columns["Destinations"].CellActivation = Activation.NoEdit;
            this.gridMain.DisplayLayout.Bands[0].Columns["Name"].Header.Caption = ZALBEREN.Globalization.MessageFactory.GetString("TreeView_Batch_Name");
            gridMain.DisplayLayout.Bands[0].Columns["Name"].MinWidth = 30;
            gridMain.DisplayLayout.Bands[0].Columns["Name"].CellActivation = Activation.NoEdit;
            gridMain.DisplayLayout.Bands[0].Columns["Status"].Hidden = true;
            this.gridMain.DisplayLayout.Bands[0].Columns["ScanDateTime"].Header.Caption = ZALBEREN.Globalization.MessageFactory.GetString("TreeView_ScanDateTime");
            gridMain.DisplayLayout.Bands[0].Columns["ScanDateTime"].CellActivation = Activation.NoEdit;
            this.gridMain.DisplayLayout.Bands[0].Columns["NumOfDoc"].Header.Caption = ZALBEREN.Globalization.MessageFactory.GetString("TreeView_Documents");
            gridMain.DisplayLayout.Bands[0].Columns["NumOfDoc"].CellActivation = Activation.NoEdit;
            this.gridMain.DisplayLayout.Bands[0].Columns["NumOfPage"].Header.Caption = ZALBEREN.Globalization.MessageFactory.GetString("TreeView_Pages");
            gridMain.DisplayLayout.Bands[0].Columns["NumOfPage"].CellActivation = Activation.NoEdit;
            gridMain.DisplayLayout.Bands[0].Columns["ReferObject"].Hidden = true;
            gridMain.DisplayLayout.Bands[0].Override.AllowRowFiltering = DefaultableBoolean.False;
            gridMain.DisplayLayout.Bands[0].ColHeadersVisible = true;
            // Only this band shows column headers, once per group of sibling rows. The document
            // and page bands turn their headers off.
            gridMain.DisplayLayout.Bands[0].Override.HeaderPlacement = HeaderPlacement.OncePerGroupedRowIsland;  

            gridMain.DisplayLayout.Bands[1].Columns["DocumentId"].Hidden = true;
            gridMain.DisplayLayout.Bands[1].Columns["BatchId"].Hidden = true;
            this.gridMain.DisplayLayout.Bands[1].Columns["Name"].Header.Caption = ZALBEREN.Globalization.MessageFactory.GetString("TreeView_DocumentName");
            gridMain.DisplayLayout.Bands[1].Columns["Name"].MinWidth = 30;
            gridMain.DisplayLayout.Bands[1].Columns["Name"].CellActivation = Activation.NoEdit;          
            gridMain.DisplayLayout.Bands[1].Columns["Status"].Hidden = true;
            gridMain.DisplayLayout.Bands[1].Columns["ReferObject"].Hidden = true;
            gridMain.DisplayLayout.Bands[1].Override.AllowRowFiltering = DefaultableBoolean.False;
            gridMain.DisplayLayout.Bands[1].ColHeadersVisible = false;
           
            gridMain.DisplayLayout.Bands[2].Columns["PageId"].Hidden = true;
            gridMain.DisplayLayout.Bands[2].Columns["DocumentId"].Hidden = true;
            // The page name starts at 50 pixels wide and can never shrink below 30. The
            // auto-resize at the end may still change the width.
            gridMain.DisplayLayout.Bands[2].Columns["Name"].Width = 50;
            gridMain.DisplayLayout.Bands[2].Columns["Name"].MinWidth = 30;
            gridMain.DisplayLayout.Bands[2].Columns["Name"].CellActivation = Activation.NoEdit;           
            gridMain.DisplayLayout.Bands[2].Columns["Status"].Hidden = true;
            gridMain.DisplayLayout.Bands[2].Columns["ReferObject"].Hidden = true;            
            gridMain.DisplayLayout.Bands[2].Override.AllowRowFiltering = DefaultableBoolean.False;
            gridMain.DisplayLayout.Bands[2].ColHeadersVisible = false;
           
            // Column widths are fitted to the rows currently on screen only. GroupByProfile has no
            // matching call.
            gridMain.DisplayLayout.PerformAutoResizeColumns(false, PerformAutoSizeType.VisibleRows);
        }

        /// <summary>
        /// Follows the same sequence as GroupByBatch, but adds a Profile table and relation above
        /// the batch chain. Every band index therefore moves down by one: profiles are band 0,
        /// batches 1, documents 2 and pages 3.
        /// </summary>
        private void GroupByProfile()
        {
            this.m_ViewMode = GroupBy.Profile;
            ToolbarsEventManager eventManager = this.tbmMainToolbar.EventManager;
            eventManager.SetEnabled(ToolbarEventIds.ToolValueChanged, false);
            ComboBoxTool tool = this.tbmMainToolbar.Tools["cboGroupBy"] as ComboBoxTool;
            tool.SelectedIndex = 1;
            eventManager.SetEnabled(ToolbarEventIds.ToolValueChanged, true);
            this.m_BatchesDataSet.Reset();
            this.m_BatchesDataSet.Relations.Clear();
            this.m_BatchesDataSet.Tables.Clear();
            // Profile is added first so it becomes the root band. Its table name must be "Profile"
            // for the relation lookup below.
            this.m_BatchesDataSet.Tables.Add(this.m_ProfileTable);
            this.m_BatchesDataSet.Tables.Add(this.m_BatchTable);
            this.m_BatchesDataSet.Tables.Add(this.m_DocumentTable);
            this.m_BatchesDataSet.Tables.Add(this.m_PageTable);
            // Every Batch.ProfileId must match a Profile row, or the foreign-key constraint this
            // creates rejects the batch row.
            this.m_BatchesDataSet.Relations.Add("Profile_Batch", this.m_BatchesDataSet.Tables["Profile"].Columns["ProfileId"], this.m_BatchesDataSet.Tables["Batch"].Columns["ProfileId"]);
            this.m_BatchesDataSet.Relations.Add("Batch_Document", this.m_BatchesDataSet.Tables["Batch"].Columns["BatchId"], this.m_BatchesDataSet.Tables["Document"].Columns["BatchId"]);
            this.m_BatchesDataSet.Relations.Add("Document_Page", this.m_BatchesDataSet.Tables["Document"].Columns["DocumentId"], this.m_BatchesDataSet.Tables["Page"].Columns["DocumentId"]);

            FillData();

            this.gridMain.DataSource = this.m_BatchesDataSet;
            if (this.gridMain.Rows.Count > 0 && this.gridMain.ActiveRow == null)
            {
                this.gridMain.ActiveRow = this.gridMain.Rows[0];
                this.gridMain.Selected.Rows.Add(this.gridMain.ActiveRow);
            }

            // Profiles are listed by name in ascending order, while their batches in band 1 are
            // ordered by the hidden Status column.
            gridMain.DisplayLayout.Bands[0].SortedColumns.Add("Name", false);
            gridMain.DisplayLayout.Bands[0].Columns["ProfileId"].Hidden = true;
            this.gridMain.DisplayLayout.Bands[0].Columns["Name"].Header.Caption = ZALBEREN.Globalization.MessageFactory.GetString("TreeView_ProfileName");
            gridMain.DisplayLayout.Bands[0].Columns["Name"].MinWidth = 30;
            gridMain.DisplayLayout.Bands[0].Columns["Name"].CellActivation = Activation.NoEdit;
            gridMain.DisplayLayout.Bands[0].Columns["ReferObject"].Hidden = true;
            // The profile band shows no headers. Column headers appear instead once per batch
            // group in band 1.
            gridMain.DisplayLayout.Bands[0].ColHeadersVisible = false;
            gridMain.DisplayLayout.Bands[0].Override.AllowRowFiltering = DefaultableBoolean.False;

            gridMain.DisplayLayout.Bands[1].SortedColumns.Add("Status", false);
            gridMain.DisplayLayout.Bands[1].Columns["BatchId"].Hidden = true;
            // ProfileId is hidden here because the parent profile row already names the profile.
            // In the batch view the same column is shown with the "Profile" caption.
            gridMain.DisplayLayout.Bands[1].Columns["ProfileId"].Hidden = true;
            gridMain.DisplayLayout.Bands[1].Columns["DestinationId"].Hidden = true;
            this.gridMain.DisplayLayout.Bands[1].Columns["Destinations"].Header.Caption = ZALBEREN.Globalization.MessageFactory.GetString("Destination");
            gridMain.DisplayLayout.Bands[1].Columns["Destinations"].CellActivation = Activation.NoEdit;
            this.gridMain.DisplayLayout.Bands[1].Columns["Name"].Header.Caption = ZALBEREN.Globalization.MessageFactory.GetString("TreeView_Batch_Name");
            gridMain.DisplayLayout.Bands[1].Columns["Name"].MinWidth = 30;
            gridMain.DisplayLayout.Bands[1].Columns["Name"].CellActivation = Activation.NoEdit;
            gridMain.DisplayLayout.Bands[1].Columns["Status"].Hidden = true;
            this.gridMain.DisplayLayout.Bands[1].Columns["ScanDateTime"].Header.Caption = ZALBEREN.Globalization.MessageFactory.GetString("TreeView_ScanDateTime");
            gridMain.DisplayLayout.Bands[1].Columns["ScanDateTime"].CellActivation = Activation.NoEdit;
            this.gridMain.DisplayLayout.Bands[1].Columns["NumOfDoc"].Header.Caption = ZALBEREN.Globalization.MessageFactory.GetString("TreeView_Documents");
            gridMain.DisplayLayout.Bands[1].Columns["NumOfDoc"].CellActivation = Activation.NoEdit;
            this.gridMain.DisplayLayout.Bands[1].Columns["NumOfPage"].Header.Caption = ZALBEREN.Globalization.MessageFactory.GetString("TreeView_Pages");
            gridMain.DisplayLayout.Bands[1].Columns["NumOfPage"].CellActivation = Activation.NoEdit;
            gridMain.DisplayLayout.Bands[1].Columns["ReferObject"].Hidden = true;
            gridMain.DisplayLayout.Bands[1].Override.AllowRowFiltering = DefaultableBoolean.False;
            gridMain.DisplayLayout.Bands[1].ColHeadersVisible = true;
            gridMain.DisplayLayout.Bands[1].Override.HeaderPlacement = HeaderPlacement.OncePerGroupedRowIsland;

            // The document settings match band 1 of the batch view, moved down one index.
            gridMain.DisplayLayout.Bands[2].Columns["DocumentId"].Hidden = true;
            gridMain.DisplayLayout.Bands[2].Columns["BatchId"].Hidden = true;
            this.gridMain.DisplayLayout.Bands[2].Columns["Name"].Header.Caption = ZALBEREN.Globalization.MessageFactory.GetString("TreeView_DocumentName");
            gridMain.DisplayLayout.Bands[2].Columns["Name"].MinWidth = 30;
            gridMain.DisplayLayout.Bands[2].Columns["Name"].CellActivation = Activation.NoEdit;           
            gridMain.DisplayLayout.Bands[2].Columns["Status"].Hidden = true;   
            gridMain.DisplayLayout.Bands[2].Columns["ReferObject"].Hidden = true;            
            gridMain.DisplayLayout.Bands[2].Override.AllowRowFiltering = DefaultableBoolean.False;
            gridMain.DisplayLayout.Bands[2].ColHeadersVisible = false;
          
            // Pages are now band 3, so this setup matches band 2 of the batch view.
            gridMain.DisplayLayout.Bands[3].Columns["PageId"].Hidden = true;
            gridMain.DisplayLayout.Bands[3].Columns["DocumentId"].Hidden = true;
            gridMain.DisplayLayout.Bands[3].Columns["Name"].Width = 50;
            gridMain.DisplayLayout.Bands[3].Columns["Name"].MinWidth = 30;
            gridMain.DisplayLayout.Bands[3].Columns["Name"].CellActivation = Activation.NoEdit;           
            gridMain.DisplayLayout.Bands[3].Columns["Status"].Hidden = true;   
            gridMain.DisplayLayout.Bands[3].Columns["ReferObject"].Hidden = true;              
            gridMain.DisplayLayout.Bands[3].Override.AllowRowFiltering = DefaultableBoolean.False;
            gridMain.DisplayLayout.Bands[3].ColHeadersVisible = false;
        }
    }
}
