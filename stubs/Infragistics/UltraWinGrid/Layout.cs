// Stand-in for Infragistics UltraWinGrid layout: the grid's layout, bands, columns, headers and overrides.
// Values that change what the grid shows (hidden, caption, position, width, format, sort) redraw it.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Xml;

namespace Infragistics.Win.UltraWinGrid
{
    public partial class UltraGridLayout
    {
        private readonly BandsCollection bands;

        public UltraGridLayout() { bands = new BandsCollection(this); Override = new UltraGridOverride(); GroupByBox = new GroupByBox(); }
        internal UltraGridLayout(UltraGrid grid) : this() { Grid = grid; }

        public UltraGrid Grid { get; internal set; }
        public BandsCollection Bands { get { return bands; } }
        public BandsCollection BandsSerializer { get { return bands; } }
        public UltraGridOverride Override { get; private set; }
        public GroupByBox GroupByBox { get; private set; }
        public Appearance Appearance { get; set; } = new Appearance();
        public ScrollBounds ScrollBounds { get; set; }
        public ScrollStyle ScrollStyle { get; set; }
        public ViewStyle ViewStyle { get { return viewStyle; } set { viewStyle = value; Changed(); } }
        private ViewStyle viewStyle = ViewStyle.MultiBand;
        public ViewStyleBand ViewStyleBand { get; set; }
        public AutoFitStyle AutoFitStyle { get { return autoFit; } set { autoFit = value; Changed(); } }
        private AutoFitStyle autoFit;
        public DefaultableBoolean CaptionVisible { get; set; }
        public UIElementBorderStyle BorderStyle { get; set; }
        public int MaxColScrollRegions { get; set; }
        public int MaxRowScrollRegions { get; set; }
        public int InterBandSpacing { get; set; }
        public DefaultableBoolean ColumnChooserEnabled { get; set; }
        public TabNavigation TabNavigation { get; set; }
        public bool UseFixedHeaders { get; set; }
        public ColScrollRegionsCollection ColScrollRegions { get; } = new ColScrollRegionsCollection();
        public ValueListsCollection ValueLists { get; } = new ValueListsCollection();

        internal void Changed() { if (Grid != null) Grid.LayoutChanged(); }

        public void PerformAutoResizeColumns(bool sizeHiddenColumns, PerformAutoSizeType type)
        {
            foreach (UltraGridBand b in bands) b.PerformAutoResizeColumns(sizeHiddenColumns, type);
        }

        /// <summary>Writes the bands' column settings (position, width, hidden, caption, sort) as XML.</summary>
        public void SaveAsXml(string fileName) { SaveAsXml(fileName, PropertyCategories.All); }
        public void SaveAsXml(string fileName, PropertyCategories categories) { using (Stream s = File.Create(fileName)) SaveAsXml(s, categories); }
        public void SaveAsXml(Stream stream) { SaveAsXml(stream, PropertyCategories.All); }
        /// <summary>
        /// The categories argument is ignored in this stub, so every column's key, caption, visible
        /// position, width, hidden flag and sort indicator is written whatever is asked.
        /// Infragistics saves only the property categories passed in.
        /// </summary>
        public void SaveAsXml(Stream stream, PropertyCategories categories)
        {
            XmlDocument doc = new XmlDocument();
            XmlElement root = doc.CreateElement("Layout");
            doc.AppendChild(root);
            foreach (UltraGridBand band in bands)
            {
                XmlElement b = doc.CreateElement("Band");
                b.SetAttribute("Key", band.Key);
                root.AppendChild(b);
                foreach (UltraGridColumn col in band.Columns)
                {
                    XmlElement c = doc.CreateElement("Column");
                    c.SetAttribute("Key", col.Key);
                    c.SetAttribute("Caption", col.Header.Caption);
                    c.SetAttribute("VisiblePosition", col.Header.VisiblePosition.ToString());
                    c.SetAttribute("Width", col.Width.ToString());
                    c.SetAttribute("Hidden", col.Hidden.ToString());
                    c.SetAttribute("SortIndicator", col.SortIndicator.ToString());
                    b.AppendChild(c);
                }
            }
            doc.Save(stream);
        }

