// Stand-in for Infragistics.Win types the grid needs: the modifier keys of key mappings.
using System;

namespace Infragistics.Win
{
    [Flags]
    public enum SpecialKeys { None = 0, Shift = 1, Ctrl = 2, Alt = 4, ShiftCtrl = 3, ShiftAlt = 5, CtrlAlt = 6, All = 7 }
}
