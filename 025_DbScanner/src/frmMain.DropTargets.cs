/*
 * Handles drops onto the main form's grid and list view through the DragDropManager IDropTarget
 * interface. For the grid, DragOver decides whether the drop shows Copy, Move or None from the
 * view mode and from the kinds of objects dragged and targeted. DragDrop gathers the dragged
 * objects and hands them, with the target row's object and destination id, to the form's
 * DragAndDrop. For the list view, a drop reorders the items in place, carries along other items
 * for two-sided pages, may ask the user to confirm deleting a document, and then calls
 * RestructuringPages. Both targets read the form's shared isDrapFromListView flag to tell which
 * control the drag started from, and clear it when a drop ends. RowIndex holds a tree of level and
 * index pairs.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.UltraWinListBar;
using Infragistics.Win.UltraWinListBar.Resizing;

using ZALBEREN.Globalization;

using static DbScanner.Helpers.DragDropManager;
using DbScanner.BusinessEntities;


using IDropTarget = DbScanner.Helpers.DragDropManager.IDropTarget;

namespace DbScanner
{
    public partial class frmMain : Form
    {
        #region WinGridViewDropTarget class
        private partial class WinGridViewDropTarget : IDropTarget
        {
            /// <summary>
            /// Grid target callback: DragOver only sets the effect, while DragDrop finds the row
            /// under the pointer and forwards the dragged objects to the form.
            /// </summary>
            void IDropTarget.OnDropTargetNotify(DropTargetNotifyInfo info)
            {
                UltraGridRow row;
                string destinationID;
                System.Collections.Generic.List<object> objList;
                object referObj;
                IDataObject iDataObject;
                UltraListViewItem[] outlookItem;
                SelectedRowsCollection selectedRows;
                UIElement element;

                switch (info.DropTargetNotification)
                {
                    case DropTargetNotification.DragOver:
                        SetDragDropEffects(info);
                        break;
                    case DropTargetNotification.DragDrop:
                        // info.Point is in screen coordinates, so it is converted to grid client
                        // coordinates before hit-testing the layout's UI elements.
                        element = _gridView.DisplayLayout.UIElement.ElementFromPoint(
                            _gridView.PointToClient(info.Point));
                        // GetContext walks up from the hit element to its row, so a drop on any
                        // cell of a row still counts; a drop on a header or empty space gives null
                        // and nothing is forwarded.
                        row = element.GetContext(typeof(UltraGridRow), true) as UltraGridRow;
                        if (row != null)
                        {
                            objList = new List<object>();
                            // Each bound row carries its business object in the ReferObject
                            // column, and this object becomes the drop target passed to
                            // DragAndDrop.
                            referObj = ((DataRowView)row.ListObject)["ReferObject"];
                            destinationID = string.Empty;

                            // Only a Batch target row fills destinationID; for document or page
                            // targets it stays an empty string.
                            if (referObj is Batch) //to destination
                            {
                                destinationID = ((DataRowView)row.ListObject)["DestinationId"].ToString();
                            }

                            iDataObject = info.Data;
                            // The form's flag picks the data format: list view drags carry an
                            // UltraListViewItem array, and grid drags carry the grid's
                            // SelectedRowsCollection.
                            if (_mainForm.isDrapFromListView)
                            {
                                outlookItem = iDataObject.GetData(typeof(UltraListViewItem[])) as UltraListViewItem[];
                                foreach (UltraListViewItem item in outlookItem)
                                {
                                    // The business object of a list view item sits in its first
                                    // sub-item, the same slot read throughout this file.
                                    objList.Add(item.SubItems[0].Value);
                                }
                            }
                            else
                            {
                                selectedRows = (SelectedRowsCollection)
                                iDataObject.GetData(typeof(SelectedRowsCollection));
                                foreach (UltraGridRow selectedRow in selectedRows)
                                {
                                    objList.Add(((DataRowView)selectedRow.ListObject)["ReferObject"]);
                                }
                            }
                            // The flag is cleared before DragAndDrop runs, so anything that call
                            // starts sees a cleared state.
                            _mainForm.isDrapFromListView = false;
                            _mainForm.DragAndDrop(objList, referObj, destinationID);
                        }

                        // This reset also covers a drop that hits no row, where the block above is
                        // skipped.
                        _mainForm.isDrapFromListView = false;
                        break;
                }
            }

            /// <summary>
            /// Sets info.Effect for a grid DragOver; any exception during the checks is caught and
            /// turns into None, so a failed lookup refuses the drop instead of escaping into the
            /// drag loop.
            /// </summary>
            void SetDragDropEffects(DropTargetNotifyInfo info)
            {
                try
                {
                    UIElement element = _gridView.DisplayLayout.UIElement.ElementFromPoint(
                        _gridView.PointToClient(info.Point));
                    UltraGridRow row = element.GetContext(typeof(UltraGridRow), true) as UltraGridRow;
                    if (row != null)
                    {
                        SelectedRowsCollection selectedRows = (SelectedRowsCollection)
                            info.Data.GetData(typeof(SelectedRowsCollection));

                        UltraListViewItem[] outlookItem;
                        outlookItem = info.Data.GetData(typeof(UltraListViewItem[])) as UltraListViewItem[];

                        // Every pair of dragged list view items is compared, and a single mismatch
                        // in value type, for example a Document next to a Page, refuses the drop.
                        // Dragging one item skips the inner loop.
                        if (outlookItem != null && _mainForm.isDrapFromListView)
                        {
                            for (int i = 0; i < outlookItem.Length; i++)
                            {
                                for (int j = i + 1; j < outlookItem.Length; j++)
                                {
                                    //////////If Type is not match : Batch - Document - Image
                                    if (outlookItem[i].SubItems[0].Value.GetType() != outlookItem[j].SubItems[0].Value.GetType())
                                    {
                                        info.Effect = DragDropEffects.None;
                                        return;
                                    }
                                }
                            }
                        }
                        // Only the first dragged object is classified below. Once the pair check
                        // has passed, all list view items share its type.
                        object resultObj = ((DataRowView)row.ListObject)["ReferObject"];
                        ////////Get selected object
                        object selectedObj = _mainForm.isDrapFromListView
                                                ? outlookItem[0].SubItems[0].Value
                                                : ((DataRowView)selectedRows[0].ListObject)["ReferObject"];
                        if (selectedObj == null)
                        {
                            info.Effect = DragDropEffects.None;
                            return;
                        }

                        // The as-casts leave exactly one of each group non-null, or none, and the
                        // rule expressions below test these nulls to pick the allowed case.
                        Document selectDoc = selectedObj as Document;
                        Page selectPage = selectedObj as Page;
                        Batch resultBatch = resultObj as Batch;
                        Document resultDoc = resultObj as Document;
                        Page resultPage = resultObj as Page;

                        // In Batch and Profile views three cases are allowed: a document onto a
                        // batch whose Name differs from the document's parent batch, a page onto a
                        // document, and a page onto a page whose parent document has the same Name
                        // inside a parent batch with the same Name. Batches are compared by Name,
                        // not by reference.
                        if (_mainForm.m_ViewMode == GroupBy.Batch || _mainForm.m_ViewMode == GroupBy.Profile)
                        {
                            if (selectDoc != null && resultBatch != null && selectDoc.ParentBatch.Name != resultBatch.Name
                                || (selectPage != null && resultDoc != null)
                                || (selectPage != null && resultPage != null &&
                                (selectPage.ParentDocument.Name == resultPage.ParentDocument.Name
                                && selectPage.ParentDocument.ParentBatch.Name == resultPage.ParentDocument.ParentBatch.Name)))
                            {
                                // Holding Ctrl turns an allowed drop into Copy; otherwise it is
                                // Move.
                                info.Effect = info.IsControlKeyPressed
                                              ? DragDropEffects.Copy
                                              : DragDropEffects.Move;
                            }
                            else
                            {
                                info.Effect = DragDropEffects.None;
                            }
                        }
                        else if (_mainForm.m_ViewMode == GroupBy.Destination)
                        {
                            // The Destination view uses the same three cases, except that a
                            // document may be dropped onto any batch, including its own parent.
                            if (selectDoc != null && resultBatch != null
                                || (selectPage != null && resultDoc != null)
                                || (selectPage != null && resultPage != null &&
                                (selectPage.ParentDocument.Name == resultPage.ParentDocument.Name
                                && selectPage.ParentDocument.ParentBatch.Name == resultPage.ParentDocument.ParentBatch.Name)))
                            {
                                info.Effect = info.IsControlKeyPressed
                                              ? DragDropEffects.Copy
                                              : DragDropEffects.Move;
                            }
                            else
                            {
                                info.Effect = DragDropEffects.None;
                            }
                        }
                    }
                    else
                    {
                        info.Effect = DragDropEffects.None;
                    }
                }
                catch
                {
                    info.Effect = DragDropEffects.None;
                }
            }
        }
        #endregion

        #region WinListViewDropTarget class
        /// <summary>
        /// Drop target for the list view of pages. It accepts drags from the list itself and
        /// reorders its items on drop.
        /// </summary>
        private class WinListViewDropTarget : IDropTarget
        {
            private frmMain _mainForm;
            private UltraListView _listView;

            /// <summary>
            /// A null list view is rejected here because every callback hit-tests and rebuilds
            /// _listView; mainform is stored without a check.
            /// </summary>
            public WinListViewDropTarget(frmMain mainform, UltraListView listView)
            {
                if (listView == null)
                {
                    throw new ArgumentNullException("listView");
                }

                _listView = listView;
                _mainForm = mainform;
            }

            /// <summary>
            /// Exposes the list view as the control this target is registered on.
            /// </summary>
            Control IDropTarget.Control
            {
                get
                {
                    return _listView;
                }
            }

            void IDropTarget.OnDropTargetNotify(DropTargetNotifyInfo info)
            {
                switch (info.DropTargetNotification)
                {
                    case DropTargetNotification.DragOver:
                        // A DragOver that carries no data object gets None. When the items are
                        // missing, the flag is false or no item is under the pointer, the effect
                        // is left unchanged.
                        IDataObject iDataObject = info.Data;
                        if (iDataObject != null)
                        {
                            UltraListViewItem[] items = iDataObject.GetData(typeof(UltraListViewItem[])) as UltraListViewItem[];
                            if (items != null && _mainForm.isDrapFromListView)
                            {
                                // The same pairwise check as the grid target: mixed value types
                                // among the dragged items refuse the drop.
                                for (int i = 0; i < items.Length; i++)
                                {
                                    for (int j = i + 1; j < items.Length; j++)
                                    {
                                        //////////If Type is not match : Batch - Document - Image
                                        if (items[i].SubItems[0].Value.GetType() != items[j].SubItems[0].Value.GetType())
                                        {
                                            info.Effect = DragDropEffects.None;
                                            return;
                                        }
                                    }
                                }
                                // The point is converted to list view client coordinates to find
                                // the item under the pointer.
                                UltraListViewItem targetItem = _listView.ItemFromPoint(_listView.PointToClient(info.Point));
                                if (targetItem != null)
                                {
                                    var prePage = targetItem.SubItems[0].Value as Page;
                                    // When the form shows both sides of pages, a two-sided Page
                                    // whose item text contains "F" cannot be a drop target. Any
                                    // other item under the pointer gets Move.
                                    if (prePage != null
                                        && _mainForm.isDisplayFrontAndBackSide
                                        && prePage.Sides == 2 && targetItem.Text.Contains("F"))
                                    {
                                        info.Effect = DragDropEffects.None;
                                        return;
                                    }
                                    info.Effect = DragDropEffects.Move;
                                    return;
                                }
                            }
                        }
                        else
                        {
                            info.Effect = DragDropEffects.None;
                            return;
                        }

                        break;
                    case DropTargetNotification.DragDrop:
                        // The flag is cleared first, so it is reset even when one of the early
                        // returns below ends the drop.
                        _mainForm.isDrapFromListView = false;
                        ////////////Check effect ////////////
                        bool doDrop = true;

                        IDataObject iData = info.Data;
                        if (iData != null)
                        {
                            UltraListViewItem[] items = iData.GetData(typeof(UltraListViewItem[])) as UltraListViewItem[];
                            // The items are inserted after the drop target item, as the rebuild
                            // below shows.
                            UltraListViewItem dropTargetItem = _listView.ItemFromPoint(_listView.PointToClient(info.Point));

                            if (items != null && dropTargetItem != null)
                            {
                                if (items.Length == 1)
                                {
                                    // A single item dropped onto itself, or onto the item just
                                    // before it, would land in its current slot. Example: the item
                                    // at index 3 dropped on index 2 stays at index 3, so the
                                    // method returns without any change.
                                    if (items[0].Index == dropTargetItem.Index || items[0].Index == dropTargetItem.Index + 1) return;
                                }
                                // itemList keeps the dragged list items in drag order for the
                                // rebuild, and objList keeps their business objects for
                                // GetDeleteDocument and RestructuringPages.
                                List<UltraListViewItem> itemList = new List<UltraListViewItem>();
                                List<object> objList = new List<object>();
                                for (int i = 0; i < items.Length; i++)
                                {
                                    itemList.Add(items[i]);
                                    objList.Add(items[i].SubItems[0].Value);
                                }

                                #region ***   front side and back side
                                Document deleteDoc = null;
                                // The deletion check runs only when the grid's active row refers
                                // to a Batch; otherwise deleteDoc stays null and the drop goes
                                // ahead.
                                if (_mainForm.gridMain.ActiveRow != null
                                    && (_mainForm.gridMain.ActiveRow.ListObject as DataRowView)["ReferObject"] is Batch)
                                {
                                    // GetDeleteDocument looks at the moved objects and the
                                    // target's object and returns the document to be deleted, if
                                    // any. A non-null result means the user must confirm.
                                    deleteDoc = _mainForm.GetDeleteDocument(objList, dropTargetItem.SubItems[0].Value);
                                }
                                if (deleteDoc != null)
                                {
                                    // Answering No cancels the whole reorder, though the data
                                    // object is still cleared below.
                                    DialogResult result = MessageBox.Show(
                                        string.Format(MessageFactory.GetString("Delete_Document_Confirm"), deleteDoc.Name),
                                        "DbScanner", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);
                                    if (result == DialogResult.Yes)
                                    {
                                        doDrop = true;
                                    }
                                    else
                                    {
                                        doDrop = false;
                                    }
                                }
                                #endregion ***

                                if (doDrop)
                                {
                                    List<UltraListViewItem> secondSideItems = new List<UltraListViewItem>();
                                    Page page = null;
                                    // A page with both a front and a back file name can appear as
                                    // more than one item, so every item whose value equals that
                                    // page is gathered. Both sides then move together even if only
                                    // one was dragged.
                                    foreach (UltraListViewItem item in items)
                                    {
                                        page = item.SubItems[0].Value as Page;
                                        if (page != null
                                            && !string.IsNullOrEmpty(page.ScanImage.FrontFileName)
                                            && !string.IsNullOrEmpty(page.ScanImage.BackFileName))
                                        {
                                            foreach (UltraListViewItem item1 in _listView.Items)
                                            {
                                                if (item1.SubItems[0].Value.Equals(page))
                                                {
                                                    secondSideItems.Add(item1);
                                                }
                                            }
                                        }
                                    }
                                    foreach (UltraListViewItem secondSide in secondSideItems)
                                    {
                                        // Contains stops adding an item twice when the second side
                                        // was already part of the drag.
                                        if (!itemList.Contains(secondSide))
                                        {
                                            itemList.Add(secondSide);
                                        }
                                    }

                                    // The list is split into three parts around the target: items
                                    // up to and including the target, the dragged items, and the
                                    // rest. Dragged items are left out of the outer parts.
                                    // Example: A,B,C,D,E with D dropped on B (index 1) gives front
                                    // A,B, moved D and back C,E, so the list becomes A,B,D,C,E.
                                    int dropTargetIndex = dropTargetItem.Index;
                                    List<UltraListViewItem> frontItemsList = new List<UltraListViewItem>();
                                    List<UltraListViewItem> backItemsList = new List<UltraListViewItem>();
                                    for (int i = 0; i <= dropTargetIndex; i++)
                                    {
                                        // The frontItemsList.Contains test only skips repeated
                                        // items; the real filter is itemList, which keeps moved
                                        // items out of their old position.
                                        if (!frontItemsList.Contains(_listView.Items[i])
                                            && !itemList.Contains(_listView.Items[i]))
                                        {
                                            frontItemsList.Add(_listView.Items[i]);
                                        }
                                    }
                                    for (int i = dropTargetIndex + 1; i < _listView.Items.Count; i++)
                                    {
                                        if (!backItemsList.Contains(_listView.Items[i])
                                            && !itemList.Contains(_listView.Items[i]))
                                        {
                                            backItemsList.Add(_listView.Items[i]);
                                        }
                                    }
                                    // The list is cleared and refilled from the three parts in
                                    // order, so the on-screen order matches the layout passed to
                                    // RestructuringPages.
                                    _listView.Items.Clear();
                                    _listView.Items.AddRange(frontItemsList.ToArray());
                                    _listView.Items.AddRange(itemList.ToArray());
                                    _listView.Items.AddRange(backItemsList.ToArray());

                                    // RestructuringPages gets the target's business object and the
                                    // dragged objects, not the added second-side items.
                                    _mainForm.RestructuringPages(dropTargetItem.SubItems[0].Value, objList);
                                }
                            }

                            // The drag payload is cleared once a drop with data has been handled;
                            // the early return for a same-place drop skips this step.
                            iData.SetData(null);
                        }
                        break;
                }
            }
        }
        #endregion
        /// <summary>
        /// Support class to store selected row's index to restore selected rows when auto refresh
        /// </summary>
        private class RowIndex
        {
            /// <summary>
            /// Grid band depth of the row this entry describes.
            /// </summary>
            private int _Level;
            /// <summary>
            /// Position of the row within its parent collection at that level.
            /// </summary>
            private int _Index;
            /// <summary>
            /// Entries for selected child rows under this row, which make a tree that can be walked
            /// level by level. It may be null, since the constructor stores the list as given.
            /// </summary>
            private List<RowIndex> _ChildIndexes;

            public RowIndex(int level, int index, List<RowIndex> childIndexes)
            {
                _Level = level;
                _Index = index;
                _ChildIndexes = childIndexes;
            }

            public int Index
            {
                get { return _Index; }
                set { _Index = value; }
            }
            public int Level
            {
                get { return _Level; }
                set { _Level = value; }
            }
            public List<RowIndex> ChildIndexes
            {
                get { return _ChildIndexes; }
                set { _ChildIndexes = value; }
            }
        }
    }
}
