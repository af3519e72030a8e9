// Stand-in for Infragistics.Win.UltraWinTree.UltraTree: a tree of keyed nodes on a Windows Forms
// TreeView; nodes are found by key or point, selection and activation raise AfterSelect and
// AfterActivate, and moving over a node's text raises MouseEnterElement with a NodeTextUIElement.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTree
{
    public enum NodePosition { First, Last, Next, Previous }
    public enum CellClickAction { Default, ActivateCell, EditCell, SelectNodeOnly }
    public enum SelectionBehavior { Default, Grow, Single }
    public enum SelectType { Default, None, Single, Extended, ExtendedAutoDrag, SingleAutoDrag }
    public enum UltraTreeDisplayStyle { Standard, WindowsVista }
    public enum ShowExpansionIndicator { Default, Always, Never, CheckOnExpand, CheckOnDisplay }

    public partial class Override
    {
        public CellClickAction CellClickAction { get; set; }
        public SelectType SelectionType { get; set; }
        /// <summary>
        /// Of these appearances the stub only uses NodeAppearance.Image, and only when Refresh
        /// runs. The selected, active and hot-tracking appearances and HotTracking are stored but
        /// never drawn, whereas Infragistics paints nodes with them.
        /// </summary>
        public AppearanceBase NodeAppearance { get; set; } = new Appearance();
        public AppearanceBase SelectedNodeAppearance { get; set; } = new Appearance();
        public AppearanceBase ActiveNodeAppearance { get; set; } = new Appearance();
        public AppearanceBase HotTrackingNodeAppearance { get; set; } = new Appearance();
        public DefaultableBoolean HotTracking { get; set; }
        public ShowExpansionIndicator ShowExpansionIndicator { get; set; }
    }

    public partial class TreeNodesCollection : IEnumerable<UltraTreeNode>
    {
        private readonly List<UltraTreeNode> nodes = new List<UltraTreeNode>();
        private readonly UltraTree tree;
        private readonly UltraTreeNode parent;
        internal TreeNodesCollection(UltraTree tree, UltraTreeNode parent) { this.tree = tree; this.parent = parent; }

        internal UltraTree Tree { get { return tree ?? parent?.Control; } }
        private TreeNodeCollection InnerNodes { get { return parent != null ? parent.Inner.Nodes : tree.Inner.Nodes; } }

        public int Count { get { return nodes.Count; } }
        public UltraTreeNode this[int index] { get { return nodes[index]; } }
        public UltraTreeNode this[string key] { get { return nodes.Find(n => n.Key == key); } }
        public bool Exists(string key) { return this[key] != null; }
        public int IndexOf(UltraTreeNode node) { return nodes.IndexOf(node); }

        public UltraTreeNode Add() { return Add(new UltraTreeNode()); }
        public UltraTreeNode Add(string key) { return Add(key, key); }
        public UltraTreeNode Add(string key, string text) { return Add(new UltraTreeNode(key, text)); }
        public UltraTreeNode Add(UltraTreeNode node) { return Insert(nodes.Count, node); }
        public void AddRange(UltraTreeNode[] range) { foreach (UltraTreeNode n in range) Add(n); }
        public UltraTreeNode Insert(int index, UltraTreeNode node)
        {
            UltraTree t = Tree;
            if (node.Key != null && t != null && t.GetNodeByKey(node.Key) != null) throw new ArgumentException("Key already exists: " + node.Key);
            node.ParentCollection = this;
            node.Parent = parent;
            nodes.Insert(index, node);
            InnerNodes.Insert(index, node.Inner);
            return node;
        }

        public void Remove(UltraTreeNode node)
        {
            if (!nodes.Remove(node)) return;
            Tree?.Unselect(node);
            node.Inner.Remove();
            node.ParentCollection = null;
            node.Parent = null;
        }
        public void RemoveAt(int index) { Remove(nodes[index]); }
        public void Clear() { foreach (UltraTreeNode n in nodes.ToArray()) Remove(n); }

        public IEnumerator<UltraTreeNode> GetEnumerator() { return nodes.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return nodes.GetEnumerator(); }
    }

    public partial class UltraTreeNode
    {
        internal readonly TreeNode Inner = new TreeNode();
        internal TreeNodesCollection ParentCollection;

        public UltraTreeNode() { Inner.Tag = this; Nodes = new TreeNodesCollection(null, this); }
        public UltraTreeNode(string key) : this(key, key) { }
        public UltraTreeNode(string key, string text) : this() { Key = key; Text = text; }

        public string Key { get { return Inner.Name; } set { Inner.Name = value; } }
        public string Text { get { return Inner.Text; } set { Inner.Text = value; } }
        public object Tag { get; set; }
        public TreeNodesCollection Nodes { get; private set; }
        public UltraTreeNode Parent { get; internal set; }
        public UltraTree Control { get { return ParentCollection?.Tree; } }
        public Override Override { get; } = new Override();
        public int Level { get { return Parent == null ? 0 : Parent.Level + 1; } }
        public int Index { get { return ParentCollection == null ? -1 : ParentCollection.IndexOf(this); } }
        public bool HasNodes { get { return Nodes.Count > 0; } }
        /// <summary>
        /// Visible and Enabled are only stored here. A hidden or disabled node stays shown and
        /// clickable in the TreeView, whereas Infragistics hides or disables the node.
        /// </summary>
        public bool Visible { get; set; } = true;
        public bool Enabled { get; set; } = true;
        public string FullPath { get { return Parent == null ? Text : Parent.FullPath + "\\" + Text; } }

        public bool Expanded
        {
            get { return Inner.IsExpanded; }
            set { if (value) Inner.Expand(); else Inner.Collapse(); }
        }

        public bool Selected
        {
            get { UltraTree t = Control; return t != null && t.SelectedNodes.Contains(this); }
            set { UltraTree t = Control; if (t == null) return; if (value) t.Select(this, false); else t.Unselect(this); }
        }

        public void Remove() { ParentCollection?.Remove(this); }
        public void ExpandAll() { Inner.ExpandAll(); }
        public void CollapseAll() { Inner.Collapse(false); }

        public UltraTreeNode GetSibling(NodePosition position)
        {
            if (ParentCollection == null) return null;
            int i = Index, n = ParentCollection.Count;
            switch (position)
            {
                case NodePosition.First: return ParentCollection[0];
                case NodePosition.Last: return ParentCollection[n - 1];
                case NodePosition.Next: return i + 1 < n ? ParentCollection[i + 1] : null;
                default: return i > 0 ? ParentCollection[i - 1] : null;
            }
        }

        // Shows the node's appearance image in the tree.
        internal void ApplyImage() { Control?.SetImage(this, Override.NodeAppearance.Image as Image); }
    }

    public partial class SelectedNodesCollection : IEnumerable<UltraTreeNode>
    {
        internal readonly List<UltraTreeNode> Nodes = new List<UltraTreeNode>();
        private readonly UltraTree tree;
        internal SelectedNodesCollection(UltraTree tree) { this.tree = tree; }
        public int Count { get { return Nodes.Count; } }
        public UltraTreeNode this[int index] { get { return Nodes[index]; } }
        public bool Contains(UltraTreeNode node) { return Nodes.Contains(node); }
        public void Add(UltraTreeNode node) { tree.Select(node, true); }
        public void AddRange(UltraTreeNode[] nodes) { foreach (UltraTreeNode n in nodes) tree.Select(n, true); }
        public void Clear() { tree.ClearSelection(); }
        public UltraTreeNode[] All { get { return Nodes.ToArray(); } }
        public IEnumerator<UltraTreeNode> GetEnumerator() { return Nodes.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return Nodes.GetEnumerator(); }
    }

    public partial class NodeEventArgs : EventArgs
    {
        public NodeEventArgs(UltraTreeNode node) { TreeNode = node; }
        public UltraTreeNode TreeNode { get; private set; }
    }
    public delegate void AfterNodeChangedEventHandler(object sender, NodeEventArgs e);

    public partial class SelectEventArgs : EventArgs
    {
        public SelectEventArgs(SelectedNodesCollection newSelections) { NewSelections = newSelections; }
        public SelectedNodesCollection NewSelections { get; private set; }
    }
    public delegate void AfterNodeSelectEventHandler(object sender, SelectEventArgs e);

    public partial class UltraTreeEventManager
    {
        public bool AllEventsEnabled { get; set; } = true;
    }

    // The text area of a node, passed with MouseEnterElement.
    public partial class NodeTextUIElement : UIElement
    {
        public NodeTextUIElement(UltraTreeNode node, Rectangle rect) : base(null, rect, node) { Node = node; }
        public UltraTreeNode Node { get; private set; }
    }

    public partial class UltraTree : UltraControlBase
    {
        internal readonly TreeView Inner = new TreeView();
        private readonly ImageList images = new ImageList();
        private UltraTreeNode hovered;
        private bool syncing;

        public UltraTree()
        {
            Nodes = new TreeNodesCollection(this, null);
            SelectedNodes = new SelectedNodesCollection(this);
            Inner.Dock = DockStyle.Fill;
            Inner.ImageList = images;
            images.ColorDepth = ColorDepth.Depth32Bit;
            Controls.Add(Inner);
            Inner.AfterSelect += (s, e) =>
            {
                if (syncing) return;
                UltraTreeNode n = (UltraTreeNode)e.Node.Tag;
                bool add = (ModifierKeys & Keys.Control) != 0 && Override.SelectionType != SelectType.Single && Override.SelectionType != SelectType.Default;
                Select(n, add);
            };
            Inner.MouseMove += (s, e) =>
            {
                TreeNode hit = Inner.GetNodeAt(e.Location);
                UltraTreeNode n = hit != null && hit.Bounds.Contains(e.Location) ? (UltraTreeNode)hit.Tag : null;
                if (n != hovered && n != null && EventManager.AllEventsEnabled) MouseEnterElement?.Invoke(this, new UIElementEventArgs(new NodeTextUIElement(n, hit.Bounds)));
                hovered = n;
                OnMouseMove(e);
            };
            Inner.MouseDown += (s, e) =>
            {
                TreeNode hit = Inner.GetNodeAt(e.Location);
                if (hit != null && e.Button == MouseButtons.Right) Inner.SelectedNode = hit;
                OnMouseDown(e);
            };
            Inner.MouseUp += (s, e) => OnMouseUp(e);
            Inner.Click += (s, e) => OnClick(e);
            Inner.DoubleClick += (s, e) => OnDoubleClick(e);
            Inner.KeyDown += (s, e) => OnKeyDown(e);
            Inner.KeyUp += (s, e) => OnKeyUp(e);
            Inner.GotFocus += (s, e) => OnGotFocus(e);
            Inner.LostFocus += (s, e) => OnLostFocus(e);
            Inner.Enter += (s, e) => OnEnter(e);
        }

        public TreeNodesCollection Nodes { get; private set; }
        public SelectedNodesCollection SelectedNodes { get; private set; }
        public Override Override { get; set; } = new Override();
        public UltraTreeEventManager EventManager { get; } = new UltraTreeEventManager();
        /// <summary>
        /// DisplayStyle, SelectionBehavior, ImageTransparentColor and BorderStyle are kept but have
        /// no effect on the TreeView in this stub. Infragistics applies them to the control's
        /// drawing and selection.
        /// </summary>
        public UltraTreeDisplayStyle DisplayStyle { get; set; }
        public SelectionBehavior SelectionBehavior { get; set; }
        public Color ImageTransparentColor { get; set; }
        public Color NodeConnectorColor { get { return Inner.LineColor; } set { Inner.LineColor = value; } }
        public UIElementBorderStyle BorderStyle { get; set; }
        public bool HideSelection { get { return Inner.HideSelection; } set { Inner.HideSelection = value; } }

        public event AfterNodeSelectEventHandler AfterSelect;
        public event AfterNodeChangedEventHandler AfterActivate;
        public event UIElementEventHandler MouseEnterElement;

        public UltraTreeNode ActiveNode
        {
            get { return Inner.SelectedNode == null ? null : (UltraTreeNode)Inner.SelectedNode.Tag; }
            // Setting ActiveNode goes through Select, so it also replaces the selection with this
            // node and raises AfterSelect. Infragistics keeps the active node apart from the
            // selected nodes. A null value is ignored here, so the active node cannot be cleared
            // this way.
            set { if (value != null) Select(value, false); }
        }

        public UltraTreeNode GetNodeByKey(string key) { return Find(Nodes, key); }
        private static UltraTreeNode Find(TreeNodesCollection nodes, string key)
        {
            foreach (UltraTreeNode n in nodes)
            {
                if (n.Key == key) return n;
                UltraTreeNode c = Find(n.Nodes, key);
                if (c != null) return c;
            }
            return null;
        }

        public UltraTreeNode GetNodeFromPoint(Point point)
        {
            TreeNode hit = Inner.GetNodeAt(point);
            return hit == null ? null : (UltraTreeNode)hit.Tag;
        }
        public UltraTreeNode GetNodeFromPoint(int x, int y) { return GetNodeFromPoint(new Point(x, y)); }

        public void CollapseAll() { Inner.CollapseAll(); }
        public void ExpandAll() { Inner.ExpandAll(); }
        public void BeginUpdate() { Inner.BeginUpdate(); }
        public void EndUpdate() { Inner.EndUpdate(); }

        // Selects the node (adding it to the selection when asked) and makes it the active node.
        internal void Select(UltraTreeNode node, bool add)
        {
            // Selecting the one node already selected changes nothing and raises no event.
            if (SelectedNodes.Nodes.Count == 1 && SelectedNodes.Nodes[0] == node && Inner.SelectedNode == node.Inner) return;
            if (!add) { foreach (UltraTreeNode n in SelectedNodes.Nodes) n.Inner.BackColor = Color.Empty; SelectedNodes.Nodes.Clear(); }
            if (!SelectedNodes.Nodes.Contains(node)) SelectedNodes.Nodes.Add(node);
            if (add) foreach (UltraTreeNode n in SelectedNodes.Nodes) if (n != node) n.Inner.BackColor = SystemColors.ControlLight;
            bool activated = Inner.SelectedNode != node.Inner;
            syncing = true;
            Inner.SelectedNode = node.Inner;
            syncing = false;
            if (!EventManager.AllEventsEnabled) return;
            if (activated) AfterActivate?.Invoke(this, new NodeEventArgs(node));
            AfterSelect?.Invoke(this, new SelectEventArgs(SelectedNodes));
        }

        internal void Unselect(UltraTreeNode node)
        {
            if (!SelectedNodes.Nodes.Remove(node)) return;
            node.Inner.BackColor = Color.Empty;
            if (Inner.SelectedNode == node.Inner) { syncing = true; Inner.SelectedNode = null; syncing = false; }
        }

        internal void ClearSelection()
        {
            foreach (UltraTreeNode n in SelectedNodes.Nodes.ToArray()) Unselect(n);
        }

        internal void SetImage(UltraTreeNode node, Image image)
        {
            if (image == null) { node.Inner.ImageKey = ""; return; }
            string key = System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(image).ToString();
            if (!images.Images.ContainsKey(key)) images.Images.Add(key, image);
            node.Inner.ImageKey = node.Inner.SelectedImageKey = key;
        }

        /// <summary>
        /// NodeAppearance.Image reaches the TreeView only when Refresh walks every node.
        /// Infragistics shows an appearance image as soon as it is set.
        /// </summary>
        public override void Refresh()
        {
            foreach (UltraTreeNode n in AllNodes(Nodes)) n.ApplyImage();
            base.Refresh();
        }

        private static IEnumerable<UltraTreeNode> AllNodes(TreeNodesCollection nodes)
        {
            foreach (UltraTreeNode n in nodes)
            {
                yield return n;
                foreach (UltraTreeNode c in AllNodes(n.Nodes)) yield return c;
            }
        }

        protected override void Dispose(bool disposing) { if (disposing) images.Dispose(); base.Dispose(disposing); }
    }
}
