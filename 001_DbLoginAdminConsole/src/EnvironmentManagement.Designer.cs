namespace DbLogin.AdminConsole
{
    partial class EnvironmentManagement
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("EnvironmentInfo", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UID");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Name");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Description");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Applications");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsNew");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn6 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsDeleted");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn7 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsDirty");
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand2 = new Infragistics.Win.UltraWinGrid.UltraGridBand("Applications", 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn8 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Name");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn9 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Version");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn10 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UserOptionXml");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn11 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Options");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn12 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsNew");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn13 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsDeleted");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn14 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsDirty");
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand3 = new Infragistics.Win.UltraWinGrid.UltraGridBand("Options", 1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn15 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Key");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn16 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Value");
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
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("contextMenu");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmEnvironments");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("pmEnvironments");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniAddEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniUpdate");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniCopy");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDelete");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniAddEnvironment");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniUpdate");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniCopy");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDelete");
            this.ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
            this.btnEdit = new Infragistics.Win.Misc.UltraButton();
            this.ubAdd = new Infragistics.Win.Misc.UltraButton();
            this.ubCopy = new Infragistics.Win.Misc.UltraButton();
            this.btnClose = new Infragistics.Win.Misc.UltraButton();
            this.ubDelete = new Infragistics.Win.Misc.UltraButton();
            this.ugEnvironments = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.bindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.ultraGroupBox2 = new Infragistics.Win.Misc.UltraGroupBox();
            this.utEnvironments = new Infragistics.Win.UltraWinTree.UltraTree();
            this.tmMain = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.EnvironmentManagement_Fill_Panel = new System.Windows.Forms.Panel();
            this._EnvironmentManagement_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._EnvironmentManagement_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._EnvironmentManagement_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._EnvironmentManagement_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ttManager = new Infragistics.Win.UltraWinToolTip.UltraToolTipManager(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
            this.ultraGroupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ugEnvironments)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).BeginInit();
            this.ultraGroupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.utEnvironments)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tmMain)).BeginInit();
            this.EnvironmentManagement_Fill_Panel.SuspendLayout();
            this.SuspendLayout();
            // 
            // ultraGroupBox1
            // 
            this.ultraGroupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraGroupBox1.ContentPadding.Top = 2;
            this.ultraGroupBox1.Controls.Add(this.btnEdit);
            this.ultraGroupBox1.Controls.Add(this.ubAdd);
            this.ultraGroupBox1.Controls.Add(this.ubCopy);
            this.ultraGroupBox1.Controls.Add(this.btnClose);
            this.ultraGroupBox1.Controls.Add(this.ubDelete);
            this.ultraGroupBox1.Controls.Add(this.ugEnvironments);
            this.ultraGroupBox1.Location = new System.Drawing.Point(367, 1);
            this.ultraGroupBox1.Margin = new System.Windows.Forms.Padding(4);
            this.ultraGroupBox1.Name = "ultraGroupBox1";
            this.ultraGroupBox1.Size = new System.Drawing.Size(528, 438);
            this.ultraGroupBox1.TabIndex = 0;
            this.ultraGroupBox1.Text = "List of Environments";
            // 
            // btnEdit
            // 
            this.btnEdit.Location = new System.Drawing.Point(104, 396);
            this.btnEdit.Margin = new System.Windows.Forms.Padding(4);
            this.btnEdit.Name = "btnEdit";
            this.btnEdit.Size = new System.Drawing.Size(90, 28);
            this.btnEdit.TabIndex = 2;
            this.btnEdit.Text = "Update";
            this.btnEdit.Click += new System.EventHandler(this.btnEdit_Click);
            // 
            // ubAdd
            // 
            this.ubAdd.Location = new System.Drawing.Point(9, 396);
            this.ubAdd.Margin = new System.Windows.Forms.Padding(4);
            this.ubAdd.Name = "ubAdd";
            this.ubAdd.Size = new System.Drawing.Size(87, 28);
            this.ubAdd.TabIndex = 1;
            this.ubAdd.Text = "Add";
            this.ubAdd.Click += new System.EventHandler(this.ubAdd_Click);
            // 
            // ubCopy
            // 
            this.ubCopy.Location = new System.Drawing.Point(202, 396);
            this.ubCopy.Margin = new System.Windows.Forms.Padding(4);
            this.ubCopy.Name = "ubCopy";
            this.ubCopy.Size = new System.Drawing.Size(90, 28);
            this.ubCopy.TabIndex = 3;
            this.ubCopy.Text = "Copy";
            this.ubCopy.Click += new System.EventHandler(this.ubCopy_Click);
            // 
            // btnClose
            // 
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Location = new System.Drawing.Point(399, 396);
            this.btnClose.Margin = new System.Windows.Forms.Padding(4);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(86, 28);
            this.btnClose.TabIndex = 5;
            this.btnClose.Text = "Close";
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // ubDelete
            // 
            this.ubDelete.Location = new System.Drawing.Point(300, 396);
            this.ubDelete.Margin = new System.Windows.Forms.Padding(4);
            this.ubDelete.Name = "ubDelete";
            this.ubDelete.Size = new System.Drawing.Size(91, 28);
            this.ubDelete.TabIndex = 4;
            this.ubDelete.Text = "Delete";
            this.ubDelete.Click += new System.EventHandler(this.ubDelete_Click);
            // 
            // ugEnvironments
            // 
            this.ugEnvironments.DataSource = this.bindingSource;
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.ugEnvironments.DisplayLayout.Appearance = appearance1;
            this.ugEnvironments.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
            ultraGridColumn1.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn1.Header.VisiblePosition = 0;
            ultraGridColumn1.Hidden = true;
            ultraGridColumn1.Width = 122;
            ultraGridColumn2.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn2.FilterOperatorDefaultValue = Infragistics.Win.UltraWinGrid.FilterOperatorDefaultValue.StartsWith;
            ultraGridColumn2.Header.VisiblePosition = 1;
            ultraGridColumn2.Width = 130;
            ultraGridColumn3.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn3.AutoSizeEdit = Infragistics.Win.DefaultableBoolean.True;
            ultraGridColumn3.AutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.SiblingRowsOnly;
            ultraGridColumn3.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            ultraGridColumn3.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            ultraGridColumn3.FilterOperatorDefaultValue = Infragistics.Win.UltraWinGrid.FilterOperatorDefaultValue.StartsWith;
            ultraGridColumn3.Header.VisiblePosition = 2;
            ultraGridColumn3.Width = 390;
            ultraGridColumn4.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn4.Header.VisiblePosition = 6;
            ultraGridColumn5.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn5.Header.VisiblePosition = 3;
            ultraGridColumn5.Hidden = true;
            ultraGridColumn5.Width = 36;
            ultraGridColumn6.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn6.Header.VisiblePosition = 4;
            ultraGridColumn6.Hidden = true;
            ultraGridColumn6.Width = 48;
            ultraGridColumn7.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn7.Header.VisiblePosition = 5;
            ultraGridColumn7.Hidden = true;
            ultraGridColumn7.Width = 36;
            ultraGridBand1.Columns.AddRange(new object[] {
            ultraGridColumn1,
            ultraGridColumn2,
            ultraGridColumn3,
            ultraGridColumn4,
            ultraGridColumn5,
            ultraGridColumn6,
            ultraGridColumn7});
            ultraGridColumn8.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn8.Header.VisiblePosition = 0;
            ultraGridColumn9.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn9.Header.VisiblePosition = 1;
            ultraGridColumn10.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn10.Header.VisiblePosition = 2;
            ultraGridColumn11.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn11.Header.VisiblePosition = 6;
            ultraGridColumn12.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn12.Header.VisiblePosition = 3;
            ultraGridColumn13.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn13.Header.VisiblePosition = 4;
            ultraGridColumn14.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn14.Header.VisiblePosition = 5;
            ultraGridBand2.Columns.AddRange(new object[] {
            ultraGridColumn8,
            ultraGridColumn9,
            ultraGridColumn10,
            ultraGridColumn11,
            ultraGridColumn12,
            ultraGridColumn13,
            ultraGridColumn14});
            ultraGridBand2.Hidden = true;
            ultraGridColumn15.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn15.Header.VisiblePosition = 0;
            ultraGridColumn16.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append;
            ultraGridColumn16.Header.VisiblePosition = 1;
            ultraGridBand3.Columns.AddRange(new object[] {
            ultraGridColumn15,
            ultraGridColumn16});
            this.ugEnvironments.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.ugEnvironments.DisplayLayout.BandsSerializer.Add(ultraGridBand2);
            this.ugEnvironments.DisplayLayout.BandsSerializer.Add(ultraGridBand3);
            this.ugEnvironments.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ugEnvironments.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            this.ugEnvironments.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ugEnvironments.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            this.ugEnvironments.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ugEnvironments.DisplayLayout.GroupByBox.Hidden = true;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ugEnvironments.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            this.ugEnvironments.DisplayLayout.MaxColScrollRegions = 1;
            this.ugEnvironments.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ugEnvironments.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.Highlight;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.ugEnvironments.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this.ugEnvironments.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True;
            this.ugEnvironments.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            this.ugEnvironments.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.ugEnvironments.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance7.BackColor = System.Drawing.SystemColors.Window;
            this.ugEnvironments.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = System.Drawing.Color.Silver;
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.ugEnvironments.DisplayLayout.Override.CellAppearance = appearance8;
            this.ugEnvironments.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.ugEnvironments.DisplayLayout.Override.CellPadding = 0;
            this.ugEnvironments.DisplayLayout.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.VisibleRows;
            this.ugEnvironments.DisplayLayout.Override.ColumnSizingArea = Infragistics.Win.UltraWinGrid.ColumnSizingArea.EntireColumn;
            this.ugEnvironments.DisplayLayout.Override.FilterOperatorDefaultValue = Infragistics.Win.UltraWinGrid.FilterOperatorDefaultValue.Equals;
            this.ugEnvironments.DisplayLayout.Override.FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.FilterRow;
            appearance9.BackColor = System.Drawing.SystemColors.Control;
            appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance9.BorderColor = System.Drawing.SystemColors.Window;
            this.ugEnvironments.DisplayLayout.Override.GroupByRowAppearance = appearance9;
            appearance10.TextHAlignAsString = "Left";
            this.ugEnvironments.DisplayLayout.Override.HeaderAppearance = appearance10;
            this.ugEnvironments.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.ugEnvironments.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance11.BackColor = System.Drawing.SystemColors.Window;
            appearance11.BorderColor = System.Drawing.Color.Silver;
            this.ugEnvironments.DisplayLayout.Override.RowAppearance = appearance11;
            this.ugEnvironments.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            this.ugEnvironments.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.ugEnvironments.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.ugEnvironments.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single;
            appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
            this.ugEnvironments.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
            this.ugEnvironments.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.ugEnvironments.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ugEnvironments.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.ugEnvironments.Dock = System.Windows.Forms.DockStyle.Top;
            this.ugEnvironments.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ugEnvironments.Location = new System.Drawing.Point(3, 18);
            this.ugEnvironments.Margin = new System.Windows.Forms.Padding(4);
            this.ugEnvironments.Name = "ugEnvironments";
            this.ugEnvironments.Size = new System.Drawing.Size(522, 367);
            this.ugEnvironments.TabIndex = 0;
            this.ugEnvironments.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.ugEnvironments_InitializeRow);
            this.ugEnvironments.AfterRowActivate += new System.EventHandler(this.ugEnvironments_AfterRowActivate);
            this.ugEnvironments.AfterSelectChange += new Infragistics.Win.UltraWinGrid.AfterSelectChangeEventHandler(this.ugEnvironments_AfterSelectChange);
            // 
            // bindingSource
            // 
            this.bindingSource.DataSource = typeof(DbLogin.BusinessEntities.EnvironmentInfo);
            // 
            // ultraGroupBox2
            // 
            this.ultraGroupBox2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)));
            this.ultraGroupBox2.ContentPadding.Top = 2;
            this.ultraGroupBox2.Controls.Add(this.utEnvironments);
            this.ultraGroupBox2.Location = new System.Drawing.Point(5, 1);
            this.ultraGroupBox2.Margin = new System.Windows.Forms.Padding(4);
            this.ultraGroupBox2.Name = "ultraGroupBox2";
            this.ultraGroupBox2.Size = new System.Drawing.Size(361, 438);
            this.ultraGroupBox2.TabIndex = 1;
            this.ultraGroupBox2.Text = "Environment/ Application structure";
            // 
            // utEnvironments
            // 
            this.utEnvironments.Dock = System.Windows.Forms.DockStyle.Fill;
            this.utEnvironments.HideSelection = false;
            this.utEnvironments.Location = new System.Drawing.Point(3, 18);
            this.utEnvironments.Margin = new System.Windows.Forms.Padding(4);
            this.utEnvironments.Name = "utEnvironments";
            this.utEnvironments.Size = new System.Drawing.Size(355, 417);
            this.utEnvironments.TabIndex = 0;
            this.utEnvironments.AfterSelect += new Infragistics.Win.UltraWinTree.AfterNodeSelectEventHandler(this.utEnvironments_AfterSelect);
            this.utEnvironments.MouseDown += new System.Windows.Forms.MouseEventHandler(this.utEnvironments_MouseDown);
            this.utEnvironments.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this.utEnvironments_MouseEnterElement);
            // 
            // tmMain
            // 
            this.tmMain.DesignerFlags = 1;
            this.tmMain.DockWithinContainer = this;
            this.tmMain.DockWithinContainerBaseType = typeof(FormBase);
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool1});
            ultraToolbar1.Text = "contextMenu";
            ultraToolbar1.Visible = false;
            this.tmMain.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            popupMenuTool2.SharedPropsInternal.Caption = "Environment Menu";
            popupMenuTool2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool1,
            buttonTool2,
            buttonTool3,
            buttonTool4});
            buttonTool5.SharedPropsInternal.Caption = "Add Environment";
            buttonTool5.SharedPropsInternal.Visible = false;
            buttonTool6.SharedPropsInternal.Caption = "Update Environment";
            buttonTool7.SharedPropsInternal.Caption = "Copy Environment";
            buttonTool8.SharedPropsInternal.Caption = "Delete Environment";
            this.tmMain.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool2,
            buttonTool5,
            buttonTool6,
            buttonTool7,
            buttonTool8});
            this.tmMain.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.tmMain_ToolClick);
            // 
            // EnvironmentManagement_Fill_Panel
            // 
            this.EnvironmentManagement_Fill_Panel.Controls.Add(this.ultraGroupBox2);
            this.EnvironmentManagement_Fill_Panel.Controls.Add(this.ultraGroupBox1);
            this.EnvironmentManagement_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default;
            this.EnvironmentManagement_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.EnvironmentManagement_Fill_Panel.Location = new System.Drawing.Point(0, 0);
            this.EnvironmentManagement_Fill_Panel.Margin = new System.Windows.Forms.Padding(4);
            this.EnvironmentManagement_Fill_Panel.Name = "EnvironmentManagement_Fill_Panel";
            this.EnvironmentManagement_Fill_Panel.Size = new System.Drawing.Size(908, 444);
            this.EnvironmentManagement_Fill_Panel.TabIndex = 0;
            // 
            // _EnvironmentManagement_Toolbars_Dock_Area_Left
            // 
            this._EnvironmentManagement_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._EnvironmentManagement_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._EnvironmentManagement_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._EnvironmentManagement_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._EnvironmentManagement_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 0);
            this._EnvironmentManagement_Toolbars_Dock_Area_Left.Margin = new System.Windows.Forms.Padding(4);
            this._EnvironmentManagement_Toolbars_Dock_Area_Left.Name = "_EnvironmentManagement_Toolbars_Dock_Area_Left";
            this._EnvironmentManagement_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 444);
            this._EnvironmentManagement_Toolbars_Dock_Area_Left.ToolbarsManager = this.tmMain;
            // 
            // _EnvironmentManagement_Toolbars_Dock_Area_Right
            // 
            this._EnvironmentManagement_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._EnvironmentManagement_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._EnvironmentManagement_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._EnvironmentManagement_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._EnvironmentManagement_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(908, 0);
            this._EnvironmentManagement_Toolbars_Dock_Area_Right.Margin = new System.Windows.Forms.Padding(4);
            this._EnvironmentManagement_Toolbars_Dock_Area_Right.Name = "_EnvironmentManagement_Toolbars_Dock_Area_Right";
            this._EnvironmentManagement_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 444);
            this._EnvironmentManagement_Toolbars_Dock_Area_Right.ToolbarsManager = this.tmMain;
            // 
            // _EnvironmentManagement_Toolbars_Dock_Area_Top
            // 
            this._EnvironmentManagement_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._EnvironmentManagement_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._EnvironmentManagement_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._EnvironmentManagement_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._EnvironmentManagement_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._EnvironmentManagement_Toolbars_Dock_Area_Top.Margin = new System.Windows.Forms.Padding(4);
            this._EnvironmentManagement_Toolbars_Dock_Area_Top.Name = "_EnvironmentManagement_Toolbars_Dock_Area_Top";
            this._EnvironmentManagement_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(908, 0);
            this._EnvironmentManagement_Toolbars_Dock_Area_Top.ToolbarsManager = this.tmMain;
            // 
            // _EnvironmentManagement_Toolbars_Dock_Area_Bottom
            // 
            this._EnvironmentManagement_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._EnvironmentManagement_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._EnvironmentManagement_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._EnvironmentManagement_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._EnvironmentManagement_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 444);
            this._EnvironmentManagement_Toolbars_Dock_Area_Bottom.Margin = new System.Windows.Forms.Padding(4);
            this._EnvironmentManagement_Toolbars_Dock_Area_Bottom.Name = "_EnvironmentManagement_Toolbars_Dock_Area_Bottom";
            this._EnvironmentManagement_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(908, 0);
            this._EnvironmentManagement_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.tmMain;
            // 
            // ttManager
            // 
            this.ttManager.ContainingControl = this;
            // 
            // EnvironmentManagement
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.CancelButton = this.btnClose;
            this.ClientSize = new System.Drawing.Size(908, 444);
            this.Controls.Add(this.EnvironmentManagement_Fill_Panel);
            this.Controls.Add(this._EnvironmentManagement_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._EnvironmentManagement_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._EnvironmentManagement_Toolbars_Dock_Area_Top);
            this.Controls.Add(this._EnvironmentManagement_Toolbars_Dock_Area_Bottom);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.KeyPreview = true;
            this.Margin = new System.Windows.Forms.Padding(4);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "EnvironmentManagement";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Environment Management";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.EnvironmentManagement_FormClosed);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.EnvironmentManagement_KeyUp);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).EndInit();
            this.ultraGroupBox1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ugEnvironments)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).EndInit();
            this.ultraGroupBox2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.utEnvironments)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tmMain)).EndInit();
            this.EnvironmentManagement_Fill_Panel.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox1;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox2;
        private Infragistics.Win.UltraWinGrid.UltraGrid ugEnvironments;
        private Infragistics.Win.Misc.UltraButton ubAdd;
        private Infragistics.Win.Misc.UltraButton ubCopy;
        private Infragistics.Win.Misc.UltraButton ubDelete;
        private Infragistics.Win.UltraWinTree.UltraTree utEnvironments;
        private Infragistics.Win.Misc.UltraButton btnClose;
        private System.Windows.Forms.BindingSource bindingSource;
        private Infragistics.Win.Misc.UltraButton btnEdit;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager tmMain;
        private System.Windows.Forms.Panel EnvironmentManagement_Fill_Panel;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _EnvironmentManagement_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _EnvironmentManagement_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _EnvironmentManagement_Toolbars_Dock_Area_Top;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _EnvironmentManagement_Toolbars_Dock_Area_Bottom;
        private Infragistics.Win.UltraWinToolTip.UltraToolTipManager ttManager;
    }
}
