namespace DbLogin.AdminConsole
{
    partial class UserOptionsEdit
    {
        private System.ComponentModel.IContainer components;
        private Infragistics.Win.Misc.UltraGroupBox selectedUserGroup;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox2;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceApplications;
        private Infragistics.Win.Misc.UltraLabel ultraLabel2;
        private Infragistics.Win.Misc.UltraLabel ultraLabel1;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceEnvironments;
        private Infragistics.Win.UltraWinTree.UltraTree tvSettings;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager tbManager;
        private System.Windows.Forms.Panel UserOptionsEdit_Fill_Panel;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UserOptionsEdit_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UserOptionsEdit_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UserOptionsEdit_Toolbars_Dock_Area_Top;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UserOptionsEdit_Toolbars_Dock_Area_Bottom;
        private Infragistics.Win.Misc.UltraButton btnSave;
        private Infragistics.Win.Misc.UltraButton btnCancel;
        private Infragistics.Win.Misc.UltraGroupBox ugbOptions;
        private Infragistics.Win.UltraWinGrid.UltraGrid gvOptions;
        private Infragistics.Win.UltraWinToolTip.UltraToolTipManager ttManager;

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("ContextMenuTool");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmOptions");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmOptions");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAddEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDeleteEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiCopyEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAddApplication");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDeleteApplication");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiCopyApplication");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiMakeUserAppAdmin");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRemoveUserAppAdmin");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAddEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDeleteEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiCopyEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiAddApplication");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDeleteApplication");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiCopyApplication");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiMakeUserAppAdmin");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiRemoveUserAppAdmin");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            this.selectedUserGroup = new Infragistics.Win.Misc.UltraGroupBox();
            this.tvSettings = new Infragistics.Win.UltraWinTree.UltraTree();
            this.ultraGroupBox2 = new Infragistics.Win.Misc.UltraGroupBox();
            this.uceApplications = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.uceEnvironments = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.tbManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.UserOptionsEdit_Fill_Panel = new System.Windows.Forms.Panel();
            this.ugbOptions = new Infragistics.Win.Misc.UltraGroupBox();
            this.gvOptions = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.btnSave = new Infragistics.Win.Misc.UltraButton();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            this._UserOptionsEdit_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._UserOptionsEdit_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._UserOptionsEdit_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._UserOptionsEdit_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ttManager = new Infragistics.Win.UltraWinToolTip.UltraToolTipManager(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.selectedUserGroup)).BeginInit();
            this.selectedUserGroup.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.tvSettings)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).BeginInit();
            this.ultraGroupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uceApplications)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceEnvironments)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbManager)).BeginInit();
            this.UserOptionsEdit_Fill_Panel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ugbOptions)).BeginInit();
            this.ugbOptions.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gvOptions)).BeginInit();
            this.SuspendLayout();
            // 
            // selectedUserGroup
            // 
            this.selectedUserGroup.Controls.Add(this.tvSettings);
            this.selectedUserGroup.Location = new System.Drawing.Point(2, 10);
            this.selectedUserGroup.Name = "selectedUserGroup";
            this.selectedUserGroup.Size = new System.Drawing.Size(274, 445);
            this.selectedUserGroup.TabIndex = 0;
            this.selectedUserGroup.Text = "{0} selected options";
            // 
            // tvSettings
            // 
            this.tvSettings.ImageTransparentColor = System.Drawing.Color.Transparent;
            this.tvSettings.Location = new System.Drawing.Point(6, 25);
            this.tvSettings.Name = "tvSettings";
            this.tvSettings.NodeConnectorColor = System.Drawing.SystemColors.ControlDark;
            this.tvSettings.Size = new System.Drawing.Size(262, 414);
            this.tvSettings.TabIndex = 0;
            this.tvSettings.AfterSelect += new Infragistics.Win.UltraWinTree.AfterNodeSelectEventHandler(this.tvSettings_AfterSelect);
            this.tvSettings.MouseDown += new System.Windows.Forms.MouseEventHandler(this.tvSettings_MouseDown);
            this.tvSettings.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this.tvSettings_MouseEnterElement);
            // 
            // ultraGroupBox2
            // 
            this.ultraGroupBox2.Controls.Add(this.uceApplications);
            this.ultraGroupBox2.Controls.Add(this.ultraLabel2);
            this.ultraGroupBox2.Controls.Add(this.ultraLabel1);
            this.ultraGroupBox2.Controls.Add(this.uceEnvironments);
            this.ultraGroupBox2.Location = new System.Drawing.Point(282, 10);
            this.ultraGroupBox2.Name = "ultraGroupBox2";
            this.ultraGroupBox2.Size = new System.Drawing.Size(399, 86);
            this.ultraGroupBox2.TabIndex = 1;
            this.ultraGroupBox2.Text = "Select for specify user";
            // 
            // uceApplications
            // 
            this.uceApplications.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown;
            this.uceApplications.Location = new System.Drawing.Point(125, 52);
            this.uceApplications.Name = "uceApplications";
            this.uceApplications.Size = new System.Drawing.Size(240, 21);
            this.uceApplications.TabIndex = 2;
            this.uceApplications.SelectionChanged += new System.EventHandler(this.uceApplications_SelectionChanged);
            // 
            // ultraLabel2
            // 
            this.ultraLabel2.Location = new System.Drawing.Point(10, 52);
            this.ultraLabel2.Name = "ultraLabel2";
            this.ultraLabel2.Size = new System.Drawing.Size(109, 19);
            this.ultraLabel2.TabIndex = 1;
            this.ultraLabel2.Text = "Applications:";
            // 
            // ultraLabel1
            // 
            this.ultraLabel1.Location = new System.Drawing.Point(10, 27);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(109, 19);
            this.ultraLabel1.TabIndex = 1;
            this.ultraLabel1.Text = "Environments:";
            // 
            // uceEnvironments
            // 
            this.uceEnvironments.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown;
            this.uceEnvironments.Location = new System.Drawing.Point(125, 25);
            this.uceEnvironments.Name = "uceEnvironments";
            this.uceEnvironments.Size = new System.Drawing.Size(240, 21);
            this.uceEnvironments.TabIndex = 1;
            this.uceEnvironments.SelectionChanged += new System.EventHandler(this.uceEnvironments_SelectionChanged);
            // 
            // tbManager
            // 
            this.tbManager.DesignerFlags = 1;
            this.tbManager.DockWithinContainer = this;
            this.tbManager.DockWithinContainerBaseType = typeof(FormBase);
            this.tbManager.LockToolbars = true;
            this.tbManager.RuntimeCustomizationOptions = Infragistics.Win.UltraWinToolbars.RuntimeCustomizationOptions.None;
            this.tbManager.ShowFullMenusDelay = 500;
            this.tbManager.ShowQuickCustomizeButton = false;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.FloatingLocation = new System.Drawing.Point(461, 347);
            ultraToolbar1.FloatingSize = new System.Drawing.Size(107, 44);
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool1});
            ultraToolbar1.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar1.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar1.ShowInToolbarList = false;
            ultraToolbar1.Text = "ContextMenuTool";
            ultraToolbar1.Visible = false;
            this.tbManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            this.tbManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.tbManager.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            popupMenuTool2.SharedPropsInternal.Caption = "Option Menu";
            popupMenuTool2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool1,
            buttonTool2,
            buttonTool3,
            buttonTool4,
            buttonTool5,
            buttonTool6,
            buttonTool7,
            buttonTool8});
            buttonTool9.SharedPropsInternal.Caption = "Add Environment";
            buttonTool10.SharedPropsInternal.Caption = "Delete Environment";
            buttonTool11.SharedPropsInternal.Caption = "Copy Environment";
            buttonTool12.SharedPropsInternal.Caption = "Add Application";
            buttonTool13.SharedPropsInternal.Caption = "Delete Application";
            buttonTool14.SharedPropsInternal.Caption = "Copy Application";
            buttonTool15.SharedPropsInternal.Caption = "Make user application editor";
            buttonTool16.SharedPropsInternal.Caption = "Remove user application editor";
            this.tbManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool2,
            buttonTool9,
            buttonTool10,
            buttonTool11,
            buttonTool12,
            buttonTool13,
            buttonTool14,
            buttonTool15,
            buttonTool16});
            this.tbManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.tbManager_ToolClick);
            this.tbManager.BeforeToolDropdown += new Infragistics.Win.UltraWinToolbars.BeforeToolDropdownEventHandler(this.tbManager_BeforeToolDropdown);
            // 
            // UserOptionsEdit_Fill_Panel
            // 
            this.UserOptionsEdit_Fill_Panel.Controls.Add(this.ugbOptions);
            this.UserOptionsEdit_Fill_Panel.Controls.Add(this.btnSave);
            this.UserOptionsEdit_Fill_Panel.Controls.Add(this.btnCancel);
            this.UserOptionsEdit_Fill_Panel.Controls.Add(this.ultraGroupBox2);
            this.UserOptionsEdit_Fill_Panel.Controls.Add(this.selectedUserGroup);
            this.UserOptionsEdit_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default;
            this.UserOptionsEdit_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.UserOptionsEdit_Fill_Panel.Location = new System.Drawing.Point(0, 0);
            this.UserOptionsEdit_Fill_Panel.Name = "UserOptionsEdit_Fill_Panel";
            this.UserOptionsEdit_Fill_Panel.Size = new System.Drawing.Size(687, 466);
            this.UserOptionsEdit_Fill_Panel.TabIndex = 0;
            // 
            // ugbOptions
            // 
            this.ugbOptions.Controls.Add(this.gvOptions);
            this.ugbOptions.Location = new System.Drawing.Point(282, 102);
            this.ugbOptions.Name = "ugbOptions";
            this.ugbOptions.Size = new System.Drawing.Size(399, 324);
            this.ugbOptions.TabIndex = 6;
            this.ugbOptions.Text = "Options";
            // 
            // gvOptions
            // 
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.gvOptions.DisplayLayout.Appearance = appearance1;
            this.gvOptions.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
            this.gvOptions.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.gvOptions.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            this.gvOptions.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            this.gvOptions.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            this.gvOptions.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.gvOptions.DisplayLayout.GroupByBox.Hidden = true;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this.gvOptions.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            this.gvOptions.DisplayLayout.MaxColScrollRegions = 1;
            this.gvOptions.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.gvOptions.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.Highlight;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.gvOptions.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this.gvOptions.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.gvOptions.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance7.BackColor = System.Drawing.SystemColors.Window;
            this.gvOptions.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = System.Drawing.Color.Silver;
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.gvOptions.DisplayLayout.Override.CellAppearance = appearance8;
            this.gvOptions.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.gvOptions.DisplayLayout.Override.CellPadding = 0;
            this.gvOptions.DisplayLayout.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand;
            appearance9.ImageHAlign = Infragistics.Win.HAlign.Right;
            this.gvOptions.DisplayLayout.Override.DataErrorCellAppearance = appearance9;
            appearance10.BackColor = System.Drawing.SystemColors.Control;
            appearance10.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance10.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance10.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance10.BorderColor = System.Drawing.SystemColors.Window;
            this.gvOptions.DisplayLayout.Override.GroupByRowAppearance = appearance10;
            appearance11.TextHAlignAsString = "Left";
            this.gvOptions.DisplayLayout.Override.HeaderAppearance = appearance11;
            this.gvOptions.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.gvOptions.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance12.BackColor = System.Drawing.SystemColors.Window;
            appearance12.BorderColor = System.Drawing.Color.Silver;
            this.gvOptions.DisplayLayout.Override.RowAppearance = appearance12;
            this.gvOptions.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            appearance13.BackColor = System.Drawing.SystemColors.ControlLight;
            this.gvOptions.DisplayLayout.Override.TemplateAddRowAppearance = appearance13;
            this.gvOptions.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.gvOptions.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.gvOptions.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.gvOptions.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
            this.gvOptions.Location = new System.Drawing.Point(9, 19);
            this.gvOptions.Name = "gvOptions";
            this.gvOptions.Size = new System.Drawing.Size(383, 299);
            this.gvOptions.TabIndex = 3;
            this.gvOptions.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.gvOptions_AfterCellUpdate);
            this.gvOptions.ClickCell += new Infragistics.Win.UltraWinGrid.ClickCellEventHandler(this.gvOptions_ClickCell);
            this.gvOptions.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.gvOptions_InitializeRow);
            this.gvOptions.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.gvOptions_ClickCellButton);
            this.gvOptions.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.gvOptions_InitializeLayout);
            this.gvOptions.BeforePerformAction += new Infragistics.Win.UltraWinGrid.BeforeUltraGridPerformActionEventHandler(this.gvOptions_BeforePerformAction);
            // 
            // btnSave
            // 
            this.btnSave.Location = new System.Drawing.Point(525, 432);
            this.btnSave.Name = "btnSave";
            this.btnSave.Size = new System.Drawing.Size(75, 23);
            this.btnSave.TabIndex = 4;
            this.btnSave.Text = "OK";
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(606, 432);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 5;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // _UserOptionsEdit_Toolbars_Dock_Area_Left
            // 
            this._UserOptionsEdit_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._UserOptionsEdit_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._UserOptionsEdit_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._UserOptionsEdit_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._UserOptionsEdit_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 0);
            this._UserOptionsEdit_Toolbars_Dock_Area_Left.Name = "_UserOptionsEdit_Toolbars_Dock_Area_Left";
            this._UserOptionsEdit_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 466);
            this._UserOptionsEdit_Toolbars_Dock_Area_Left.ToolbarsManager = this.tbManager;
            // 
            // _UserOptionsEdit_Toolbars_Dock_Area_Right
            // 
            this._UserOptionsEdit_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._UserOptionsEdit_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._UserOptionsEdit_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._UserOptionsEdit_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._UserOptionsEdit_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(687, 0);
            this._UserOptionsEdit_Toolbars_Dock_Area_Right.Name = "_UserOptionsEdit_Toolbars_Dock_Area_Right";
            this._UserOptionsEdit_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 466);
            this._UserOptionsEdit_Toolbars_Dock_Area_Right.ToolbarsManager = this.tbManager;
            // 
            // _UserOptionsEdit_Toolbars_Dock_Area_Top
            // 
            this._UserOptionsEdit_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._UserOptionsEdit_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._UserOptionsEdit_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._UserOptionsEdit_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._UserOptionsEdit_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._UserOptionsEdit_Toolbars_Dock_Area_Top.Name = "_UserOptionsEdit_Toolbars_Dock_Area_Top";
            this._UserOptionsEdit_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(687, 0);
            this._UserOptionsEdit_Toolbars_Dock_Area_Top.ToolbarsManager = this.tbManager;
            // 
            // _UserOptionsEdit_Toolbars_Dock_Area_Bottom
            // 
            this._UserOptionsEdit_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._UserOptionsEdit_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._UserOptionsEdit_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._UserOptionsEdit_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._UserOptionsEdit_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 466);
            this._UserOptionsEdit_Toolbars_Dock_Area_Bottom.Name = "_UserOptionsEdit_Toolbars_Dock_Area_Bottom";
            this._UserOptionsEdit_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(687, 0);
            this._UserOptionsEdit_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.tbManager;
            // 
            // ttManager
            // 
            this.ttManager.ContainingControl = this;
            // 
            // UserOptionsEdit
            // 
            this.AcceptButton = this.btnSave;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(687, 466);
            this.Controls.Add(this.UserOptionsEdit_Fill_Panel);
            this.Controls.Add(this._UserOptionsEdit_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._UserOptionsEdit_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._UserOptionsEdit_Toolbars_Dock_Area_Top);
            this.Controls.Add(this._UserOptionsEdit_Toolbars_Dock_Area_Bottom);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "UserOptionsEdit";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.UserOptionsEdit_FormClosed);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.UserOptionsEdit_KeyUp);
            ((System.ComponentModel.ISupportInitialize)(this.selectedUserGroup)).EndInit();
            this.selectedUserGroup.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.tvSettings)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).EndInit();
            this.ultraGroupBox2.ResumeLayout(false);
            this.ultraGroupBox2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uceApplications)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceEnvironments)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbManager)).EndInit();
            this.UserOptionsEdit_Fill_Panel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ugbOptions)).EndInit();
            this.ugbOptions.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gvOptions)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
