/*
 * Shows address contacts in an Infragistics grid and lets the user add, edit, delete, select and
 * unselect them. On load it creates the business component, fills the grid through
 * DisplayQueryResults, sorts by the Name column and selects the first row. Toolbar, menu and
 * context-menu clicks are routed by tool key to private actions; add and edit open a modal
 * ContactView whose callback, UpdateAddressContactList, saves the contact, reloads the grid and
 * reselects it by nickname. The mousedownRow field, set by right-click or double-click, is the row
 * EditContact works on, while EnableControls and DisableControls keep the delete and selection
 * tools in step with the grid.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using ZALBEREN.Globalization;
using SolviFen.BusinessEntities;
using SolviFen.BusinessLogic;
using SolviFen.Presentation.Helpers;
using SolviFen.Presentation.Properties;

namespace SolviFen.Presentation
{
	public class SystemPhoneBookView : BaseForm
	{
		private System.ComponentModel.IContainer components;
		private Infragistics.Win.UltraWinGrid.UltraGrid gvContacts;
		private System.Windows.Forms.BindingSource addressContactBindingSource;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager toolbarsManager;
		private System.Windows.Forms.Panel SystemPhoneBookView_Fill_Panel;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SystemPhoneBookView_Toolbars_Dock_Area_Left;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SystemPhoneBookView_Toolbars_Dock_Area_Right;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SystemPhoneBookView_Toolbars_Dock_Area_Top;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SystemPhoneBookView_Toolbars_Dock_Area_Bottom;
		/// <summary>
		/// Created in the Load handler; every method that searches, saves or deletes contacts needs
		/// Load to have run first.
		/// </summary>
		private SolviFen.BusinessLogic.AddressContactBC _addressContactBC;
		/// <summary>
		/// Row that EditContact opens; it is set only by a right-click on a data row or by a
		/// double-click.
		/// </summary>
		private Infragistics.Win.UltraWinGrid.UltraGridRow mousedownRow;

		#region ctor and dtor

		public SystemPhoneBookView()
		{
			InitializeComponent();
			UIFactory.Instance.AddForm(this);
		}

		protected override void Dispose(bool disposing)
		{
			if ( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#endregion

		#region Initialize Component

		/// <summary>
		/// The grid is read-only (no add, update or delete in place), so contacts change only
		/// through the dialogs and DeleteContact. Extended row selection allows several rows at
		/// once. Toolbar entries share keys with the root tools in toolbarsManager.Tools, which
		/// carry the captions and images. The hidden contextMenuContact toolbar only holds the
		/// cmContact popup shown on right-click.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("NickName");
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Name");
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Company");
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FaxNo", -1, null, 0, Infragistics.Win.UltraWinGrid.SortIndicator.Ascending, false);
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Tag");
			Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("AddressContact", -1);
			Infragistics.Win.Appearance appearance46 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance41 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance47 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance48 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance49 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance50 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance42 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance51 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance52 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance53 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.UltraToolbar mnSystemPhonebook = new Infragistics.Win.UltraWinToolbars.UltraToolbar("mnSystemPhonebook");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool mnFile = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnFile");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool mnInsert = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnInsert");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool mnEdit = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnEdit");
			Infragistics.Win.UltraWinToolbars.UltraToolbar contextMenuContact = new Infragistics.Win.UltraWinToolbars.UltraToolbar("contextMenuContact");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool cmContact = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("cmContact");
			Infragistics.Win.UltraWinToolbars.UltraToolbar tbSystemPhoneBook = new Infragistics.Win.UltraWinToolbars.UltraToolbar("tbSystemPhoneBook");
			Infragistics.Win.UltraWinToolbars.ButtonTool tbiNewContact = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiNewContact");
			Infragistics.Win.UltraWinToolbars.ButtonTool tbiDeleteContact = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDeleteContact");
			Infragistics.Win.UltraWinToolbars.ButtonTool tbiSelectAll = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiSelectAll");
			Infragistics.Win.UltraWinToolbars.ButtonTool tbiUnselectAll = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiUnselectAll");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool mnFile1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnFile");
			Infragistics.Win.UltraWinToolbars.ButtonTool mniExit2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniExit");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool mnInsert2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnInsert");
			Infragistics.Win.UltraWinToolbars.ButtonTool mniNewContact = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniNewContact");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool mnEdit2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnEdit");
			Infragistics.Win.UltraWinToolbars.ButtonTool mniDelete = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDelete");
			Infragistics.Win.UltraWinToolbars.ButtonTool mniSelectAll = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSelectAll");
			Infragistics.Win.UltraWinToolbars.ButtonTool mniExit = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniExit");
			Infragistics.Win.Appearance appearance54 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool mniNewContact3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniNewContact");
			Infragistics.Win.Appearance appearance55 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool mniDelete3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDelete");
			Infragistics.Win.Appearance appearance56 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool mniSelectAll3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSelectAll");
			Infragistics.Win.Appearance appearance57 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.PopupMenuTool cmContact1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("cmContact");
			Infragistics.Win.UltraWinToolbars.ButtonTool cmiEditContact = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiEditContact");
			Infragistics.Win.UltraWinToolbars.ButtonTool cmiNewContact = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiNewContact");
			Infragistics.Win.UltraWinToolbars.ButtonTool cmiDeleteContact = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiDeleteContact");
			Infragistics.Win.UltraWinToolbars.ButtonTool cmiEditContact1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiEditContact");
			Infragistics.Win.UltraWinToolbars.ButtonTool cmiNewContact1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiNewContact");
			Infragistics.Win.UltraWinToolbars.ButtonTool cmiDeleteContact1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiDeleteContact");
			Infragistics.Win.UltraWinToolbars.ButtonTool tbiNewContact1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiNewContact");
			Infragistics.Win.Appearance appearance58 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance59 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool tbiDeleteContact1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDeleteContact");
			Infragistics.Win.Appearance appearance60 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool tbiSelectAll1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiSelectAll");
			Infragistics.Win.Appearance appearance61 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance62 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool tbiUnselectAll1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiUnselectAll");
			Infragistics.Win.Appearance appearance63 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool mniUnselectAll3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniUnselectAll");
			Infragistics.Win.Appearance appearance64 = new Infragistics.Win.Appearance();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SystemPhoneBookView));
			this.toolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this.gvContacts = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this.addressContactBindingSource = new System.Windows.Forms.BindingSource(this.components);
			this.SystemPhoneBookView_Fill_Panel = new System.Windows.Forms.Panel();
			this._SystemPhoneBookView_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._SystemPhoneBookView_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._SystemPhoneBookView_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._SystemPhoneBookView_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
		
			((System.ComponentModel.ISupportInitialize)(this.gvContacts)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.addressContactBindingSource)).BeginInit();
			this.SystemPhoneBookView_Fill_Panel.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).BeginInit();
			this.SuspendLayout();
			// 
			// gvContacts
			// 
			this.gvContacts.DataSource = this.addressContactBindingSource;
			appearance21.BackColor = System.Drawing.SystemColors.Window;
			appearance21.BorderColor = System.Drawing.SystemColors.InactiveCaption;
			this.gvContacts.DisplayLayout.Appearance = appearance21;
			this.gvContacts.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
			ultraGridColumn1.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
			ultraGridColumn1.Header.Caption = "Nickname";
			ultraGridColumn1.Header.VisiblePosition = 0;
			ultraGridColumn1.MinWidth = 25;
			ultraGridColumn1.Width = 46;
			ultraGridColumn2.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
			ultraGridColumn2.Header.VisiblePosition = 1;
			ultraGridColumn2.MinWidth = 25;
			ultraGridColumn2.Width = 281;
			ultraGridColumn3.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
			ultraGridColumn3.Header.VisiblePosition = 3;
			ultraGridColumn3.MinWidth = 25;
			ultraGridColumn3.Width = 113;
			ultraGridColumn4.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
			ultraGridColumn4.Header.Caption = "Fax QQQ555 Number";
			ultraGridColumn4.Header.VisiblePosition = 2;
			ultraGridColumn4.MinWidth = 25;
			ultraGridColumn4.Width = 123;
			ultraGridColumn5.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
			ultraGridColumn5.Header.VisiblePosition = 4;
			ultraGridColumn5.Hidden = true;
			ultraGridColumn5.MinWidth = 25;
			ultraGridBand1.Columns.AddRange(new object[] {
															 ultraGridColumn1,
															 ultraGridColumn2,
															 ultraGridColumn3,
															 ultraGridColumn4,
															 ultraGridColumn5});
			ultraGridBand1.Override.FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.HeaderIcons;
			this.gvContacts.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
			this.gvContacts.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.gvContacts.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
			appearance46.BackColor = System.Drawing.SystemColors.ActiveBorder;
			appearance46.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance46.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance46.BorderColor = System.Drawing.SystemColors.Window;
			this.gvContacts.DisplayLayout.GroupByBox.Appearance = appearance46;
			appearance41.ForeColor = System.Drawing.SystemColors.GrayText;
			this.gvContacts.DisplayLayout.GroupByBox.BandLabelAppearance = appearance41;
			this.gvContacts.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			appearance47.BackColor = System.Drawing.SystemColors.ControlLightLight;
			appearance47.BackColor2 = System.Drawing.SystemColors.Control;
			appearance47.BackGradientStyle = Infragistics.Win.GradientStyle.BackwardDiagonal;
			appearance47.ForeColor = System.Drawing.SystemColors.GrayText;
			this.gvContacts.DisplayLayout.GroupByBox.PromptAppearance = appearance47;
			appearance48.BackColor = System.Drawing.SystemColors.Window;
			appearance48.ForeColor = System.Drawing.SystemColors.ControlText;
			this.gvContacts.DisplayLayout.Override.ActiveCellAppearance = appearance48;
			this.gvContacts.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
			this.gvContacts.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
			this.gvContacts.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True;
			this.gvContacts.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
			this.gvContacts.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
			this.gvContacts.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
			appearance49.BackColor = System.Drawing.SystemColors.Window;
			this.gvContacts.DisplayLayout.Override.CardAreaAppearance = appearance49;
			appearance50.BorderColor = System.Drawing.Color.Silver;
			appearance50.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
			this.gvContacts.DisplayLayout.Override.CellAppearance = appearance50;
			this.gvContacts.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
			this.gvContacts.DisplayLayout.Override.CellPadding = 0;
			this.gvContacts.DisplayLayout.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.SmartFit;
			this.gvContacts.DisplayLayout.Override.FilterOperandStyle = Infragistics.Win.UltraWinGrid.FilterOperandStyle.Combo;
			this.gvContacts.DisplayLayout.Override.FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.HeaderIcons;
			appearance42.BackColor = System.Drawing.SystemColors.Control;
			appearance42.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance42.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
			appearance42.BackGradientStyle = Infragistics.Win.GradientStyle.BackwardDiagonal;
			appearance42.BorderColor = System.Drawing.SystemColors.Window;
			this.gvContacts.DisplayLayout.Override.GroupByRowAppearance = appearance42;
			appearance51.TextHAlignAsString = "Left";
			this.gvContacts.DisplayLayout.Override.HeaderAppearance = appearance51;
			this.gvContacts.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
			this.gvContacts.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
			appearance52.BackColor = System.Drawing.SystemColors.Window;
			appearance52.BorderColor = System.Drawing.Color.Silver;
			this.gvContacts.DisplayLayout.Override.RowAppearance = appearance52;
			this.gvContacts.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
			this.gvContacts.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None;
			this.gvContacts.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
			this.gvContacts.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended;
			appearance53.BackColor = System.Drawing.SystemColors.ControlLight;
			this.gvContacts.DisplayLayout.Override.TemplateAddRowAppearance = appearance53;
			this.gvContacts.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
			this.gvContacts.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			this.gvContacts.DisplayLayout.TabNavigation = Infragistics.Win.UltraWinGrid.TabNavigation.NextControl;
			this.gvContacts.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
			this.gvContacts.Dock = System.Windows.Forms.DockStyle.Fill;
			this.gvContacts.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.gvContacts.Location = new System.Drawing.Point(0, 0);
			this.gvContacts.Name = "gvContacts";
			this.gvContacts.Size = new System.Drawing.Size(584, 400);
			this.gvContacts.TabIndex = 16;
			this.gvContacts.MouseDown += new System.Windows.Forms.MouseEventHandler(this.gvContacts_MouseDown);
			this.gvContacts.DoubleClickRow += new Infragistics.Win.UltraWinGrid.DoubleClickRowEventHandler(this.dgvContacts_DoubleClickRow);
			this.gvContacts.ClickCell += new Infragistics.Win.UltraWinGrid.ClickCellEventHandler(this.gvContacts_ClickCell);
			this.gvContacts.AfterRowActivate += new System.EventHandler(this.gvContacts_AfterRowActivate);
			this.gvContacts.KeyUp += new System.Windows.Forms.KeyEventHandler(this.gvContacts_KeyUp);
			// 
			// addressContactBindingSource
			// 
			this.addressContactBindingSource.DataSource = typeof(SolviFen.BusinessEntities.AddressContact);
			// 
			// SystemPhoneBookView_Fill_Panel
			// 
			this.SystemPhoneBookView_Fill_Panel.Controls.Add(this.gvContacts);
			this.SystemPhoneBookView_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default;
			this.SystemPhoneBookView_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.SystemPhoneBookView_Fill_Panel.Location = new System.Drawing.Point(0, 64);
			this.SystemPhoneBookView_Fill_Panel.Name = "SystemPhoneBookView_Fill_Panel";
			this.SystemPhoneBookView_Fill_Panel.Size = new System.Drawing.Size(584, 400);
			this.SystemPhoneBookView_Fill_Panel.TabIndex = 0;
			// 
			// _SystemPhoneBookView_Toolbars_Dock_Area_Left
			// 
			this._SystemPhoneBookView_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._SystemPhoneBookView_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
			this._SystemPhoneBookView_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this._SystemPhoneBookView_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
			this._SystemPhoneBookView_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 64);
			this._SystemPhoneBookView_Toolbars_Dock_Area_Left.Name = "_SystemPhoneBookView_Toolbars_Dock_Area_Left";
			this._SystemPhoneBookView_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 400);
			this._SystemPhoneBookView_Toolbars_Dock_Area_Left.ToolbarsManager = this.toolbarsManager;
			// 
			// toolbarsManager
			// 
			this.toolbarsManager.DesignerFlags = 1;
			this.toolbarsManager.DockWithinContainer = this;
			this.toolbarsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
			this.toolbarsManager.LockToolbars = true;
			this.toolbarsManager.MenuSettings.ToolDisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.DefaultForToolType;
			this.toolbarsManager.RuntimeCustomizationOptions = Infragistics.Win.UltraWinToolbars.RuntimeCustomizationOptions.None;
			this.toolbarsManager.ShowFullMenusDelay = 500;
			this.toolbarsManager.ShowQuickCustomizeButton = false;
			mnSystemPhonebook.DockedColumn = 0;
			mnSystemPhonebook.DockedRow = 0;
			mnSystemPhonebook.IsMainMenuBar = true;
			mnSystemPhonebook.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
                                                              mnFile,
                                                              mnInsert,
                                                              mnEdit});
			mnSystemPhonebook.Text = "mnSystemPhonebook";
			contextMenuContact.DockedColumn = 0;
			contextMenuContact.DockedRow = 1;
			contextMenuContact.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
                                                              cmContact});
			contextMenuContact.ShowInToolbarList = false;
			contextMenuContact.Text = "contextMenuContact";
			contextMenuContact.Visible = false;
			tbSystemPhoneBook.DockedColumn = 0;
			tbSystemPhoneBook.DockedRow = 1;
			tbiSelectAll.InstanceProps.IsFirstInGroup = true;
			tbSystemPhoneBook.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
                                                   tbiNewContact,
                                                   tbiDeleteContact,
                                                   tbiSelectAll,
                                                   tbiUnselectAll});
			tbSystemPhoneBook.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			tbSystemPhoneBook.Settings.FillEntireRow = Infragistics.Win.DefaultableBoolean.True;
			tbSystemPhoneBook.Settings.GrabHandleStyle = Infragistics.Win.UltraWinToolbars.GrabHandleStyle.None;
			tbSystemPhoneBook.ShowInToolbarList = false;
			tbSystemPhoneBook.Text = "tbSystemPhoneBook";
			this.toolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
                                                       mnSystemPhonebook,
                                                       contextMenuContact,
                                                       tbSystemPhoneBook});
			this.toolbarsManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			this.toolbarsManager.ToolbarSettings.GrabHandleStyle = Infragistics.Win.UltraWinToolbars.GrabHandleStyle.None;
			this.toolbarsManager.ToolbarSettings.UseLargeImages = Infragistics.Win.DefaultableBoolean.True;
			mnFile1.SharedPropsInternal.Caption = "&File";
			mnFile1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
                                           mniExit2});
			mnInsert2.SharedPropsInternal.Caption = "&Insert";
			mnInsert2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
                                             mniNewContact});
			mnEdit2.SharedPropsInternal.Caption = "&Edit";
			mniSelectAll.InstanceProps.IsFirstInGroup = true;
			mnEdit2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
                                           mniDelete,
                                           mniSelectAll});
			appearance54.Image = Resources.Exit16;
			mniExit.SharedPropsInternal.AppearancesSmall.Appearance = appearance54;
			mniExit.SharedPropsInternal.Caption = "Exit";
			appearance55.Image = Resources.New16;
			mniNewContact3.SharedPropsInternal.AppearancesSmall.Appearance = appearance55;
			mniNewContact3.SharedPropsInternal.Caption = "New Contact";
			appearance56.Image = Resources.Delete16;
			mniDelete3.SharedPropsInternal.AppearancesSmall.Appearance = appearance56;
			mniDelete3.SharedPropsInternal.Caption = "Delete";
			appearance57.Image = Resources.SelectAllMessagesButton;
			mniSelectAll3.SharedPropsInternal.AppearancesSmall.Appearance = appearance57;
			mniSelectAll3.SharedPropsInternal.Caption = "Select All";
			mniSelectAll3.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlA;
			cmContact1.SharedPropsInternal.Caption = "Contact";
			cmContact1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
                                              cmiEditContact,
                                              cmiNewContact,
                                              cmiDeleteContact});
			cmiEditContact1.SharedPropsInternal.Caption = "Edit Contact";
			cmiNewContact1.SharedPropsInternal.Caption = "New Contact";
			cmiNewContact1.SharedPropsInternal.ShowInCustomizer = false;
			cmiDeleteContact1.SharedPropsInternal.Caption = "Delete";
			appearance58.Image = Resources.New24;
			tbiNewContact1.SharedPropsInternal.AppearancesLarge.Appearance = appearance58;
			appearance59.Image = Resources.New24;
			tbiNewContact1.SharedPropsInternal.AppearancesSmall.Appearance = appearance59;
			tbiNewContact1.SharedPropsInternal.Caption = "New Contact";
			appearance60.Image = Resources.Delete24;
			tbiDeleteContact1.SharedPropsInternal.AppearancesSmall.Appearance = appearance60;
			tbiDeleteContact1.SharedPropsInternal.Caption = "Delete Contact";
			appearance61.Image = Resources.SelectAllMessagesButton;
			tbiSelectAll1.SharedPropsInternal.AppearancesLarge.Appearance = appearance61;
			appearance62.Image = Resources.SelectAllMessagesButton;
			tbiSelectAll1.SharedPropsInternal.AppearancesSmall.Appearance = appearance62;
			tbiSelectAll1.SharedPropsInternal.Caption = "Select All";
			appearance63.Image = Resources.UnselectAllMessagesButton;
			tbiUnselectAll1.SharedPropsInternal.AppearancesSmall.Appearance = appearance63;
			tbiUnselectAll1.SharedPropsInternal.Caption = "Unselect All";
			appearance64.Image = Resources.UnselectAllMessagesButton;
			mniUnselectAll3.SharedPropsInternal.AppearancesSmall.Appearance = appearance64;
			mniUnselectAll3.SharedPropsInternal.Caption = "Unselect All";
			this.toolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
                                                mnFile1,
                                                mnInsert2,
                                                mnEdit2,
                                                mniExit,
                                                mniNewContact3,
                                                mniDelete3,
                                                mniSelectAll3,
                                                cmContact1,
                                                cmiEditContact1,
                                                cmiNewContact1,
                                                cmiDeleteContact1,
                                                tbiNewContact1,
                                                tbiDeleteContact1,
                                                tbiSelectAll1,
                                                tbiUnselectAll1,
                                                mniUnselectAll3});
			this.toolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.toolbarsManager_ToolClick);
			this.toolbarsManager.BeforeToolDropdown += new Infragistics.Win.UltraWinToolbars.BeforeToolDropdownEventHandler(this.toolbarsManager_BeforeToolDropdown);
			// 
			// _SystemPhoneBookView_Toolbars_Dock_Area_Right
			// 
			this._SystemPhoneBookView_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._SystemPhoneBookView_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
			this._SystemPhoneBookView_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this._SystemPhoneBookView_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
			this._SystemPhoneBookView_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(584, 64);
			this._SystemPhoneBookView_Toolbars_Dock_Area_Right.Name = "_SystemPhoneBookView_Toolbars_Dock_Area_Right";
			this._SystemPhoneBookView_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 400);
			this._SystemPhoneBookView_Toolbars_Dock_Area_Right.ToolbarsManager = this.toolbarsManager;
			// 
			// _SystemPhoneBookView_Toolbars_Dock_Area_Top
			// 
			this._SystemPhoneBookView_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._SystemPhoneBookView_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
			this._SystemPhoneBookView_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this._SystemPhoneBookView_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
			this._SystemPhoneBookView_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
			this._SystemPhoneBookView_Toolbars_Dock_Area_Top.Name = "_SystemPhoneBookView_Toolbars_Dock_Area_Top";
			this._SystemPhoneBookView_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(584, 64);
			this._SystemPhoneBookView_Toolbars_Dock_Area_Top.ToolbarsManager = this.toolbarsManager;
			// 
			// _SystemPhoneBookView_Toolbars_Dock_Area_Bottom
			// 
			this._SystemPhoneBookView_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._SystemPhoneBookView_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
			this._SystemPhoneBookView_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this._SystemPhoneBookView_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
			this._SystemPhoneBookView_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 464);
			this._SystemPhoneBookView_Toolbars_Dock_Area_Bottom.Name = "_SystemPhoneBookView_Toolbars_Dock_Area_Bottom";
			this._SystemPhoneBookView_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(584, 0);
			this._SystemPhoneBookView_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.toolbarsManager;
			// 
			// SystemPhoneBookView
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6, 13);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(584, 464);
			this.Controls.Add(this.SystemPhoneBookView_Fill_Panel);
			this.Controls.Add(this._SystemPhoneBookView_Toolbars_Dock_Area_Left);
			this.Controls.Add(this._SystemPhoneBookView_Toolbars_Dock_Area_Right);
			this.Controls.Add(this._SystemPhoneBookView_Toolbars_Dock_Area_Top);
			this.Controls.Add(this._SystemPhoneBookView_Toolbars_Dock_Area_Bottom);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.KeyPreview = true;
			this.MinimumSize = new System.Drawing.Size(500, 300);
			this.Name = "SystemPhoneBookView";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "System Phonebook";
			this.Load += new System.EventHandler(this.SystemPhoneBookView_Load);
			this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.SystemPhoneBookView_KeyUp);
			((System.ComponentModel.ISupportInitialize)(this.gvContacts)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.addressContactBindingSource)).EndInit();
			this.SystemPhoneBookView_Fill_Panel.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).EndInit();
			this.ResumeLayout(false);
		}

		#endregion

		#region Form Event
		private void SystemPhoneBookView_Load(object sender, System.EventArgs e)
		{
			// Must come before DisplayQueryResults, which searches through this component.
			_addressContactBC = new AddressContactBC();
			// for showing data in DataGridview
			DisplayQueryResults();
			// Perform presetting sorting
			if (gvContacts.DisplayLayout.Bands[0].Columns[1] != null)
			{
				// Clearing first drops the ascending sort the designer put on FaxNo, so Name
				// (Columns[1], with descending = false) becomes the only sort key.
				gvContacts.DisplayLayout.Bands[0].SortedColumns.Clear();
				gvContacts.DisplayLayout.Bands[0].SortedColumns.Add(gvContacts.DisplayLayout.Bands[0].Columns[1], false);
			}
			// Set active row
			if (gvContacts.Rows.Count > 0)
			{
				// Selecting as well as activating gives DeleteContact a selection to act on at
				// once.
				gvContacts.ActiveRow = gvContacts.Rows[0];
				gvContacts.Selected.Rows.Add(gvContacts.ActiveRow);
			}
			// for enabling some control
			EnableControls();

		}
		#endregion

		#region Tools and Button
		private void toolbarsManager_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{
			// Keys are the tool keys given in InitializeComponent; several tools share one action,
			// and any key not listed here does nothing.
			switch (e.Tool.Key)
			{
				case "mniExit":
					Close();
					break;
				case "mniNewContact":
				case "cmiNewContact":	
				case "tbiNewContact":
					NewContact();
					break;
				case "mniDelete":
				case "cmiDeleteContact":
				case "tbiDeleteContact":
					DeleteContact();
					break;
				case "mniSelectAll":
				case "tbiSelectAll":
					SelectAllContacts();
					break;
				case "tbiUnselectAll":
					UnselectAllContacts();
					break;
				case "cmiEditContact":
					EditContact();
					break;
			}
		}
		private void toolbarsManager_BeforeToolDropdown(object sender, Infragistics.Win.UltraWinToolbars.BeforeToolDropdownEventArgs e)
		{
			// Refreshes the enabled state just before a menu opens, so it matches the current
			// selection.
			EnableControls();
		}
		#endregion

		#region Control Event
		private void dgvContacts_DoubleClickRow(object sender, Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs e)
		{
			// EditContact reads mousedownRow rather than the active row, so the double-clicked row
			// is stored there first.
			mousedownRow = (sender as Infragistics.Win.UltraWinGrid.UltraGrid).ActiveRow;
			EditContact();
		}
		private void gvContacts_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			Infragistics.Win.UIElement currentUIElement = null;
			if (e.Button == MouseButtons.Right)
			{
				// Only a right-click is hit-tested; for any other button currentUIElement stays
				// null and the handler does nothing.
				currentUIElement = gvContacts.DisplayLayout.UIElement.ElementFromPoint(new Point(e.X, e.Y));
			}
			if (currentUIElement != null)
			{
				// GetContext returns null when the point is over a header or empty space, so no
				// menu is shown there.
				mousedownRow = currentUIElement.GetContext(typeof(Infragistics.Win.UltraWinGrid.UltraGridRow)) as Infragistics.Win.UltraWinGrid.UltraGridRow;
				if ((mousedownRow != null) && (mousedownRow.IsDataRow == true))
				{
					// A right-click inside a multi-row selection keeps it, so Delete from the menu
					// acts on all of those rows. Example: with A and B selected, a right-click on
					// B keeps both, while a right-click on C leaves only C selected and active.
					if ((gvContacts.Selected.Rows.Count == 1) || (gvContacts.Selected.Rows.Contains(mousedownRow) == false))
					{
						gvContacts.Selected.Rows.Clear();
						mousedownRow.Selected = true;
						mousedownRow.Activate();
					}
					toolbarsManager.ShowPopup("cmContact");
				}
			}
		}
		private void gvContacts_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Delete)
			{
				// DeleteContact checks the selection itself and asks for confirmation, so pressing
				// Delete with nothing selected does nothing.
				DeleteContact();
			}
		}
		private void gvContacts_AfterRowActivate(object sender, System.EventArgs e)
		{
			EnableControls();
		}
		private void gvContacts_ClickCell(object sender, Infragistics.Win.UltraWinGrid.ClickCellEventArgs e)
		{
			// A row with no ListObject has no contact behind it, so the tools are turned off.
			if (e.Cell.Row.ListObject == null)
			{
				DisableControls();
			}
			else
			{
				EnableControls();
			}
		}
		#endregion

		#region Private Methods
		/// <summary>
		/// Add new Contact
		/// </summary>
		private void NewContact()
		{
			AddressContact newContact = new AddressContact();
			ContactView contactDetail = new ContactView(newContact, EditMode.AddNew);
			// Bind returned Selected Contact Informmation to Dgv ContactList
			contactDetail.OnUpdateAddressContactList += new UpdateAddressContactListDelegate(UpdateAddressContactList);
			// The dialog is modal; any save happens inside it through the subscribed
			// UpdateAddressContactList.
			contactDetail.ShowDialog();
		}
		/// <summary>
		/// Edit selected Contact
		/// </summary>
		private void EditContact()
		{
			// Edits the one row in mousedownRow, not each selected row; without a right-click or
			// double-click since load, nothing opens.
			if (gvContacts.Selected.Rows.Count > 0 && mousedownRow != null)
			{
				AddressContact workingContact = mousedownRow.ListObject as AddressContact;
				if (workingContact != null)
				{
					ContactView contactDetail = new ContactView(workingContact, EditMode.Edit);
					contactDetail.OnUpdateAddressContactList += new UpdateAddressContactListDelegate(UpdateAddressContactList);
					contactDetail.ShowDialog();
				}
			}
		}
		/// <summary>
		/// Delete selected Contact
		/// </summary>
		private void DeleteContact()
		{
			if (gvContacts.Selected.Rows.Count > 0)
			{
				// One selected row gives the single-item message; two or more give the plural one.
				String DeleteProgressMessage = gvContacts.Selected.Rows.Count > 1 ? MessageFactory.GetString("DeleteOfConfirmation_Message_Multi") : MessageFactory.GetString("DeleteOfConfirmation_Message_One");
				
				DialogResult drt = MessageBoxEx.ShowOKCancelConfirmation(DeleteProgressMessage);
				if (drt == DialogResult.OK)
				{
					AddressContact workingContact;
					foreach (UltraGridRow row in gvContacts.Selected.Rows)
					{
						workingContact = row.ListObject as AddressContact;
						if (workingContact != null)
						{
							// Each contact is deleted on its own; the grid is reloaded only once,
							// after the loop.
							_addressContactBC.Delete(workingContact);
						}
					}

					//Reset back, it will update datasource
					DisplayQueryResults();
					
					//Back to solution as select first
					//Set active row
					if (gvContacts.Rows.Count > 0)
					{
						// Reloading drops the old selection, so the first row is selected again.
						gvContacts.ActiveRow = gvContacts.Rows[0];
						gvContacts.Selected.Rows.Add(gvContacts.ActiveRow);
					}
					EnableControls();
				}
			}
		}

		/// <summary>
		/// Method for displaying query result in Grid View
		/// </summary>
		private void DisplayQueryResults()
		{
			// Load all contacts
			AddressContact[] contactList = _addressContactBC.Search("");
			//Bind to dgv Contacts
			gvContacts.DataSource = contactList;
			// Captions are set by column index, so this relies on the band's first four columns
			// being nickname, name, company and fax number in that order.
			gvContacts.DisplayLayout.Bands[0].Columns[0].Header.Caption = MessageFactory.GetString("Nickname_Caption");
			gvContacts.DisplayLayout.Bands[0].Columns[1].Header.Caption = MessageFactory.GetString("Name_Caption");
			gvContacts.DisplayLayout.Bands[0].Columns[2].Header.Caption = MessageFactory.GetString("Company_Caption");
			gvContacts.DisplayLayout.Bands[0].Columns[3].Header.Caption = MessageFactory.GetString("FaxNumber_Caption");
		}

		/// <summary>
		/// Select All Contacts
		/// </summary>
		private void SelectAllContacts()
		{
			// Delete tools are turned on here directly, without going through EnableControls.
			gvContacts.Selected.Rows.AddRange((Infragistics.Win.UltraWinGrid.UltraGridRow[])gvContacts.Rows.All);
			toolbarsManager.Tools["mniDelete"].SharedProps.Enabled = true;
			toolbarsManager.Tools["tbiDeleteContact"].SharedProps.Enabled = true;
		}
		/// <summary>
		/// Unselect all Contacts
		/// </summary>
		private void UnselectAllContacts()
		{
			gvContacts.Selected.Rows.Clear();
			//Clear active
			gvContacts.ActiveRow = null;
			// With no selection and no active row left, the delete tools are turned off.
			toolbarsManager.Tools["mniDelete"].SharedProps.Enabled = false;
			toolbarsManager.Tools["tbiDeleteContact"].SharedProps.Enabled = false;
		}
		#endregion

		#region Delegate
		/// <summary>
		/// Returns false only when Insert reports 1 (the contact already exists); in that case it
		/// shows an error and skips the reload. Any other insert result, and every edit, reloads
		/// the grid and returns true.
		/// </summary>
		private bool UpdateAddressContactList(EditMode editMode, AddressContact workingContact)
		{
			if (editMode == EditMode.Edit)
			{
				_addressContactBC.Update(workingContact);
			}
			else if (editMode == EditMode.AddNew)
			{
				int retVal = _addressContactBC.Insert(workingContact);
				if (retVal == 1)//exist
				{
					MessageBoxEx.ShowErrorMessage(string.Format(MessageFactory.GetString("AddressContact_IsExisted"), workingContact.NickName));
					return false;
				}
			}

			//Reset back, it will update datasource
			DisplayQueryResults();

			//Back to solution as select first
			foreach (UltraGridRow row in gvContacts.Rows)
			{
				// Matches on nickname and stops at the first match; if none matches, nothing is
				// selected.
				if ((row.ListObject as AddressContact).NickName == workingContact.NickName)
				{
					gvContacts.ActiveRow = row;
					gvContacts.Selected.Rows.Clear();
					gvContacts.Selected.Rows.Add(gvContacts.ActiveRow);
					break;
				}
			}
			EnableControls();

			return true;
		}
		#endregion

		#region Common Methods
		private void EnableControls()
		{	
			// With rows but no selection, the delete tools keep whatever state they already had.
			if (gvContacts.Rows.Count > 0)
			{
				if (gvContacts.Selected.Rows.Count > 0)
				{
					toolbarsManager.Tools["mniDelete"].SharedProps.Enabled = true;
					toolbarsManager.Tools["tbiDeleteContact"].SharedProps.Enabled = true;
				}
 
				toolbarsManager.Tools["mniSelectAll"].SharedProps.Enabled = true;
				toolbarsManager.Tools["tbiSelectAll"].SharedProps.Enabled = true;
				toolbarsManager.Tools["tbiUnselectAll"].SharedProps.Enabled = true;
			}
			else
			{
				DisableControls();
			}

		}
		private void DisableControls()
		{
			toolbarsManager.Tools["mniDelete"].SharedProps.Enabled = false;
			toolbarsManager.Tools["tbiDeleteContact"].SharedProps.Enabled = false;
			toolbarsManager.Tools["mniSelectAll"].SharedProps.Enabled = false;
			toolbarsManager.Tools["tbiSelectAll"].SharedProps.Enabled = false;
			toolbarsManager.Tools["tbiUnselectAll"].SharedProps.Enabled = false;
		}
	
		#endregion

		#region Help
		private void SystemPhoneBookView_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			// The form's KeyPreview is on, so F1 and F2 reach this handler even while the grid has
			// focus; Handled stops further processing.
			if ((e.KeyCode == Keys.F1) || (e.KeyCode == Keys.F2))
			{
				string KeyStr = e.KeyCode.ToString(); 
				SyriRia.HelpFile.GetHelp(this, "14", "" , KeyStr);
				e.Handled = true;
			}  	
		}
		#endregion
	}
}	
