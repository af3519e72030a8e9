/*
 * Shows scanned batches as a four-level Destination, Batch, Document and Page hierarchy in
 * gridMain, and lets the user reorganise pages and documents by drag and drop. GroupByDestination
 * rebuilds m_BatchesDataSet with its relations and column layout. UpdateTreeViewLayoutDisplay is
 * the shared refresh path: it records which rows are expanded, calls FillData, re-expands those
 * rows, re-selects m_SelectedObject and replays a cell click. DragAndDrop and both
 * RestructuringPages overloads change the Batch, Document and Page objects, write the affected
 * batches through DbScannerHelper, point m_SelectedObject at the relevant object and then call
 * that refresh. AllowTagValidation reports whether any selected item belongs to a batch that is
 * not yet Validated.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Windows.Forms;
using DbCapCommon;

using ZALBEREN;
using ZALBEREN.Globalization;

using System.Xml.Linq;
using DBQuery.BusinessEntity;

using IO = System.IO;

using DBQuery.Common;

using DbScanner.BusinessEntities;
using DbScanner.Helpers;


namespace DbScanner
{
    /// <summary>
    /// DbScanner主窗体
    /// </summary>
    public partial class frmMain : Form
    {
        #region TreeView Initialize

        /// <summary>
        /// Initializes the tree view.
        /// </summary>
        private void GroupByDestination()
        {
            // The mode is set first because SetActiveRowRecursive matches top-band rows by name
            // only while m_ViewMode is Destination.
            m_ViewMode = GroupBy.Destination;
            Infragistics.Win.UltraWinToolbars.ToolbarsEventManager tbmEvent = tbmMainToolbar.EventManager;
            // ToolClicked events are switched off while the combo index is set in code, so the
            // selection does not run the toolbar click handlers, and they are switched back on
            // straight after.
            tbmEvent.SetEnabled(Infragistics.Win.UltraWinToolbars.ToolbarEventIds.ToolClicked, false);
            Infragistics.Win.UltraWinToolbars.ComboBoxTool cobGroupBy
                = tbmMainToolbar.Tools["cboGroupBy"] as Infragistics.Win.UltraWinToolbars.ComboBoxTool;
            cobGroupBy.SelectedIndex = 2;
            tbmEvent.SetEnabled(Infragistics.Win.UltraWinToolbars.ToolbarEventIds.ToolClicked, true);

            // The dataset is emptied before the four tables are added again, because a DataTable
            // can belong to only one DataSet and adding it a second time on a later call would
            // throw.
            m_BatchesDataSet.Reset();
            m_BatchesDataSet.Relations.Clear();
            m_BatchesDataSet.Tables.Clear();

            m_BatchesDataSet.Tables.Add(m_DestinationTable);
            m_BatchesDataSet.Tables.Add(m_BatchTable);
            m_BatchesDataSet.Tables.Add(m_DocumentTable);
            m_BatchesDataSet.Tables.Add(m_PageTable);

            // These three parent-to-child relations give the grid its bands: 0 Destination, 1
            // Batch, 2 Document, 3 Page. The column setup below addresses the bands by these
            // numbers, so changing the relations or the table order moves every band index.
            m_BatchesDataSet.Relations.Add("Destination_Batch",
                m_BatchesDataSet.Tables["Destination"].Columns["DestinationId"], m_BatchesDataSet.Tables["Batch"].Columns["DestinationId"]);
            m_BatchesDataSet.Relations.Add("Batch_Document",
                m_BatchesDataSet.Tables["Batch"].Columns["BatchId"], m_BatchesDataSet.Tables["Document"].Columns["BatchId"]);
            m_BatchesDataSet.Relations.Add("Document_Page",
                m_BatchesDataSet.Tables["Document"].Columns["DocumentId"], m_BatchesDataSet.Tables["Page"].Columns["DocumentId"]);

            // Rows are filled before the dataset is bound, so the grid builds its bands from
            // populated tables.
            FillData();
            gridMain.DataSource = m_BatchesDataSet;

            // The first top-level row is activated and selected only when the grid has rows and
            // none is active yet.
            if (gridMain.Rows.Count > 0 &&
                gridMain.ActiveRow == null)
            {
                gridMain.ActiveRow = gridMain.Rows[0];
                gridMain.Selected.Rows.Add(gridMain.ActiveRow);
            }

            //Destination
            gridMain.DisplayLayout.Bands[0].Columns["DestinationId"].Hidden = true;
            // ReferObject holds the business object behind each row; it is hidden here but is read
            // by selection, focus and drag-and-drop code.
            gridMain.DisplayLayout.Bands[0].Columns["ReferObject"].Hidden = true;

            gridMain.DisplayLayout.Bands[0].Columns["Name"].Header.Caption = MessageFactory.GetString("Destination");
            gridMain.DisplayLayout.Bands[0].Columns["Name"].MinWidth = 30;
            gridMain.DisplayLayout.Bands[0].Columns["Name"].CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;

            // Destination rows show no column headers and cannot be filtered, so they look like
            // tree nodes.
            gridMain.DisplayLayout.Bands[0].ColHeadersVisible = false;
            gridMain.DisplayLayout.Bands[0].Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;


            //Batch
            gridMain.DisplayLayout.Bands[1].SortedColumns.Add("Status", false);

            // The batch band has already been given an ascending sort on Status, because the
            // second argument to SortedColumns.Add is the descending flag.
            gridMain.DisplayLayout.Bands[1].Columns["BatchId"].Hidden = true;

            gridMain.DisplayLayout.Bands[1].Columns["ProfileId"].Header.Caption = MessageFactory.GetString("Profile");
            gridMain.DisplayLayout.Bands[1].Columns["ProfileId"].CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            gridMain.DisplayLayout.Bands[1].Columns["DestinationId"].Hidden = true;
            gridMain.DisplayLayout.Bands[1].Columns["Destinations"].Hidden = true;

            gridMain.DisplayLayout.Bands[1].Columns["Name"].Header.Caption = MessageFactory.GetString("TreeView_Batch_Name");
            gridMain.DisplayLayout.Bands[1].Columns["Name"].MinWidth = 30;
            gridMain.DisplayLayout.Bands[1].Columns["Name"].CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            // Status stays hidden, but it still drives the sort that was added for this band.
            gridMain.DisplayLayout.Bands[1].Columns["Status"].Hidden = true;

            gridMain.DisplayLayout.Bands[1].Columns["ScanDateTime"].Header.Caption = MessageFactory.GetString("TreeView_ScanDateTime");
            gridMain.DisplayLayout.Bands[1].Columns["ScanDateTime"].CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;

            gridMain.DisplayLayout.Bands[1].Columns["NumOfDoc"].Header.Caption = MessageFactory.GetString("TreeView_Documents");
            gridMain.DisplayLayout.Bands[1].Columns["NumOfDoc"].CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;

            gridMain.DisplayLayout.Bands[1].Columns["NumOfPage"].Header.Caption = MessageFactory.GetString("TreeView_Pages");
            gridMain.DisplayLayout.Bands[1].Columns["NumOfPage"].CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;

            gridMain.DisplayLayout.Bands[1].Columns["ReferObject"].Hidden = true;

            gridMain.DisplayLayout.Bands[1].Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;
            gridMain.DisplayLayout.Bands[1].ColHeadersVisible = true;
            // Batch headers are drawn once per group of sibling batch rows, not above every row.
            gridMain.DisplayLayout.Bands[1].Override.HeaderPlacement = Infragistics.Win.UltraWinGrid.HeaderPlacement.OncePerGroupedRowIsland;


            //Document
            gridMain.DisplayLayout.Bands[2].Columns["DocumentId"].Hidden = true;
            // The Document band shows only the name; its ids and ReferObject are hidden and its
            // headers are off.
            gridMain.DisplayLayout.Bands[2].Columns["BatchId"].Hidden = true;

            gridMain.DisplayLayout.Bands[2].Columns["Name"].Header.Caption = MessageFactory.GetString("TreeView_DocumentName");
            gridMain.DisplayLayout.Bands[2].Columns["Name"].MinWidth = 30;
            gridMain.DisplayLayout.Bands[2].Columns["Name"].CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;

            gridMain.DisplayLayout.Bands[2].Columns["Status"].Hidden = true;
            gridMain.DisplayLayout.Bands[2].Columns["ReferObject"].Hidden = true;

            gridMain.DisplayLayout.Bands[2].Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;
            gridMain.DisplayLayout.Bands[2].ColHeadersVisible = false;

            //Page
            gridMain.DisplayLayout.Bands[3].Columns["PageId"].Hidden = true;
            gridMain.DisplayLayout.Bands[3].Columns["DocumentId"].Hidden = true;

            // Page rows have no visible header, so only the width and edit lock are set for their
            // name column.
            gridMain.DisplayLayout.Bands[3].Columns["Name"].Width = 50;
            gridMain.DisplayLayout.Bands[3].Columns["Name"].MinWidth = 30;
            gridMain.DisplayLayout.Bands[3].Columns["Name"].CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;

            gridMain.DisplayLayout.Bands[3].Columns["Status"].Hidden = true;
            gridMain.DisplayLayout.Bands[3].Columns["ReferObject"].Hidden = true;

            gridMain.DisplayLayout.Bands[3].Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;
            gridMain.DisplayLayout.Bands[3].ColHeadersVisible = false;

        }
        #endregion

        /// <summary>
        /// 更新treeView图层目录树
        /// </summary>
        private void UpdateTreeViewLayoutDisplay()
        {
            // Store the list indexs of all expanded rows before filling.
            List<RowIndex> rowIndexes = new List<RowIndex>();
            // Expanded rows are recorded by position before FillData and matched by position
            // afterwards. If the refill inserts, removes or reorders rows, a different row at the
            // same index gets expanded.
            rowIndexes = StoreExpandedState(gridMain);
            FillData();
            // Reapply the stored expanded state.
            RestoreExpandedState(gridMain, rowIndexes);
            // Re-selects the row whose object is m_SelectedObject, falling back to the first row.
            SetFocusTo(m_SelectedObject);
            if (gridMain.ActiveRow != null)
            {
                // A click on the active row's first cell is replayed with a null sender, so the
                // detail views reload as if the user had clicked; gridMain_ClickCell must accept a
                // null sender.
                Infragistics.Win.UltraWinGrid.ClickCellEventArgs e =
                    new Infragistics.Win.UltraWinGrid.ClickCellEventArgs(gridMain.ActiveRow.Cells[0]);
                gridMain_ClickCell(null, e);
            }
            // The list-view drag flag is reset after every refresh, whatever started it.
            isDrapFromListView = false;
        }

        /// <summary>
        /// 设置TreeView中的焦点
        /// </summary>
        /// <param name="activeObject"></param>
        private void SetFocusTo(object activeObject)
        {
            // The search replaces the active row only when a match is found; otherwise the
            // previous active row stays.
            SetActiveRowRecursive(activeObject, gridMain.Rows);

            if (gridMain.Rows.Count > 0 &&
                gridMain.ActiveRow == null)
            {
                // The fallback is the first top-level row, and it is used only when no row is
                // active after the search.
                gridMain.ActiveRow = gridMain.Rows[0];
            }

            // Selection is narrowed to the single active row.
            gridMain.Selected.Rows.Clear();

            if (gridMain.ActiveRow != null)
            {
                gridMain.Selected.Rows.Add(gridMain.ActiveRow);
            }
            else
            {
                // With an empty grid there is nothing to select, so the remembered object and both
                // list views are cleared.
                this.m_SelectedObject = null;
                lvTagData.Items.Clear();
                lvwDetail.Items.Clear();

            }

            // Runs last so toolbar states reflect the final selection.
            UpdateToolbarControls();
        }

        /// <summary>
        /// Depth-first search through every band. In Destination mode, band-0 rows match when their
        /// Name text equals activeObject.ToString(); every other row matches when its ReferObject
        /// equals activeObject. Each break ends only the current level's loop, so after a nested
        /// match the caller keeps scanning its remaining siblings, and a later match replaces the
        /// active row.
        /// </summary>
        private void SetActiveRowRecursive(object activeObject, Infragistics.Win.UltraWinGrid.RowsCollection rows)
        {
            foreach (Infragistics.Win.UltraWinGrid.UltraGridRow row in rows)
            {
                DataRowView rowView = row.ListObject as DataRowView;

                if (m_ViewMode == GroupBy.Destination &&
                    row.Band.Index == 0 && activeObject != null)
                {
                    if (rowView["Name"].ToString() == activeObject.ToString())
                    {
                        gridMain.ActiveRow = row;
                        break;
                    }
                }
                else if (rowView["ReferObject"].Equals(activeObject))
                {
                    gridMain.ActiveRow = row;
                    break;
                }

                // Only the first child band is searched, which is the single child band each level
                // has under the relations set up above.
                if (row.HasChild())
                {
                    SetActiveRowRecursive(activeObject, row.ChildBands[0].Rows);
                }
            }
        }

        /// <summary>
        /// 清除缩略图
        /// </summary>
        private void ClearThumbnailImagesData()
        {
            // Removing the thumbnail items drops their references, and the forced collection plus
            // the wait for finalizers reclaims those objects before the drag work continues.
            lvwDetail.Items.Clear();
            GC.Collect();
            GC.WaitForPendingFinalizers();
        }

        #region Drag & Drop member...

        /// <summary>
        /// 获得拖动的光标
        /// </summary>
        /// <param name="dragOperationType">拖动光标种类</param>
        /// <returns>光标</returns>
        private Cursor GetCursor(string dragOperationType)
        {
            // Cursors are created lazily from embedded resources and cached in dragCursors: slot 0
            // for "Copy" and slot 1 for "Move". Each is built once and reused.
            IO.Stream stream = null;
            if (dragCursors == null)
                dragCursors = new Cursor[2];

            // Matching is exact and case-sensitive; any other string returns null.
            switch (dragOperationType)
            {
                case "Copy":
                    if (dragCursors[0] == null)
                    {
                        stream = new IO.MemoryStream(Properties.Resources.DragCopy);
                        dragCursors[0] = new Cursor(stream);
                        // The stream is closed once the Cursor has been constructed from it.
                        stream.Close();
                    }
                    return dragCursors[0];
                case "Move":
                    if (dragCursors[1] == null)
                    {
                        stream = new IO.MemoryStream(Properties.Resources.DragMove);
                        dragCursors[1] = new Cursor(stream);
                        stream.Close();
                    }
                    return dragCursors[1];
            }
            return null;
        }

        /// <summary>
        /// Restores the expanded state of the UltraGrid rows.
        /// </summary>
        /// <param name="ultraGrid">The UltraGrid to restore</param>
        /// <param name="_expandedRows">Expanding rows indexes</param>
        private void RestoreExpandedState(Infragistics.Win.UltraWinGrid.UltraGrid ultraGrid, List<RowIndex> _expandedRows)
        {
            // Get the parent rows collection.
            Infragistics.Win.UltraWinGrid.RowsCollection rows = ultraGrid.Rows;

            // Walk the row tree.
            RestoreExpandedStateRecursive(_expandedRows, rows);
        }

        /// <summary>
        /// At each level, a row is expanded when the stored list has an entry with the same row
        /// Index. The search then descends into that row's first child band using that entry's
        /// ChildIndexes. For example, stored [{Index 1, ChildIndexes [{Index 0}]}] expands top row
        /// 1 and then its first child row.
        /// </summary>
        private void RestoreExpandedStateRecursive(List<RowIndex> rowIndexes,
            Infragistics.Win.UltraWinGrid.RowsCollection rows)
        {
            RowIndex rowIndex;

            // Loop through the rows.
            foreach (Infragistics.Win.UltraWinGrid.UltraGridRow row in rows)
            {
                // Determine whether the row has index
                rowIndex = GetRowIndexFromExpandedList(rowIndexes, row);
                // Rows without a stored entry are left as the refill made them, and their children
                // are not visited.
                if (rowIndex != null)
                {
                    row.Expanded = true;
                    if (row.ChildBands.Count > 0)
                    {
                        // Recurse children rows recursively.
                        RestoreExpandedStateRecursive(rowIndex.ChildIndexes, row.ChildBands[0].Rows);
                    }
                }
            }
        }

        /// <summary>
        /// Stores the index of all expanded rows.
        /// </summary>
        /// <param name="ultraGrid"></param>
        /// <returns>A list of all expanded rows from the specified UltraGrid.</returns>
        private List<RowIndex> StoreExpandedState(Infragistics.Win.UltraWinGrid.UltraGrid ultraGrid)
        {
            // Level 0 is the top band; every step into a child band adds one.
            int level = 0; //层数
            Infragistics.Win.UltraWinGrid.RowsCollection rows = ultraGrid.Rows;
            List<RowIndex> _expandedRows = new List<RowIndex>();
            StoreExpandedStateRecursive(_expandedRows, level, rows);
            return _expandedRows;
        }

        /// <summary>
        /// Builds one RowIndex per expanded row that has a child band, with its expanded children
        /// nested in ChildIndexes, so the result mirrors the grid tree.
        /// </summary>
        private void StoreExpandedStateRecursive(List<RowIndex> _expandedRows, int level,
            Infragistics.Win.UltraWinGrid.RowsCollection rows)
        {
            // A null list or rows collection records nothing.
            if (_expandedRows == null || rows == null) return;

            foreach (Infragistics.Win.UltraWinGrid.UltraGridRow row in rows)
            {
                // Collapsed rows are skipped together with all of their descendants.
                if (row != null && row.Expanded == true)
                {
                    try
                    {
                        // An expanded row with no child band produces no entry.
                        if (row.ChildBands != null && row.ChildBands.Count > 0)
                        {
                            List<RowIndex> childIndxes = new List<RowIndex>();
                            // Children are gathered first so the finished child list can be stored
                            // in the parent's entry.
                            StoreExpandedStateRecursive(childIndxes, level + 1, row.ChildBands[0].Rows);
                            RowIndex rowIndex = new RowIndex(level, row.Index, childIndxes);
                            _expandedRows.Add(rowIndex);
                        }
                    }
                    catch (Exception ex)
                    {
                        // A failure on one row is shown to the user, and that row is left out
                        // while the loop continues.
                        MessageBox.Show(ex.Message);
                    }
                }
            }
        }

        /// <summary>
        /// Gets the item from rowIndexes by row.Index.
        /// </summary>
        /// <param name="rowIndexes"></param>
        /// <param name="row"></param>
        /// <returns>An item from rowIndexes by row.Index.</returns>
        private RowIndex GetRowIndexFromExpandedList(List<RowIndex> rowIndexes, Infragistics.Win.UltraWinGrid.UltraGridRow row)
        {
            // Returns the first entry at this level whose Index equals the row's position, or null
            // when there is none. Level is not compared, because each list already belongs to a
            // single level.
            return rowIndexes.Find(delegate(RowIndex rowIndex)
            {
                return row.Index == rowIndex.Index;
            });
        }

        /// <summary>
        /// 拖曳图片动作处理函数
        /// </summary>
        /// <param name="drapObjs"></param>
        /// <param name="dropObj"></param>
        /// <param name="destinationId"></param>
        private void DragAndDrop(List<object> drapObjs, object dropObj, string destinationId)
        {
            // The wait cursor is turned on and thumbnails are cleared before the model changes,
            // and the thumbnails are rebuilt on either outcome below.
            WaitCursorEnabled(true);
            ClearThumbnailImagesData();

            bool isSucceed = false;

            // The type of the drop target decides the operation: a Batch receives documents, a
            // Document receives pages, and a Page has the dragged pages placed at it. Any other
            // target counts as a failure.
            Batch batch = dropObj as Batch;
            Document doc = dropObj as Document;
            Page page = dropObj as Page;

            if (batch != null)
            {
                // For a batch target, the helper's return value alone decides success.
                if (DbScannerHelper.MoveDocumentsToBatch(drapObjs, batch, m_ViewMode, destinationId))
                    isSucceed = true;
            }
            else if (doc != null)
            {
                // Non-null when the dragged pages make up the whole of some other document, which
                // would be left empty.
                Document delDoc = GetDeleteDocument(drapObjs, dropObj);

                if (delDoc != null)
                {
                    DialogResult dr = MessageBox.Show(
                        string.Format(MessageFactory.GetString("Delete_Document_Confirm"), delDoc.Name),
                        "DbScanner", MessageBoxButtons.YesNo, MessageBoxIcon.Information);
                    // Answering No cancels the whole move, and the thumbnails are simply shown
                    // again.
                    if (dr == DialogResult.Yes)
                    {
                        isSucceed = true;
                        DbScannerHelper.MovePagesToDocument(drapObjs, doc);
                        // The emptied document is removed from its parent batch only after its
                        // pages have been moved out.
                        delDoc.ParentBatch.Documents.Remove(delDoc);
                    }
                }
                else
                {
                    isSucceed = true;
                    DbScannerHelper.MovePagesToDocument(drapObjs, doc);
                }
            }
            else if (page != null)
            {
                isSucceed = true;
                DbScannerHelper.MovePagesToPage(drapObjs, page);
            }

            // On success, every batch that DbScannerHelper holds is written, not just the source
            // and target batches.
            if (isSucceed)
            {
                // 保存此次修改的内容
                foreach (Batch batchNow in DbScannerHelper.Batches)
                {
                    DbScannerHelper.WriteBatch(batchNow, true);
                }

                // 更新treeView目录和缩略图列表
                m_SelectedObject = dropObj;

                UpdateTreeViewLayoutDisplay();

            }
            else
            {
                // 重新显示缩略图列表
                FillThumbnailImagesData(m_ViewMode);
            }

            WaitCursorEnabled(false);
        }

        /// <summary>
        /// 重组Document中的Pages
        /// </summary>
        private void RestructuringPages()
        {
            // Rebuilds the model from the current item order in lvwDetail after a reorder inside
            // the list view. Nothing happens without an active grid row.
            if (gridMain.ActiveRow == null)
                return;

            object drapObj = ((DataRowView)gridMain.ActiveRow.ListObject)["ReferObject"];
            Batch batchDrap = drapObj as Batch;
            Document docDrap = drapObj as Document;
            Page pageDrap = null;
            if (docDrap != null)
            {

                // The document's pages are replaced by the list's pages in displayed order;
                // Contains skips any page listed twice.
                docDrap.Pages.Clear();
                foreach (Infragistics.Win.UltraWinListView.UltraListViewItem item in lvwDetail.Items)
                {
                    pageDrap = item.SubItems[0].Value as Page;
                    if (!docDrap.Pages.Contains(pageDrap))
                        docDrap.Pages.Add(pageDrap);
                }
                DbScannerHelper.WriteBatch(docDrap.ParentBatch, true);
            }

            // For a batch, the list holds document and page items mixed together. Each document
            // item starts a new current document, and the page items after it join that document.
            // For example, [D1, P1, P2, D2, P3] gives D1{P1,P2} and D2{P3}, while [P1, D1, P2]
            // gives a new document {P1} and D1{P2}.
            if (batchDrap != null)
            {
                Page pageDragDrop = null;
                Document docDragDrop = null;
                Document tempDoc = null;

                // 保存此次的Document名称
                List<Document> docTempName = new List<Document>();
                // The documents held before the clear are kept so GenerateDocumentName can still
                // see them after the batch's list is emptied.
                docTempName.AddRange(batchDrap.Documents);
                //重新组装此次的Document
                batchDrap.Documents.Clear();
                foreach (Infragistics.Win.UltraWinListView.UltraListViewItem item in lvwDetail.Items)
                {
                    docDragDrop = item.SubItems[0].Value as Document;
                    pageDragDrop = item.SubItems[0].Value as Page;
                    if (docDragDrop != null)
                    {
                        batchDrap.Documents.Add(docDragDrop);
                        tempDoc = docDragDrop;
                        // The document's old pages are dropped here and rebuilt from the page
                        // items that follow it.
                        tempDoc.Pages.Clear();
                    }
                    else if (pageDragDrop != null)
                    {
                        // 先设置Page，再添加。否则会有问题
                        if (tempDoc != null)
                        {
                            if (!tempDoc.Pages.Contains(pageDragDrop))
                            {
                                pageDragDrop.ParentDocument = tempDoc;
                                tempDoc.Pages.Add(pageDragDrop);
                            }
                        }
                        else
                        {
                            // Only pages that appear before any document item reach this point;
                            // the first such page creates one new document, which also collects
                            // the pages that follow it.
                            Document doc = new Document(batchDrap);
                            CreateNewDocument(ref batchDrap, ref doc);
                            doc.Name = DbScannerHelper.GenerateDocumentName(docTempName, "NEW DOC");
                            batchDrap.Documents.Add(doc);
                            tempDoc = doc;
                            if (!tempDoc.Pages.Contains(pageDragDrop))
                            {
                                pageDragDrop.ParentDocument = tempDoc;
                                tempDoc.Pages.Add(pageDragDrop);
                            }
                        }
                    }
                }
                //移除空的Document
                for (int i = batchDrap.Documents.Count - 1; i >= 0; i--)
                {
                    if (batchDrap.Documents[i].Pages.Count == 0)
                        batchDrap.Documents.Remove(batchDrap.Documents[i]);
                }

                DbScannerHelper.WriteBatch(batchDrap, true);
            }

            // The object behind the active row stays selected after the refresh.
            m_SelectedObject = drapObj;
            UpdateTreeViewLayoutDisplay();
        }

        /// <summary>
        /// Rebuilds the model after pages are dropped onto a page inside lvwDetail. It needs an
        /// active grid row and a Page drop target, otherwise it does nothing.
        /// </summary>
        private void RestructuringPages(object dropObj, List<object> dragObjs)
        {
            Page pageDrop = dropObj as Page;
            if (gridMain.ActiveRow == null || pageDrop == null)
                return;
            object drapObj = ((DataRowView)gridMain.ActiveRow.ListObject)["ReferObject"];
            Batch batchDrap = drapObj as Batch;
            Document docDrap = drapObj as Document;
            Page pageDrap = null;
            if (docDrap != null)
            {
                // A document-level view is rebuilt in the same way as in the parameterless
                // overload.
                docDrap.Pages.Clear();

                foreach (Infragistics.Win.UltraWinListView.UltraListViewItem item in lvwDetail.Items)
                {
                    pageDrap = item.SubItems[0].Value as Page;
                    if (!docDrap.Pages.Contains(pageDrap))
                        docDrap.Pages.Add(pageDrap);
                }
                DbScannerHelper.WriteBatch(docDrap.ParentBatch, true);
            }
            if (batchDrap != null)
            {
                if (lvwDetail.Items.Count > 0)
                {
                    // The foreach casts every dragged object to Page, so dragObjs must hold only
                    // pages. They take the drop page's document first, so their new grouping is
                    // visible below.
                    foreach (Page page in dragObjs)
                    {
                        page.ParentDocument = pageDrop.ParentDocument;
                    }
                    Document doc = null;

                    // In the batch view every lvwDetail item must be a Page. Documents are rebuilt
                    // from runs of consecutive items that share a ParentDocument, starting with
                    // the first item's document.
                    Document docTmp = (lvwDetail.Items[0].SubItems[0].Value as Page).ParentDocument;
                    docTmp.Pages.Clear();

                    batchDrap.Documents.Clear();
                    batchDrap.Documents.Add(docTmp);

                    // Each page is added to the current document, and then the next item's
                    // document is checked. For example, P1(D1), P2(D1), P3(D2): P1 and P2 go to
                    // D1; at P2 the next item is in D2, so D2 is cleared, added to the batch and
                    // becomes current; P3 goes to D2. The last item compares its own document, so
                    // no switch happens there.
                    for (int i = 0; i < lvwDetail.Items.Count; i++)
                    {
                        pageDrap = lvwDetail.Items[i].SubItems[0].Value as Page;
                        if (!docTmp.Pages.Contains(pageDrap))
                            docTmp.Pages.Add(pageDrap);
                        if (i < lvwDetail.Items.Count - 1)
                        {
                            doc = (lvwDetail.Items[i + 1].SubItems[0].Value as Page).ParentDocument;
                        }
                        else
                        {
                            doc = (lvwDetail.Items[i].SubItems[0].Value as Page).ParentDocument;
                        }

                        if (!docTmp.Equals(doc))
                        {
                            docTmp = doc;
                            docTmp.Pages.Clear();
                            batchDrap.Documents.Add(docTmp);
                        }

                    }

                    //移除没有Page的Document
                    for (int i = batchDrap.Documents.Count - 1; i >= 0; i--)
                    {
                        if (batchDrap.Documents[i].Pages.Count == 0)
                            batchDrap.Documents.Remove(batchDrap.Documents[i]);
                    }

                    DbScannerHelper.WriteBatch(batchDrap, true);
                }
            }
            m_SelectedObject = drapObj;
            UpdateTreeViewLayoutDisplay();
        }


        #endregion

        #region Validate Batchs...

        /// <summary>
        /// 检查待删除的Document对象
        /// </summary>
        /// <param name="movingObjects"></param>
        /// <param name="dropObj"></param>
        /// <returns></returns>
        private Document GetDeleteDocument(List<object> movingObjects, object dropObj)
        {
            // Returns the first document whose pages are all among the moving objects and which is
            // not the drop target's own document: the drop page's parent or the drop document
            // itself. For example, if document A holds p1 and p2 and both are dragged onto a page
            // of B, A is returned; dragging only p1 returns null.
            Document deleteDoc = null;
            Document docDrop = dropObj as Document;
            Page pageDrop = dropObj as Page;

            foreach (object obj in movingObjects)
            {
                Page pageDrap = obj as Page;
                // Objects that are not pages are ignored, so a drag without pages returns null.
                if (pageDrap != null)
                {
                    bool isThisDoc = true;
                    foreach (Page pageItem in pageDrap.ParentDocument.Pages)
                    {
                        if (!movingObjects.Contains(pageItem))
                        {
                            isThisDoc = false;
                            break;
                        }
                    }
                    if (isThisDoc)
                    {
                        // If dropObj is neither a Page nor a Document, neither condition holds and
                        // no document is returned.
                        if ((pageDrop != null && !pageDrap.ParentDocument.Equals(pageDrop.ParentDocument))
                            ||
                            (docDrop != null && !pageDrap.ParentDocument.Equals(docDrop))
                            )
                        {
                            deleteDoc = pageDrap.ParentDocument;
                            break;
                        }
                    }

                }
            }
            return deleteDoc;
        }

        /// <summary>
        /// 判断是否执行检查（验证）
        /// </summary>
        /// <returns></returns>
        protected bool AllowTagValidation()
        {
            // False for an empty grid.
            if (gridMain.Rows == null)
                return false;
            if (gridMain.Rows.Count < 1)
                return false;

            List<object> objectSelected = new List<object>();

            object objectCurrent;
            // Collects the business objects behind the currently selected grid rows.
            foreach (Infragistics.Win.UltraWinGrid.UltraGridRow row in gridMain.Selected.Rows)
            {
                DataRowView rowView = row.ListObject as DataRowView;
                objectSelected.Add(rowView["ReferObject"]);
            }

            if (objectSelected.Count < 1)
                return false;

            Batch batchCurrent;
            int i = 0;
            // Selected items that are not a Batch, Document or Page, or whose batch is already
            // Validated, are removed. The index advances only when an item is kept, because Remove
            // shifts the later items down by one.
            while (i < objectSelected.Count)
            {
                objectCurrent = objectSelected[i];
                if (objectCurrent is Batch)
                    batchCurrent = (Batch)objectCurrent;
                else if (objectCurrent is Document)
                    batchCurrent = ((Document)objectCurrent).ParentBatch;
                else if (objectCurrent is Page)
                    batchCurrent = ((Page)objectCurrent).ParentDocument.ParentBatch;
                else
                {
                    objectSelected.Remove(objectCurrent);
                    continue;
                }

                if (batchCurrent.State == BatchState.Validated)
                {
                    objectSelected.Remove(objectCurrent);
                }
                else
                {
                    i++;
                }
            }
            // True when at least one selected item belongs to a batch that is not yet Validated.
            if (objectSelected.Count < 1)
                return false;

            return true;
        }
        #endregion
    }
}
