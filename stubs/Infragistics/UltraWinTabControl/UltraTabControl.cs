// Stand-in for Infragistics.Win.UltraWinTabControl: a tab control whose tab headers are buttons of a
// tool strip and whose pages are the UltraTabPageControls the designer adds; the selected tab's page
// fills the control, the others are hidden. Tabs are found by index or key and can be hidden.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTabs
{
    public enum TabCloseButtonLocation { Default, None, Tab, HeaderArea }
}

namespace Infragistics.Win.UltraWinTabControl
{
    public partial class UltraTab
    {
        private bool visible = true, enabled = true;
        private string text;
        private UltraTabPageControl page;
        internal readonly ToolStripButton Header = new ToolStripButton();
        internal UltraTabControl Control;

        public UltraTab() { Header.Click += (s, e) => Control?.Select(this); }
        public UltraTab(string key, string text) : this() { Key = key; Text = text; }

        public string Key { get; set; }
        public object Tag { get; set; }
        public string Text { get { return text; } set { text = value; Header.Text = value; } }
        public int Index { get { return Control == null ? -1 : Control.Tabs.IndexOf(this); } }
        public UltraTabPageControl TabPage { get { return page; } set { page = value; if (value != null) value.Tab = this; } }
        public bool Visible { get { return visible; } set { visible = value; Header.Available = value; Control?.TabVisibilityChanged(this); } }
        public bool Enabled { get { return enabled; } set { enabled = value; Header.Enabled = value; } }
        public bool Selected { get { return Control != null && Control.SelectedTab == this; } set { if (value) Control?.Select(this); } }
        public bool Active { get { return Selected; } set { if (value) Control?.Select(this); } }
        public AppearanceBase Appearance { get; set; } = new Appearance();
    }

    public partial class UltraTabsCollection : IEnumerable<UltraTab>
    {
        private readonly List<UltraTab> tabs = new List<UltraTab>();
        private readonly UltraTabControl owner;
        internal UltraTabsCollection(UltraTabControl owner) { this.owner = owner; }

        public int Count { get { return tabs.Count; } }
        public UltraTab this[int index] { get { return tabs[index]; } }
        public UltraTab this[string key]
        {
            get
            {
                UltraTab t = tabs.Find(x => x.Key == key);
                if (t == null) throw new KeyNotFoundException("Key not found: " + key);
                return t;
            }
        }
        public bool Exists(string key) { return tabs.Exists(x => x.Key == key); }
        public int IndexOf(UltraTab tab) { return tabs.IndexOf(tab); }
        public UltraTab Add(string key, string text) { UltraTab t = new UltraTab(key, text); Add(t); return t; }
        public void Add(UltraTab tab) { tab.Control = owner; tabs.Add(tab); owner.TabAdded(tab); }
        public void AddRange(UltraTab[] range) { foreach (UltraTab t in range) Add(t); }
        public IEnumerator<UltraTab> GetEnumerator() { return tabs.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return tabs.GetEnumerator(); }
    }

    public partial class UltraTabPageControl : Panel
    {
        public UltraTab Tab { get; internal set; }
    }

    // The page of controls shown on every tab; the screens leave it empty.
    public partial class UltraTabSharedControlsPage : Panel
    {
        public UltraTabSharedControlsPage() { Visible = false; }
    }

    public partial class SelectedTabChangedEventArgs : EventArgs
    {
        public SelectedTabChangedEventArgs(UltraTab previous, UltraTab tab) { PreviousSelectedTab = previous; Tab = tab; }
        public UltraTab PreviousSelectedTab { get; private set; }
        public UltraTab Tab { get; private set; }
    }
    public delegate void SelectedTabChangedEventHandler(object sender, SelectedTabChangedEventArgs e);

    public partial class UltraTabControl : UltraControlBase
    {
        private readonly ToolStrip headers = new ToolStrip { Dock = DockStyle.Top, GripStyle = ToolStripGripStyle.Hidden, RenderMode = ToolStripRenderMode.System };
        private UltraTab selected;

        public UltraTabControl()
        {
            Tabs = new UltraTabsCollection(this);
            Controls.Add(headers);
        }

        public UltraTabsCollection Tabs { get; private set; }
        /// <summary>
        /// The shared page is only stored and never added to the control, so its controls appear on
        /// no tab, unlike Infragistics, which shows the shared controls on every tab.
        /// </summary>
        public UltraTabSharedControlsPage SharedControlsPage { get; set; }
        /// <summary>
        /// CloseButtonLocation is only stored: tab headers get no close button whatever the value,
        /// unlike Infragistics, which shows close buttons where this setting puts them.
        /// </summary>
        public Infragistics.Win.UltraWinTabs.TabCloseButtonLocation CloseButtonLocation { get; set; }
        /// <summary>
        /// Appearance is only stored and never applied to the headers or pages, unlike
        /// Infragistics, which draws with it.
        /// </summary>
        public AppearanceBase Appearance { get; set; } = new Appearance();
        public event SelectedTabChangedEventHandler SelectedTabChanged;

        public UltraTab SelectedTab { get { return selected; } set { if (value != null) Select(value); } }
        public UltraTab ActiveTab { get { return selected; } set { if (value != null) Select(value); } }

        internal void TabAdded(UltraTab tab)
        {
            headers.Items.Add(tab.Header);
            if (tab.TabPage != null) tab.TabPage.Visible = false;
            if (selected == null && tab.Visible) Select(tab);
        }

        internal void TabVisibilityChanged(UltraTab tab)
        {
            if (tab != selected || tab.Visible) return;
            foreach (UltraTab t in Tabs) if (t.Visible) { Select(t); return; }
        }

        internal void Select(UltraTab tab)
        {
            if (tab == selected) return;
            UltraTab previous = selected;
            selected = tab;
            foreach (UltraTab t in Tabs)
            {
                t.Header.Checked = t == tab;
                if (t.TabPage != null && t != tab) t.TabPage.Visible = false;
            }
            if (tab.TabPage != null)
            {
                if (tab.TabPage.Parent != this) Controls.Add(tab.TabPage);
                tab.TabPage.Dock = DockStyle.Fill;
                tab.TabPage.Visible = true;
                tab.TabPage.BringToFront();
            }
            SelectedTabChanged?.Invoke(this, new SelectedTabChangedEventArgs(previous, tab));
        }
    }
}
