// Stand-in for Infragistics.Win.UltraWinMaskedEdit: the mask modes, tab navigation and editor actions the screens name.
namespace Infragistics.Win.UltraWinMaskedEdit
{
    public enum MaskMode { Raw, IncludeLiterals, IncludePromptChars, IncludeBoth, IncludeLiteralsWithPadding }
    public enum MaskedEditTabNavigation { NextControl, NextSection }
    public enum MaskedEditAction { EnterEditMode, ExitEditMode }
}
