// Stand-in for Infragistics.Win.UltraWinToolbars tools: a tool (button, state button, popup menu, combo,
// text box, label, control host) has a Key; its instances on toolbars and menus share the SharedProps of
// the root tool of the same key in the manager's Tools; changes reach the strip items the manager made.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinToolbars
{
    public partial class AppearancesHolder
    {
        public AppearanceBase Appearance { get; set; } = new Appearance();
        public AppearanceBase AppearanceOnMenu { get; set; } = new Appearance();
        public AppearanceBase AppearanceOnToolbar { get; set; } = new Appearance();
        public AppearanceBase HotTrackAppearanceOnMenu { get; set; } = new Appearance();
        public AppearanceBase HotTrackAppearance { get; set; } = new Appearance();
        public AppearanceBase PressedAppearance { get; set; } = new Appearance();
    }

    public partial class SharedProps
    {
        private string caption = "";
        private bool enabled = true, visible = true;
        private string toolTipText;
        private Shortcut shortcut;
        internal event EventHandler Changed;

        public string Caption { get { return caption; } set { caption = value ?? ""; OnChanged(); } }
        public bool Enabled { get { return enabled; } set { if (enabled != value) { enabled = value; OnChanged(); } } }
        public bool Visible { get { return visible; } set { if (visible != value) { visible = value; OnChanged(); } } }
        public string ToolTipText { get { return toolTipText; } set { toolTipText = value; OnChanged(); } }
        public Shortcut Shortcut { get { return shortcut; } set { shortcut = value; OnChanged(); } }
        public ToolDisplayStyle DisplayStyle { get; set; }
        public AppearancesHolder AppearancesSmall { get; } = new AppearancesHolder();
        public AppearancesHolder AppearancesLarge { get; } = new AppearancesHolder();
        public bool AllowMultipleInstances { get; set; }
        public string KeyTip { get; set; }
        public bool ShowInCustomizer { get; set; } = true;
        public string CustomizerCaption { get; set; }
        public string Category { get; set; }
        public object Tag { get; set; }
        public int Width { get; set; }

        // The picture a strip item shows: the small one, else the large one.
        internal Image Image
        {
            // An image given as an index or key into an image list comes out null in this stub, so
            // the strip item shows no picture; Infragistics resolves such values against the
            // toolbars manager's image lists.
            get { return (AppearancesSmall.Appearance.Image ?? AppearancesLarge.Appearance.Image) as Image; }
        }

        internal void OnChanged() { Changed?.Invoke(this, EventArgs.Empty); }
    }

    public partial class InstanceProps
    {
        public bool IsFirstInGroup { get; set; }
        public int Width { get; set; }
        public int MinWidth { get; set; }
        public bool? Visible { get; set; }
        public string Caption { get; set; }
        public ToolDisplayStyle DisplayStyle { get; set; }
        public AppearancesHolder AppearancesSmall { get; } = new AppearancesHolder();
        public AppearancesHolder AppearancesLarge { get; } = new AppearancesHolder();
    }

    public abstract partial class ToolBase : ICloneable
    {
        private readonly SharedProps sharedProps = new SharedProps();
        internal ToolsCollectionBase ParentCollection;

        protected ToolBase(string key) { Key = key; }

        public string Key { get; set; }
        public object Tag { get; set; }
        public InstanceProps InstanceProps { get; } = new InstanceProps();

        // The properties this tool shares with the other instances of its key.
        public SharedProps SharedProps { get { ToolBase r = Root; return r == this ? sharedProps : r.SharedProps; } }
        public SharedProps SharedPropsInternal { get { return sharedProps; } }

        public UltraToolbarsManager ToolbarsManager { get { return ParentCollection?.Manager; } }
        public UltraToolbar OwningToolbar { get { return ParentCollection?.Owner as UltraToolbar; } }
        public bool IsRootTool { get { return Root == this; } }

        // The tool in the manager's Tools with this key; the tool itself where there is none.
        internal ToolBase Root
        {
            get
            {
                UltraToolbarsManager m = ToolbarsManager;
                if (m == null || ParentCollection == m.Tools) return this;
                ToolBase r = m.Tools.Find(Key);
                return r ?? this;
            }
        }

        /// <summary>
        /// MemberwiseClone is shallow, so in this stub the copy keeps the same InstanceProps and
        /// SharedProps objects as the source, and a cloned popup menu keeps the source's Tools
        /// collection; an Infragistics clone gets properties of its own.
        /// </summary>
        public object Clone() { ToolBase t = (ToolBase)MemberwiseClone(); t.ParentCollection = null; return t; }
        public ToolBase Clone(bool cloneNew) { return (ToolBase)Clone(); }
    }

    public partial class ButtonTool : ToolBase
    {
        public ButtonTool(string key) : base(key) { }
    }

    public partial class StateButtonTool : ToolBase
    {
        private bool isChecked;
        public StateButtonTool(string key) : base(key) { }
        public StateButtonTool(string key, string optionSetKey) : base(key) { OptionSetKey = string.IsNullOrEmpty(optionSetKey) ? null : optionSetKey; }

        public string OptionSetKey { get; set; }
        public StateButtonMenuDisplayStyle MenuDisplayStyle { get; set; }

        public bool Checked
        {
            get { StateButtonTool r = Root as StateButtonTool; return r != null && r != this ? r.Checked : isChecked; }
            set
            {
                StateButtonTool r = Root as StateButtonTool;
                if (r != null && r != this) { r.Checked = value; return; }
                if (isChecked == value) return;
                isChecked = value;
                UltraToolbarsManager m = ToolbarsManager;
                if (value && m != null && !string.IsNullOrEmpty(OptionSetKey))
                    foreach (ToolBase t in m.Tools)
                        if (t != this && t is StateButtonTool && ((StateButtonTool)t).OptionSetKey == OptionSetKey) ((StateButtonTool)t).Checked = false;
                SharedProps.OnChanged();
                if (m != null) m.RaiseToolValueChanged(this);
            }
        }
    }
    public enum StateButtonMenuDisplayStyle { Default, DisplayCheckmark, DisplayToolImage }

    public partial class PopupMenuTool : ToolBase
    {
        public PopupMenuTool(string key) : base(key) { Tools = new ToolsCollection(this); }
        public ToolsCollection Tools { get; private set; }
        public DropDownArrowStyle DropDownArrowStyle { get; set; }
        public bool Checked { get; set; }
        public PopupMenuSettings Settings { get; } = new PopupMenuSettings();

        // The tools the menu lists: the root menu's when this is an instance.
        internal ToolsCollectionBase MenuTools { get { PopupMenuTool r = Root as PopupMenuTool; return r != null && r != this && r.Tools.Count > 0 ? r.Tools : Tools; } }

        public void ShowPopup() { ToolbarsManager?.ShowPopup(Key); }
        public void ShowPopup(Point location) { ToolbarsManager?.ShowPopup(Key, location); }
    }

    public partial class PopupMenuSettings
    {
        public PopupStyle PopupStyle { get; set; }
        public DefaultableBoolean IsSideStripVisible { get; set; }
        public AppearanceBase SideStripAppearance { get; set; } = new Appearance();
        public string SideStripText { get; set; }
        public DefaultableBoolean UseLargeImages { get; set; }
    }

    public partial class PopupGalleryTool : PopupMenuTool { public PopupGalleryTool(string key) : base(key) { } }
    public partial class TaskPaneTool : ToolBase { public TaskPaneTool(string key) : base(key) { } }
    public partial class ProgressBarTool : ToolBase { public ProgressBarTool(string key) : base(key) { } }
    public partial class LabelTool : ToolBase { public LabelTool(string key) : base(key) { } }

    public partial class ControlContainerTool : ToolBase
    {
        public ControlContainerTool(string key) : base(key) { }
        public Control Control { get; set; }
    }

    public partial class TextBoxTool : ToolBase
    {
        private string text = "";
        public TextBoxTool(string key) : base(key) { }
        public event ToolEventHandler ToolValueChanged;

        public string Text
        {
            get { TextBoxTool r = Root as TextBoxTool; return r != null && r != this ? r.Text : text; }
            set
            {
                TextBoxTool r = Root as TextBoxTool;
                if (r != null && r != this) { r.Text = value; return; }
                if (text == (value ?? "")) return;
                text = value ?? "";
                SharedProps.OnChanged();
                if (ToolbarsManager == null || ToolbarsManager.RaiseToolValueChanged(this)) ToolValueChanged?.Invoke(this, new ToolEventArgs(this));
            }
        }
        public int MaxLength { get; set; }
        public char PasswordChar { get; set; }
    }

    public partial class ComboBoxTool : ToolBase
    {
        private ValueList valueList = new ValueList();
        private int selectedIndex = -1;
        public ComboBoxTool(string key) : base(key) { }
        public event ToolEventHandler ToolValueChanged;
        public event ToolDropdownEventHandler AfterToolDropdown;
        public AppearanceBase EditAppearance { get; set; } = new Appearance();
        public VerticalDisplayStyle VerticalDisplayStyle { get; set; }

        internal void OnAfterToolDropdown() { AfterToolDropdown?.Invoke(this, new ToolDropdownEventArgs(this)); }

        private ComboBoxTool RootCombo { get { ComboBoxTool r = Root as ComboBoxTool; return r ?? this; } }

        public ValueList ValueList { get { ComboBoxTool r = RootCombo; return r != this ? r.ValueList : valueList; } set { ComboBoxTool r = RootCombo; if (r != this) r.ValueList = value; else valueList = value; } }
        public DropDownStyle DropDownStyle { get; set; }
        public AutoCompleteMode AutoComplete { get; set; }

        public int SelectedIndex
        {
            get { ComboBoxTool r = RootCombo; return r != this ? r.SelectedIndex : (selectedIndex < ValueList.ValueListItems.Count ? selectedIndex : -1); }
            set
            {
                ComboBoxTool r = RootCombo;
                if (r != this) { r.SelectedIndex = value; return; }
                if (selectedIndex == value) return;
                selectedIndex = value;
                SharedProps.OnChanged();
                if (ToolbarsManager == null || ToolbarsManager.RaiseToolValueChanged(this)) ToolValueChanged?.Invoke(this, new ToolEventArgs(this));
            }
        }

        public ValueListItem SelectedItem { get { int i = SelectedIndex; return i < 0 ? null : ValueList.ValueListItems[i]; } set { SelectedIndex = value == null ? -1 : ValueList.ValueListItems.IndexOf(value); } }

        // The selected item's data value; setting it selects the first item with an equal value.
        public object Value
        {
            get { ValueListItem it = SelectedItem; return it == null ? null : it.DataValue; }
            set
            {
                int found = -1;
                for (int i = 0; i < ValueList.ValueListItems.Count; i++)
                    if (Equals(ValueList.ValueListItems[i].DataValue, value) || (value != null && ValueList.ValueListItems[i].DataValue != null && ValueList.ValueListItems[i].DataValue.ToString() == value.ToString())) { found = i; break; }
                SelectedIndex = found;
            }
        }

        public string Text { get { ValueListItem it = SelectedItem; return it == null ? "" : it.DisplayText; } }
    }

    public partial class OptionSet
    {
        public OptionSet(string key) { Key = key; }
        public string Key { get; set; }
        public bool AllowAllUp { get; set; } = true;
    }

    public partial class OptionSetCollection : List<OptionSet>
    {
        public OptionSet this[string key] { get { return Find(o => o.Key == key); } }
        public bool Exists(string key) { return this[key] != null; }
    }

    // A keyed list of tools. Owner is the manager (root tools), a toolbar or a popup menu (instances).
    public partial class ToolsCollection : ToolsCollectionBase
    {
        internal ToolsCollection(object owner) : base(owner) { }
    }

    public abstract partial class ToolsCollectionBase : IEnumerable<ToolBase>, IList
    {
        private readonly List<ToolBase> items = new List<ToolBase>();
        internal readonly object Owner;
        internal ToolsCollectionBase(object owner) { Owner = owner; }

        internal UltraToolbarsManager Manager
        {
            get
            {
                if (Owner is UltraToolbarsManager) return (UltraToolbarsManager)Owner;
                if (Owner is UltraToolbar) return ((UltraToolbar)Owner).ToolbarsManager;
                if (Owner is ToolBase) return ((ToolBase)Owner).ToolbarsManager;
                return null;
            }
        }

        public int Count { get { return items.Count; } }
        public ToolBase this[int index] { get { return items[index]; } }
        public ToolBase this[string key]
        {
            get
            {
                ToolBase t = Find(key);
                if (t == null) throw new KeyNotFoundException("Key not found: " + key);
                return t;
            }
        }
        internal ToolBase Find(string key) { return items.Find(t => string.Equals(t.Key, key, StringComparison.OrdinalIgnoreCase)); }
        public bool Exists(string key) { return Find(key) != null; }
        public int IndexOf(ToolBase tool) { return items.IndexOf(tool); }
        public bool Contains(ToolBase tool) { return items.Contains(tool); }

        public int Add(ToolBase tool) { Insert(items.Count, tool); return items.Count - 1; }
        public void AddRange(ToolBase[] tools) { foreach (ToolBase t in tools) Insert(items.Count, t, false); Changed(); }

        // Adds an instance of the root tool with this key.
        public ToolBase AddTool(string key) { return InsertTool(items.Count, key); }
        public ToolBase InsertTool(int index, string key)
        {
            ToolBase root = Manager?.Tools.Find(key);
            if (root == null) throw new ArgumentException("No root tool with key " + key);
            ToolBase t = (ToolBase)Activator.CreateInstance(root.GetType(), key);
            Insert(index, t);
            return t;
        }
        public void AddToolRange(string[] keys) { foreach (string k in keys) AddTool(k); }

        public void Insert(int index, ToolBase tool) { Insert(index, tool, true); }
        private void Insert(int index, ToolBase tool, bool notify)
        {
            if (Owner is UltraToolbarsManager && Exists(tool.Key)) throw new ArgumentException("Key already exists: " + tool.Key);
            if (tool.ParentCollection != null && tool.ParentCollection != this) tool = (ToolBase)tool.Clone();
            tool.ParentCollection = this;
            items.Insert(index, tool);
            if (notify) Changed();
        }

        // Removes the tool itself or, for another instance, the tool of its key.
        public void Remove(ToolBase tool) { if (!items.Contains(tool)) tool = Find(tool.Key); if (tool != null && items.Remove(tool)) { tool.ParentCollection = null; Changed(); } }
        public void RemoveAt(int index) { Remove(items[index]); }
        public void Remove(string key) { ToolBase t = Find(key); if (t != null) Remove(t); }
        public void Clear() { foreach (ToolBase t in items) t.ParentCollection = null; items.Clear(); Changed(); }

        private void Changed() { Manager?.ToolsChanged(); }

        public IEnumerator<ToolBase> GetEnumerator() { return items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
        object IList.this[int index] { get { return items[index]; } set { throw new NotSupportedException(); } }
        int IList.Add(object value) { return Add((ToolBase)value); }
        bool IList.Contains(object value) { return items.Contains(value as ToolBase); }
        int IList.IndexOf(object value) { return items.IndexOf(value as ToolBase); }
        void IList.Insert(int index, object value) { Insert(index, (ToolBase)value); }
        void IList.Remove(object value) { Remove((ToolBase)value); }
        bool IList.IsReadOnly { get { return false; } }
        bool IList.IsFixedSize { get { return false; } }
        void ICollection.CopyTo(Array array, int index) { ((ICollection)items).CopyTo(array, index); }
        object ICollection.SyncRoot { get { return items; } }
        bool ICollection.IsSynchronized { get { return false; } }
    }
}