        /// <summary>Reads settings written by SaveAsXml back onto the columns of the same keys.</summary>
        public void LoadFromXml(string fileName) { LoadFromXml(fileName, PropertyCategories.All); }
        public void LoadFromXml(string fileName, PropertyCategories categories) { using (Stream s = File.OpenRead(fileName)) LoadFromXml(s, categories); }
        public void LoadFromXml(Stream stream) { LoadFromXml(stream, PropertyCategories.All); }
        /// <summary>
        /// The categories argument is ignored in this stub, so every saved column setting is
        /// applied whatever is asked. Infragistics restores only the property categories passed in.
        /// </summary>
        public void LoadFromXml(Stream stream, PropertyCategories categories)
        {
            XmlDocument doc = new XmlDocument();
            doc.Load(stream);
            foreach (XmlElement b in doc.DocumentElement.SelectNodes("Band"))
            {
                UltraGridBand band = bands.Exists(b.GetAttribute("Key")) ? bands[b.GetAttribute("Key")] : null;
                if (band == null) { band = new UltraGridBand(b.GetAttribute("Key"), -1); bands.Add(band); }
                foreach (XmlElement c in b.SelectNodes("Column"))
                {
                    string key = c.GetAttribute("Key");
                    UltraGridColumn col = band.Columns.Exists(key) ? band.Columns[key] : band.Columns.Add(key);
                    col.Header.Caption = c.GetAttribute("Caption");
                    col.Header.VisiblePosition = int.Parse(c.GetAttribute("VisiblePosition"));
                    col.Width = int.Parse(c.GetAttribute("Width"));
                    col.Hidden = bool.Parse(c.GetAttribute("Hidden"));
                    col.SortIndicator = (SortIndicator)Enum.Parse(typeof(SortIndicator), c.GetAttribute("SortIndicator"));
                }
            }
            Changed();
        }
    }

    public partial class GroupByBox
    {
        public Appearance Appearance { get; set; } = new Appearance();
        public Appearance BandLabelAppearance { get; set; } = new Appearance();
        public Appearance PromptAppearance { get; set; } = new Appearance();
        public UIElementBorderStyle BorderStyle { get; set; }
        public bool Hidden { get; set; }
        public string Prompt { get; set; }
    }

    public partial class ColScrollRegion
    {
        public ColScrollRegion() { }
        public ColScrollRegion(int width) { Width = width; }
        public int Position { get; set; }
        public int Width { get; set; }
    }

    public partial class ColScrollRegionsCollection : List<ColScrollRegion>
    {
        public ColScrollRegionsCollection() { }
    }

    public partial class ValueListsCollection : List<ValueList>
    {
        public ValueList Add(string key) { ValueList v = new ValueList { Key = key }; Add(v); return v; }
        public ValueList this[string key] { get { return Find(v => v.Key == key); } }
        public bool Exists(string key) { return this[key] != null; }
    }

