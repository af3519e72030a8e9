// Stand-in for Infragistics UltraWinGrid key action mappings: a key, in a grid state, performs a grid action.
using System.Collections.Generic;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
    public partial class GridKeyActionMapping
    {
        public GridKeyActionMapping(Keys keyCode, UltraGridAction actionCode, UltraGridState stateDisallowed, UltraGridState stateRequired, SpecialKeys specialKeysDisallowed, SpecialKeys specialKeysRequired)
        {
            KeyCode = keyCode; ActionCode = actionCode; StateDisallowed = stateDisallowed; StateRequired = stateRequired;
            SpecialKeysDisallowed = specialKeysDisallowed; SpecialKeysRequired = specialKeysRequired;
        }

        public Keys KeyCode { get; set; }
        public UltraGridAction ActionCode { get; set; }
        public UltraGridState StateDisallowed { get; set; }
        public UltraGridState StateRequired { get; set; }
        public SpecialKeys SpecialKeysDisallowed { get; set; }
        public SpecialKeys SpecialKeysRequired { get; set; }

        internal bool SpecialKeysMatch(Keys keyData)
        {
            SpecialKeys down = 0;
            if ((keyData & Keys.Shift) != 0) down |= SpecialKeys.Shift;
            if ((keyData & Keys.Control) != 0) down |= SpecialKeys.Ctrl;
            if ((keyData & Keys.Alt) != 0) down |= SpecialKeys.Alt;
            return (down & SpecialKeysRequired) == SpecialKeysRequired && (down & SpecialKeysDisallowed) == 0;
        }
    }

    public partial class GridKeyActionMappings : List<GridKeyActionMapping> { }
}
