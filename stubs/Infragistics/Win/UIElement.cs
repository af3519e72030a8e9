// Stand-in for Infragistics.Win.UIElement: a rectangle of a control with the objects it shows (row, cell, node, tool), for hit tests.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public partial class UIElement
    {
        private readonly List<object> contexts = new List<object>();
        private readonly List<UIElement> children = new List<UIElement>();

        public UIElement() { }
        public UIElement(UIElement parent, Rectangle rect, params object[] context)
        {
            Rect = rect;
            if (context != null) contexts.AddRange(context);
            if (parent != null) parent.AddChild(this);
        }

        public UIElement Parent { get; private set; }
        public Rectangle Rect { get; set; }
        public Control Control { get; set; }
        public IList<UIElement> ChildElements { get { return children; } }

        public void AddChild(UIElement child) { child.Parent = this; children.Add(child); }
        public void AddContext(object context) { contexts.Add(context); }

        public object GetContext(Type type) { return GetContext(type, true); }
        public virtual object GetContext(Type type, bool checkParentElementContexts)
        {
            foreach (object c in contexts)
                if (c != null && (type == null || type.IsInstanceOfType(c))) return c;
            return checkParentElementContexts && Parent != null ? Parent.GetContext(type, true) : null;
        }

        /// <summary>The deepest element whose rectangle holds the point, or null.</summary>
        public virtual UIElement ElementFromPoint(Point point)
        {
            if (!Rect.Contains(point)) return null;
            for (int i = children.Count - 1; i >= 0; i--)
            {
                UIElement hit = children[i].ElementFromPoint(point);
                if (hit != null) return hit;
            }
            return this;
        }
    }

    public partial class UIElementEventArgs : EventArgs
    {
        public UIElementEventArgs(UIElement element) { Element = element; }
        public UIElement Element { get; private set; }
    }

    public delegate void UIElementEventHandler(object sender, UIElementEventArgs e);
}