    /// <summary>Behaviour and look settings of a band or the whole layout; Default values defer to the layout.</summary>
    public partial class UltraGridOverride
    {
        public Appearance ActiveCellAppearance { get; set; } = new Appearance();
        public Appearance ActiveRowAppearance { get; set; } = new Appearance();
        public Appearance CardAreaAppearance { get; set; } = new Appearance();
        public Appearance CellAppearance { get; set; } = new Appearance();
        public Appearance DataErrorCellAppearance { get; set; } = new Appearance();
        public Appearance GroupByRowAppearance { get; set; } = new Appearance();
        public Appearance HeaderAppearance { get; set; } = new Appearance();
        public Appearance RowAppearance { get; set; } = new Appearance();
        public Appearance RowAlternateAppearance { get; set; } = new Appearance();
        public Appearance RowSelectorAppearance { get; set; } = new Appearance();
        public Appearance SelectedRowAppearance { get; set; } = new Appearance();
        public Appearance TemplateAddRowAppearance { get; set; } = new Appearance();
        public DefaultableBoolean AllowDelete { get; set; }
        public DefaultableBoolean AllowUpdate { get; set; }
        public DefaultableBoolean AllowRowFiltering { get; set; }
        public DefaultableBoolean AllowGroupBy { get; set; }
        public DefaultableBoolean RowSelectors { get; set; }
        public AllowAddNew AllowAddNew { get; set; }
        public AllowColMoving AllowColMoving { get; set; }
        public AllowColSwapping AllowColSwapping { get; set; }
        public UIElementBorderStyle BorderStyleCell { get; set; }
        public UIElementBorderStyle BorderStyleRow { get; set; }
        public UIElementBorderStyle BorderStyleHeader { get; set; }
        public CellClickAction CellClickAction { get; set; }
        public int CellPadding { get; set; }
        public int DefaultRowHeight { get; set; }
        public HeaderClickAction HeaderClickAction { get; set; }
        public HeaderStyle HeaderStyle { get; set; }
        public HeaderPlacement HeaderPlacement { get; set; }
        public RowSelectorHeaderStyle RowSelectorHeaderStyle { get; set; }
        public RowSizing RowSizing { get; set; }
        public SelectType SelectTypeRow { get; set; }
        public SelectType SelectTypeCell { get; set; }
        public SelectType SelectTypeCol { get; set; }
        public SupportDataErrorInfo SupportDataErrorInfo { get; set; }
        public FilterUIType FilterUIType { get; set; }
        public FilterOperandStyle FilterOperandStyle { get; set; }
        public FilterOperatorDefaultValue FilterOperatorDefaultValue { get; set; }
        public FilterClearButtonLocation FilterClearButtonLocation { get; set; }
        public ColumnSizingArea ColumnSizingArea { get; set; }
        public ColumnAutoSizeMode ColumnAutoSizeMode { get; set; }
        public AllowMultiCellOperation AllowMultiCellOperation { get; set; }
        public HeaderCheckBoxVisibility HeaderCheckBoxVisibility { get; set; }
        public HeaderCheckBoxSynchronization HeaderCheckBoxSynchronization { get; set; }
        public HeaderCheckBoxAlignment HeaderCheckBoxAlignment { get; set; }
        public RowLayoutSizing AllowRowLayoutCellSizing { get; set; }
        public DefaultableBoolean CellMultiLine { get; set; }
        public AllowMultiCellOperation AllowMultiCellOperations { get; set; }
        public DefaultableBoolean WrapHeaderText { get; set; }
    }

    public partial class BandsCollection : IEnumerable<UltraGridBand>
    {
        private readonly List<UltraGridBand> list = new List<UltraGridBand>();
        private readonly UltraGridLayout layout;

        internal BandsCollection(UltraGridLayout layout) { this.layout = layout; }

        public int Count { get { return list.Count; } }
        public UltraGridBand this[int index] { get { EnsureBand0(index); return list[index]; } }
        public UltraGridBand this[string key] { get { return list.Find(b => string.Equals(b.Key, key, StringComparison.OrdinalIgnoreCase)); } }
        public bool Exists(string key) { return this[key] != null; }

        /// <summary>Adds a band (as the designer does); its index is its place in the list.</summary>
        public void Add(UltraGridBand band) { band.Layout = layout; list.Add(band); }
        public void Clear() { list.Clear(); }
        internal void Insert(int index, UltraGridBand band) { band.Layout = layout; list.Insert(index, band); }
        internal int IndexOf(UltraGridBand band) { return list.IndexOf(band); }

        // Band 0 exists from the start, so layout code may run before any data is bound.
        private void EnsureBand0(int index) { if (index == 0 && list.Count == 0) Add(new UltraGridBand("Band 0", -1)); }

