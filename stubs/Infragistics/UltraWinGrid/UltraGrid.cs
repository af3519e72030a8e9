// Stand-in for Infragistics UltraWinGrid.UltraGrid: a grid control built on a Windows Forms DataGridView.
// It binds a DataTable, DataView, DataSet (+DataMember, with relations as child bands) or a list of
// objects, shows the layout's columns, keeps selection, active row and cell values in step with the
// bound data and raises the grid events when the user clicks, edits or selects.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
    public partial class UltraGrid : UserControl, ISupportInitialize
    {
        private readonly GridView view;
        private object dataSource;
        private string dataMember = "";
        private IList rootList;
        private RowsCollection rows;
        private UltraGridRow activeRow;
        private UltraGridCell activeCell;
        private int updateDepth, initDepth;
        private bool layoutDirty = true, rowsDirty = true, refreshPosted, syncing, reloading, inInitRow;
        private readonly List<UltraGridRow> shown = new List<UltraGridRow>();
        private readonly List<DataTable> hookedTables = new List<DataTable>();
        private readonly Dictionary<UltraGridRow, int> shownIndex = new Dictionary<UltraGridRow, int>();
        private int filterRowOffset;

        public UltraGrid()
        {
            DisplayLayout = new UltraGridLayout(this);
            Selected = new Selected(this);
            KeyActionMappings = new GridKeyActionMappings();
            // The rows are drawn by an inner Windows Forms DataGridView that is filled from the
            // layout. Infragistics draws its grid itself with its own UI elements. So here,
            // painting, column sizes and the rectangles found by hit tests all come from the
            // DataGridView.
            view = new GridView(this) { Dock = DockStyle.Fill };
            Controls.Add(view);
        }

        public UltraGridLayout DisplayLayout { get; private set; }
        public GridEventManager EventManager { get; } = new GridEventManager();

        /// <summary>Deletes the selected rows (or the active row) from the bound list.</summary>
        public bool DeleteSelectedRows() { return DeleteSelectedRows(true); }
        public bool DeleteSelectedRows(bool displayPrompt)
        {
            UltraGridRow[] del = Selected.Rows.Count > 0 ? new List<UltraGridRow>(Selected.Rows).ToArray() : activeRow != null ? new[] { activeRow } : new UltraGridRow[0];
            return del.Length > 0 && DeleteRows(del, displayPrompt);
        }
        public Selected Selected { get; private set; }
        public GridKeyActionMappings KeyActionMappings { get; private set; }
        public Appearance DisplayLayoutAppearance { get { return DisplayLayout.Appearance; } }
        /// <summary>
        /// A plain string that no code here reads, so setting it changes nothing in this stub. In
        /// Infragistics, UpdateMode is an enum that decides when edits are written to the data
        /// source.
        /// </summary>
        public string UpdateMode { get; set; }

        /// <summary>The grid's top rows (band 0).</summary>
        public RowsCollection Rows { get { if (rows == null) { rows = new RowsCollection(DisplayLayout.Bands[0], null); rows.Sync(); } return rows; } }

        public object DataSource
        {
            get { return dataSource; }
            set { dataSource = value; if (initDepth == 0) DataBind(); }
        }
        public string DataMember
        {
            get { return dataMember; }
            set { dataMember = value ?? ""; if (initDepth == 0 && dataSource != null) DataBind(); }
        }

        public void SetDataBinding(object source, string member) { dataSource = source; dataMember = member ?? ""; DataBind(); }

        /// <summary>Reads the data source again: bands and columns from its properties, then the rows.</summary>
        public void DataBind()
        {
            Unhook();
            rootList = ResolveList(dataSource, dataMember);
            Hook();
            foreach (UltraGridBand b in DisplayLayout.Bands) b.ChildProperty = null;
            nextBand = 1;
            BuildBand(DisplayLayout.Bands[0], rootList == null ? null : ListBindingHelper.GetListItemProperties(rootList), null);
            Selected.Rows.SetAll(new UltraGridRow[0]);
            Selected.Cells.SetAll(new UltraGridCell[0]);
            activeRow = null; activeCell = null;
            if (InitializeLayout != null && EventManager.AllEventsEnabled) InitializeLayout(this, new InitializeLayoutEventArgs(DisplayLayout));
            rows = new RowsCollection(DisplayLayout.Bands[0], null);
            rows.Sync();
            layoutDirty = true;
            RowsChanged();
        }

        private static IList ResolveList(object source, string member)
        {
            if (source == null) return null;
            DataSet ds = source as DataSet;
            if (ds != null)
            {
                if (ds.Tables.Count == 0) return null;
                string[] parts = (member ?? "").Split('.');
                DataTable t = parts[0].Length == 0 ? ds.Tables[0] : ds.Tables[parts[0]];
                if (t == null) return null;
                if (parts.Length == 1) return t.DefaultView;
                return ListBindingHelper.GetList(t.DefaultView, string.Join(".", parts, 1, parts.Length - 1)) as IList;
            }
            return ListBindingHelper.GetList(source, member) as IList;
        }

        private void Hook()
        {
            IBindingList bl = rootList as IBindingList;
            if (bl != null) bl.ListChanged += OnListChanged;
            DataView dv = rootList as DataView;
            if (dv != null && dv.Table != null && dv.Table.DataSet != null)
                foreach (DataTable t in dv.Table.DataSet.Tables)
                    if (t != dv.Table) { t.RowChanged += OnChildTableChanged; t.RowDeleted += OnChildTableChanged; t.TableCleared += OnChildTableCleared; hookedTables.Add(t); }
        }

        private void Unhook()
        {
            IBindingList bl = rootList as IBindingList;
            if (bl != null) bl.ListChanged -= OnListChanged;
            foreach (DataTable t in hookedTables) { t.RowChanged -= OnChildTableChanged; t.RowDeleted -= OnChildTableChanged; t.TableCleared -= OnChildTableCleared; }
            hookedTables.Clear();
        }

        private void OnChildTableChanged(object sender, DataRowChangeEventArgs e) { ReloadData(); }
        private void OnChildTableCleared(object sender, DataTableClearEventArgs e) { ReloadData(); }

        private void OnListChanged(object sender, ListChangedEventArgs e)
        {
            if (e.ListChangedType == ListChangedType.ItemChanged && rows != null && e.NewIndex >= 0 && e.NewIndex < rootList.Count)
            {
                object o = rootList[e.NewIndex];
                foreach (UltraGridRow r in rows)
                    if (ReferenceEquals(r.ListObject, o)) { if (!inInitRow) FireInitializeRow(r, true); break; }
                RowsChanged();
                return;
            }
            if (e.ListChangedType == ListChangedType.PropertyDescriptorAdded || e.ListChangedType == ListChangedType.PropertyDescriptorDeleted || e.ListChangedType == ListChangedType.PropertyDescriptorChanged)
            {
                foreach (UltraGridBand b in DisplayLayout.Bands) b.ChildProperty = null;
                nextBand = 1;
                BuildBand(DisplayLayout.Bands[0], ListBindingHelper.GetListItemProperties(rootList), null);
                layoutDirty = true;
            }
            ReloadData();
        }

        private int nextBand;

        /// <summary>Matches the band's columns (and child bands) to the properties of the list's objects.
        /// A child list takes the declared band of its key, else the declared band at its place (depth first).
        /// The source's properties make the columns; declared or earlier bound columns a source with columns lacks are dropped.</summary>
        private void BuildBand(UltraGridBand band, PropertyDescriptorCollection props, UltraGridBand parent)
        {
            band.ParentBand = parent;
            List<UltraGridColumn> bound = new List<UltraGridColumn>();
            if (props != null)
            {
                foreach (PropertyDescriptor pd in props)
                {
                    if (IsChildList(pd))
                    {
                        if (DisplayLayout.ViewStyle == ViewStyle.SingleBand) continue;
                        UltraGridBand child = DisplayLayout.Bands[pd.Name];
                        if (child == null && nextBand < DisplayLayout.Bands.Count && DisplayLayout.Bands[nextBand].ChildProperty == null) child = DisplayLayout.Bands[nextBand];
                        if (child == null) { child = new UltraGridBand(pd.Name, -1); DisplayLayout.Bands.Add(child); }
                        nextBand++;
                        child.ChildProperty = pd;
                        PropertyDescriptorCollection childProps = null;
                        try { childProps = ListBindingHelper.GetListItemProperties(rootList, ChildPath(band, pd)); } catch (Exception) { }
                        BuildBand(child, childProps, band);
                        continue;
                    }
                    UltraGridColumn col = band.Columns.Find(pd.Name) ?? new UltraGridColumn(pd.Name) { AutoCreated = true };
                    col.PropertyDescriptor = pd;
                    col.DataType = pd.PropertyType;
                    bound.Add(col);
                }
            }
            foreach (UltraGridColumn c in band.Columns.All)
            {
                if (bound.Contains(c)) continue;
                if (c.AutoCreated || ((c.Declared || c.IsBound) && bound.Count > 0)) { band.Columns.RemoveInternal(c); band.SortedColumns.RemoveInternal(c); }
                c.PropertyDescriptor = null;
            }
            if (bound.Count > 0) band.Columns.Rebind(bound);
        }

        private static PropertyDescriptor[] ChildPath(UltraGridBand band, PropertyDescriptor pd)
        {
            List<PropertyDescriptor> path = new List<PropertyDescriptor> { pd };
            for (UltraGridBand b = band; b != null && b.ChildProperty != null; b = b.ParentBand) path.Insert(0, b.ChildProperty);
            return path.ToArray();
        }

        private static bool IsChildList(PropertyDescriptor pd)
        {
            Type t = pd.PropertyType;
            return t != typeof(string) && t != typeof(byte[]) && (typeof(IList).IsAssignableFrom(t) || typeof(IListSource).IsAssignableFrom(t));
        }

        internal IList ListFor(UltraGridBand band, UltraGridRow parent)
        {
            if (parent == null) return band.Index == 0 ? rootList : null;
            if (band.ChildProperty == null || parent.ListObject == null) return null;
            object v;
            try { v = band.ChildProperty.GetValue(parent.ListObject); } catch (Exception) { return null; }
            IListSource ls = v as IListSource;
            return ls != null ? ls.GetList() : v as IList;
        }

        /// <summary>Reads the rows of the bound lists again, keeping the rows of objects still there.</summary>
        internal void ReloadData()
        {
            if (updateDepth > 0) { rowsDirty = true; return; }
            if (reloading || rows == null) return;
            reloading = true;
            try { rows.Sync(); }
            finally { reloading = false; }
            // Rows that left the bound lists leave the active row and the selection.
            if (activeRow != null && !InRows(activeRow)) { activeRow = null; activeCell = null; }
            Selected.Rows.list.RemoveAll(r => !InRows(r));
            Selected.Cells.list.RemoveAll(c => !InRows(c.Row));
            RowsChanged();
        }

        private bool InRows(UltraGridRow row)
        {
            for (; row.ParentRow != null; row = row.ParentRow)
                if (row.ParentCollection == null || !row.ParentCollection.Contains(row)) return false;
            return row.ParentCollection == rows && rows.Contains(row);
        }

        internal UltraGridRow AddNewRow(UltraGridBand band)
        {
            IBindingList bl = rootList as IBindingList;
            // Here a new row can only go into the first band's bound list, and only when that list
            // is an IBindingList; any other case throws NotSupportedException. Infragistics can
            // also add rows to child bands.
            if (bl == null || band.Index != 0) throw new NotSupportedException("Rows can only be added to a bound list of the first band.");
            object o = bl.AddNew();
            ICancelAddNew can = bl as ICancelAddNew;
            if (can != null) can.EndNew(bl.IndexOf(o));
            ReloadData();
            foreach (UltraGridRow r in Rows) if (ReferenceEquals(r.ListObject, o) || (o is DataRowView && r.ListObject is DataRowView && ((DataRowView)o).Row == ((DataRowView)r.ListObject).Row)) { ActiveRow = r; return r; }
            return null;
        }

        internal bool DeleteRows(UltraGridRow[] toDelete, bool prompt)
        {
            BeforeRowsDeletedEventArgs e = new BeforeRowsDeletedEventArgs(toDelete, prompt);
            if (BeforeRowsDeleted != null && EventManager.AllEventsEnabled) BeforeRowsDeleted(this, e);
            if (e.Cancel) return false;
            if (e.DisplayPromptMsg && MessageBox.Show("Delete " + toDelete.Length + " row(s)?", "Delete Rows", MessageBoxButtons.YesNo) != DialogResult.Yes) return false;
            foreach (UltraGridRow r in toDelete)
            {
                IList list = r.ParentCollection == null ? null : r.ParentCollection.Source;
                DataRowView v = r.ListObject as DataRowView;
                if (v != null) v.Delete();
                else if (list != null && !list.IsReadOnly && !list.IsFixedSize) list.Remove(r.ListObject);
                Selected.Rows.list.Remove(r);
                if (activeRow == r) { activeRow = null; activeCell = null; }
            }
            ReloadData();
            return true;
        }

        internal void FireInitializeRow(UltraGridRow row, bool reInitialize)
        {
            // This stub raises InitializeRow even while EventManager.AllEventsEnabled is false. In
            // Infragistics, turning all events off also stops this event.
            if (InitializeRow == null) return;
            bool was = inInitRow;
            inInitRow = true;
            try { InitializeRow(this, new InitializeRowEventArgs(row, reInitialize)); }
            finally { inInitRow = was; }
        }

        internal bool PassesFilters(UltraGridRow row) { return row.Band.ColumnFilters.MeetsCriteria(row); }

        internal bool ShowsFilterRow(UltraGridBand band) { return band.Resolve(o => o.FilterUIType) == FilterUIType.FilterRow && band.Resolve(o => o.AllowRowFiltering) == DefaultableBoolean.True; }

        internal static bool IsCheckColumn(UltraGridColumn c)
        {
            return c.Style == ColumnStyle.CheckBox || c.Style == ColumnStyle.TriStateCheckBox || ((c.Style == ColumnStyle.Default) && (c.DataType == typeof(bool) || c.DataType == typeof(bool?)));
        }

        public void BeginUpdate() { updateDepth++; }
        public void EndUpdate() { EndUpdate(true); }
        /// <summary>
        /// The invalidate argument is ignored here, and a display refresh is always requested. In
        /// Infragistics, the argument decides whether the grid is invalidated when updating ends.
        /// </summary>
        public void EndUpdate(bool invalidate)
        {
            if (updateDepth > 0) updateDepth--;
            if (updateDepth == 0 && rowsDirty && rows != null) ReloadData();
            RequestDisplay();
        }
        public bool IsUpdating { get { return updateDepth > 0; } }

        /// <summary>Holds the rows as they are while the bound data changes; Resume reads them again.</summary>
        public void SuspendRowSynchronization() { BeginUpdate(); }
        public void ResumeRowSynchronization() { rowsDirty = true; EndUpdate(); }

        public RowScrollRegion ActiveRowScrollRegion { get { return rowScrollRegion ?? (rowScrollRegion = new RowScrollRegion(this)); } }
        private RowScrollRegion rowScrollRegion;

        internal void ScrollIntoView(UltraGridRow row)
        {
            RefreshDisplayNow();
            int i = ShownIndex(row);
            if (i >= 0 && view.Rows.Count > i) try { view.FirstDisplayedScrollingRowIndex = i; } catch (InvalidOperationException) { }
        }

        void ISupportInitialize.BeginInit() { initDepth++; }
        void ISupportInitialize.EndInit() { if (--initDepth == 0) DataBind(); }

        // ----- active row, cell, selection -----

        public UltraGridRow ActiveRow
        {
            get { return activeRow; }
            set
            {
                if (value == activeRow) return;
                activeRow = value;
                if (activeCell != null && activeCell.Row != value) activeCell = null;
                PushCurrent();
                if (AfterRowActivate != null && EventManager.AllEventsEnabled) AfterRowActivate(this, EventArgs.Empty);
            }
        }

        public UltraGridCell ActiveCell
        {
            get { return activeCell; }
            set
            {
                activeCell = value;
                if (value != null && value.Row != activeRow) { activeRow = value.Row; PushCurrent(); if (AfterRowActivate != null && EventManager.AllEventsEnabled) AfterRowActivate(this, EventArgs.Empty); }
                else PushCurrent();
            }
        }

        internal void SelectionSet(Type type)
        {
            PushSelection();
            if (AfterSelectChange != null && EventManager.AllEventsEnabled) AfterSelectChange(this, new AfterSelectChangeEventArgs(type));
        }

        public bool IsInEditMode { get { return view.IsCurrentCellInEditMode; } }

        /// <summary>Commits the cell being edited to the bound object.</summary>
        public void UpdateData() { if (view.IsCurrentCellInEditMode) view.EndEdit(); if (activeRow != null) activeRow.Update(); }

        public UltraGridState CurrentState
        {
            get
            {
                UltraGridState s = 0;
                if (activeRow != null)
                {
                    s |= UltraGridState.Row;
                    if (activeRow.GetSibling(SiblingRow.Previous) == null) s |= UltraGridState.RowFirst;
                    if (activeRow.GetSibling(SiblingRow.Next) == null) s |= UltraGridState.RowLast;
                    if (activeRow.DataChanged) s |= UltraGridState.RowDirty;
                    if (activeRow.ChildBands.Count > 0) s |= UltraGridState.ChildRows;
                    if (activeRow.Expanded) s |= UltraGridState.RowExpanded;
                }
                if (activeCell != null)
                {
                    s |= UltraGridState.Cell;
                    if (IsCheckColumn(activeCell.Column)) s |= UltraGridState.CheckBox;
                    if (activeCell.Column.ValueList != null) s |= UltraGridState.HasDropdown;
                }
                if (IsInEditMode) s |= UltraGridState.InEdit;
                return s;
            }
        }

        public bool PerformAction(UltraGridAction action) { return PerformAction(action, false, false); }

        /// <summary>Carries out a keyboard action after BeforePerformAction lets it.</summary>
        public bool PerformAction(UltraGridAction action, bool shift, bool control)
        {
            BeforeUltraGridPerformActionEventArgs e = new BeforeUltraGridPerformActionEventArgs(action);
            if (BeforePerformAction != null && EventManager.AllEventsEnabled) BeforePerformAction(this, e);
            if (e.Cancel) return false;
            List<UltraGridRow> visible = VisibleRowsInOrder();
            int ri = activeRow == null ? -1 : visible.IndexOf(activeRow);
            switch (action)
            {
                case UltraGridAction.EnterEditMode:
                case UltraGridAction.EnterEditModeAndDropdown:
                    if (activeCell == null || !CanEdit(activeCell)) return false;
                    RefreshDisplayNow();
                    PushCurrent();
                    return view.CurrentCell != null && view.BeginEdit(true);
                case UltraGridAction.ExitEditMode:
                    return ExitEditMode(false);
                case UltraGridAction.CommitRow:
                    ExitEditMode(false);
                    if (activeRow != null) activeRow.Update();
                    return true;
                case UltraGridAction.UndoCell:
                case UltraGridAction.UndoRow:
                    return view.CancelEdit();
                case UltraGridAction.NextRow:
                case UltraGridAction.BelowCell:
                    return MoveTo(visible, ri + 1);
                case UltraGridAction.PrevRow:
                case UltraGridAction.AboveCell:
                    return MoveTo(visible, ri < 0 ? -1 : ri - 1);
                case UltraGridAction.FirstRowInBand:
                    return MoveTo(visible, 0);
                case UltraGridAction.LastRowInBand:
                    return MoveTo(visible, visible.Count - 1);
                case UltraGridAction.NextCell:
                case UltraGridAction.NextCellByTab:
                case UltraGridAction.PrevCell:
                case UltraGridAction.PrevCellByTab:
                    return MoveCell(action == UltraGridAction.NextCell || action == UltraGridAction.NextCellByTab ? 1 : -1);
                case UltraGridAction.DeleteRows:
                    return DeleteSelectedRows(true);
                case UltraGridAction.ToggleCheckbox:
                    if (activeCell == null || !IsCheckColumn(activeCell.Column) || !CanEdit(activeCell)) return false;
                    ToggleCheck(activeCell);
                    return true;
                case UltraGridAction.ToggleRowExpansion:
                case UltraGridAction.ExpandRow:
                case UltraGridAction.CollapseRow:
                    if (activeRow == null) return false;
                    activeRow.Expanded = action == UltraGridAction.ToggleRowExpansion ? !activeRow.Expanded : action == UltraGridAction.ExpandRow;
                    return true;
                case UltraGridAction.ActivateCell:
                    if (activeRow == null) return false;
                    List<UltraGridColumn> cols = activeRow.Band.OrderedColumns(true);
                    if (cols.Count > 0) ActiveCell = activeRow.Cells[cols[0]];
                    return true;
                case UltraGridAction.DeactivateCell:
                    activeCell = null;
                    return true;
            }
            return false;
        }

        private bool ExitEditMode(bool cancel)
        {
            if (!view.IsCurrentCellInEditMode) return true;
            BeforeExitEditModeEventArgs e = new BeforeExitEditModeEventArgs(false, cancel);
            if (BeforeExitEditMode != null && EventManager.AllEventsEnabled) BeforeExitEditMode(this, e);
            if (e.Cancel) return false;
            return cancel ? view.CancelEdit() : view.EndEdit();
        }

        private bool MoveTo(List<UltraGridRow> visible, int index)
        {
            if (index < 0 || index >= visible.Count) return false;
            UltraGridColumn col = activeCell != null ? activeCell.Column : null;
            UltraGridRow r = visible[index];
            if (col != null && col.Band == r.Band) ActiveCell = r.Cells[col]; else ActiveRow = r;
            return true;
        }

        private bool MoveCell(int step)
        {
            if (activeRow == null) return false;
            List<UltraGridColumn> cols = activeRow.Band.OrderedColumns(true);
            int ci = activeCell == null ? -1 : cols.IndexOf(activeCell.Column);
            int next = ci + step;
            if (next >= 0 && next < cols.Count) { ActiveCell = activeRow.Cells[cols[next]]; return true; }
            List<UltraGridRow> visible = VisibleRowsInOrder();
            int ri = visible.IndexOf(activeRow) + step;
            if (ri < 0 || ri >= visible.Count) return false;
            List<UltraGridColumn> ncols = visible[ri].Band.OrderedColumns(true);
            if (ncols.Count == 0) { ActiveRow = visible[ri]; return true; }
            ActiveCell = visible[ri].Cells[ncols[step > 0 ? 0 : ncols.Count - 1]];
            return true;
        }

        /// <summary>Whether the user may edit the cell (activation, AllowUpdate and click action allow it).</summary>
        internal bool CanEdit(UltraGridCell cell)
        {
            Activation act = cell.Activation != Activation.AllowEdit ? cell.Activation : cell.Column.CellActivation;
            if (act != Activation.AllowEdit) return false;
            if (cell.Band.Resolve(o => o.AllowUpdate) == DefaultableBoolean.False) return false;
            CellClickAction click = cell.Column.CellClickAction != CellClickAction.Default ? cell.Column.CellClickAction : cell.Band.Resolve(o => o.CellClickAction);
            // A cell that a click only selects is still edited from the keyboard (F2, typing, EnterEditMode).
            if (click == CellClickAction.RowSelect) return false;
            PropertyDescriptor pd = cell.Column.PropertyDescriptor;
            return pd == null || !pd.IsReadOnly;
        }

        internal void ToggleCheck(UltraGridCell cell)
        {
            object v = cell.Value;
            bool on = v is bool && (bool)v;
            pendingEditText = (!on).ToString();
            pendingEditCell = cell;
            try { if (CellChange != null && EventManager.AllEventsEnabled) CellChange(this, new CellEventArgs(cell)); }
            finally { pendingEditCell = null; pendingEditText = null; }
            cell.Value = !on;
        }

        private UltraGridCell pendingEditCell;
        private string pendingEditText;

        internal string EditText(UltraGridCell cell)
        {
            if (cell == pendingEditCell) return pendingEditText;
            if (cell != activeCell || !view.IsCurrentCellInEditMode || view.CurrentCell == null) return null;
            object v = view.CurrentCell.EditedFormattedValue;
            return v == null ? "" : v.ToString();
        }

        internal void CellValueSet(UltraGridCell cell)
        {
            if (AfterCellUpdate != null && EventManager.AllEventsEnabled) AfterCellUpdate(this, new CellEventArgs(cell));
            if (!(cell.Row.ListObject is IBindingList)) RowsChanged();
        }

        internal void AutoSizeColumn(UltraGridColumn col)
        {
            using (Graphics g = CreateGraphics())
            {
                float w = g.MeasureString(col.Header.Caption, Font).Width + 16;
                foreach (UltraGridRow r in VisibleRowsInOrder())
                    if (r.Band == col.Band) w = Math.Max(w, g.MeasureString(r.Cells[col].Text, Font).Width + 8);
                col.Width = (int)Math.Ceiling(w);
            }
        }

        /// <summary>The rows shown, top to bottom: visible rows and, under expanded rows, their children.</summary>
        internal List<UltraGridRow> VisibleRowsInOrder()
        {
            List<UltraGridRow> result = new List<UltraGridRow>();
            AddVisible(Rows, result);
            return result;
        }

        private void AddVisible(RowsCollection coll, List<UltraGridRow> result)
        {
            foreach (UltraGridRow r in coll.Visible())
            {
                result.Add(r);
                if (r.Expanded) foreach (UltraGridChildBand cb in r.ChildBands) if (!cb.Band.Hidden) AddVisible(cb.Rows, result);
            }
        }

        // ----- display -----

        internal void LayoutChanged() { layoutDirty = true; RowsChanged(); }

        internal void RowsChanged()
        {
            if (rows != null && !reloading) foreach (UltraGridBand b in DisplayLayout.Bands) if (b.SortedColumns.Count > 0) { ResortAll(Rows); break; }
            RequestDisplay();
        }

        private void ResortAll(RowsCollection coll)
        {
            coll.Sort();
            foreach (UltraGridRow r in coll) foreach (UltraGridChildBand cb in r.ChildBands) if (cb.LoadedRows != null) ResortAll(cb.LoadedRows);
        }

        private void RequestDisplay()
        {
            rowsDirty = true;
            if (updateDepth > 0 || refreshPosted || !IsHandleCreated) return;
            refreshPosted = true;
            BeginInvoke((MethodInvoker)RefreshDisplayNow);
        }

        protected override void OnHandleCreated(EventArgs e) { base.OnHandleCreated(e); RefreshDisplayNow(); }

        /// <summary>Brings the DataGridView in line with the layout and rows.</summary>
        internal void RefreshDisplayNow()
        {
            refreshPosted = false;
            if (!rowsDirty && !layoutDirty) return;
            syncing = true;
            try
            {
                if (layoutDirty) view.BuildColumns();
                layoutDirty = false;
                rowsDirty = false;
                shown.Clear();
                shown.AddRange(VisibleRowsInOrder());
                shownIndex.Clear();
                filterRowOffset = ShowsFilterRow(DisplayLayout.Bands[0]) ? 1 : 0;
                for (int i = 0; i < shown.Count; i++) shownIndex[shown[i]] = i + filterRowOffset;
                view.FillRows(shown, filterRowOffset == 1);
            }
            finally { syncing = false; }
            PushCurrent();
            PushSelection();
        }

        internal int ShownIndex(UltraGridRow r) { int i; return r != null && shownIndex.TryGetValue(r, out i) ? i : -1; }
        internal UltraGridRow RowAt(int dgvRow) { return dgvRow >= 0 && dgvRow < view.Rows.Count ? view.Rows[dgvRow].Tag as UltraGridRow : null; }
        internal bool Syncing { get { return syncing; } }

        private void PushCurrent()
        {
            if (!IsHandleCreated || rowsDirty || layoutDirty) return;
            int ri = ShownIndex(activeRow);
            syncing = true;
            try
            {
                if (ri < 0) { return; }
                int ci = activeCell != null ? view.ColumnOf(activeCell) : view.FirstVisibleColumn();
                if (ci >= 0 && (view.CurrentCell == null || view.CurrentCell.RowIndex != ri || view.CurrentCell.ColumnIndex != ci))
                    view.CurrentCell = view.Rows[ri].Cells[ci];
            }
            catch (InvalidOperationException) { }
            finally { syncing = false; }
            PushSelection();
        }

        private void PushSelection()
        {
            if (!IsHandleCreated || rowsDirty || layoutDirty) return;
            syncing = true;
            try
            {
                foreach (DataGridViewRow r in view.Rows)
                {
                    bool sel = r.Tag is UltraGridRow && Selected.Rows.Contains((UltraGridRow)r.Tag);
                    if (r.Selected != sel) r.Selected = sel;
                }
            }
            finally { syncing = false; }
        }

        // Called by the view when the user moves or selects.
        internal void UserCurrentChanged(UltraGridRow row, UltraGridColumn col)
        {
            UltraGridCell cell = row != null && col != null && col.Band == row.Band ? row.Cells[col] : null;
            activeCell = cell;
            if (row != activeRow) { activeRow = row; if (AfterRowActivate != null && EventManager.AllEventsEnabled) AfterRowActivate(this, EventArgs.Empty); }
        }

        internal void UserSelectionChanged(List<UltraGridRow> selectedRows)
        {
            if (selectedRows.Count == Selected.Rows.Count && selectedRows.TrueForAll(Selected.Rows.Contains)) return;
            Selected.Rows.SetAll(selectedRows);
            if (AfterSelectChange != null && EventManager.AllEventsEnabled) AfterSelectChange(this, new AfterSelectChangeEventArgs(typeof(UltraGridRow)));
        }

        internal void UserSort(UltraGridColumn col, bool multi)
        {
            HeaderClickAction hca = col.Band.Resolve(o => o.HeaderClickAction);
            if (hca != HeaderClickAction.SortSingle && hca != HeaderClickAction.SortMulti) return;
            SortIndicator next = col.SortIndicator == SortIndicator.Ascending ? SortIndicator.Descending : SortIndicator.Ascending;
            if (hca == HeaderClickAction.SortSingle || !multi) col.Band.SortedColumns.Clear();
            col.Band.SortedColumns.Add(col, next == SortIndicator.Descending);
        }

        internal static readonly string[] FilterSymbols = { "<>", "<=", ">=", "=", "<", ">" };
        internal static readonly FilterComparisionOperator[] FilterOperators = { FilterComparisionOperator.NotEquals, FilterComparisionOperator.LessThanOrEqualTo, FilterComparisionOperator.GreaterThanOrEqualTo, FilterComparisionOperator.Equals, FilterComparisionOperator.LessThan, FilterComparisionOperator.GreaterThan };

        internal static FilterComparisionOperator DefaultFilterOperator(UltraGridColumn col)
        {
            FilterOperatorDefaultValue op = col.FilterOperatorDefaultValue != FilterOperatorDefaultValue.Default ? col.FilterOperatorDefaultValue : col.Band.Resolve(o => o.FilterOperatorDefaultValue);
            return op == FilterOperatorDefaultValue.Default ? FilterComparisionOperator.StartsWith : (FilterComparisionOperator)Enum.Parse(typeof(FilterComparisionOperator), op.ToString());
        }

        internal void UserFilter(UltraGridColumn col, string text)
        {
            ColumnFilter nf = col.Band.ColumnFilters[col].Clone();
            nf.Suspended = true;
            nf.FilterConditions.Clear();
            if (!string.IsNullOrEmpty(text))
            {
                FilterComparisionOperator cmp = DefaultFilterOperator(col);
                // An operator typed before the value chooses the comparison.
                int k = Array.FindIndex(FilterSymbols, t => text.StartsWith(t, StringComparison.Ordinal));
                if (k >= 0) { cmp = FilterOperators[k]; text = text.Substring(FilterSymbols[k].Length).Trim(); }
                object value = text;
                if (cmp != FilterComparisionOperator.StartsWith && cmp != FilterComparisionOperator.Contains && cmp != FilterComparisionOperator.EndsWith && cmp != FilterComparisionOperator.Like)
                    try { value = UltraGridCell.Convert(text, col.DataType, false); } catch (Exception) { }
                nf.FilterConditions.Add(new FilterCondition(col, cmp, value));
            }
            BeforeRowFilterChangedEventArgs e = new BeforeRowFilterChangedEventArgs(nf);
            if (BeforeRowFilterChanged != null && EventManager.AllEventsEnabled) BeforeRowFilterChanged(this, e);
            if (e.Cancel) return;
            nf.Suspended = false;
            col.Band.ColumnFilters.Replace(nf);
        }

        internal void UserHeaderCheck(UltraGridColumn col)
        {
            RowsCollection rs = Rows;
            int on = 0, n = 0;
            foreach (UltraGridRow r in rs) if (r.Band == col.Band) { n++; object v = r.Cells[col].Value; if (v is bool && (bool)v) on++; }
            CheckState cur = n > 0 && on == n ? CheckState.Checked : on == 0 ? CheckState.Unchecked : CheckState.Indeterminate;
            BeforeHeaderCheckStateChangedEventArgs e = new BeforeHeaderCheckStateChangedEventArgs(col.Header, rs, cur == CheckState.Checked ? CheckState.Unchecked : CheckState.Checked, cur);
            if (BeforeHeaderCheckStateChanged != null && EventManager.AllEventsEnabled) BeforeHeaderCheckStateChanged(this, e);
            if (e.Cancel || e.NewCheckState == CheckState.Indeterminate) return;
            foreach (UltraGridRow r in rs) if (r.Band == col.Band && !r.IsFilteredOut) r.Cells[col].SetValue(e.NewCheckState == CheckState.Checked, false);
            RowsChanged();
        }

        internal void UserColumnsMoved(List<UltraGridColumn> order)
        {
            for (int i = 0; i < order.Count; i++) order[i].Header.VisiblePosition = i;
            if (AfterColPosChanged != null && EventManager.AllEventsEnabled) AfterColPosChanged(this, new AfterColPosChangedEventArgs(order.ConvertAll(c => c.Header).ToArray()));
        }

        internal void RaiseClickCell(UltraGridCell cell) { if (ClickCell != null && EventManager.AllEventsEnabled) ClickCell(this, new ClickCellEventArgs(cell)); }
        internal void RaiseClickCellButton(UltraGridCell cell) { if (ClickCellButton != null && EventManager.AllEventsEnabled) ClickCellButton(this, new CellEventArgs(cell)); }
        internal void RaiseCellChange(UltraGridCell cell) { if (CellChange != null && EventManager.AllEventsEnabled) CellChange(this, new CellEventArgs(cell)); }
        internal void RaiseDoubleClick(UltraGridRow row, UltraGridCell cell)
        {
            // This stub raises DoubleClickCell without checking EventManager.AllEventsEnabled,
            // unlike the other grid events here. In Infragistics, it is skipped while all events
            // are off.
            if (cell != null && DoubleClickCell != null) DoubleClickCell(this, new DoubleClickCellEventArgs(cell));
            if (DoubleClickRow != null && EventManager.AllEventsEnabled) DoubleClickRow(this, new DoubleClickRowEventArgs(row, cell != null ? RowArea.Cell : RowArea.RowSelector));
        }
        internal bool RaiseBeforeExpand(UltraGridRow row)
        {
            CancelableRowEventArgs e = new CancelableRowEventArgs(row);
            if (row.Expanded) { if (BeforeRowCollapsed != null && EventManager.AllEventsEnabled) BeforeRowCollapsed(this, e); }
            else if (BeforeRowExpanded != null && EventManager.AllEventsEnabled) BeforeRowExpanded(this, e);
            return !e.Cancel;
        }
        internal bool RaiseCellDataError()
        {
            CellDataErrorEventArgs e = new CellDataErrorEventArgs(false);
            if (CellDataError != null && EventManager.AllEventsEnabled) CellDataError(this, e);
            return e.RaiseErrorEvent;
        }
        internal bool RaiseSelectionDrag()
        {
            CancelEventArgs e = new CancelEventArgs();
            if (SelectionDrag != null && EventManager.AllEventsEnabled) SelectionDrag(this, e);
            return !e.Cancel;
        }
        internal void RaiseColumnChooser()
        {
            BeforeColumnChooserDisplayedEventArgs e = new BeforeColumnChooserDisplayedEventArgs(DisplayLayout.Bands[0]);
            if (BeforeColumnChooserDisplayed != null && EventManager.AllEventsEnabled) BeforeColumnChooserDisplayed(this, e);
            if (!e.Cancel) view.ShowColumnChooser(DisplayLayout.Bands[0], e.Dialog.ColumnChooserControl);
        }

        // Input on the inner view is raised as the grid's own.
        internal void ForwardMouseDown(MouseEventArgs e) { OnMouseDown(e); }
        internal void ForwardMouseUp(MouseEventArgs e) { OnMouseUp(e); }
        internal void ForwardMouseMove(MouseEventArgs e) { OnMouseMove(e); }
        internal void ForwardClick(EventArgs e) { OnClick(e); }
        internal void ForwardDoubleClick(EventArgs e) { OnDoubleClick(e); }
        internal void ForwardKeyDown(KeyEventArgs e) { OnKeyDown(e); }
        internal void ForwardKeyUp(KeyEventArgs e) { OnKeyUp(e); }
        internal void ForwardKeyPress(KeyPressEventArgs e) { OnKeyPress(e); }
        internal void ForwardDragEnter(DragEventArgs e) { OnDragEnter(e); }
        internal void ForwardDragOver(DragEventArgs e) { OnDragOver(e); }
        internal void ForwardDragDrop(DragEventArgs e) { OnDragDrop(e); }
        internal void ForwardDragLeave(EventArgs e) { OnDragLeave(e); }
        internal void ForwardQueryContinueDrag(QueryContinueDragEventArgs e) { OnQueryContinueDrag(e); }
        internal void ForwardGiveFeedback(GiveFeedbackEventArgs e) { OnGiveFeedback(e); }

        public override bool AllowDrop { get { return base.AllowDrop; } set { base.AllowDrop = value; view.AllowDrop = value; } }
        protected override void OnContextMenuStripChanged(EventArgs e) { base.OnContextMenuStripChanged(e); view.ContextMenuStrip = ContextMenuStrip; }
        protected override void OnContextMenuChanged(EventArgs e) { base.OnContextMenuChanged(e); view.ContextMenu = ContextMenu; }

        /// <summary>The key mapping for the key in the grid's state, performed; true when one applied.</summary>
        internal bool ProcessMappedKey(Keys keyData)
        {
            Keys key = keyData & Keys.KeyCode;
            UltraGridState state = CurrentState;
            foreach (GridKeyActionMapping m in KeyActionMappings)
            {
                if (m.KeyCode != key || (state & m.StateRequired) != m.StateRequired || (state & m.StateDisallowed) != 0) continue;
                if (!m.SpecialKeysMatch(keyData)) continue;
                PerformAction(m.ActionCode, (keyData & Keys.Shift) != 0, (keyData & Keys.Control) != 0);
                return true;
            }
            return false;
        }

        /// <summary>The element under a point of the grid: its row, cell and column as contexts.</summary>
        internal UIElement ElementAt(Point p)
        {
            DataGridView.HitTestInfo hit = view.HitTest(p.X, p.Y);
            UIElement e = new UIElement(null, ClientRectangle, this) { Control = this };
            UltraGridRow row = RowAt(hit.RowIndex);
            if (row != null)
            {
                UltraGridColumn col = view.ColumnAt(row, hit.ColumnIndex);
                UIElement re = new UIElement(e, view.GetRowDisplayRectangle(hit.RowIndex, false), row) { Control = this };
                if (col != null) new UIElement(re, view.GetCellDisplayRectangle(hit.ColumnIndex, hit.RowIndex, false), row.Cells[col], col) { Control = this };
            }
            else if (hit.Type == DataGridViewHitTestType.ColumnHeader && hit.ColumnIndex >= 0)
            {
                UltraGridColumn col = view.Columns[hit.ColumnIndex].Tag as UltraGridColumn;
                new UIElement(e, view.GetCellDisplayRectangle(hit.ColumnIndex, -1, false), col == null ? null : col.Header, col) { Control = this };
            }
            return e.ElementFromPoint(p) ?? e;
        }

        public event InitializeLayoutEventHandler InitializeLayout;
        public event InitializeRowEventHandler InitializeRow;
        public event CellEventHandler CellChange;
        public event ClickCellEventHandler ClickCell;
        public event CellEventHandler ClickCellButton;
        public event DoubleClickRowEventHandler DoubleClickRow;
        public event DoubleClickCellEventHandler DoubleClickCell;
        public event CellEventHandler AfterCellUpdate;
        public event EventHandler AfterRowActivate;
        public event AfterSelectChangeEventHandler AfterSelectChange;
        public event BeforeUltraGridPerformActionEventHandler BeforePerformAction;
        public event BeforeHeaderCheckStateChangedEventHandler BeforeHeaderCheckStateChanged;
        public event BeforeRowsDeletedEventHandler BeforeRowsDeleted;
        public event BeforeRowFilterChangedEventHandler BeforeRowFilterChanged;
        public event AfterColPosChangedEventHandler AfterColPosChanged;
        public event BeforeColumnChooserDisplayedEventHandler BeforeColumnChooserDisplayed;
        public event BeforeExitEditModeEventHandler BeforeExitEditMode;
        public event CellDataErrorEventHandler CellDataError;
        public event CancelableRowEventHandler BeforeRowExpanded;
        public event CancelableRowEventHandler BeforeRowCollapsed;
        public event CancelEventHandler SelectionDrag;
        public event EventHandler AfterExitEditMode;

        internal void RaiseAfterExitEditMode() { if (AfterExitEditMode != null && EventManager.AllEventsEnabled) AfterExitEditMode(this, EventArgs.Empty); }

        /// <summary>The first or last of the grid's top rows.</summary>
        public UltraGridRow GetRow(ChildRow child)
        {
            if (Rows.Count == 0) return null;
            return child == ChildRow.First ? Rows[0] : Rows[Rows.Count - 1];
        }
    }

    /// <summary>The scrolling part of the grid's rows.</summary>
    public partial class RowScrollRegion
    {
        private readonly UltraGrid grid;
        internal RowScrollRegion(UltraGrid grid) { this.grid = grid; }
        public void ScrollRowIntoView(UltraGridRow row) { grid.ScrollIntoView(row); }
    }

    /// <summary>Switches the grid's events off and on (while off, none is raised).</summary>
    public partial class GridEventManager
    {
        /// <summary>
        /// Only this one switch for all events exists here. The Infragistics event manager also
        /// lets single events or groups of events be turned on and off, through methods such as
        /// SetEnabled.
        /// </summary>
        public bool AllEventsEnabled { get; set; } = true;
    }

    public partial class UltraGridLayout
    {
        /// <summary>The grid's main element, for hit tests by point.</summary>
        public UIElement UIElement { get { return Grid == null ? null : new GridUIElement(Grid); } }
    }

    internal sealed class GridUIElement : UIElement
    {
        private readonly UltraGrid grid;
        public GridUIElement(UltraGrid grid) : base(null, grid.ClientRectangle, grid) { this.grid = grid; Control = grid; }
        public override UIElement ElementFromPoint(Point point) { return grid.ElementAt(point); }
    }
}
