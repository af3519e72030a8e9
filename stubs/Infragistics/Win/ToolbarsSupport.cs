// Stand-in for Infragistics.Win members the list view, tree and toolbars need and the core files lack:
// the draw-filter interface a list view holds, and the search for a descendant element by type.
using System;

namespace Infragistics.Win
{
    // A filter that draws elements of a control in its own way; the list view keeps the one set.
    public partial interface IUIElementDrawFilter { }

    public partial class UIElement
    {
        // The first element below this one (depth first) of that type, or null.
        public UIElement GetDescendant(Type type)
        {
            foreach (UIElement child in ChildElements)
            {
                if (type.IsInstanceOfType(child)) return child;
                UIElement found = child.GetDescendant(type);
                if (found != null) return found;
            }
            return null;
        }
    }
}
