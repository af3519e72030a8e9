// Stand-in for Infragistics UltraWinGrid: the enumerations the grid's callers set and read.
using System;

namespace Infragistics.Win.UltraWinGrid
{
    public enum Activation { AllowEdit, ActivateOnly, NoEdit, Disabled }
    public enum CellClickAction { Default, Edit, RowSelect, CellSelect, EditAndSelectText, SelectNodeOnly }
    public enum SelectType { Default, None, Single, Extended, ExtendedAutoDrag, SingleAutoDrag }
    public enum ScrollStyle { Default, Immediate, Deferred }
    public enum ScrollBounds { ScrollToLastItem, ScrollToFill }
    public enum ExcludeFromColumnChooser { Default, True, False }
    public enum HeaderClickAction { Default, Select, SortSingle, SortMulti, ExternalSortSingle, ExternalSortMulti }
    public enum ViewStyle { SingleBand, MultiBand }
    public enum ViewStyleBand { Vertical, Horizontal, OutlookGroupBy }
    public enum FilterUIType { Default, HeaderIcons, FilterRow }
    public enum AutoFitStyle { None, ResizeAllColumns, ExtendLastColumn }
    public enum FilterOperatorDefaultValue { Default, Equals, NotEquals, LessThan, LessThanOrEqualTo, GreaterThan, GreaterThanOrEqualTo, Contains, StartsWith, EndsWith, Like }
    public enum FilterComparisionOperator { Equals, NotEquals, LessThan, LessThanOrEqualTo, GreaterThan, GreaterThanOrEqualTo, Like, Match, NotLike, DoesNotMatch, StartsWith, DoesNotStartWith, EndsWith, DoesNotEndWith, Contains, DoesNotContain, Custom }
    public enum SortIndicator { None, Ascending, Descending, Disabled }
    public enum AllowAddNew { Default, Yes, No, TemplateOnBottom, TemplateOnTop, FixedAddRowOnTop, FixedAddRowOnBottom }
    public enum RowSelectorHeaderStyle { Default, None, ExtendFirstColumn, SeparateElement, ColumnChooserButton }
    public enum ColumnSizingArea { Default, HeadersOnly, CellsOnly, EntireColumn }
    public enum TabNavigation { NextCell, NextControl, NextControlOnLastCell }
    public enum SupportDataErrorInfo { Default, None, RowsOnly, CellsOnly, RowsAndCells }
    public enum RowSizing { Default, Fixed, Free, Sychronized, AutoFixed, AutoFree }
    [Flags] public enum PropertyCategories { Bands = 1, Columns = 2, Groups = 4, Appearances = 8, SortedColumns = 16, ColScrollRegions = 32, RowScrollRegions = 64, General = 128, ValueLists = 256, UnboundColumns = 512, ColumnFilters = 1024, Summaries = 2048, All = 4095 }
    public enum FilterOperandStyle { Default, None, Edit, Combo, DropDownList, UseColumnEditor, ExcelStyleOperands, FilterUIProvider }
    public enum FilterClearButtonLocation { Default, Row, Cell, RowAndCell, Hidden }
    public enum ColumnAutoSizeMode { Default, None, VisibleRows, SiblingRowsOnly, AllRowsInBand, SmartFit }
    public enum AllowColSwapping { Default, NotAllowed, WithinBand, WithinGroup }
    public enum AllowColMoving { Default, NotAllowed, WithinBand, WithinGroup }
    public enum UltraGridAction { EnterEditMode, ExitEditMode, EnterEditModeAndDropdown, CommitRow, UndoCell, UndoRow, NextRow, PrevRow, FirstRowInBand, LastRowInBand, AboveCell, BelowCell, NextCell, PrevCell, NextCellByTab, PrevCellByTab, DeleteRows, ToggleCheckbox, ToggleRowExpansion, ExpandRow, CollapseRow, ActivateCell, DeactivateCell }
    public enum SiblingRow { First, Last, Next, Previous }
    public enum ChildRow { First, Last }
    public enum RowLayoutStyle { None, ColumnLayout, GroupLayout }
    public enum RowLayoutSizing { Default, None, Horizontal, Vertical, Both }
    public enum PerformAutoSizeType { None, VisibleRows, AllRowsInBand }
    public enum Nullable { Automatic, Null, EmptyString, Nothing, Disallow }
    public enum HeaderPlacement { Default, RepeatOnBreak, FixedOnTop, OncePerRowIsland, OncePerGroupedRowIsland }
    public enum HeaderCheckBoxVisibility { Default, Never, Always, WhenUsingCheckEditor }
    public enum HeaderCheckBoxSynchronization { Default, None, Band, RowsCollection }
    public enum HeaderCheckBoxAlignment { Default, Left, Right, Center, Top, Bottom }
    public enum ColumnStyle { Default, Edit, EditButton, CheckBox, TriStateCheckBox, DropDown, DropDownList, DropDownValidate, Button, DropDownCalendar, Date, DateWithoutDropDown, DateWithSpin, DateTime, DateTimeWithoutDropDown, DateTimeWithSpin, Integer, Double, Currency, Image, URL, FormattedText }
    public enum ButtonDisplayStyle { Always, OnMouseEnter, OnMouseHover, OnRowActivate, OnCellActivate, Never }
    public enum ColumnDisplayOrder { Alphabetical, SameAsGrid }
    public enum CellDisplayStyle { Default, FullEditorDisplay, FormattedText, PlainText }
    public enum AllowMultiCellOperation { Default, None, Copy, Cut, Delete, Paste, Undo, Redo, All }
    [Flags] public enum UltraGridState { Row = 1, Cell = 2, InEdit = 4, RowDirty = 8, CellFirst = 16, CellLast = 32, RowFirst = 64, RowLast = 128, CheckBox = 256, HasDropdown = 512, IsDroppedDown = 1024, FirstRowInGrid = 2048, LastRowInGrid = 4096, ChildRows = 8192, RowExpanded = 16384 }
    public enum GridRowType { DataRow, GroupByRow, FilterRow, TemplateAddRow, SummaryRow }
    public enum RefreshRow { RefreshDisplay, FireInitializeRow, ReloadData }
}

namespace Infragistics.Win.UltraWinGrid
{
    /// <summary>The grid's replaceable built-in strings.</summary>
    public static partial class Resources
    {
        public static Infragistics.Shared.ResourceCustomizer Customizer { get; } = new Infragistics.Shared.ResourceCustomizer();
    }
}