        public IEnumerator<UltraGridBand> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    public partial class UltraGridBand
    {
        public UltraGridBand(string key, int parentColumnIndex)
        {
            Key = key;
            Columns = new ColumnsCollection(this);
            SortedColumns = new SortedColumnsCollection(this);
            ColumnFilters = new ColumnFiltersCollection(this);
            Override = new UltraGridOverride();
        }

        public string Key { get; set; }
        public UltraGridLayout Layout { get; internal set; }
        public int Index { get { return Layout == null ? 0 : Layout.Bands.IndexOf(this); } }
        public ColumnsCollection Columns { get; private set; }
        public UltraGridOverride Override { get; private set; }
        public SortedColumnsCollection SortedColumns { get; private set; }
        public ColumnFiltersCollection ColumnFilters { get; private set; }
        public UltraGridBand ParentBand { get; internal set; }
        public bool Hidden { get { return hidden; } set { hidden = value; Changed(); } }
        private bool hidden;
        public bool ColHeadersVisible { get; set; } = true;
        public RowLayoutStyle RowLayoutStyle { get; set; }
        public CardSettings CardSettings { get; } = new CardSettings();
        public object Tag { get; set; }

        /// <summary>The property of the parent rows' objects that yields this band's rows.</summary>
        internal PropertyDescriptor ChildProperty { get; set; }

        internal UltraGrid Grid { get { return Layout == null ? null : Layout.Grid; } }
        internal void Changed() { if (Layout != null) Layout.Changed(); }

        /// <summary>The setting of this band's override, else of the layout's.</summary>
        internal T Resolve<T>(Func<UltraGridOverride, T> get)
        {
            T own = get(Override);
            if (!EqualityComparer<T>.Default.Equals(own, default(T)) || Layout == null) return own;
            return get(Layout.Override);
        }

        /// <summary>The columns in display order (by Header.VisiblePosition).</summary>
        internal List<UltraGridColumn> OrderedColumns(bool visibleOnly)
        {
            List<UltraGridColumn> cols = new List<UltraGridColumn>();
            foreach (UltraGridColumn c in Columns) if (!visibleOnly || !c.Hidden) cols.Add(c);
            cols.Sort((a, b) => a.Header.VisiblePosition != b.Header.VisiblePosition ? a.Header.VisiblePosition.CompareTo(b.Header.VisiblePosition) : a.Index.CompareTo(b.Index));
            return cols;
        }

        /// <summary>Adds a row to the bound list of the grid's top rows and returns it.</summary>
        public UltraGridRow AddNew()
        {
            UltraGrid grid = Grid;
            if (grid == null) throw new InvalidOperationException("The band belongs to no grid.");
            return grid.AddNewRow(this);
        }

        /// <summary>Every row of this band in the grid, under all parent rows.</summary>
        public IEnumerable GetRowEnumerator(GridRowType rowType)
        {
            // The rowType argument is ignored in this stub: every row whose Band is this band is
            // gathered, searching the grid's top rows and then the child bands of rows from other
            // bands. Infragistics returns only rows of the requested row type.
            List<UltraGridRow> result = new List<UltraGridRow>();
            if (Grid != null) Collect(Grid.Rows, result);
            return result;
        }

        private void Collect(RowsCollection rows, List<UltraGridRow> result)
        {
            foreach (UltraGridRow r in rows)
            {
                if (r.Band == this) { result.Add(r); continue; }
                foreach (UltraGridChildBand cb in r.ChildBands) Collect(cb.Rows, result);
            }
        }

        public void PerformAutoResizeColumns(bool sizeHiddenColumns, PerformAutoSizeType type)
        {
            foreach (UltraGridColumn c in Columns) if (sizeHiddenColumns || !c.Hidden) c.PerformAutoResize(type);
        }
    }

    public partial class CardSettings
    {
        public bool AutoFit { get; set; }
        public bool ShowCaption { get; set; }
        public string CaptionField { get; set; }
        public int MaxCardAreaCols { get; set; }
        public int Width { get; set; }
    }

    public partial class ColumnsCollection : IEnumerable<UltraGridColumn>
    {
        private readonly List<UltraGridColumn> list = new List<UltraGridColumn>();

        internal ColumnsCollection(UltraGridBand band) { Band = band; }

        public UltraGridBand Band { get; private set; }
        public int Count { get { return list.Count; } }
        public UltraGridColumn this[int index] { get { return list[index]; } }
        public UltraGridColumn this[string key]
        {
            get
            {
                UltraGridColumn c = Find(key);
                if (c == null) throw new ArgumentException("Key not found: " + key, "key");
                return c;
            }
        }
        public bool Exists(string key) { return Find(key) != null; }
        public int IndexOf(UltraGridColumn column) { return list.IndexOf(column); }
        public int IndexOf(string key) { return list.IndexOf(Find(key)); }
        public UltraGridColumn[] All { get { return list.ToArray(); } }

