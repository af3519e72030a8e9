// Stand-in for Infragistics.Win.UltraWinDock: the dock manager hosts each pane's control in a
// DockableWindow inside a WindowDockingArea docked on the host form (as the designers lay them out);
// panes are found by control or key, closed and reopened, and docked to another side.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinDock
{
    public enum DockedLocation { Floating, DockedLeft, DockedRight, DockedTop, DockedBottom }
    public enum DockedSide { Left, Right, Top, Bottom }
    public enum DockAreaLayoutStyle { Default, FillContainer }
    public enum CaptionGrabHandleStyle { Default, None, Standard }
    public enum DragWindowStyle { Default, Standard, LayeredWindow, LayeredWindowWithIndicators }
    public enum CaptionButtonAlignment { Default, Left, Right }

    public partial class PaneSettings
    {
        public DefaultableBoolean AllowClose { get; set; }
        public DefaultableBoolean AllowResize { get; set; }
        public DefaultableBoolean ShowCaption { get; set; }
        public CaptionGrabHandleStyle GrabHandleStyle { get; set; }
    }

    public abstract partial class DockablePaneBase
    {
        private bool closed;
        public string Key { get; set; }
        public string Text { get; set; }
        public Size Size { get; set; }
        public PaneSettings Settings { get; } = new PaneSettings();
        public UltraDockManager Manager { get; internal set; }
        public DockAreaPane DockAreaPane { get; internal set; }

        public bool Closed
        {
            get { return closed; }
            set { closed = value; OnClosedChanged(); }
        }
        public void Close() { Closed = true; }
        public void Show() { Closed = false; }
        protected virtual void OnClosedChanged() { }

        // Docks the pane's area on that side of the host.
        public virtual void Dock(DockedSide side) { }
    }

    public partial class DockableControlPane : DockablePaneBase
    {
        public DockableControlPane() { }
        /// <summary>
        /// All five arguments are dropped in this stub, so the pane gets no identity or parent
        /// placement from them, unlike Infragistics, where they give the pane its id and its
        /// floating and docked parents and positions in the saved layout.
        /// </summary>
        public DockableControlPane(Guid id, Guid floatingParentId, int floatingIndex, Guid dockedParentId, int dockedIndex) { }
        public DockableControlPane(string key, string text, Control control) { Key = key; Text = text; Control = control; }

        public Control Control { get; set; }
        public Size FlyoutSize { get; set; }
        public Rectangle OriginalControlBounds { get; set; }

        // The DockableWindow that holds the control, when the designer put it in one.
        internal Control Window { get { return Control == null ? null : Control.Parent as DockableWindow; } }

        protected override void OnClosedChanged()
        {
            Control w = (Control)Window ?? Control;
            if (w == null) return;
            w.Visible = !Closed;
            Control area = w.Parent as WindowDockingArea;
            if (area != null)
            {
                bool any = false;
                foreach (Control c in area.Controls) any |= c == w ? !Closed : c.Visible;
                area.Visible = any;
            }
        }

        public override void Dock(DockedSide side)
        {
            Closed = false;
            Control w = Window;
            Control area = w == null ? Control : (w.Parent ?? w);
            if (area == null) return;
            area.Dock = side == DockedSide.Left ? DockStyle.Left : side == DockedSide.Right ? DockStyle.Right : side == DockedSide.Top ? DockStyle.Top : DockStyle.Bottom;
        }
    }

    public partial class DockablePanesCollection : List<DockablePaneBase>
    {
        private readonly DockAreaPane owner;
        internal DockablePanesCollection(DockAreaPane owner) { this.owner = owner; }
        public new void Add(DockablePaneBase pane) { pane.DockAreaPane = owner; pane.Manager = owner.Manager; base.Add(pane); }
        public new void AddRange(IEnumerable<DockablePaneBase> panes) { foreach (DockablePaneBase p in panes) Add(p); }
        public DockablePaneBase this[string key] { get { return Find(p => p.Key == key); } }
    }

    public partial class DockAreaPane : DockablePaneBase
    {
        public DockAreaPane(DockedLocation location) { DockedLocation = location; Panes = new DockablePanesCollection(this); }
        /// <summary>
        /// The id is dropped in this stub, unlike Infragistics, where it becomes the area's id,
        /// which other panes and saved layouts refer to.
        /// </summary>
        public DockAreaPane(DockedLocation location, Guid id) : this(location) { }

        public DockedLocation DockedLocation { get; private set; }
        public DockablePanesCollection Panes { get; private set; }
        public PaneSettings DefaultPaneSettings { get; } = new PaneSettings();
        public Guid DockedBefore { get; set; }
        public Point FloatingLocation { get; set; }
        public bool Maximized { get; set; }
        public int SelectedTabIndex { get; set; }
        public string TextTab { get; set; }
        public Size UnfilledSize { get; set; }

        public override void Dock(DockedSide side) { foreach (DockablePaneBase p in Panes) p.Dock(side); }
    }

    public partial class DockAreasCollection : List<DockAreaPane>
    {
        private readonly UltraDockManager manager;
        internal DockAreasCollection(UltraDockManager manager) { this.manager = manager; }
        public new void Add(DockAreaPane area) { area.Manager = manager; foreach (DockablePaneBase p in area.Panes) p.Manager = manager; base.Add(area); }
        public new void AddRange(IEnumerable<DockAreaPane> areas) { foreach (DockAreaPane a in areas) Add(a); }
    }

    public partial class UltraDockManager : Component, ISupportInitialize
    {
        public UltraDockManager() { DockAreas = new DockAreasCollection(this); }
        public UltraDockManager(IContainer container) : this() { container?.Add(this); }

        public DockAreasCollection DockAreas { get; private set; }
        public PaneSettings DefaultPaneSettings { get; } = new PaneSettings();
        public ContainerControl HostControl { get; set; }
        public UIElementBorderStyle BorderStyleSplitterBars { get; set; }
        public CaptionButtonAlignment CaptionButtonAlignment { get; set; }
        public bool CompressUnpinnedTabs { get; set; }
        public DragWindowStyle DragWindowStyle { get; set; }
        public bool HideFloatingPanesWhenDeactivated { get; set; }
        public DockAreaLayoutStyle LayoutStyle { get; set; }
        public bool ShowCloseButton { get; set; }
        public bool ShowDisabledButtons { get; set; }
        public DefaultableBoolean ShowMenuButton { get; set; }
        public bool ShowPinButton { get; set; }
        public bool ShowToolTips { get; set; }
        public DefaultableBoolean ShowUnpinnedTabAreas { get; set; }

        void ISupportInitialize.BeginInit() { }

        // Each pane's control fills its dockable window.
        void ISupportInitialize.EndInit()
        {
            foreach (DockableControlPane p in ControlPanes)
                if (p.Control != null && p.Window != null) { p.Control.Dock = DockStyle.Fill; p.Window.Dock = DockStyle.Fill; }
        }

        public IEnumerable<DockableControlPane> ControlPanes
        {
            get
            {
                foreach (DockAreaPane a in DockAreas)
                    foreach (DockablePaneBase p in a.Panes)
                        if (p is DockableControlPane) yield return (DockableControlPane)p;
            }
        }

        public DockableControlPane PaneFromControl(Control control)
        {
            foreach (DockableControlPane p in ControlPanes) if (p.Control == control) return p;
            return null;
        }

        // A pane's key is its own Key, else the name of its control.
        public DockablePaneBase PaneFromKey(string key)
        {
            foreach (DockableControlPane p in ControlPanes)
                if (p.Key == key || (p.Key == null && p.Control != null && p.Control.Name == key)) return p;
            foreach (DockAreaPane a in DockAreas) if (a.Key == key) return a;
            return null;
        }

        public void BeginUpdate() { HostControl?.SuspendLayout(); }
        public void EndUpdate() { HostControl?.ResumeLayout(true); }
        public void ShowAll() { foreach (DockableControlPane p in ControlPanes) p.Closed = false; }
        public void HideAll() { foreach (DockableControlPane p in ControlPanes) p.Closed = true; }

        // Saves which panes are closed and where their areas are docked.
        public void SaveAsXML(string fileName)
        {
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            System.Xml.XmlElement root = doc.CreateElement("DockLayout");
            doc.AppendChild(root);
            foreach (DockableControlPane p in ControlPanes)
            {
                if (p.Control == null) continue;
                System.Xml.XmlElement e = doc.CreateElement("Pane");
                e.SetAttribute("control", p.Control.Name);
                e.SetAttribute("closed", p.Closed.ToString());
                Control area = p.Window?.Parent;
                if (area != null) e.SetAttribute("dock", area.Dock.ToString());
                root.AppendChild(e);
            }
            doc.Save(fileName);
        }

        /// <summary>
        /// Panes are matched by control name, and a file element with no "closed" attribute makes
        /// bool.Parse throw. Areas and panes that are not in the file keep their current state.
        /// </summary>
        public void LoadFromXML(string fileName)
        {
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            doc.Load(fileName);
            foreach (System.Xml.XmlElement e in doc.DocumentElement.SelectNodes("Pane"))
                foreach (DockableControlPane p in ControlPanes)
                {
                    if (p.Control == null || p.Control.Name != e.GetAttribute("control")) continue;
                    p.Closed = bool.Parse(e.GetAttribute("closed"));
                    Control area = p.Window?.Parent;
                    if (area != null && e.HasAttribute("dock")) area.Dock = (DockStyle)Enum.Parse(typeof(DockStyle), e.GetAttribute("dock"));
                }
        }
    }

    // The docked strip that holds the dockable windows of one dock area.
    public partial class WindowDockingArea : Panel
    {
        public UltraDockManager Owner { get; set; }
    }

    // The window that holds one pane's control.
    public partial class DockableWindow : Panel
    {
        public UltraDockManager Owner { get; set; }
    }

    // The fly-out of unpinned panes: no pane is unpinned here, so it stays empty and hidden.
    public partial class AutoHideControl : Control
    {
        public AutoHideControl() { Visible = false; }
        public UltraDockManager Owner { get; set; }
    }

    // The edge strip with the tabs of unpinned panes; empty here.
    public partial class UnpinnedTabArea : Control
    {
        public UltraDockManager Owner { get; set; }
    }
}
