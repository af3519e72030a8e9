// Stand-in for Infragistics.Win.UltraWinToolbars.UltraToolbarsManager: builds a MenuStrip (main menu bar)
// and ToolStrips from its Toolbars and Tools in the dock areas of its DockWithinContainer, shows popup
// menu tools as drop-down menus and context menus, keeps the strip items in step with the tools'
// SharedProps and raises ToolClick, BeforeToolDropdown, ToolValueChanged and MouseEnterElement.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinToolbars
{
    public partial class ToolbarSettings
    {
        public DefaultableBoolean AllowCustomize { get; set; }
        public DefaultableBoolean AllowFloating { get; set; }
        public DefaultableBoolean AllowHiding { get; set; }
        public DefaultableBoolean AllowClose { get; set; }
        public DefaultableBoolean FillEntireRow { get; set; }
        public DefaultableBoolean UseLargeImages { get; set; }
        public DefaultableBoolean ShowCaption { get; set; }
        public DefaultableBoolean IsSideStripVisible { get; set; }
        public GrabHandleStyle GrabHandleStyle { get; set; }
        public ToolDisplayStyle ToolDisplayStyle { get; set; }
        public int ToolSpacing { get; set; }
        public AppearanceBase Appearance { get; set; } = new Appearance();
    }

    public partial class MiniToolbar
    {
        public int ToolRowCount { get; set; }
    }

    public partial class MenuSettings
    {
        public PopupStyle PopupStyle { get; set; }
        public ToolDisplayStyle ToolDisplayStyle { get; set; }
    }

    public partial class UltraToolbar
    {
        private bool visible = true;
        public UltraToolbar(string key) { Key = key; Tools = new ToolsCollection(this); }

        public string Key { get; set; }
        public string Text { get; set; }
        public bool Visible { get { return visible; } set { if (visible != value) { visible = value; ToolbarsManager?.ToolsChanged(); } } }
        public DockedPosition DockedPosition { get; set; }
        public int DockedRow { get; set; }
        public int DockedColumn { get; set; }
        public Point FloatingLocation { get; set; }
        public Size FloatingSize { get; set; }
        public bool IsMainMenuBar { get; set; }
        public bool ShowInToolbarList { get; set; } = true;
        public ToolbarSettings Settings { get; } = new ToolbarSettings();
        public ToolsCollection Tools { get; private set; }
        public ToolsCollection NonInheritedTools { get { return Tools; } }
        public UltraToolbarsManager ToolbarsManager { get; internal set; }
        public object Tag { get; set; }

        public void Reposition(DockedPosition position, int row, int column, bool forceRowColumn)
        {
            DockedPosition = position; DockedRow = row; DockedColumn = column;
            ToolbarsManager?.ToolsChanged();
        }
    }

    public partial class ToolbarsCollection : IEnumerable<UltraToolbar>
    {
        private readonly List<UltraToolbar> items = new List<UltraToolbar>();
        private readonly UltraToolbarsManager manager;
        internal ToolbarsCollection(UltraToolbarsManager manager) { this.manager = manager; }

        public int Count { get { return items.Count; } }
        public UltraToolbar this[int index] { get { return items[index]; } }
        public UltraToolbar this[string key]
        {
            get
            {
                UltraToolbar t = items.Find(x => string.Equals(x.Key, key, StringComparison.OrdinalIgnoreCase));
                if (t == null) throw new KeyNotFoundException("Key not found: " + key);
                return t;
            }
        }
        public bool Exists(string key) { return items.Exists(x => string.Equals(x.Key, key, StringComparison.OrdinalIgnoreCase)); }
        public UltraToolbar AddToolbar(string key) { UltraToolbar t = new UltraToolbar(key); Add(t); return t; }
        public int Add(UltraToolbar toolbar) { toolbar.ToolbarsManager = manager; items.Add(toolbar); manager.ToolsChanged(); return items.Count - 1; }
        public void AddRange(UltraToolbar[] toolbars) { foreach (UltraToolbar t in toolbars) { t.ToolbarsManager = manager; items.Add(t); } manager.ToolsChanged(); }
        public void Remove(UltraToolbar toolbar) { if (items.Remove(toolbar)) manager.ToolsChanged(); }
        public void Clear() { items.Clear(); manager.ToolsChanged(); }
        public IEnumerator<UltraToolbar> GetEnumerator() { return items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
    }

    // The strip of a docked position; the manager puts its strips in here.
    public partial class UltraToolbarsDockArea : Panel
    {
        private DockedPosition dockedPosition;
        private UltraToolbarsManager manager;

        public UltraToolbarsDockArea() { DockedPosition = DockedPosition.Top; }

        public DockedPosition DockedPosition
        {
            get { return dockedPosition; }
            set
            {
                dockedPosition = value;
                Dock = value == DockedPosition.Bottom ? DockStyle.Bottom : value == DockedPosition.Left ? DockStyle.Left : value == DockedPosition.Right ? DockStyle.Right : DockStyle.Top;
            }
        }

        public UltraToolbarsManager ToolbarsManager
        {
            get { return manager; }
            set { manager = value; manager?.ToolsChanged(); }
        }

        protected override void OnParentChanged(EventArgs e)
        {
            base.OnParentChanged(e);
            manager?.ToolsChanged();
        }

        // Sizes the area to its strips.
        internal void FitToStrips()
        {
            int extent = 0;
            foreach (Control c in Controls)
                if (c.Visible || !IsHandleCreated) extent += (Dock == DockStyle.Left || Dock == DockStyle.Right) ? c.PreferredSize.Width : c.PreferredSize.Height;
            if (Dock == DockStyle.Left || Dock == DockStyle.Right) Width = extent; else Height = extent;
        }
    }

    [ProvideProperty("ContextMenuUltra", typeof(Control))]
    public partial class UltraToolbarsManager : Component, ISupportInitialize, IExtenderProvider
    {
        private readonly List<Binding> bindings = new List<Binding>();
        private readonly List<ToolStrip> strips = new List<ToolStrip>();
        private readonly Dictionary<Control, string> contextMenus = new Dictionary<Control, string>();
        private ContainerControl dockWithin;
        private bool initializing, dirty;

        public UltraToolbarsManager() { Tools = new ToolsCollection(this); Toolbars = new ToolbarsCollection(this); }
        public UltraToolbarsManager(IContainer container) : this() { container?.Add(this); }

        public ToolsCollection Tools { get; private set; }
        public ToolbarsCollection Toolbars { get; private set; }
        public OptionSetCollection OptionSets { get; } = new OptionSetCollection();
        public ToolbarsEventManager EventManager { get; } = new ToolbarsEventManager();
        public ToolbarSettings ToolbarSettings { get; } = new ToolbarSettings();
        public MenuSettings MenuSettings { get; } = new MenuSettings();
        public Type DockWithinContainerBaseType { get; set; }
        public int DesignerFlags { get; set; }
        public bool LockToolbars { get; set; }
        public bool ShowQuickCustomizeButton { get; set; }
        public int ShowFullMenusDelay { get; set; }
        public DefaultableBoolean AlwaysShowMenusExpanded { get; set; }
        public bool UseLargeImagesOnToolbar { get; set; }
        public bool ShowShortcutsInToolTips { get; set; }
        public bool AutoGenerateKeyTips { get; set; }
        public bool Office2007UICompatibility { get; set; }
        public DefaultableBoolean UseFlatMode { get; set; }
        public RuntimeCustomizationOptions RuntimeCustomizationOptions { get; set; }
        public FormDisplayStyle FormDisplayStyle { get; set; }
        public AppearanceBase Appearance { get; set; } = new Appearance();
        public ImageList ImageListSmall { get; set; }
        public ImageList ImageListLarge { get; set; }
        public bool Enabled { get; set; } = true;
        public MiniToolbar MiniToolbar { get; } = new MiniToolbar();
        private bool visible = true;
        private int updating;

        // Shows or hides all the manager's strips.
        public bool Visible
        {
            get { return visible; }
            set { visible = value; foreach (ToolStrip s in strips) s.Visible = value && ((UltraToolbar)s.Tag).Visible; foreach (UltraToolbarsDockArea a in FindDockAreas()) a.FitToStrips(); }
        }

        public void BeginUpdate() { updating++; }
        public void EndUpdate() { if (updating > 0 && --updating == 0 && dirty) ToolsChanged(); }

        // Saves the position and visibility of each toolbar.
        public void SaveAsXml(string fileName, bool saveUserCustomizations)
        {
            // The saveUserCustomizations argument is ignored in this stub, and the file holds only
            // each toolbar's key, visibility, docked position, row and column, unlike the library,
            // whose saved layout also covers the tools and settings.
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            System.Xml.XmlElement root = doc.CreateElement("Toolbars");
            doc.AppendChild(root);
            foreach (UltraToolbar t in Toolbars)
            {
                System.Xml.XmlElement e = doc.CreateElement("Toolbar");
                e.SetAttribute("key", t.Key);
                e.SetAttribute("visible", t.Visible.ToString());
                e.SetAttribute("position", t.DockedPosition.ToString());
                e.SetAttribute("row", t.DockedRow.ToString());
                e.SetAttribute("column", t.DockedColumn.ToString());
                root.AppendChild(e);
            }
            doc.Save(fileName);
        }

        public void LoadFromXml(string fileName)
        {
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            doc.Load(fileName);
            BeginUpdate();
            foreach (System.Xml.XmlElement e in doc.DocumentElement.SelectNodes("Toolbar"))
            {
                if (!Toolbars.Exists(e.GetAttribute("key"))) continue;
                UltraToolbar t = Toolbars[e.GetAttribute("key")];
                t.Visible = bool.Parse(e.GetAttribute("visible"));
                t.Reposition((DockedPosition)Enum.Parse(typeof(DockedPosition), e.GetAttribute("position")), int.Parse(e.GetAttribute("row")), int.Parse(e.GetAttribute("column")), true);
            }
            EndUpdate();
        }

        public event ToolClickEventHandler ToolClick;
        public event BeforeToolDropdownEventHandler BeforeToolDropdown;
        public event ToolDropdownEventHandler AfterToolDropdown;
        public event ToolEventHandler ToolValueChanged;
        public event UIElementEventHandler MouseEnterElement;

        public ContainerControl DockWithinContainer
        {
            get { return dockWithin; }
            set
            {
                if (dockWithin != null) dockWithin.HandleCreated -= OnContainerHandleCreated;
                dockWithin = value;
                if (dockWithin != null) dockWithin.HandleCreated += OnContainerHandleCreated;
                ToolsChanged();
            }
        }

        void ISupportInitialize.BeginInit() { initializing = true; }
        void ISupportInitialize.EndInit() { initializing = false; ToolsChanged(); }

        bool IExtenderProvider.CanExtend(object extendee) { return extendee is Control; }
        public string GetContextMenuUltra(Control control) { string k; return contextMenus.TryGetValue(control, out k) ? k : null; }

        // Right-clicking the control shows the popup menu tool with that key.
        public void SetContextMenuUltra(Control control, string popupMenuKey)
        {
            if (!contextMenus.ContainsKey(control)) control.MouseUp += (s, e) =>
            {
                string k;
                if (e.Button == MouseButtons.Right && contextMenus.TryGetValue(control, out k) && !string.IsNullOrEmpty(k))
                    ShowPopup(k, control.PointToScreen(e.Location), control);
            };
            contextMenus[control] = popupMenuKey;
        }

        public void ShowPopup(string key) { ShowPopup(key, Cursor.Position, null); }
        public void ShowPopup(string key, Point screenLocation) { ShowPopup(key, screenLocation, null); }
        public void ShowPopup(string key, Control owner) { ShowPopup(key, Cursor.Position, owner); }

        private void ShowPopup(string key, Point screenLocation, Control owner)
        {
            PopupMenuTool menu = Tools[key] as PopupMenuTool;
            if (menu == null) throw new ArgumentException("Not a popup menu tool: " + key);
            if (!RaiseBeforeDropdown(menu)) return;
            ContextMenuStrip strip = new ContextMenuStrip();
            FillMenu(strip.Items, menu);
            strip.Closed += (s, e) => strip.BeginInvoke((MethodInvoker)strip.Dispose);
            strip.Opened += (s, e) => RaiseAfterDropdown(menu);
            if (owner != null) strip.Show(owner, owner.PointToClient(screenLocation)); else strip.Show(screenLocation);
        }

        internal void ToolsChanged()
        {
            dirty = true;
            if (initializing || updating > 0 || dockWithin == null) return;
            Rebuild();
        }

        private void OnContainerHandleCreated(object sender, EventArgs e) { if (dirty) Rebuild(); }

        #region building the strips

        private sealed class Binding
        {
            public ToolBase Tool;
            public ToolStripItem Item;
            public bool OnMenu;
        }

        private void Rebuild()
        {
            dirty = false;
            foreach (Binding b in bindings) b.Tool.SharedProps.Changed -= OnSharedPropsChanged;
            bindings.Clear();
            foreach (ToolStrip s in strips) { s.Parent?.Controls.Remove(s); s.Dispose(); }
            strips.Clear();

            List<UltraToolbar> ordered = new List<UltraToolbar>(Toolbars);
            ordered.Sort((a, b) => a.DockedRow != b.DockedRow ? a.DockedRow.CompareTo(b.DockedRow) : a.DockedColumn.CompareTo(b.DockedColumn));
            Dictionary<UltraToolbarsDockArea, bool> areas = new Dictionary<UltraToolbarsDockArea, bool>();
            MenuStrip mainMenu = null;
            for (int i = ordered.Count - 1; i >= 0; i--)
            {
                UltraToolbar tb = ordered[i];
                ToolStrip strip = tb.IsMainMenuBar ? new MenuStrip() : new ToolStrip();
                if (tb.IsMainMenuBar) mainMenu = (MenuStrip)strip;
                strip.Name = tb.Key;
                strip.Text = tb.Text;
                strip.Tag = tb;
                strip.GripStyle = ToolStripGripStyle.Hidden;
                strip.Visible = tb.Visible && visible;
                strip.ShowItemToolTips = true;
                if (tb.Settings.UseLargeImages == DefaultableBoolean.True || UseLargeImagesOnToolbar) strip.ImageScalingSize = new Size(24, 24);
                foreach (ToolBase tool in tb.Tools) AddItem(strip.Items, tool, tb.IsMainMenuBar, tb);
                strip.Paint += (s, e) => SyncImages();
                strip.MouseEnter += (s, e) => RaiseMouseEnter(new ToolbarUIElement(tb));

                UltraToolbarsDockArea area = FindDockArea(tb.DockedPosition);
                Control host = area ?? (Control)dockWithin;
                if (tb.DockedPosition == DockedPosition.Left || tb.DockedPosition == DockedPosition.Right)
                {
                    strip.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow;
                    strip.Dock = tb.DockedPosition == DockedPosition.Left ? DockStyle.Left : DockStyle.Right;
                }
                else strip.Dock = tb.DockedPosition == DockedPosition.Bottom ? DockStyle.Bottom : DockStyle.Top;
                host.Controls.Add(strip);
                if (area == null) strip.SendToBack();
                else areas[area] = true;
                strips.Add(strip);
            }
            Form form = dockWithin as Form;
            if (mainMenu != null && form != null && form.MainMenuStrip == null) form.MainMenuStrip = mainMenu;
            foreach (UltraToolbarsDockArea a in FindDockAreas()) a.FitToStrips();
        }

        private IEnumerable<UltraToolbarsDockArea> FindDockAreas()
        {
            if (dockWithin == null) yield break;
            foreach (Control c in dockWithin.Controls)
                if (c is UltraToolbarsDockArea && ((UltraToolbarsDockArea)c).ToolbarsManager == this) yield return (UltraToolbarsDockArea)c;
        }

        private UltraToolbarsDockArea FindDockArea(DockedPosition position)
        {
            if (position == DockedPosition.Floating) position = DockedPosition.Top;
            foreach (UltraToolbarsDockArea a in FindDockAreas()) if (a.DockedPosition == position) return a;
            return null;
        }

        private void AddItem(ToolStripItemCollection items, ToolBase tool, bool onMenu, UltraToolbar toolbar)
        {
            if (tool.InstanceProps.IsFirstInGroup && items.Count > 0) items.Add(new ToolStripSeparator());
            ToolStripItem item = CreateItem(tool, onMenu);
            if (item == null) return;
            item.Name = tool.Key;
            item.Tag = tool;
            items.Add(item);
            Binding b = new Binding { Tool = tool, Item = item, OnMenu = onMenu };
            bindings.Add(b);
            tool.SharedProps.Changed -= OnSharedPropsChanged;
            tool.SharedProps.Changed += OnSharedPropsChanged;
            Apply(b);
            if (item is ToolStripComboBox) ((ToolStripComboBox)item).DropDown += (s, e) => { RaiseBeforeDropdown(tool); Apply(b); };
            item.MouseEnter += (s, e) => RaiseMouseEnter(onMenu ? (UIElement)new PopupMenuItemUIElement(tool) : new ButtonToolUIElement(tool));
        }

        private ToolStripItem CreateItem(ToolBase tool, bool onMenu)
        {
            PopupMenuTool popup = tool as PopupMenuTool;
            if (popup != null)
            {
                ToolStripDropDownItem dd = onMenu ? (ToolStripDropDownItem)new ToolStripMenuItem() : new ToolStripDropDownButton();
                FillMenu(dd.DropDownItems, popup);
                if (dd.DropDownItems.Count == 0) dd.DropDownItems.Add(new ToolStripSeparator());
                dd.DropDownOpening += (s, e) => { if (RaiseBeforeDropdown(popup)) { dd.DropDownItems.Clear(); FillMenu(dd.DropDownItems, popup); } };
                dd.DropDownOpened += (s, e) => RaiseAfterDropdown(popup);
                return dd;
            }
            ComboBoxTool combo = tool as ComboBoxTool;
            if (combo != null)
            {
                ToolStripComboBox cb = new ToolStripComboBox();
                cb.DropDownStyle = combo.DropDownStyle == DropDownStyle.DropDown ? ComboBoxStyle.DropDown : ComboBoxStyle.DropDownList;
                if (combo.InstanceProps.Width > 0) cb.Width = combo.InstanceProps.Width;
                cb.SelectedIndexChanged += (s, e) => { if (cb.Tag == null) combo.SelectedIndex = cb.SelectedIndex; };
                cb.DropDownClosed += (s, e) => { RaiseAfterDropdown(combo); combo.OnAfterToolDropdown(); };
                return cb;
            }
            TextBoxTool text = tool as TextBoxTool;
            if (text != null)
            {
                ToolStripTextBox tx = new ToolStripTextBox();
                if (text.MaxLength > 0) tx.MaxLength = text.MaxLength;
                if (text.InstanceProps.Width > 0) tx.Width = text.InstanceProps.Width;
                tx.TextChanged += (s, e) => text.Text = tx.Text;
                return tx;
            }
            if (tool is LabelTool || tool is ProgressBarTool || tool is TaskPaneTool) return new ToolStripLabel();
            ControlContainerTool host = tool as ControlContainerTool;
            if (host != null) return host.Control == null ? null : new ToolStripControlHost(host.Control);

            ToolStripItem button = onMenu ? (ToolStripItem)new ToolStripMenuItem() : new ToolStripButton();
            button.Click += (s, e) => OnToolClick(tool);
            return button;
        }

        private void FillMenu(ToolStripItemCollection items, PopupMenuTool popup)
        {
            foreach (ToolBase t in popup.MenuTools) AddItem(items, t, true, null);
        }

        private void OnSharedPropsChanged(object sender, EventArgs e)
        {
            foreach (Binding b in bindings.ToArray()) if (b.Tool.SharedProps == sender) Apply(b);
            foreach (UltraToolbarsDockArea a in FindDockAreas()) a.FitToStrips();
        }

        private void SyncImages()
        {
            foreach (Binding b in bindings)
            {
                Image img = b.Tool.SharedProps.Image;
                if (!(b.Item is ToolStripControlHost) && b.Item.Image != img && ShowsImage(b)) b.Item.Image = img;
            }
        }

        private static bool ShowsImage(Binding b)
        {
            ToolDisplayStyle ds = b.Tool.InstanceProps.DisplayStyle != ToolDisplayStyle.DefaultForToolType ? b.Tool.InstanceProps.DisplayStyle : b.Tool.SharedProps.DisplayStyle;
            return ds != ToolDisplayStyle.TextOnlyAlways && !(ds == ToolDisplayStyle.TextOnlyInMenus && b.OnMenu);
        }

        // Copies the shared properties of the tool to its strip item.
        private void Apply(Binding b)
        {
            SharedProps p = b.Tool.SharedProps;
            ToolStripItem item = b.Item;
            item.Available = p.Visible && b.Tool.InstanceProps.Visible != false;
            item.Enabled = p.Enabled;
            item.ToolTipText = p.ToolTipText ?? p.Caption.Replace("&", "");
            ToolDisplayStyle ds = b.Tool.InstanceProps.DisplayStyle != ToolDisplayStyle.DefaultForToolType ? b.Tool.InstanceProps.DisplayStyle : p.DisplayStyle;
            if (item is ToolStripComboBox)
            {
                ToolStripComboBox cb = (ToolStripComboBox)item;
                ComboBoxTool combo = (ComboBoxTool)b.Tool;
                cb.Tag = this;
                cb.Items.Clear();
                foreach (ValueListItem v in combo.ValueList.ValueListItems) cb.Items.Add(v.DisplayText);
                cb.SelectedIndex = combo.SelectedIndex;
                cb.Tag = null;
                return;
            }
            if (item is ToolStripTextBox)
            {
                if (item.Text != ((TextBoxTool)b.Tool).Text) item.Text = ((TextBoxTool)b.Tool).Text;
                return;
            }
            if (item is ToolStripControlHost) return;
            item.Text = p.Caption;
            if (ShowsImage(b)) item.Image = p.Image;
            bool textShown = b.OnMenu || ds == ToolDisplayStyle.ImageAndText || ds == ToolDisplayStyle.TextOnlyAlways || ds == ToolDisplayStyle.ImageAndTextOnRight || p.Image == null || item is ToolStripLabel;
            item.DisplayStyle = !textShown ? ToolStripItemDisplayStyle.Image : item.Image == null ? ToolStripItemDisplayStyle.Text : ToolStripItemDisplayStyle.ImageAndText;
            StateButtonTool state = b.Tool as StateButtonTool;
            if (item is ToolStripMenuItem)
            {
                ToolStripMenuItem mi = (ToolStripMenuItem)item;
                if (state != null) mi.Checked = state.Checked;
                if (p.Shortcut != Shortcut.None && !(b.Tool is PopupMenuTool)) { try { mi.ShortcutKeys = (Keys)p.Shortcut; } catch (Exception) { } }
            }
            else if (item is ToolStripButton && state != null) ((ToolStripButton)item).Checked = state.Checked;
        }

        #endregion

        #region events

        internal void OnToolClick(ToolBase tool)
        {
            StateButtonTool state = tool as StateButtonTool;
            if (state != null)
            {
                OptionSet set = string.IsNullOrEmpty(state.OptionSetKey) ? null : OptionSets[state.OptionSetKey];
                if (!state.Checked) state.Checked = true;
                else if (set == null || set.AllowAllUp) state.Checked = false;
            }
            if (EventManager.IsEnabled(ToolbarEventIds.ToolClicked) && EventManager.IsEnabled(ToolbarEventIds.ToolClick)) ToolClick?.Invoke(this, new ToolClickEventArgs(tool, null));
        }

        // Raises ToolValueChanged when on; tells the tool whether its own event may follow.
        internal bool RaiseToolValueChanged(ToolBase tool)
        {
            if (!EventManager.IsEnabled(ToolbarEventIds.ToolValueChanged)) return false;
            ToolValueChanged?.Invoke(this, new ToolEventArgs(tool));
            return true;
        }

        private bool RaiseBeforeDropdown(ToolBase tool)
        {
            if (!EventManager.IsEnabled(ToolbarEventIds.BeforeToolDropdown)) return true;
            BeforeToolDropdownEventArgs e = new BeforeToolDropdownEventArgs(tool);
            BeforeToolDropdown?.Invoke(this, e);
            return !e.Cancel;
        }

        private void RaiseAfterDropdown(ToolBase tool)
        {
            if (EventManager.IsEnabled(ToolbarEventIds.AfterToolDropdown)) AfterToolDropdown?.Invoke(this, new ToolDropdownEventArgs(tool));
        }

        private void RaiseMouseEnter(UIElement element)
        {
            if (EventManager.IsEnabled(ToolbarEventIds.MouseEnterElement)) MouseEnterElement?.Invoke(this, new UIElementEventArgs(element));
        }

        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing) { foreach (ToolStrip s in strips) s.Dispose(); strips.Clear(); bindings.Clear(); }
            base.Dispose(disposing);
        }
    }
}
