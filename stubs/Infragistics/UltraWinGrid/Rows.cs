// Stand-in for Infragistics UltraWinGrid rows and cells: a row wraps one object of the bound list,
// a cell reads and writes that object's property (or holds its own value in an unbound column).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
    public partial class UltraGridRow
    {
        private CellsCollection cells;
        private ChildBandsCollection childBands;
        private bool hidden;

        internal UltraGridRow(UltraGridBand band, object listObject, UltraGridRow parent)
        {
            Band = band;
            ListObject = listObject;
            ParentRow = parent;
        }

        public UltraGridBand Band { get; private set; }
        public object ListObject { get; internal set; }
        public UltraGridRow ParentRow { get; private set; }
        public RowsCollection ParentCollection { get; internal set; }
        public int ListIndex { get; internal set; }
        public int Index { get { return ParentCollection == null ? -1 : ParentCollection.IndexOf(this); } }
        public CellsCollection Cells { get { return cells ?? (cells = new CellsCollection(this)); } }
        public Appearance Appearance { get; set; } = new Appearance();
        public Appearance CellAppearance { get; set; } = new Appearance();
        public object Tag { get; set; }
        public string ToolTipText { get; set; }
        public int Height { get; set; }
        /// <summary>
        /// IsDataRow, IsGroupByRow, IsFilterRow, IsAddRow and RowType are fixed values here: every
        /// row of this stub counts as a plain data row, while Infragistics reports true for
        /// group-by rows, the filter row and add rows and gives RowType to match.
        /// </summary>
        public bool IsDataRow { get { return true; } }
        public bool IsGroupByRow { get { return false; } }
        public bool IsFilterRow { get { return false; } }
        public bool IsAddRow { get { return false; } }
        public bool IsFilteredOut { get { return Grid != null && !Grid.PassesFilters(this); } }
        public GridRowType RowType { get { return GridRowType.DataRow; } }
        public bool DataChanged { get; internal set; }
        internal bool Initialized { get; set; }
        internal UltraGrid Grid { get { return Band == null ? null : Band.Grid; } }

        public bool Hidden { get { return hidden; } set { hidden = value; if (Grid != null) Grid.RowsChanged(); } }
        public bool Expanded { get { return expanded; } set { expanded = value; if (Grid != null) Grid.RowsChanged(); } }
        private bool expanded;

        public bool Selected
        {
            get { return Grid != null && Grid.Selected.Rows.Contains(this); }
            set
            {
                if (Grid == null || value == Selected) return;
                if (value) Grid.Selected.Rows.Add(this); else Grid.Selected.Rows.Remove(this);
            }
        }

        public bool Activated
        {
            get { return Grid != null && Grid.ActiveRow == this; }
            set { if (Grid != null) { if (value) Grid.ActiveRow = this; else if (Grid.ActiveRow == this) Grid.ActiveRow = null; } }
        }
        public bool IsActiveRow { get { return Activated; } }

        public bool Activate() { if (Grid == null) return false; Grid.ActiveRow = this; return Grid.ActiveRow == this; }

        /// <summary>The bands of child rows under this row (one per child list of its object).</summary>
        public ChildBandsCollection ChildBands { get { return childBands ?? (childBands = new ChildBandsCollection(this)); } }

        public bool HasChild() { return HasChild(null); }
        public bool HasChild(UltraGridBand band)
        {
            foreach (UltraGridChildBand cb in ChildBands)
                if ((band == null || cb.Band == band) && cb.Rows.Count > 0) return true;
            return false;
        }

        public UltraGridRow GetChild(ChildRow child) { return GetChild(child, null); }
        public UltraGridRow GetChild(ChildRow child, UltraGridBand band)
        {
            foreach (UltraGridChildBand cb in ChildBands)
            {
                if (band != null && cb.Band != band) continue;
                if (cb.Rows.Count > 0) return child == ChildRow.First ? cb.Rows[0] : cb.Rows[cb.Rows.Count - 1];
            }
            return null;
        }

        public bool HasNextSibling() { return GetSibling(SiblingRow.Next) != null; }
        public bool HasPrevSibling() { return GetSibling(SiblingRow.Previous) != null; }
        public UltraGridRow GetSibling(SiblingRow sibling)
        {
            RowsCollection rows = ParentCollection;
            if (rows == null || rows.Count == 0) return null;
            int i = rows.IndexOf(this);
            switch (sibling)
            {
                case SiblingRow.First: return rows[0];
                case SiblingRow.Last: return rows[rows.Count - 1];
                case SiblingRow.Next: return i + 1 < rows.Count ? rows[i + 1] : null;
                default: return i > 0 ? rows[i - 1] : null;
            }
        }

        public void ExpandAll() { Expanded = true; foreach (UltraGridChildBand cb in ChildBands) cb.Rows.ExpandAll(true); }
        public void CollapseAll() { Expanded = false; foreach (UltraGridChildBand cb in ChildBands) cb.Rows.CollapseAll(true); }

        /// <summary>Removes the row's object from the bound list.</summary>
        public bool Delete() { return Delete(true); }
        public bool Delete(bool displayPrompt)
        {
            if (Grid == null) return false;
            return Grid.DeleteRows(new[] { this }, displayPrompt);
        }

        /// <summary>Commits pending edits of the row's object.</summary>
        public bool Update()
        {
            // Update only calls EndEdit on an IEditableObject list object and always returns true;
            // Infragistics commits the row through the grid's data binding and returns false when
            // the update fails or is cancelled.
            IEditableObject e = ListObject as IEditableObject;
            if (e != null) e.EndEdit();
            DataChanged = false;
            return true;
        }
        public void CancelUpdate() { IEditableObject e = ListObject as IEditableObject; if (e != null) e.CancelEdit(); DataChanged = false; }

        public void Refresh() { Refresh(RefreshRow.RefreshDisplay); }
        public void Refresh(RefreshRow action)
        {
            if (Grid == null) return;
            if (action != RefreshRow.RefreshDisplay) Grid.FireInitializeRow(this, true);
            Grid.RowsChanged();
        }
    }

    public partial class UltraGridChildBand
    {
        private RowsCollection rows;

        internal UltraGridChildBand(UltraGridRow parent, UltraGridBand band) { ParentRow = parent; Band = band; }

        public UltraGridRow ParentRow { get; private set; }
        public UltraGridBand Band { get; private set; }
        public string Key { get { return Band.Key; } }
        public RowsCollection Rows
        {
            get
            {
                if (rows == null) { rows = new RowsCollection(Band, ParentRow); rows.Sync(); }
                return rows;
            }
        }
        internal RowsCollection LoadedRows { get { return rows; } }
    }

    public partial class ChildBandsCollection : IEnumerable<UltraGridChildBand>
    {
        private readonly List<UltraGridChildBand> list = new List<UltraGridChildBand>();

        internal ChildBandsCollection(UltraGridRow row)
        {
            UltraGridLayout layout = row.Band.Layout;
            if (layout == null || layout.ViewStyle == ViewStyle.SingleBand) return;
            foreach (UltraGridBand b in layout.Bands)
                if (b.ParentBand == row.Band && b.ChildProperty != null) list.Add(new UltraGridChildBand(row, b));
        }

        public int Count { get { return list.Count; } }
        public UltraGridChildBand this[int index] { get { return list[index]; } }
        public UltraGridChildBand this[string key] { get { return list.Find(c => c.Key == key); } }
        public UltraGridChildBand this[UltraGridBand band] { get { return list.Find(c => c.Band == band); } }
        public bool Exists(string key) { return this[key] != null; }

        public IEnumerator<UltraGridChildBand> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    /// <summary>The rows of one band under one parent row (or the grid's top rows), in display order.</summary>
    public partial class RowsCollection : IEnumerable<UltraGridRow>
    {
        private readonly List<UltraGridRow> list = new List<UltraGridRow>();
        private IList source;

        internal RowsCollection(UltraGridBand band, UltraGridRow parent) { Band = band; ParentRow = parent; }

        public UltraGridBand Band { get; private set; }
        public UltraGridRow ParentRow { get; private set; }
        public int Count { get { return list.Count; } }
        public UltraGridRow this[int index] { get { return list[index]; } }
        public object[] All { get { return list.ToArray(); } }
        public int IndexOf(UltraGridRow row) { return list.IndexOf(row); }
        public bool Contains(UltraGridRow row) { return list.Contains(row); }
        public int VisibleRowCount { get { return Visible().Count; } }
        public int FilteredInRowCount { get { return list.FindAll(r => !r.IsFilteredOut).Count; } }
        internal IList Source { get { return source; } }

        /// <summary>The row shown at the index; a shown filter row takes index 0.</summary>
        public UltraGridRow GetRowAtVisibleIndex(int index)
        {
            if (Band.Grid != null && Band.Grid.ShowsFilterRow(Band)) index--;
            List<UltraGridRow> v = Visible();
            return index >= 0 && index < v.Count ? v[index] : null;
        }
        internal List<UltraGridRow> Visible() { return list.FindAll(r => !r.Hidden && !r.IsFilteredOut); }

        public void ExpandAll(bool recursive) { foreach (UltraGridRow r in list.ToArray()) { if (recursive) r.ExpandAll(); else r.Expanded = true; } }
        public void CollapseAll(bool recursive) { foreach (UltraGridRow r in list.ToArray()) { if (recursive) r.CollapseAll(); else r.Expanded = false; } }

        public void Refresh(RefreshRow action)
        {
            UltraGrid grid = Band.Grid;
            if (grid == null) return;
            if (action == RefreshRow.ReloadData) grid.ReloadData();
            else { if (action == RefreshRow.FireInitializeRow) foreach (UltraGridRow r in list) grid.FireInitializeRow(r, true); grid.RowsChanged(); }
        }

        /// <summary>Reads the bound list again, keeping the row objects of list objects still there.</summary>
        internal void Sync()
        {
            UltraGrid grid = Band.Grid;
            source = grid == null ? null : grid.ListFor(Band, ParentRow);
            Dictionary<object, UltraGridRow> old = new Dictionary<object, UltraGridRow>(new RefComparer());
            foreach (UltraGridRow r in list) if (r.ListObject != null && !old.ContainsKey(Key(r.ListObject))) old[Key(r.ListObject)] = r;
            list.Clear();
            if (source != null)
            {
                for (int i = 0; i < source.Count; i++)
                {
                    object o = source[i];
                    UltraGridRow r;
                    if (o == null || !old.TryGetValue(Key(o), out r)) r = new UltraGridRow(Band, o, ParentRow);
                    r.ListObject = o;
                    r.ListIndex = i;
                    r.ParentCollection = this;
                    list.Add(r);
                }
            }
            Sort();
            foreach (UltraGridRow r in list.ToArray())
            {
                if (!r.Initialized) { r.Initialized = true; grid.FireInitializeRow(r, false); }
                foreach (UltraGridChildBand cb in r.ChildBands) if (cb.LoadedRows != null) cb.LoadedRows.Sync();
            }
        }

        /// <summary>Orders the rows by the band's sorted columns (stable, list order breaks ties).</summary>
        internal void Sort()
        {
            if (Band.SortedColumns.Count == 0) { list.Sort((a, b) => a.ListIndex.CompareTo(b.ListIndex)); return; }
            List<UltraGridColumn> cols = new List<UltraGridColumn>(Band.SortedColumns);
            list.Sort((a, b) =>
            {
                foreach (UltraGridColumn c in cols)
                {
                    int r = CompareValues(a.Cells[c].Value, b.Cells[c].Value);
                    if (r != 0) return c.SortIndicator == SortIndicator.Descending ? -r : r;
                }
                return a.ListIndex.CompareTo(b.ListIndex);
            });
        }

        internal static int CompareValues(object x, object y)
        {
            bool xn = x == null || x is DBNull, yn = y == null || y is DBNull;
            if (xn || yn) return xn == yn ? 0 : (xn ? -1 : 1);
            if (x.GetType() == y.GetType() && x is IComparable) return ((IComparable)x).CompareTo(y);
            return string.Compare(Convert.ToString(x, CultureInfo.CurrentCulture), Convert.ToString(y, CultureInfo.CurrentCulture), StringComparison.CurrentCultureIgnoreCase);
        }

        internal void RemoveRow(UltraGridRow row) { list.Remove(row); }

        private static object Key(object o) { DataRowView v = o as DataRowView; return v != null ? v.Row : o; }

        private sealed class RefComparer : IEqualityComparer<object>
        {
            bool IEqualityComparer<object>.Equals(object a, object b) { return ReferenceEquals(a, b); }
            int IEqualityComparer<object>.GetHashCode(object o) { return System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(o); }
        }

        public IEnumerator<UltraGridRow> GetEnumerator() { return ((IEnumerable<UltraGridRow>)list.ToArray()).GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.ToArray().GetEnumerator(); }
    }

    public partial class CellsCollection : IEnumerable<UltraGridCell>
    {
        private readonly Dictionary<UltraGridColumn, UltraGridCell> cells = new Dictionary<UltraGridColumn, UltraGridCell>();
        private readonly UltraGridRow row;

        internal CellsCollection(UltraGridRow row) { this.row = row; }

        public int Count { get { return row.Band.Columns.Count; } }
        public UltraGridCell this[int index] { get { return this[row.Band.Columns[index]]; } }
        public UltraGridCell this[string key] { get { return this[row.Band.Columns[key]]; } }
        public UltraGridCell this[UltraGridColumn column]
        {
            get
            {
                UltraGridCell c;
                if (!cells.TryGetValue(column, out c)) cells[column] = c = new UltraGridCell(row, column);
                return c;
            }
        }
        public bool Exists(string key) { return row.Band.Columns.Exists(key); }

        public IEnumerator<UltraGridCell> GetEnumerator() { foreach (UltraGridColumn c in row.Band.Columns) yield return this[c]; }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public partial class UltraGridCell
    {
        private object unboundValue;

        internal UltraGridCell(UltraGridRow row, UltraGridColumn column) { Row = row; Column = column; }

        public UltraGridRow Row { get; private set; }
        public UltraGridColumn Column { get; private set; }
        public UltraGridBand Band { get { return Row.Band; } }
        public Appearance Appearance { get; set; } = new Appearance();
        public Appearance ButtonAppearance { get; set; } = new Appearance();
        public Activation Activation { get; set; }
        public ColumnStyle Style { get { return style; } set { style = value; if (Grid != null) Grid.RowsChanged(); } }
        private ColumnStyle style;
        public Control EditorControl { get; set; }
        public IValueList ValueList { get { return valueList; } set { valueList = value; if (Grid != null) Grid.RowsChanged(); } }
        private IValueList valueList;
        public string ToolTipText { get; set; }
        public object Tag { get; set; }
        public bool DataChanged { get; internal set; }
        public object OriginalValue { get; internal set; }
        internal UltraGrid Grid { get { return Row.Grid; } }

        /// <summary>The value of the bound property of the row's object, or the cell's own value.</summary>
        public object Value
        {
            get
            {
                PropertyDescriptor pd = Column.PropertyDescriptor;
                if (pd == null || Row.ListObject == null) return unboundValue;
                try { return pd.GetValue(Row.ListObject); }
                catch (Exception) { return null; }
            }
            set { SetValue(value, true); }
        }

        /// <summary>Stores the value (converted to the column's type) and raises AfterCellUpdate.</summary>
        public bool SetValue(object value, bool storeInUndoStatck)
        {
            // The storeInUndoStatck argument is ignored, so nothing is recorded for undo, unlike
            // Infragistics, which puts the change on the grid's undo stack when that argument is
            // true; this stub also returns true every time.
            OriginalValue = Value;
            PropertyDescriptor pd = Column.PropertyDescriptor;
            if (pd == null || Row.ListObject == null) unboundValue = value;
            else pd.SetValue(Row.ListObject, Convert(value, pd.PropertyType, Row.ListObject is DataRowView));
            DataChanged = true;
            Row.DataChanged = true;
            if (Grid != null) Grid.CellValueSet(this);
            return true;
        }

        internal static object Convert(object value, Type type, bool dbNull)
        {
            Type t = System.Nullable.GetUnderlyingType(type) ?? type;
            if (value == null || value is DBNull || (value is string && (string)value == "" && t != typeof(string)))
                return dbNull ? (object)DBNull.Value : null;
            if (t.IsInstanceOfType(value) || t == typeof(object)) return value;
            if (t.IsEnum) return value is string ? Enum.Parse(t, (string)value) : Enum.ToObject(t, value);
            return System.Convert.ChangeType(value, t, CultureInfo.CurrentCulture);
        }

        /// <summary>The shown text: the edited text while editing, else the formatted value.</summary>
        public string Text
        {
            get
            {
                if (Grid != null)
                {
                    string edit = Grid.EditText(this);
                    if (edit != null) return edit;
                }
                return FormatValue(Value);
            }
        }

        internal string FormatValue(object v)
        {
            if (v == null || v is DBNull) return Column.NullText ?? "";
            IValueList vl = ValueList ?? Column.ValueList;
            if (vl != null) return vl.GetText(v);
            IFormattable f = v as IFormattable;
            if (f != null && !string.IsNullOrEmpty(Column.Format)) return f.ToString(Column.Format, Column.FormatInfo ?? CultureInfo.CurrentCulture);
            return System.Convert.ToString(v, CultureInfo.CurrentCulture);
        }

        public bool Selected
        {
            get { return Grid != null && Grid.Selected.Cells.Contains(this); }
            set { if (Grid == null || value == Selected) return; if (value) Grid.Selected.Cells.Add(this); else Grid.Selected.Cells.Remove(this); }
        }
        public bool Activated
        {
            get { return Grid != null && Grid.ActiveCell == this; }
            set { if (Grid != null && value) Grid.ActiveCell = this; }
        }
        public bool Activate() { if (Grid == null) return false; Grid.ActiveCell = this; return true; }
        public bool IsActiveCell { get { return Activated; } }

        /// <summary>Drops the pending edit of the cell, keeping its stored value.</summary>
        public void CancelUpdate() { if (Grid != null && IsInEditMode) Grid.PerformAction(UltraGridAction.UndoCell); }
        public bool IsInEditMode { get { return Grid != null && Grid.ActiveCell == this && Grid.IsInEditMode; } }
        /// <summary>
        /// Always false in this stub, since it has no filter row; in Infragistics this is true for
        /// the cells of a filter row.
        /// </summary>
        public bool IsFilterRowCell { get { return false; } }

        /// <summary>The editor the cell shows its value with: a check editor for yes/no columns.</summary>
        public object EditorResolved
        {
            get
            {
                // Gives null for any column that is not a check column and a new CheckEditor on
                // each read otherwise, while Infragistics always resolves some editor for a cell.
                if (!UltraGrid.IsCheckColumn(Column)) return null;
                string t = Text;
                bool on = string.Equals(t, "True", StringComparison.OrdinalIgnoreCase);
                return new CheckEditor { CheckState = on ? CheckState.Checked : CheckState.Unchecked };
            }
        }
    }

    public partial class Selected
    {
        internal Selected(UltraGrid grid) { Rows = new SelectedRowsCollection(grid); Cells = new SelectedCellsCollection(grid); Columns = new SelectedColsCollection(); }
        public SelectedRowsCollection Rows { get; private set; }
        public SelectedCellsCollection Cells { get; private set; }
        public SelectedColsCollection Columns { get; private set; }
    }

    /// <summary>Selected items of one kind; every change redraws the grid and raises AfterSelectChange.</summary>
    public abstract partial class SelectedItems<T> : IEnumerable<T> where T : class
    {
        internal readonly List<T> list = new List<T>();
        internal UltraGrid grid;

        public int Count { get { return list.Count; } }
        public T this[int index] { get { return list[index]; } }
        public object[] All { get { return list.ToArray(); } }
        public bool Contains(T item) { return list.Contains(item); }
        public int IndexOf(T item) { return list.IndexOf(item); }

        public void Add(T item) { if (item != null && !list.Contains(item)) { list.Add(item); Notify(); } }
        public void AddRange(T[] items) { foreach (T i in items) if (!list.Contains(i)) list.Add(i); Notify(); }
        public void Remove(T item) { if (list.Remove(item)) Notify(); }
        public void Clear() { if (list.Count == 0) return; list.Clear(); Notify(); }

        internal void SetAll(IEnumerable<T> items) { list.Clear(); list.AddRange(items); }
        internal abstract void Notify();

        public IEnumerator<T> GetEnumerator() { return ((IEnumerable<T>)list.ToArray()).GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.ToArray().GetEnumerator(); }
    }

    public partial class SelectedRowsCollection : SelectedItems<UltraGridRow>
    {
        internal SelectedRowsCollection(UltraGrid grid) { this.grid = grid; }
        internal override void Notify() { grid.SelectionSet(typeof(UltraGridRow)); }
    }

    public partial class SelectedCellsCollection : SelectedItems<UltraGridCell>
    {
        internal SelectedCellsCollection(UltraGrid grid) { this.grid = grid; }
        internal override void Notify() { grid.SelectionSet(typeof(UltraGridCell)); }
    }

    public partial class SelectedColsCollection : List<ColumnHeader> { }
}