        internal UltraGridColumn Find(string key)
        {
            return list.Find(c => c.Key == key) ?? list.Find(c => string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>Adds an unbound column placed after the others.</summary>
        public UltraGridColumn Add(string key) { return Add(key, key); }
        public UltraGridColumn Add(string key, string caption)
        {
            UltraGridColumn c = new UltraGridColumn(key);
            c.Header.Caption = caption;
            Append(c);
            return c;
        }
        public void AddRange(object[] columns) { foreach (object o in columns) { ((UltraGridColumn)o).Declared = !((UltraGridColumn)o).DesignUnbound; Append((UltraGridColumn)o); } }
        public void Remove(UltraGridColumn column) { list.Remove(column); Band.Changed(); }
        public void Remove(string key) { Remove(Find(key)); }
        public void ClearUnbound() { list.RemoveAll(c => !c.IsBound); Band.Changed(); }

        internal void Append(UltraGridColumn c)
        {
            if (c.Header.VisiblePosition < 0)
            {
                int max = -1;
                foreach (UltraGridColumn o in list) max = Math.Max(max, o.Header.VisiblePosition);
                c.Header.VisiblePosition = max + 1;
            }
            c.Band = Band;
            list.Add(c);
            Band.Changed();
        }
        internal void RemoveInternal(UltraGridColumn c) { list.Remove(c); }

        /// <summary>Puts the bound columns first, in the source's order (new ones placed after the others), then the unbound.</summary>
        internal void Rebind(List<UltraGridColumn> bound)
        {
            foreach (UltraGridColumn c in bound) if (!list.Contains(c)) Append(c);
            list.RemoveAll(bound.Contains);
            list.InsertRange(0, bound);
        }

        public IEnumerator<UltraGridColumn> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    public partial class UltraGridColumn
    {
        private bool hidden;
        private int width = 100;
        private string format;
        private ColumnStyle style;
        private IValueList valueList;
        private SortIndicator sortIndicator;

        public UltraGridColumn(string key) { Key = key; Header = new ColumnHeader(this); }
        public UltraGridColumn(string key, int visiblePosition) : this(key) { Header.VisiblePosition = visiblePosition; DesignUnbound = true; }
        public UltraGridColumn(string key, int visiblePosition, int? valueList, int sortIndex, SortIndicator sortIndicator, bool hidden) : this(key)
        {
            if (visiblePosition >= 0) Header.VisiblePosition = visiblePosition;
            this.sortIndicator = sortIndicator;
            this.hidden = hidden;
        }

        public string Key { get; set; }
        public UltraGridBand Band { get; internal set; }
        public int Index { get { return Band == null ? -1 : Band.Columns.IndexOf(this); } }
        public ColumnHeader Header { get; private set; }
        public bool Hidden { get { return hidden; } set { hidden = value; Changed(); } }
        public int Width { get { return width; } set { width = value; Changed(); } }
        internal void SetWidthOnly(int value) { width = value; }
        public int MinWidth { get; set; }
        public int MaxWidth { get; set; }
        public string Format { get { return format; } set { format = value; Changed(); } }
        public IFormatProvider FormatInfo { get; set; }
        public ColumnStyle Style { get { return style; } set { style = value; Changed(); } }
        public IValueList ValueList { get { return valueList; } set { valueList = value; Changed(); } }
        public Type DataType { get; set; } = typeof(string);
        public Activation CellActivation { get; set; }
        public CellClickAction CellClickAction { get; set; }
        public Appearance CellAppearance { get; set; } = new Appearance();
        public Appearance CellButtonAppearance { get; set; } = new Appearance();
        public ButtonDisplayStyle ButtonDisplayStyle { get; set; }
        public CellDisplayStyle CellDisplayStyle { get; set; }
        public DefaultableBoolean CellMultiLine { get; set; }
        public DefaultableBoolean AllowRowFiltering { get; set; }
        public DefaultableBoolean SupportDataErrorInfo { get; set; }
        public string NullText { get; set; }
        public string MaskInput { get; set; }
        public Nullable Nullable { get; set; }
        public object MinValue { get; set; }
        public object MaxValue { get; set; }
        public object DefaultCellValue { get; set; }
        public int MaxLength { get; set; }
        public object Tag { get; set; }
        public AutoCompleteMode AutoCompleteMode { get; set; }
        public FilterOperandStyle FilterOperandStyle { get; set; }
        public FilterOperatorDefaultValue FilterOperatorDefaultValue { get; set; }
        public ExcludeFromColumnChooser ExcludeFromColumnChooser { get; set; }
        public ColumnAutoSizeMode AutoSizeMode { get; set; }
        public DefaultableBoolean AutoSizeEdit { get; set; }
        public DefaultableBoolean AllowGroupBy { get; set; }
        public System.Windows.Forms.Control EditorControl { get; set; }
        public EmbeddableEditorBase Editor { get; set; }
        public Infragistics.Win.UltraWinMaskedEdit.MaskMode MaskDisplayMode { get; set; }
        public char PromptChar { get; set; }
        public int RowLayoutColumnInfoOriginX { get; set; }
        public bool IsBound { get { return PropertyDescriptor != null; } }

        /// <summary>The sort of the band's rows by this column; setting it re-sorts them.</summary>
        public SortIndicator SortIndicator
        {
            get { return sortIndicator; }
            set
            {
                sortIndicator = value;
                if (Band == null) return;
                Band.SortedColumns.RemoveInternal(this);
                if (value == SortIndicator.Ascending || value == SortIndicator.Descending) Band.SortedColumns.AddInternal(this);
                Band.Changed();
            }
        }

        internal void SetSortIndicatorOnly(SortIndicator value) { sortIndicator = value; }

        internal PropertyDescriptor PropertyDescriptor { get; set; }
        internal bool AutoCreated { get; set; }
        /// <summary>Declared by the designer as a column of the data source (the designer's unbound columns take an index).</summary>
        internal bool Declared { get; set; }
        internal bool DesignUnbound { get; private set; }

        internal void Changed() { if (Band != null) Band.Changed(); }

        /// <summary>Sizes the column to its widest caption or shown value.</summary>
        public void PerformAutoResize() { PerformAutoResize(PerformAutoSizeType.VisibleRows); }
        /// <summary>
        /// The type argument is ignored in this stub: the work goes to the grid's AutoSizeColumn
        /// whichever rows are asked for. Infragistics uses the type to choose which rows are
        /// measured. With no band, or a band outside any grid, nothing happens.
        /// </summary>
        public void PerformAutoResize(PerformAutoSizeType type)
        {
            UltraGrid grid = Band == null ? null : Band.Grid;
            if (grid != null) grid.AutoSizeColumn(this);
        }
    }

    public partial class ColumnHeader
    {
        private string caption;
        private int visiblePosition = -1;

        internal ColumnHeader(UltraGridColumn column) { Column = column; }

        public UltraGridColumn Column { get; private set; }
        public UltraGridBand Band { get { return Column.Band; } }
        public string Caption { get { return caption ?? Column.Key; } set { caption = value; Column.Changed(); } }
        public int VisiblePosition { get { return visiblePosition; } set { visiblePosition = value; Column.Changed(); } }
        public Appearance Appearance { get; set; } = new Appearance();
        public string ToolTipText { get; set; }
        public bool Fixed { get; set; }
        public bool Selected { get; set; }
        public HeaderCheckBoxVisibility CheckBoxVisibility { get; set; }
        public HeaderCheckBoxSynchronization CheckBoxSynchronization { get; set; }
        public HeaderCheckBoxAlignment CheckBoxAlignment { get; set; }
    }

    public partial class SortedColumnsCollection : IEnumerable<UltraGridColumn>
    {
        private readonly List<UltraGridColumn> list = new List<UltraGridColumn>();
        private readonly UltraGridBand band;

        internal SortedColumnsCollection(UltraGridBand band) { this.band = band; }

        public int Count { get { return list.Count; } }
        public UltraGridColumn this[int index] { get { return list[index]; } }

        public int Add(UltraGridColumn column, bool descending) { return Add(column, descending, false); }
        public int Add(string key, bool descending) { return Add(band.Columns[key], descending, false); }
        /// <summary>
        /// The groupBy argument is ignored in this stub, so the column is only sorted and no
        /// group-by rows come of it, unlike Infragistics, where true also groups the band's rows by
        /// the column. A column already in the list moves to the end, so the returned index is
        /// always the last one.
        /// </summary>
        public int Add(UltraGridColumn column, bool descending, bool groupBy)
        {
            column.SetSortIndicatorOnly(descending ? SortIndicator.Descending : SortIndicator.Ascending);
            RemoveInternal(column);
            AddInternal(column);
            band.Changed();
            return list.Count - 1;
        }
        public void Clear()
        {
            foreach (UltraGridColumn c in list) c.SetSortIndicatorOnly(SortIndicator.None);
            list.Clear();
            band.Changed();
        }
        public void Remove(UltraGridColumn column) { column.SetSortIndicatorOnly(SortIndicator.None); RemoveInternal(column); band.Changed(); }

        internal void AddInternal(UltraGridColumn c) { list.Add(c); }
        internal void RemoveInternal(UltraGridColumn c) { list.Remove(c); }

        public IEnumerator<UltraGridColumn> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }
}
