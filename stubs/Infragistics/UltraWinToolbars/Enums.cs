// Stand-in for Infragistics.Win.UltraWinToolbars: the enums, event arguments and handlers of the toolbars manager.
using System;
using System.ComponentModel;

namespace Infragistics.Win.UltraWinToolbars
{
    public enum DockedPosition { Top, Bottom, Left, Right, Floating }
    public enum ToolDisplayStyle { DefaultForToolType, ImageOnlyOnToolbars, ImageAndText, TextOnlyAlways, TextOnlyInMenus, ImageAndTextOnRight }
    public enum GrabHandleStyle { Default, None, Standard, NoGlyph, Hidden }
    public enum DropDownArrowStyle { Default, None, Standard, Segmented, Filled }
    [Flags] public enum RuntimeCustomizationOptions { None = 0, Move = 1, AllowToolbarCustomization = 2, All = 0xFF }
    public enum PopupStyle { Default, Menu, Toolbar, Fancy }
    public enum FormDisplayStyle { Default, Standard, RoundedSizable, RoundedFixed }
    public enum VerticalDisplayStyle { Default, Hide, Above, Rotate }
    public enum ToolbarEventIds { ToolClick, ToolClicked, ToolValueChanged, StateButtonChecked, BeforeToolDropdown, AfterToolDropdown, MouseEnterElement }

    public partial class ToolEventArgs : EventArgs
    {
        public ToolEventArgs(ToolBase tool) { Tool = tool; }
        public ToolBase Tool { get; private set; }
    }
    public delegate void ToolEventHandler(object sender, ToolEventArgs e);

    public partial class ToolClickEventArgs : ToolEventArgs
    {
        public ToolClickEventArgs(ToolBase tool, ListToolItem listToolItem) : base(tool) { ListToolItem = listToolItem; }
        public ListToolItem ListToolItem { get; private set; }
    }
    public delegate void ToolClickEventHandler(object sender, ToolClickEventArgs e);

    // Placeholder for the list item of a list tool; no list tools are used, so it stays null.
    public partial class ListToolItem { }

    public partial class ToolDropdownEventArgs : ToolEventArgs
    {
        public ToolDropdownEventArgs(ToolBase tool) : base(tool) { }
    }
    public delegate void ToolDropdownEventHandler(object sender, ToolDropdownEventArgs e);

    public partial class BeforeToolDropdownEventArgs : ToolEventArgs
    {
        public BeforeToolDropdownEventArgs(ToolBase tool) : base(tool) { }
        public bool Cancel { get; set; }
    }
    public delegate void BeforeToolDropdownEventHandler(object sender, BeforeToolDropdownEventArgs e);

    // Switches single toolbar events off and on, as the screens do around changes made from code.
    public partial class ToolbarsEventManager
    {
        private readonly System.Collections.Generic.HashSet<ToolbarEventIds> disabled = new System.Collections.Generic.HashSet<ToolbarEventIds>();
        public void SetEnabled(ToolbarEventIds id, bool enabled) { if (enabled) disabled.Remove(id); else disabled.Add(id); }
        public bool IsEnabled(ToolbarEventIds id) { return !disabled.Contains(id); }
    }

    // The element kinds passed with MouseEnterElement; the screens compare their type names.
    public partial class ButtonToolUIElement : UIElement { public ButtonToolUIElement(ToolBase tool) { AddContext(tool); } }
    public partial class PopupMenuItemUIElement : UIElement { public PopupMenuItemUIElement(ToolBase tool) { AddContext(tool); } }
    public partial class ToolbarUIElement : UIElement { public ToolbarUIElement(UltraToolbar toolbar) { AddContext(toolbar); } }
    public partial class UltraToolbarsDockAreaUIElement : UIElement { }
}
