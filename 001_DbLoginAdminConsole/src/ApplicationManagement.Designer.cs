namespace DbLogin.AdminConsole
{
    partial class ApplicationManagement
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("ApplicationSummary", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn9 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ApplicationName");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn10 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("EnvironmentNames");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn11 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("EnvironmentValue", -1, null, 0, Infragistics.Win.UltraWinGrid.SortIndicator.Ascending, false);
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand2 = new Infragistics.Win.UltraWinGrid.UltraGridBand("EnvironmentNames", 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn12 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Value");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("toolBarMenu");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmMenu");
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar2 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("toolBarCommand");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btcImport");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btcUpdate");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btcDelete");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btcConfigure");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmMenu");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btConfigure");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btDelete");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btAdd");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btUpdate");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btAdd");
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btUpdate");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btDelete");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btConfigure");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btcImport");
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btcUpdate");
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btcDelete");
            Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btcConfigure");
            Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
            this.ultraGroupBox2 = new Infragistics.Win.Misc.UltraGroupBox();
            this.utApplications = new Infragistics.Win.UltraWinTree.UltraTree();
            this.ugApplications = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.bindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.gbSummary = new Infragistics.Win.Misc.UltraGroupBox();
            this.gbAppDetails = new Infragistics.Win.Misc.UltraGroupBox();
            this.txtApplication = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtEnvironment = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblApplication = new Infragistics.Win.Misc.UltraLabel();
            this.lblEnvironment = new Infragistics.Win.Misc.UltraLabel();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            this.btnImport = new Infragistics.Win.Misc.UltraButton();
            this.btnUpdate = new Infragistics.Win.Misc.UltraButton();
            this.btnDelete = new Infragistics.Win.Misc.UltraButton();
            this.btnConfigure = new Infragistics.Win.Misc.UltraButton();
            this.tbmMain = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.ApplicationManagement_Fill_Panel = new System.Windows.Forms.Panel();
            this.btnAdd = new Infragistics.Win.Misc.UltraButton();
            this._ApplicationManagement_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._ApplicationManagement_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._ApplicationManagement_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._ApplicationManagement_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ttManager = new Infragistics.Win.UltraWinToolTip.UltraToolTipManager(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).BeginInit();
            this.ultraGroupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.utApplications)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ugApplications)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbSummary)).BeginInit();
            this.gbSummary.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gbAppDetails)).BeginInit();
            this.gbAppDetails.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtApplication)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtEnvironment)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbmMain)).BeginInit();
            this.ApplicationManagement_Fill_Panel.SuspendLayout();
            this.SuspendLayout();
            // 
            // ultraGroupBox2
            // 
            this.ultraGroupBox2.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraGroupBox2.Controls.Add(this.utApplications);
            this.ultraGroupBox2.Location = new System.Drawing.Point(2, 3);
            this.ultraGroupBox2.Name = "ultraGroupBox2";
            this.ultraGroupBox2.Size = new System.Drawing.Size(320, 256);
            this.ultraGroupBox2.TabIndex = 3;
            this.ultraGroupBox2.Text = "Environment/ Application structure";
            // 
            // utApplications
            // 
            this.utApplications.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.utApplications.HideSelection = false;
            this.utApplications.Location = new System.Drawing.Point(3, 16);
            this.utApplications.Name = "utApplications";
            this.utApplications.SelectionBehavior = Infragistics.Win.UltraWinTree.SelectionBehavior.Grow;
            this.utApplications.Size = new System.Drawing.Size(311, 234);
            this.utApplications.TabIndex = 0;
            this.utApplications.AfterSelect += new Infragistics.Win.UltraWinTree.AfterNodeSelectEventHandler(this.utApplications_AfterSelect);
            this.utApplications.MouseDown += new System.Windows.Forms.MouseEventHandler(this.utApplications_MouseDown);
            this.utApplications.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this.utApplications_MouseEnterElement);
            // 
            // ugApplications
            // 
            this.ugApplications.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ugApplications.DataSource = this.bindingSource;
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.ugApplications.DisplayLayout.Appearance = appearance1;
            this.ugApplications.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
            ultraGridColumn9.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn9.Header.Caption = "Application";
            ultraGridColumn9.Header.VisiblePosition = 0;
            ultraGridColumn9.Width = 135;
            ultraGridColumn10.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn10.Header.VisiblePosition = 2;
            ultraGridColumn11.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn11.Header.Caption = "Environment";
            ultraGridColumn11.Header.VisiblePosition = 1;
            ultraGridColumn11.Width = 271;
            ultraGridBand1.Columns.AddRange(new object[] {
            ultraGridColumn9,
            ultraGridColumn10,
            ultraGridColumn11});
            ultraGridColumn12.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn12.Header.VisiblePosition = 0;
            ultraGridColumn12.Width = 368;
            ultraGridBand2.Columns.AddRange(new object[] {
            ultraGridColumn12});
            this.ugApplications.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.ugApplications.DisplayLayout.BandsSerializer.Add(ultraGridBand2);
            this.ugApplications.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ugApplications.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance3.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance3.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance3.BorderColor = System.Drawing.SystemColors.Window;
            this.ugApplications.DisplayLayout.GroupByBox.Appearance = appearance3;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ugApplications.DisplayLayout.GroupByBox.BandLabelAppearance = appearance4;
            this.ugApplications.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ugApplications.DisplayLayout.GroupByBox.Hidden = true;
            appearance5.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance5.BackColor2 = System.Drawing.SystemColors.Control;
            appearance5.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance5.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ugApplications.DisplayLayout.GroupByBox.PromptAppearance = appearance5;
            this.ugApplications.DisplayLayout.MaxColScrollRegions = 1;
            this.ugApplications.DisplayLayout.MaxRowScrollRegions = 1;
            appearance6.BackColor = System.Drawing.SystemColors.Window;
            appearance6.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ugApplications.DisplayLayout.Override.ActiveCellAppearance = appearance6;
            appearance9.BackColor = System.Drawing.SystemColors.Highlight;
            appearance9.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.ugApplications.DisplayLayout.Override.ActiveRowAppearance = appearance9;
            this.ugApplications.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            this.ugApplications.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.ugApplications.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance10.BackColor = System.Drawing.SystemColors.Window;
            this.ugApplications.DisplayLayout.Override.CardAreaAppearance = appearance10;
            appearance11.BorderColor = System.Drawing.Color.Silver;
            appearance11.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.ugApplications.DisplayLayout.Override.CellAppearance = appearance11;
            this.ugApplications.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            this.ugApplications.DisplayLayout.Override.CellPadding = 0;
            appearance12.BackColor = System.Drawing.SystemColors.Control;
            appearance12.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance12.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance12.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance12.BorderColor = System.Drawing.SystemColors.Window;
            this.ugApplications.DisplayLayout.Override.GroupByRowAppearance = appearance12;
            appearance13.TextHAlignAsString = "Left";
            this.ugApplications.DisplayLayout.Override.HeaderAppearance = appearance13;
            this.ugApplications.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.ugApplications.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance14.BackColor = System.Drawing.SystemColors.Window;
            appearance14.BorderColor = System.Drawing.Color.Silver;
            this.ugApplications.DisplayLayout.Override.RowAppearance = appearance14;
            this.ugApplications.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            this.ugApplications.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.ugApplications.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.ugApplications.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single;
            appearance15.BackColor = System.Drawing.SystemColors.ControlLight;
            this.ugApplications.DisplayLayout.Override.TemplateAddRowAppearance = appearance15;
            this.ugApplications.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.ugApplications.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ugApplications.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.ugApplications.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
            this.ugApplications.Location = new System.Drawing.Point(6, 19);
            this.ugApplications.Name = "ugApplications";
            this.ugApplications.Size = new System.Drawing.Size(408, 131);
            this.ugApplications.TabIndex = 3;
            this.ugApplications.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.ugApplications_InitializeRow);
            this.ugApplications.AfterSelectChange += new Infragistics.Win.UltraWinGrid.AfterSelectChangeEventHandler(this.ugApplications_AfterSelectChange);
            // 
            // bindingSource
            // 
            this.bindingSource.DataSource = typeof(DbLogin.BusinessEntities.ApplicationSummary);
            // 
            // gbSummary
            // 
            this.gbSummary.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gbSummary.Controls.Add(this.ugApplications);
            this.gbSummary.Location = new System.Drawing.Point(328, 102);
            this.gbSummary.Name = "gbSummary";
            this.gbSummary.Size = new System.Drawing.Size(420, 157);
            this.gbSummary.TabIndex = 2;
            this.gbSummary.Text = "Applications Summary";
            // 
            // gbAppDetails
            // 
            this.gbAppDetails.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.gbAppDetails.Controls.Add(this.txtApplication);
            this.gbAppDetails.Controls.Add(this.txtEnvironment);
            this.gbAppDetails.Controls.Add(this.lblApplication);
            this.gbAppDetails.Controls.Add(this.lblEnvironment);
            this.gbAppDetails.Location = new System.Drawing.Point(328, 3);
            this.gbAppDetails.Name = "gbAppDetails";
            this.gbAppDetails.Size = new System.Drawing.Size(419, 93);
            this.gbAppDetails.TabIndex = 4;
            this.gbAppDetails.Text = "Application Details";
            // 
            // txtApplication
            // 
            this.txtApplication.Enabled = false;
            this.txtApplication.Location = new System.Drawing.Point(148, 58);
            this.txtApplication.Name = "txtApplication";
            this.txtApplication.Size = new System.Drawing.Size(260, 21);
            this.txtApplication.TabIndex = 2;
            // 
            // txtEnvironment
            // 
            this.txtEnvironment.Enabled = false;
            this.txtEnvironment.Location = new System.Drawing.Point(148, 31);
            this.txtEnvironment.Name = "txtEnvironment";
            this.txtEnvironment.Size = new System.Drawing.Size(260, 21);
            this.txtEnvironment.TabIndex = 1;
            // 
            // lblApplication
            // 
            appearance17.TextVAlignAsString = "Middle";
            this.lblApplication.Appearance = appearance17;
            this.lblApplication.Location = new System.Drawing.Point(18, 57);
            this.lblApplication.Name = "lblApplication";
            this.lblApplication.Size = new System.Drawing.Size(124, 23);
            this.lblApplication.TabIndex = 0;
            this.lblApplication.Text = "Application";
            // 
            // lblEnvironment
            // 
            appearance16.TextVAlignAsString = "Middle";
            this.lblEnvironment.Appearance = appearance16;
            this.lblEnvironment.Location = new System.Drawing.Point(18, 30);
            this.lblEnvironment.Name = "lblEnvironment";
            this.lblEnvironment.Size = new System.Drawing.Size(124, 23);
            this.lblEnvironment.TabIndex = 0;
            this.lblEnvironment.Text = "Environment";
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(663, 265);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(85, 23);
            this.btnCancel.TabIndex = 9;
            this.btnCancel.Text = "&Close";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnImport
            // 
            this.btnImport.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnImport.Location = new System.Drawing.Point(209, 265);
            this.btnImport.Name = "btnImport";
            this.btnImport.Size = new System.Drawing.Size(85, 23);
            this.btnImport.TabIndex = 4;
            this.btnImport.Text = "&Import";
            this.btnImport.Click += new System.EventHandler(this.btnImport_Click);
            // 
            // btnUpdate
            // 
            this.btnUpdate.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnUpdate.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnUpdate.Enabled = false;
            this.btnUpdate.Location = new System.Drawing.Point(391, 265);
            this.btnUpdate.Name = "btnUpdate";
            this.btnUpdate.Size = new System.Drawing.Size(85, 23);
            this.btnUpdate.TabIndex = 6;
            this.btnUpdate.Text = "&Update";
            this.btnUpdate.Click += new System.EventHandler(this.btnUpdate_Click);
            // 
            // btnDelete
            // 
            this.btnDelete.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnDelete.Enabled = false;
            this.btnDelete.Location = new System.Drawing.Point(482, 265);
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.Size = new System.Drawing.Size(85, 23);
            this.btnDelete.TabIndex = 7;
            this.btnDelete.Text = "&Delete";
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            // 
            // btnConfigure
            // 
            this.btnConfigure.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnConfigure.Enabled = false;
            this.btnConfigure.Location = new System.Drawing.Point(573, 265);
            this.btnConfigure.Name = "btnConfigure";
            this.btnConfigure.Size = new System.Drawing.Size(85, 23);
            this.btnConfigure.TabIndex = 8;
            this.btnConfigure.Text = "Con&figure";
            // 
            // tbmMain
            // 
            this.tbmMain.DesignerFlags = 1;
            this.tbmMain.DockWithinContainer = this;
            this.tbmMain.DockWithinContainerBaseType = typeof(DbLogin.AdminConsole.FormBase);
            this.tbmMain.LockToolbars = true;
            this.tbmMain.RuntimeCustomizationOptions = Infragistics.Win.UltraWinToolbars.RuntimeCustomizationOptions.None;
            this.tbmMain.ShowFullMenusDelay = 500;
            this.tbmMain.ShowQuickCustomizeButton = false;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.FloatingLocation = new System.Drawing.Point(437, 296);
            ultraToolbar1.FloatingSize = new System.Drawing.Size(107, 44);
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool1});
            ultraToolbar1.Settings.ToolDisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnRight;
            ultraToolbar1.Text = "toolBarMenu";
            ultraToolbar2.DockedColumn = 0;
            ultraToolbar2.DockedRow = 1;
            ultraToolbar2.IsMainMenuBar = true;
            ultraToolbar2.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool1,
            buttonTool2,
            buttonTool3,
            buttonTool4});
            ultraToolbar2.Settings.UseLargeImages = Infragistics.Win.DefaultableBoolean.True;
            ultraToolbar2.Text = "toolBarCommand";
            this.tbmMain.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1,
            ultraToolbar2});
            popupMenuTool2.SharedPropsInternal.Caption = "Menu";
            popupMenuTool2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool5,
            buttonTool6,
            buttonTool7,
            buttonTool8});
            appearance8.Image = global::DbLogin.AdminConsole.Properties.Resources.DatabaseTable24;
            buttonTool9.SharedPropsInternal.AppearancesLarge.Appearance = appearance8;
            buttonTool9.SharedPropsInternal.Caption = "&Add Application";
            buttonTool10.SharedPropsInternal.Caption = "&Update Application";
            buttonTool11.SharedPropsInternal.Caption = "&Delete Application";
            buttonTool12.SharedPropsInternal.Caption = "&Configure Application";
            appearance18.Image = global::DbLogin.AdminConsole.Properties.Resources.DatabaseTable32;
            buttonTool13.SharedPropsInternal.AppearancesLarge.Appearance = appearance18;
            appearance19.Image = global::DbLogin.AdminConsole.Properties.Resources.WindowMasterDetailEdit32;
            buttonTool13.SharedPropsInternal.AppearancesSmall.Appearance = appearance19;
            buttonTool13.SharedPropsInternal.Caption = "Import Application Schema";
            buttonTool13.SharedPropsInternal.Enabled = false;
            appearance20.Image = global::DbLogin.AdminConsole.Properties.Resources.WindowMasterDetailEdit32;
            buttonTool14.SharedPropsInternal.AppearancesLarge.Appearance = appearance20;
            buttonTool14.SharedPropsInternal.Caption = "Update Application";
            buttonTool14.SharedPropsInternal.Enabled = false;
            appearance21.Image = global::DbLogin.AdminConsole.Properties.Resources.WindowMasterDetailDelete32;
            buttonTool15.SharedPropsInternal.AppearancesSmall.Appearance = appearance21;
            buttonTool15.SharedPropsInternal.Caption = "Delete Application";
            buttonTool15.SharedPropsInternal.Enabled = false;
            appearance22.Image = global::DbLogin.AdminConsole.Properties.Resources.WindowMasterDetailConfigure32;
            buttonTool16.SharedPropsInternal.AppearancesSmall.Appearance = appearance22;
            buttonTool16.SharedPropsInternal.Caption = "Configure Application";
            buttonTool16.SharedPropsInternal.Enabled = false;
            this.tbmMain.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool2,
            buttonTool9,
            buttonTool10,
            buttonTool11,
            buttonTool12,
            buttonTool13,
            buttonTool14,
            buttonTool15,
            buttonTool16});
            this.tbmMain.Visible = false;
            this.tbmMain.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.tbmMain_ToolClick);
            this.tbmMain.BeforeToolDropdown += new Infragistics.Win.UltraWinToolbars.BeforeToolDropdownEventHandler(this.tbmMain_BeforeToolDropdown);
            // 
            // ApplicationManagement_Fill_Panel
            // 
            this.ApplicationManagement_Fill_Panel.Controls.Add(this.btnAdd);
            this.ApplicationManagement_Fill_Panel.Controls.Add(this.btnConfigure);
            this.ApplicationManagement_Fill_Panel.Controls.Add(this.btnCancel);
            this.ApplicationManagement_Fill_Panel.Controls.Add(this.btnImport);
            this.ApplicationManagement_Fill_Panel.Controls.Add(this.btnUpdate);
            this.ApplicationManagement_Fill_Panel.Controls.Add(this.btnDelete);
            this.ApplicationManagement_Fill_Panel.Controls.Add(this.gbAppDetails);
            this.ApplicationManagement_Fill_Panel.Controls.Add(this.ultraGroupBox2);
            this.ApplicationManagement_Fill_Panel.Controls.Add(this.gbSummary);
            this.ApplicationManagement_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default;
            this.ApplicationManagement_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ApplicationManagement_Fill_Panel.Location = new System.Drawing.Point(0, 95);
            this.ApplicationManagement_Fill_Panel.Name = "ApplicationManagement_Fill_Panel";
            this.ApplicationManagement_Fill_Panel.Size = new System.Drawing.Size(751, 296);
            this.ApplicationManagement_Fill_Panel.TabIndex = 0;
            // 
            // btnAdd
            // 
            this.btnAdd.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnAdd.Location = new System.Drawing.Point(300, 265);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(85, 23);
            this.btnAdd.TabIndex = 5;
            this.btnAdd.Text = "&Add";
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // _ApplicationManagement_Toolbars_Dock_Area_Left
            // 
            this._ApplicationManagement_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._ApplicationManagement_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._ApplicationManagement_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._ApplicationManagement_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._ApplicationManagement_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 95);
            this._ApplicationManagement_Toolbars_Dock_Area_Left.Name = "_ApplicationManagement_Toolbars_Dock_Area_Left";
            this._ApplicationManagement_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 296);
            this._ApplicationManagement_Toolbars_Dock_Area_Left.ToolbarsManager = this.tbmMain;
            // 
            // _ApplicationManagement_Toolbars_Dock_Area_Right
            // 
            this._ApplicationManagement_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._ApplicationManagement_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._ApplicationManagement_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._ApplicationManagement_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._ApplicationManagement_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(751, 95);
            this._ApplicationManagement_Toolbars_Dock_Area_Right.Name = "_ApplicationManagement_Toolbars_Dock_Area_Right";
            this._ApplicationManagement_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 296);
            this._ApplicationManagement_Toolbars_Dock_Area_Right.ToolbarsManager = this.tbmMain;
            // 
            // _ApplicationManagement_Toolbars_Dock_Area_Top
            // 
            this._ApplicationManagement_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._ApplicationManagement_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._ApplicationManagement_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._ApplicationManagement_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._ApplicationManagement_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._ApplicationManagement_Toolbars_Dock_Area_Top.Name = "_ApplicationManagement_Toolbars_Dock_Area_Top";
            this._ApplicationManagement_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(751, 95);
            this._ApplicationManagement_Toolbars_Dock_Area_Top.ToolbarsManager = this.tbmMain;
            // 
            // _ApplicationManagement_Toolbars_Dock_Area_Bottom
            // 
            this._ApplicationManagement_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._ApplicationManagement_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._ApplicationManagement_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._ApplicationManagement_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._ApplicationManagement_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 391);
            this._ApplicationManagement_Toolbars_Dock_Area_Bottom.Name = "_ApplicationManagement_Toolbars_Dock_Area_Bottom";
            this._ApplicationManagement_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(751, 0);
            this._ApplicationManagement_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.tbmMain;
            // 
            // ttManager
            // 
            this.ttManager.ContainingControl = this;
            // 
            // ApplicationManagement
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(751, 391);
            this.Controls.Add(this.ApplicationManagement_Fill_Panel);
            this.Controls.Add(this._ApplicationManagement_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._ApplicationManagement_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._ApplicationManagement_Toolbars_Dock_Area_Top);
            this.Controls.Add(this._ApplicationManagement_Toolbars_Dock_Area_Bottom);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ApplicationManagement";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Application Management";
            this.Load += new System.EventHandler(this.ApplicationManagement_Load);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.ApplicationManagement_FormClosed);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.ApplicationManagement_KeyUp);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).EndInit();
            this.ultraGroupBox2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.utApplications)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ugApplications)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbSummary)).EndInit();
            this.gbSummary.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gbAppDetails)).EndInit();
            this.gbAppDetails.ResumeLayout(false);
            this.gbAppDetails.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtApplication)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtEnvironment)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tbmMain)).EndInit();
            this.ApplicationManagement_Fill_Panel.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
