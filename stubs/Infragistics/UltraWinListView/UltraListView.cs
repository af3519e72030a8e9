// Stand-in for Infragistics.Win.UltraWinListView.UltraListView: a list view (details, list, icons) on a
// Windows Forms ListView; items carry a key, a value and sub-item values, selection and check states are
// kept in both directions, and ItemSelectionChanged, ItemDoubleClick and ItemCheckStateChanged are raised.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinListView
{
    public enum UltraListViewStyle { Details, List, Icons, Tiles, Thumbnails }
    public enum SelectionType { Default, None, Single, Extended, Multi }
    public enum AutoFitColumns { Default, None, ResizeAllColumns, AllItemsAndHeader }
    public enum CheckBoxStyle { None, CheckBox, RadioButton }
    public enum LassoSelectMode { Default, None, LeftMouseButton }

    public partial class UltraListViewSubItemColumn
    {
        public UltraListViewSubItemColumn() { }
        public UltraListViewSubItemColumn(string key) { Key = key; }
        public string Key { get; set; }
        private string text;
        private int width = 100;
        public string Text { get { return text; } set { text = value; ListView?.RebuildColumns(); } }
        public int Width { get { return width; } set { width = value; ListView?.RebuildColumns(); } }
        /// <summary>
        /// DataType, AllowSorting, AllowMoving and VisibleInDetailsView are only stored in this
        /// stub. RebuildColumns adds every sub-item column to the details view whatever these say,
        /// whereas Infragistics honours them.
        /// </summary>
        public Type DataType { get; set; }
        public DefaultableBoolean AllowSorting { get; set; }
        public DefaultableBoolean AllowMoving { get; set; }
        public DefaultableBoolean VisibleInDetailsView { get; set; }
        internal UltraListView ListView;
        public int Index { get { return ListView == null ? -1 : ListView.SubItemColumns.IndexOf(this); } }
    }

    public partial class UltraListViewMainColumn : UltraListViewSubItemColumn { }

    public partial class UltraListViewSubItemColumnsCollection : List<UltraListViewSubItemColumn>
    {
        private readonly UltraListView owner;
        internal UltraListViewSubItemColumnsCollection(UltraListView owner) { this.owner = owner; }
        public new void Add(UltraListViewSubItemColumn c) { c.ListView = owner; base.Add(c); owner.RebuildColumns(); }
        public UltraListViewSubItemColumn Add(string key) { UltraListViewSubItemColumn c = new UltraListViewSubItemColumn(key); Add(c); return c; }
        public new void AddRange(IEnumerable<UltraListViewSubItemColumn> cols) { foreach (UltraListViewSubItemColumn c in cols) { c.ListView = owner; base.Add(c); } owner.RebuildColumns(); }
        public UltraListViewSubItemColumn this[string key] { get { return Find(c => c.Key == key); } }
        public bool Exists(string key) { return this[key] != null; }
        public new void Clear() { base.Clear(); owner.RebuildColumns(); }
    }

    public partial class UltraListViewSubItem
    {
        private readonly UltraListViewItem item;
        private readonly int index;
        internal UltraListViewSubItem(UltraListViewItem item, int index) { this.item = item; this.index = index; }
        public object Value { get { return item.GetSubValue(index); } set { item.SetSubValue(index, value); } }
        public string Text { get { object v = Value; return v == null ? "" : v.ToString(); } }
        public UltraListViewSubItemColumn Column { get { UltraListView lv = item.Control; return lv != null && index < lv.SubItemColumns.Count ? lv.SubItemColumns[index] : null; } }
    }

    public partial class UltraListViewSubItemsCollection : IEnumerable<UltraListViewSubItem>
    {
        private readonly UltraListViewItem item;
        internal UltraListViewSubItemsCollection(UltraListViewItem item) { this.item = item; }
        public int Count { get { UltraListView lv = item.Control; return Math.Max(item.Values.Count, lv == null ? 0 : lv.SubItemColumns.Count); } }
        public UltraListViewSubItem this[int index] { get { return new UltraListViewSubItem(item, index); } }
        public UltraListViewSubItem this[string columnKey]
        {
            get
            {
                UltraListView lv = item.Control;
                int i = lv == null ? -1 : lv.SubItemColumns.FindIndex(c => c.Key == columnKey);
                if (i < 0) throw new KeyNotFoundException("No sub-item column " + columnKey);
                return this[i];
            }
        }
        public IEnumerator<UltraListViewSubItem> GetEnumerator() { for (int i = 0; i < Count; i++) yield return this[i]; }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public partial class UltraListViewItem
    {
        private object value;
        private CheckState checkState;
        internal readonly List<object> Values = new List<object>();
        internal readonly ListViewItem Inner = new ListViewItem();

        public UltraListViewItem() : this(null, null) { }
        public UltraListViewItem(string key) : this(null, null) { Key = key; }
        public UltraListViewItem(object value, object[] subItemValues)
        {
            Inner.Tag = this;
            this.value = value;
            if (subItemValues != null) Values.AddRange(subItemValues);
            SubItems = new UltraListViewSubItemsCollection(this);
            Refresh();
        }

        public string Key { get; set; }
        public object Tag { get; set; }
        public AppearanceBase Appearance { get; set; } = new Appearance();
        public UltraListViewSubItemsCollection SubItems { get; private set; }
        public UltraListView Control { get; internal set; }
        public bool Enabled { get; set; } = true;
        public object Value { get { return value; } set { this.value = value; Refresh(); } }
        public string Text { get { return value == null ? "" : value.ToString(); } }
        public int Index { get { return Control == null ? -1 : Control.Items.IndexOf(this); } }
        public bool IsSelected { get { return Inner.Selected; } }

        public CheckState CheckState
        {
            get { return checkState; }
            set
            {
                if (checkState == value) return;
                checkState = value;
                Control?.SetChecked(this, value == CheckState.Checked);
            }
        }

        // The element of the item in the list, for drag images and hit tests.
        public UltraListViewItemUIElement UIElement
        {
            get
            {
                Rectangle r = Control != null && Inner.ListView != null ? Inner.Bounds : Rectangle.Empty;
                UltraListViewItemUIElement e = new UltraListViewItemUIElement(this, r);
                // In this stub the image and text-area child elements both get the whole item
                // rectangle. Infragistics gives each its own area inside the item, so a hit test
                // here cannot tell the picture from the text.
                new UltraListViewImageUIElement(e, r);
                new UltraListViewMainItemTextAreaUIElement(e, r);
                return e;
            }
        }

        public void Activate() { if (Control != null) { Inner.Focused = true; Inner.EnsureVisible(); } }

        internal object GetSubValue(int i) { return i < Values.Count ? Values[i] : null; }
        internal void SetSubValue(int i, object v) { while (Values.Count <= i) Values.Add(null); Values[i] = v; Refresh(); }

        // Copies text, sub-item texts, colours and picture to the Windows Forms item.
        internal void Refresh()
        {
            Inner.Text = Text;
            Inner.Name = Key;
            int n = Control == null ? Values.Count : Control.SubItemColumns.Count;
            while (Inner.SubItems.Count > 1) Inner.SubItems.RemoveAt(1);
            for (int i = 0; i < n; i++) { object v = GetSubValue(i); Inner.SubItems.Add(v == null ? "" : v.ToString()); }
            if (!Appearance.ForeColor.IsEmpty) Inner.ForeColor = Appearance.ForeColor;
            if (!Appearance.BackColor.IsEmpty) Inner.BackColor = Appearance.BackColor;
            Control?.SetImage(this, Appearance.Image as Image);
        }
    }

    public partial class UltraListViewItemsCollection : IEnumerable<UltraListViewItem>
    {
        private readonly List<UltraListViewItem> items = new List<UltraListViewItem>();
        private readonly UltraListView owner;
        internal UltraListViewItemsCollection(UltraListView owner) { this.owner = owner; }

        public int Count { get { return items.Count; } }
        public UltraListViewItem this[int index] { get { return items[index]; } }
        public UltraListViewItem this[string key]
        {
            get
            {
                UltraListViewItem i = items.Find(x => x.Key == key);
                if (i == null) throw new KeyNotFoundException("Key not found: " + key);
                return i;
            }
        }
        public UltraListViewItem[] All { get { return items.ToArray(); } }
        public bool Exists(string key) { return items.Exists(x => x.Key == key); }
        public int IndexOf(UltraListViewItem item) { return items.IndexOf(item); }
        public int IndexOf(string key) { return items.FindIndex(x => x.Key == key); }
        public bool Contains(UltraListViewItem item) { return items.Contains(item); }

        public UltraListViewItem Add(string key, object value) { UltraListViewItem i = new UltraListViewItem(value, null) { Key = key }; Add(i); return i; }
        public UltraListViewItem Add(string key) { return Add(key, null); }
        public int Add(UltraListViewItem item) { Insert(items.Count, item); return items.Count - 1; }
        public void AddRange(UltraListViewItem[] range) { foreach (UltraListViewItem i in range) Add(i); }
        public UltraListViewItem Insert(int index, string key, object value) { UltraListViewItem i = new UltraListViewItem(value, null) { Key = key }; Insert(index, i); return i; }

        public void Insert(int index, UltraListViewItem item)
        {
            if (item.Key != null && Exists(item.Key)) throw new ArgumentException("Key already exists: " + item.Key);
            item.Control = owner;
            items.Insert(index, item);
            item.Refresh();
            owner.Inner.Items.Insert(index, item.Inner);
            if (item.CheckState == CheckState.Checked) owner.SetChecked(item, true);
        }

        public void Remove(UltraListViewItem item)
        {
            if (!items.Remove(item)) return;
            owner.Inner.Items.Remove(item.Inner);
            item.Control = null;
        }
        public void RemoveAt(int index) { Remove(items[index]); }
        public void Clear()
        {
            foreach (UltraListViewItem i in items) i.Control = null;
            items.Clear();
            owner.Inner.Items.Clear();
        }

        public IEnumerator<UltraListViewItem> GetEnumerator() { return items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
    }

    // The selected items, in list order; adding or clearing changes the list's selection.
    public partial class UltraListViewSelectedItemsCollection : IEnumerable<UltraListViewItem>
    {
        private readonly UltraListView owner;
        internal UltraListViewSelectedItemsCollection(UltraListView owner) { this.owner = owner; }
        private List<UltraListViewItem> Current { get { return owner.Items.All.Length == 0 ? new List<UltraListViewItem>() : new List<UltraListViewItem>(Array.FindAll(owner.Items.All, i => i.Inner.Selected)); } }

        public int Count { get { return Current.Count; } }
        public UltraListViewItem this[int index] { get { return Current[index]; } }
        public UltraListViewItem[] All { get { return Current.ToArray(); } }
        public bool Contains(UltraListViewItem item) { return item.Inner.Selected; }
        public void Add(UltraListViewItem item) { if (item.Control == owner) item.Inner.Selected = true; }
        public void AddRange(UltraListViewItem[] items) { foreach (UltraListViewItem i in items) Add(i); }
        public void Remove(UltraListViewItem item) { item.Inner.Selected = false; }
        public void Clear() { foreach (UltraListViewItem i in owner.Items) i.Inner.Selected = false; }
        public void CopyTo(UltraListViewItem[] array, int index) { Current.CopyTo(array, index); }
        public IEnumerator<UltraListViewItem> GetEnumerator() { return Current.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public partial class UltraListViewCheckedItemsCollection : IEnumerable<UltraListViewItem>
    {
        private readonly UltraListView owner;
        internal UltraListViewCheckedItemsCollection(UltraListView owner) { this.owner = owner; }
        public UltraListViewItem[] All { get { return Array.FindAll(owner.Items.All, i => i.CheckState == CheckState.Checked); } }
        public int Count { get { return All.Length; } }
        public UltraListViewItem this[int index] { get { return All[index]; } }
        public IEnumerator<UltraListViewItem> GetEnumerator() { return ((IEnumerable<UltraListViewItem>)All).GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public partial class UltraListViewItemSettings
    {
        /// <summary>
        /// AllowEdit and LassoSelectMode are kept but never read in this stub. It has no in-place
        /// editing and no lasso selection, unlike Infragistics.
        /// </summary>
        public DefaultableBoolean AllowEdit { get; set; }
        public bool HideSelection { get { return hideSelection; } set { hideSelection = value; Changed?.Invoke(); } }
        private bool hideSelection = true;
        public LassoSelectMode LassoSelectMode { get; set; }
        internal Action Changed;
        private SelectionType selectionType;
        public SelectionType SelectionType { get { return selectionType; } set { selectionType = value; Changed?.Invoke(); } }
    }

    public partial class UltraListViewDetailsSettings
    {
        internal Action Changed;
        private CheckBoxStyle checkBoxStyle;
        /// <summary>
        /// AllowColumnSizing, AllowColumnSorting, FullRowSelect and ImageSize are never read by
        /// ApplySettings in this stub. The inner list is always full-row select with nonclickable
        /// headers, so clicking a header never sorts.
        /// </summary>
        public bool AllowColumnMoving { get; set; } = true;
        public bool AllowColumnSizing { get; set; } = true;
        public bool AllowColumnSorting { get; set; } = true;
        public AutoFitColumns AutoFitColumns { get; set; }
        public bool FullRowSelect { get; set; }
        public Size ImageSize { get; set; } = new Size(16, 16);
        public bool SubItemColumnsVisibleByDefault { get; set; } = true;
        public CheckBoxStyle CheckBoxStyle { get { return checkBoxStyle; } set { checkBoxStyle = value; Changed?.Invoke(); } }
    }

    public partial class UltraListViewListSettings
    {
        public Size ImageSize { get; set; } = new Size(16, 16);
        public bool MultiColumn { get; set; } = true;
        /// <summary>
        /// Nothing reads this CheckBoxStyle in this stub. Check boxes in List view follow
        /// ViewSettingsDetails.CheckBoxStyle instead, unlike Infragistics, where the list settings
        /// govern List view.
        /// </summary>
        public CheckBoxStyle CheckBoxStyle { get; set; }
    }

    public partial class UltraListViewIconsSettings
    {
        public Size ImageSize { get; set; } = new Size(32, 32);
    }

    public partial class UltraListViewEventManager
    {
        public bool AllEventsEnabled { get; set; } = true;
    }

    public partial class ItemSelectionChangedEventArgs : EventArgs
    {
        public ItemSelectionChangedEventArgs(UltraListViewSelectedItemsCollection selectedItems) { SelectedItems = selectedItems; }
        public UltraListViewSelectedItemsCollection SelectedItems { get; private set; }
    }
    public delegate void ItemSelectionChangedEventHandler(object sender, ItemSelectionChangedEventArgs e);

    public partial class ItemDoubleClickEventArgs : EventArgs
    {
        public ItemDoubleClickEventArgs(UltraListViewItem item) { Item = item; }
        public UltraListViewItem Item { get; private set; }
    }
    public delegate void ItemDoubleClickEventHandler(object sender, ItemDoubleClickEventArgs e);

    public partial class ItemCheckStateChangedEventArgs : EventArgs
    {
        public ItemCheckStateChangedEventArgs(UltraListViewItem item) { Item = item; }
        public UltraListViewItem Item { get; private set; }
    }
    public delegate void ItemCheckStateChangedEventHandler(object sender, ItemCheckStateChangedEventArgs e);

    public partial class UltraListViewItemUIElement : UIElement
    {
        public UltraListViewItemUIElement(UltraListViewItem item, Rectangle rect) : base(null, rect, item) { Item = item; }
        public UltraListViewItem Item { get; private set; }
    }
    public partial class UltraListViewImageUIElement : UIElement { public UltraListViewImageUIElement(UIElement parent, Rectangle rect) : base(parent, rect) { } }
    public partial class UltraListViewMainItemTextAreaUIElement : UIElement { public UltraListViewMainItemTextAreaUIElement(UIElement parent, Rectangle rect) : base(parent, rect) { } }

    public partial class UltraListView : UltraControlBase
    {
        internal readonly ListView Inner = new ListView();
        private readonly ImageList smallImages = new ImageList(), largeImages = new ImageList();
        private UltraListViewStyle view;
        private bool syncing;

        public UltraListView()
        {
            Items = new UltraListViewItemsCollection(this);
            SelectedItems = new UltraListViewSelectedItemsCollection(this);
            CheckedItems = new UltraListViewCheckedItemsCollection(this);
            SubItemColumns = new UltraListViewSubItemColumnsCollection(this);
            MainColumn = new UltraListViewMainColumn { ListView = this };
            ItemSettings.Changed = ApplySettings;
            ViewSettingsDetails.Changed = ApplySettings;
            Inner.Dock = DockStyle.Fill;
            Inner.FullRowSelect = true;
            Inner.SmallImageList = smallImages;
            Inner.LargeImageList = largeImages;
            largeImages.ImageSize = new Size(32, 32);
            smallImages.ColorDepth = largeImages.ColorDepth = ColorDepth.Depth32Bit;
            Controls.Add(Inner);
            Inner.SelectedIndexChanged += (s, e) => { if (!syncing && Events_On) ItemSelectionChanged?.Invoke(this, new ItemSelectionChangedEventArgs(SelectedItems)); };
            Inner.DoubleClick += (s, e) =>
            {
                UltraListViewItem item = ItemFromPoint(PointToClient(Cursor.Position));
                if (item == null && Inner.FocusedItem != null) item = (UltraListViewItem)Inner.FocusedItem.Tag;
                if (item != null && Events_On) ItemDoubleClick?.Invoke(this, new ItemDoubleClickEventArgs(item));
                OnDoubleClick(e);
            };
            Inner.ItemChecked += (s, e) =>
            {
                if (syncing) return;
                UltraListViewItem item = (UltraListViewItem)e.Item.Tag;
                syncing = true;
                item.CheckState = e.Item.Checked ? CheckState.Checked : CheckState.Unchecked;
                syncing = false;
                if (Events_On) ItemCheckStateChanged?.Invoke(this, new ItemCheckStateChangedEventArgs(item));
            };
            Inner.Click += (s, e) => OnClick(e);
            Inner.MouseDown += (s, e) => OnMouseDown(e);
            Inner.MouseUp += (s, e) => OnMouseUp(e);
            Inner.MouseMove += (s, e) => OnMouseMove(e);
            Inner.KeyDown += (s, e) => OnKeyDown(e);
            Inner.KeyUp += (s, e) => OnKeyUp(e);
            Inner.DragEnter += (s, e) => OnDragEnter(e);
            Inner.DragOver += (s, e) => OnDragOver(e);
            Inner.DragDrop += (s, e) => OnDragDrop(e);
            Inner.DragLeave += (s, e) => OnDragLeave(e);
            Inner.GiveFeedback += (s, e) => OnGiveFeedback(e);
            Inner.QueryContinueDrag += (s, e) => OnQueryContinueDrag(e);
            View = UltraListViewStyle.Details;
        }

        private bool Events_On { get { return EventManager.AllEventsEnabled; } }

        public UltraListViewItemsCollection Items { get; private set; }
        public UltraListViewSelectedItemsCollection SelectedItems { get; private set; }
        public UltraListViewCheckedItemsCollection CheckedItems { get; private set; }
        public UltraListViewSubItemColumnsCollection SubItemColumns { get; private set; }
        public UltraListViewMainColumn MainColumn { get; private set; }
        public UltraListViewItemSettings ItemSettings { get; } = new UltraListViewItemSettings();
        public UltraListViewDetailsSettings ViewSettingsDetails { get; } = new UltraListViewDetailsSettings();
        public UltraListViewListSettings ViewSettingsList { get; } = new UltraListViewListSettings();
        public UltraListViewIconsSettings ViewSettingsIcons { get; } = new UltraListViewIconsSettings();
        public UltraListViewEventManager EventManager { get; } = new UltraListViewEventManager();
        /// <summary>
        /// ShowGroups and DrawFilter are only stored in this stub. No grouping or custom drawing
        /// happens, unlike Infragistics.
        /// </summary>
        public bool ShowGroups { get; set; }
        public IUIElementDrawFilter DrawFilter { get; set; }
        public UltraListViewItem ActiveItem { get { return Inner.FocusedItem == null ? null : (UltraListViewItem)Inner.FocusedItem.Tag; } }

        public override bool AllowDrop { get { return base.AllowDrop; } set { base.AllowDrop = value; Inner.AllowDrop = value; } }
        public override ContextMenu ContextMenu { get { return base.ContextMenu; } set { base.ContextMenu = value; Inner.ContextMenu = value; } }
        public override ContextMenuStrip ContextMenuStrip { get { return base.ContextMenuStrip; } set { base.ContextMenuStrip = value; Inner.ContextMenuStrip = value; } }

        public event ItemSelectionChangedEventHandler ItemSelectionChanged;
        public event ItemDoubleClickEventHandler ItemDoubleClick;
        public event ItemCheckStateChangedEventHandler ItemCheckStateChanged;

        public UltraListViewStyle View
        {
            get { return view; }
            set
            {
                view = value;
                // Thumbnails has no view of its own here and falls through to large icons, as
                // Icons does.
                Inner.View = value == UltraListViewStyle.Details ? System.Windows.Forms.View.Details : value == UltraListViewStyle.List ? System.Windows.Forms.View.List : value == UltraListViewStyle.Tiles ? System.Windows.Forms.View.Tile : System.Windows.Forms.View.LargeIcon;
                if (value == UltraListViewStyle.Icons && largeImages.ImageSize != ViewSettingsIcons.ImageSize)
                {
                    // A new size empties the image list: the items' images are added again.
                    largeImages.ImageSize = ViewSettingsIcons.ImageSize;
                    foreach (UltraListViewItem item in Items) SetImage(item, item.Appearance.Image as Image);
                }
                ApplySettings();
                RebuildColumns();
            }
        }

        // The whole list as one element whose children are the items, for hit tests.
        public UIElement UIElement
        {
            get
            {
                UIElement root = new UIElement(null, ClientRectangle, this) { Control = this };
                foreach (UltraListViewItem i in Items) root.AddChild(i.UIElement);
                return root;
            }
        }

        public UltraListViewItem ItemFromPoint(Point point) { return ItemFromPoint(point, false); }
        /// <summary>
        /// selectableAreaOnly is ignored in this stub. Any point inside an item's bounds returns
        /// that item, unlike Infragistics, where true limits the hit to the item's selectable area.
        /// </summary>
        public UltraListViewItem ItemFromPoint(Point point, bool selectableAreaOnly)
        {
            ListViewItem hit = Inner.GetItemAt(point.X, point.Y);
            return hit == null ? null : (UltraListViewItem)hit.Tag;
        }
        public UltraListViewItem ItemFromPoint(int x, int y) { return ItemFromPoint(new Point(x, y)); }

        public void BeginUpdate() { Inner.BeginUpdate(); }
        public void EndUpdate() { Inner.EndUpdate(); }

        private void ApplySettings()
        {
            Inner.MultiSelect = ItemSettings.SelectionType != SelectionType.Single && ItemSettings.SelectionType != SelectionType.None;
            // RadioButton style shows no boxes at all in this stub; only CheckBox style turns
            // check boxes on.
            Inner.CheckBoxes = ViewSettingsDetails.CheckBoxStyle == CheckBoxStyle.CheckBox && (view == UltraListViewStyle.Details || view == UltraListViewStyle.List);
            Inner.HeaderStyle = ColumnHeaderStyle.Nonclickable;
            Inner.HideSelection = ItemSettings.HideSelection;
            Inner.AllowColumnReorder = ViewSettingsDetails.AllowColumnMoving;
        }

        internal void RebuildColumns()
        {
            Inner.Columns.Clear();
            Inner.Columns.Add(MainColumn.Text ?? "", MainColumn.Width > 0 ? MainColumn.Width : 150);
            foreach (UltraListViewSubItemColumn c in SubItemColumns) Inner.Columns.Add(c.Text ?? c.Key ?? "", c.Width);
            foreach (UltraListViewItem i in Items) i.Refresh();
            if (view == UltraListViewStyle.List || view == UltraListViewStyle.Icons || view == UltraListViewStyle.Thumbnails) return;
            // In this stub ResizeAllColumns and AllItemsAndHeader both only stretch the last
            // column to fill the remaining width. The other columns keep their set widths.
            if (ViewSettingsDetails.AutoFitColumns != AutoFitColumns.None && ViewSettingsDetails.AutoFitColumns != AutoFitColumns.Default && Inner.Columns.Count > 0)
                Inner.Columns[Inner.Columns.Count - 1].Width = -2;
        }

        internal void SetChecked(UltraListViewItem item, bool isChecked)
        {
            if (syncing) return;
            syncing = true;
            // Checking an item here turns on the check box column even when CheckBoxStyle is None.
            // Infragistics keeps the check state without showing boxes in that case.
            if (isChecked && !Inner.CheckBoxes) Inner.CheckBoxes = true;
            item.Inner.Checked = isChecked;
            syncing = false;
            if (Events_On) ItemCheckStateChanged?.Invoke(this, new ItemCheckStateChangedEventArgs(item));
        }

        internal void SetImage(UltraListViewItem item, Image image)
        {
            if (image == null) { item.Inner.ImageKey = ""; return; }
            string key = System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(image).ToString();
            if (!smallImages.Images.ContainsKey(key)) smallImages.Images.Add(key, image);
            if (!largeImages.Images.ContainsKey(key)) largeImages.Images.Add(key, image);
            item.Inner.ImageKey = key;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) { smallImages.Dispose(); largeImages.Dispose(); }
            base.Dispose(disposing);
        }
    }
}
