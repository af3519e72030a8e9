/*
 * A Windows Forms window that searches templates on a server by the criteria typed into the upper
 * group box, lists them in a grid, and can export or delete them. Load restores the window
 * placement and the structure toggle from the registry. Shown starts a timer whose tick loads the
 * template types, builds the grid columns and applies the saved grid layout, while toolbar, menu,
 * context menu and Delete key events lead to search, delete, select, export or column reset.
 * Shared state is m_tplkeys, the last search result, whose order matches the grid's DataTable rows
 * and is used to map selected rows back to keys, and m_tpldetectkeys, which maps type codes to
 * display names and combo positions. RemoteClient and ProfileName must be set before the form
 * loads types or searches, or those steps stop with an alert. Closing writes the toggle, the
 * window placement and the grid layout back.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using DbCapCommon;
using System.IO;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using ZALBEREN.Globalization;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.Misc;
using System.Reflection;

namespace TemplateManager
{
	/// <summary>
	/// Query form; its public properties must be set before Show, because Load and the first timer
	/// tick read them.
	/// </summary>
	public class frmdbctQuery : Form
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
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.UltraToolbar mainToolbar = new Infragistics.Win.UltraWinToolbars.UltraToolbar("mainToolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiSearch = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiSearch");
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiDelete = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDelete");
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiSelectAll = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiSelectAll");
            Infragistics.Win.UltraWinToolbars.UltraToolbar mainMenubar = new Infragistics.Win.UltraWinToolbars.UltraToolbar("mainMenubar");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool mnFile = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnFile");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool mnEdit = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnEdit");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool mnTools = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnTools");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool mnView = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnView");
            Infragistics.Win.UltraWinToolbars.UltraToolbar conextMenu = new Infragistics.Win.UltraWinToolbars.UltraToolbar("conextMenu");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool PopupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("PopupMenuTool1");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool mnFile1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnFile");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniExit11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniExit");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool mnView1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnView");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniRestoreDefaultColumns1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniRestoreDefaultColumns");
            Infragistics.Win.UltraWinToolbars.StateButtonTool mniAlwaysRetStruct1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniAlwaysRetStruct", "");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniExit = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniExit");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool mnEdit1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnEdit");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniSelectAll = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSelectAll");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniSelectAll1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSelectAll");
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiSelectAll1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiSelectAll");
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmdbctQuery));
            Infragistics.Win.UltraWinToolbars.ButtonTool mnircDelete1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mnircDelete");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool PopupMenuTool11 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("PopupMenuTool1");
            Infragistics.Win.UltraWinToolbars.ButtonTool mnircRestoreDefaultColumns = new Infragistics.Win.UltraWinToolbars.ButtonTool("mnircRestoreDefaultColumns");
            Infragistics.Win.UltraWinToolbars.ButtonTool mnircDelete = new Infragistics.Win.UltraWinToolbars.ButtonTool("mnircDelete");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniSearch = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSearch");
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiSearch1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiSearch");
            Infragistics.Win.Appearance appearance26 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.PopupMenuTool mnTools1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnTools");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniSearch1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSearch");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniExportSearchResults = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniExportSearchResults");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniDelete1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDelete");
            Infragistics.Win.UltraWinToolbars.ButtonTool tbiDelete1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiDelete");
            Infragistics.Win.Appearance appearance31 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool mniDelete = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDelete");
            Infragistics.Win.UltraWinToolbars.ButtonTool mnircRestoreDefaultColumns2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mnircRestoreDefaultColumns");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniRestoreDefaultColumns = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniRestoreDefaultColumns");
            Infragistics.Win.UltraWinToolbars.StateButtonTool mniAlwaysRetStruct = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniAlwaysRetStruct", "");
            Infragistics.Win.UltraWinToolbars.ButtonTool mniExportSearchResults1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniExportSearchResults");
            this.frmQuery_Fill_Panel = new System.Windows.Forms.Panel();
            this.ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
            this.ulblUserName = new Infragistics.Win.Misc.UltraLabel();
            this.utxtUserName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ucbTemplateType = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ulblDetectionText = new Infragistics.Win.Misc.UltraLabel();
            this.utxtDetectionText = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ucbSecondaries = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ulblTemplateType = new Infragistics.Win.Misc.UltraLabel();
            this.ulblUserData = new Infragistics.Win.Misc.UltraLabel();
            this.utxtUserData = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ulblPrimaryID = new Infragistics.Win.Misc.UltraLabel();
            this.utxtPrimaryId = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraPanel1 = new Infragistics.Win.Misc.UltraPanel();
            this.gvSearchResults = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this._frmQuery_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._frmQuery_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._frmQuery_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._frmQuery_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.usbMain = new Infragistics.Win.UltraWinStatusBar.UltraStatusBar();
            this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
            this.frmQuery_Fill_Panel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
            this.ultraGroupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.utxtUserName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucbTemplateType)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.utxtDetectionText)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.utxtUserData)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.utxtPrimaryId)).BeginInit();
            this.ultraPanel1.ClientArea.SuspendLayout();
            this.ultraPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gvSearchResults)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
            this.SuspendLayout();
            // 
            // frmQuery_Fill_Panel
            // 
            this.frmQuery_Fill_Panel.Controls.Add(this.ultraGroupBox1);
            this.frmQuery_Fill_Panel.Controls.Add(this.ultraPanel1);
            this.frmQuery_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default;
            this.frmQuery_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.frmQuery_Fill_Panel.Location = new System.Drawing.Point(0, 62);
            this.frmQuery_Fill_Panel.Name = "frmQuery_Fill_Panel";
            this.frmQuery_Fill_Panel.Size = new System.Drawing.Size(782, 383);
            this.frmQuery_Fill_Panel.TabIndex = 0;
            // 
            // ultraGroupBox1
            // 
            this.ultraGroupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraGroupBox1.Controls.Add(this.ulblUserName);
            this.ultraGroupBox1.Controls.Add(this.utxtUserName);
            this.ultraGroupBox1.Controls.Add(this.ucbTemplateType);
            this.ultraGroupBox1.Controls.Add(this.ulblDetectionText);
            this.ultraGroupBox1.Controls.Add(this.utxtDetectionText);
            this.ultraGroupBox1.Controls.Add(this.ucbSecondaries);
            this.ultraGroupBox1.Controls.Add(this.ulblTemplateType);
            this.ultraGroupBox1.Controls.Add(this.ulblUserData);
            this.ultraGroupBox1.Controls.Add(this.utxtUserData);
            this.ultraGroupBox1.Controls.Add(this.ulblPrimaryID);
            this.ultraGroupBox1.Controls.Add(this.utxtPrimaryId);
            this.ultraGroupBox1.Location = new System.Drawing.Point(3, 3);
            this.ultraGroupBox1.Name = "ultraGroupBox1";
            this.ultraGroupBox1.Size = new System.Drawing.Size(776, 121);
            this.ultraGroupBox1.TabIndex = 1;
            this.ultraGroupBox1.Text = "Search Criteria";
            this.ultraGroupBox1.Click += new System.EventHandler(this.ultraGroupBox1_Click);
            // 
            // ulblUserName
            // 
            appearance1.TextVAlignAsString = "Middle";
            this.ulblUserName.Appearance = appearance1;
            this.ulblUserName.Location = new System.Drawing.Point(465, 29);
            this.ulblUserName.Name = "ulblUserName";
            this.ulblUserName.Size = new System.Drawing.Size(136, 23);
            this.ulblUserName.TabIndex = 11;
            this.ulblUserName.Text = "User Name";
            // 
            // utxtUserName
            // 
            this.utxtUserName.Location = new System.Drawing.Point(609, 29);
            this.utxtUserName.Name = "utxtUserName";
            this.utxtUserName.Size = new System.Drawing.Size(144, 21);
            this.utxtUserName.TabIndex = 5;
            this.utxtUserName.ValueChanged += new System.EventHandler(this.ultraTextEditor1_ValueChanged);
            // 
            // ucbTemplateType
            // 
            this.ucbTemplateType.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.ucbTemplateType.Location = new System.Drawing.Point(151, 81);
            this.ucbTemplateType.Name = "ucbTemplateType";
            this.ucbTemplateType.Size = new System.Drawing.Size(144, 21);
            this.ucbTemplateType.TabIndex = 2;
            // 
            // ulblDetectionText
            // 
            appearance2.TextVAlignAsString = "Middle";
            this.ulblDetectionText.Appearance = appearance2;
            this.ulblDetectionText.Location = new System.Drawing.Point(9, 54);
            this.ulblDetectionText.Name = "ulblDetectionText";
            this.ulblDetectionText.Size = new System.Drawing.Size(136, 23);
            this.ulblDetectionText.TabIndex = 8;
            this.ulblDetectionText.Text = "Detection Text";
            // 
            // utxtDetectionText
            // 
            this.utxtDetectionText.Location = new System.Drawing.Point(151, 54);
            this.utxtDetectionText.Name = "utxtDetectionText";
            this.utxtDetectionText.Size = new System.Drawing.Size(144, 21);
            this.utxtDetectionText.TabIndex = 4;
            // 
            // ucbSecondaries
            // 
            this.ucbSecondaries.Location = new System.Drawing.Point(465, 84);
            this.ucbSecondaries.Name = "ucbSecondaries";
            this.ucbSecondaries.Size = new System.Drawing.Size(250, 20);
            this.ucbSecondaries.TabIndex = 6;
            this.ucbSecondaries.Text = "Structure includes secondaries";
            this.ucbSecondaries.CheckedChanged += new System.EventHandler(this.ucbSecondaries_CheckedChanged);
            // 
            // ulblTemplateType
            // 
            appearance3.TextVAlignAsString = "Middle";
            this.ulblTemplateType.Appearance = appearance3;
            this.ulblTemplateType.Location = new System.Drawing.Point(9, 81);
            this.ulblTemplateType.Name = "ulblTemplateType";
            this.ulblTemplateType.Size = new System.Drawing.Size(136, 23);
            this.ulblTemplateType.TabIndex = 5;
            this.ulblTemplateType.Text = "Template Type";
            // 
            // ulblUserData
            // 
            appearance4.TextVAlignAsString = "Middle";
            this.ulblUserData.Appearance = appearance4;
            this.ulblUserData.Location = new System.Drawing.Point(465, 54);
            this.ulblUserData.Name = "ulblUserData";
            this.ulblUserData.Size = new System.Drawing.Size(138, 23);
            this.ulblUserData.TabIndex = 3;
            this.ulblUserData.Text = "User Data";
            // 
            // utxtUserData
            // 
            this.utxtUserData.Location = new System.Drawing.Point(609, 54);
            this.utxtUserData.Name = "utxtUserData";
            this.utxtUserData.Size = new System.Drawing.Size(144, 21);
            this.utxtUserData.TabIndex = 3;
            // 
            // ulblPrimaryID
            // 
            appearance5.TextVAlignAsString = "Middle";
            this.ulblPrimaryID.Appearance = appearance5;
            this.ulblPrimaryID.Location = new System.Drawing.Point(9, 29);
            this.ulblPrimaryID.Name = "ulblPrimaryID";
            this.ulblPrimaryID.Size = new System.Drawing.Size(136, 23);
            this.ulblPrimaryID.TabIndex = 1;
            this.ulblPrimaryID.Text = "Primary Identifier";
            // 
            // utxtPrimaryId
            // 
            this.utxtPrimaryId.Location = new System.Drawing.Point(151, 29);
            this.utxtPrimaryId.Name = "utxtPrimaryId";
            this.utxtPrimaryId.Size = new System.Drawing.Size(144, 21);
            this.utxtPrimaryId.TabIndex = 1;
            // 
            // ultraPanel1
            // 
            this.ultraPanel1.ClientArea.Controls.Add(this.gvSearchResults);
            this.ultraPanel1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraPanel1.Location = new System.Drawing.Point(3, 130);
            this.ultraPanel1.Name = "ultraPanel1";
            this.ultraPanel1.Size = new System.Drawing.Size(779, 253);
            this.ultraPanel1.TabIndex = 0;
            this.ultraPanel1.Text = "ultraPanel1";
            // 
            // gvSearchResults
            // 
            appearance6.BackColor = System.Drawing.SystemColors.Window;
            appearance6.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.gvSearchResults.DisplayLayout.Appearance = appearance6;
            this.gvSearchResults.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.gvSearchResults.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance7.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance7.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance7.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance7.BorderColor = System.Drawing.SystemColors.Window;
            this.gvSearchResults.DisplayLayout.GroupByBox.Appearance = appearance7;
            appearance8.ForeColor = System.Drawing.SystemColors.GrayText;
            this.gvSearchResults.DisplayLayout.GroupByBox.BandLabelAppearance = appearance8;
            this.gvSearchResults.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance9.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance9.BackColor2 = System.Drawing.SystemColors.Control;
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance9.ForeColor = System.Drawing.SystemColors.GrayText;
            this.gvSearchResults.DisplayLayout.GroupByBox.PromptAppearance = appearance9;
            this.gvSearchResults.DisplayLayout.MaxColScrollRegions = 1;
            this.gvSearchResults.DisplayLayout.MaxRowScrollRegions = 1;
            appearance10.BackColor = System.Drawing.SystemColors.Window;
            appearance10.ForeColor = System.Drawing.SystemColors.ControlText;
            this.gvSearchResults.DisplayLayout.Override.ActiveCellAppearance = appearance10;
            appearance11.BackColor = System.Drawing.SystemColors.Highlight;
            appearance11.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.gvSearchResults.DisplayLayout.Override.ActiveRowAppearance = appearance11;
            this.gvSearchResults.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.gvSearchResults.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance12.BackColor = System.Drawing.SystemColors.Window;
            this.gvSearchResults.DisplayLayout.Override.CardAreaAppearance = appearance12;
            appearance13.BorderColor = System.Drawing.Color.Silver;
            appearance13.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.gvSearchResults.DisplayLayout.Override.CellAppearance = appearance13;
            this.gvSearchResults.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.gvSearchResults.DisplayLayout.Override.CellPadding = 0;
            appearance14.BackColor = System.Drawing.SystemColors.Control;
            appearance14.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance14.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance14.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance14.BorderColor = System.Drawing.SystemColors.Window;
            this.gvSearchResults.DisplayLayout.Override.GroupByRowAppearance = appearance14;
            appearance15.TextHAlignAsString = "Left";
            this.gvSearchResults.DisplayLayout.Override.HeaderAppearance = appearance15;
            this.gvSearchResults.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle;
            this.gvSearchResults.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance16.BackColor = System.Drawing.SystemColors.Window;
            appearance16.BorderColor = System.Drawing.Color.Silver;
            this.gvSearchResults.DisplayLayout.Override.RowAppearance = appearance16;
            this.gvSearchResults.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            appearance17.BackColor = System.Drawing.SystemColors.ControlLight;
            this.gvSearchResults.DisplayLayout.Override.TemplateAddRowAppearance = appearance17;
            this.gvSearchResults.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.gvSearchResults.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.gvSearchResults.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
            this.gvSearchResults.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gvSearchResults.Location = new System.Drawing.Point(0, 0);
            this.gvSearchResults.Name = "gvSearchResults";
            this.gvSearchResults.Size = new System.Drawing.Size(779, 253);
            this.gvSearchResults.TabIndex = 6;
            this.gvSearchResults.Text = "ultraGrid1";
            this.gvSearchResults.MouseDown += new System.Windows.Forms.MouseEventHandler(this.gvSearchResults_MouseDown);
            this.gvSearchResults.KeyDown += new System.Windows.Forms.KeyEventHandler(this.gvSearchResults_KeyDown);
            this.gvSearchResults.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.gvSearchResults_KeyPress);
            this.gvSearchResults.AfterSelectChange += new Infragistics.Win.UltraWinGrid.AfterSelectChangeEventHandler(this.gvSearchResults_AfterSelectChange);
            // 
            // _frmQuery_Toolbars_Dock_Area_Left
            // 
            this._frmQuery_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._frmQuery_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._frmQuery_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._frmQuery_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._frmQuery_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 62);
            this._frmQuery_Toolbars_Dock_Area_Left.Name = "_frmQuery_Toolbars_Dock_Area_Left";
            this._frmQuery_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 383);
            this._frmQuery_Toolbars_Dock_Area_Left.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _frmQuery_Toolbars_Dock_Area_Right
            // 
            this._frmQuery_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._frmQuery_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._frmQuery_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._frmQuery_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._frmQuery_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(782, 62);
            this._frmQuery_Toolbars_Dock_Area_Right.Name = "_frmQuery_Toolbars_Dock_Area_Right";
            this._frmQuery_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 383);
            this._frmQuery_Toolbars_Dock_Area_Right.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _frmQuery_Toolbars_Dock_Area_Top
            // 
            this._frmQuery_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._frmQuery_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._frmQuery_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._frmQuery_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._frmQuery_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._frmQuery_Toolbars_Dock_Area_Top.Name = "_frmQuery_Toolbars_Dock_Area_Top";
            this._frmQuery_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(782, 62);
            this._frmQuery_Toolbars_Dock_Area_Top.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _frmQuery_Toolbars_Dock_Area_Bottom
            // 
            this._frmQuery_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._frmQuery_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._frmQuery_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._frmQuery_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._frmQuery_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 445);
            this._frmQuery_Toolbars_Dock_Area_Bottom.Name = "_frmQuery_Toolbars_Dock_Area_Bottom";
            this._frmQuery_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(782, 0);
            this._frmQuery_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // timer1
            // 
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // usbMain
            // 
            this.usbMain.Location = new System.Drawing.Point(0, 445);
            this.usbMain.Name = "usbMain";
            this.usbMain.Size = new System.Drawing.Size(782, 23);
            this.usbMain.TabIndex = 5;
            // 
            // ultraToolbarsManager1
            // 
            this.ultraToolbarsManager1.DesignerFlags = 1;
            this.ultraToolbarsManager1.DockWithinContainer = this;
            this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.ultraToolbarsManager1.LockToolbars = true;
            this.ultraToolbarsManager1.ShowFullMenusDelay = 500;
            mainToolbar.DockedColumn = 0;
            mainToolbar.DockedRow = 1;
            tbiDelete.InstanceProps.IsFirstInGroup = true;
            tbiSelectAll.InstanceProps.IsFirstInGroup = true;
            mainToolbar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            tbiSearch,
            tbiDelete,
            tbiSelectAll});
            mainToolbar.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            mainToolbar.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            mainToolbar.Text = "mainToolbar";
            mainMenubar.DockedColumn = 0;
            mainMenubar.DockedRow = 0;
            mainMenubar.IsMainMenuBar = true;
            mainMenubar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            mnFile,
            mnEdit,
            mnTools,
            mnView});
            mainMenubar.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            mainMenubar.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            mainMenubar.Text = "mainMenubar";
            conextMenu.DockedColumn = 0;
            conextMenu.DockedRow = 2;
            conextMenu.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            PopupMenuTool1});
            conextMenu.Text = "contextMenu";
            conextMenu.Visible = false;
            this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            mainToolbar,
            mainMenubar,
            conextMenu});
            mnFile1.SharedPropsInternal.Caption = "&File";
            mnFile1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            mniExit11});
            mnView1.SharedPropsInternal.Caption = "&View";
            mnView1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            mniRestoreDefaultColumns1,
            mniAlwaysRetStruct1});
            mniExit.SharedPropsInternal.Caption = "E&xit";
            mnEdit1.SharedPropsInternal.Caption = "&Edit";
            mnEdit1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            mniSelectAll});
            mniSelectAll1.SharedPropsInternal.Caption = "Select &All";
            mniSelectAll1.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlA;
            appearance20.Image = resources.GetObject("appearance12.Image");
            tbiSelectAll1.SharedPropsInternal.AppearancesLarge.Appearance = appearance20;
            tbiSelectAll1.SharedPropsInternal.Caption = "Select All";
            mnircDelete1.SharedPropsInternal.Caption = "Delete";
            PopupMenuTool11.SharedPropsInternal.Caption = "PopupMenuTool1";
            PopupMenuTool11.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            mnircRestoreDefaultColumns,
            mnircDelete});
            mniSearch.SharedPropsInternal.Caption = "Search";
            mniSearch.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.F3;
            appearance26.Image = resources.GetObject("appearance29.Image");
            tbiSearch1.SharedPropsInternal.AppearancesLarge.Appearance = appearance26;
            tbiSearch1.SharedPropsInternal.Caption = "Search";
            mnTools1.SharedPropsInternal.Caption = "&Tools";
            mniSearch1.InstanceProps.IsFirstInGroup = true;
            mniExportSearchResults.InstanceProps.IsFirstInGroup = true;
            mniDelete1.InstanceProps.IsFirstInGroup = true;
            mnTools1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            mniSearch1,
            mniExportSearchResults,
            mniDelete1});
            appearance31.Image = resources.GetObject("appearance30.Image");
            tbiDelete1.SharedPropsInternal.AppearancesLarge.Appearance = appearance31;
            tbiDelete1.SharedPropsInternal.Caption = "Delete";
            mniDelete.SharedPropsInternal.Caption = "Delete";
            mnircRestoreDefaultColumns2.SharedPropsInternal.Caption = "Restore Default Columns";
            mniRestoreDefaultColumns.SharedPropsInternal.Caption = "Restore Default Columns";
            mniAlwaysRetStruct.SharedPropsInternal.Caption = "DisplayTemplate Structure.";
            mniExportSearchResults1.SharedPropsInternal.Caption = "Export Search Results";
            this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            mnFile1,
            mnView1,
            mniExit,
            mnEdit1,
            mniSelectAll1,
            tbiSelectAll1,
            mnircDelete1,
            PopupMenuTool11,
            mniSearch,
            tbiSearch1,
            mnTools1,
            tbiDelete1,
            mniDelete,
            mnircRestoreDefaultColumns2,
            mniRestoreDefaultColumns,
            mniAlwaysRetStruct,
            mniExportSearchResults1});
            this.ultraToolbarsManager1.UseLargeImagesOnToolbar = true;
            this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ultraToolbarsManager1_ToolClick);
            // 
            // frmdbctQuery
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(782, 468);
            this.Controls.Add(this.frmQuery_Fill_Panel);
            this.Controls.Add(this._frmQuery_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._frmQuery_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._frmQuery_Toolbars_Dock_Area_Top);
            this.Controls.Add(this._frmQuery_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this.usbMain);
            this.MinimumSize = new System.Drawing.Size(790, 285);
            this.Name = "frmdbctQuery";
            this.Text = "Query Templates";
            this.Load += new System.EventHandler(this.frmQuery_Load);
            this.Shown += new System.EventHandler(this.frmQuery_Shown);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmdbctQuery_FormClosing);
            this.frmQuery_Fill_Panel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).EndInit();
            this.ultraGroupBox1.ResumeLayout(false);
            this.ultraGroupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.utxtUserName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ucbTemplateType)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.utxtDetectionText)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.utxtUserData)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.utxtPrimaryId)).EndInit();
            this.ultraPanel1.ClientArea.ResumeLayout(false);
            this.ultraPanel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gvSearchResults)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
            this.ResumeLayout(false);

		}
		#endregion

        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager1;
		private System.Windows.Forms.Panel frmQuery_Fill_Panel;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _frmQuery_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _frmQuery_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _frmQuery_Toolbars_Dock_Area_Top;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _frmQuery_Toolbars_Dock_Area_Bottom;
		private Infragistics.Win.Misc.UltraPanel ultraPanel1;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox1;
        private Infragistics.Win.Misc.UltraLabel ulblPrimaryID;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor utxtPrimaryId;

        /// <summary>
        /// Bound to the DataTable made by BuildColumns; its rows are filled in m_tplkeys order,
        /// which GetSelection relies on.
        /// </summary>
        private Infragistics.Win.UltraWinGrid.UltraGrid gvSearchResults;
        /// <summary>
        /// Enabled only by the Shown handler; each tick disables it again before running
        /// OnFormShown.
        /// </summary>
        private System.Windows.Forms.Timer timer1;
        private Infragistics.Win.Misc.UltraLabel ulblUserData;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor utxtUserData;
        private Infragistics.Win.Misc.UltraLabel ulblTemplateType;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbSecondaries;
        private Infragistics.Win.Misc.UltraLabel ulblDetectionText;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor utxtDetectionText;
        /// <summary>
        /// Item 0 is the search-all entry; item n (n &gt;= 1) matches m_tpldetectkeys[n - 1].
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraComboEditor ucbTemplateType;
        private Infragistics.Win.Misc.UltraLabel ulblUserName;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor utxtUserName;
        private UltraStatusBar usbMain;
        private SaveFileDialog saveFileDialog1;
        /// <summary>
        /// Read in Load by CommandAvailability, so a change after Load does not update the toolbar;
        /// also gates the context menu popup and the Delete key.
        /// </summary>
        public bool AllowDelete
        {
            get { return m_allowdelete; }
            set { m_allowdelete = value; }
        }
        /// <summary>
        /// Passed only to the server delete call; the search's user criterion comes from the User
        /// Name text box instead.
        /// </summary>
        public string UserName
        {
            get { return m_username; }
            set { m_username = value; }
        }
        /// <summary>
        /// Required; an empty value makes type loading and searching stop with an alert.
        /// </summary>
        public string ProfileName
        {
            get { return m_profilename; }
            set { m_profilename = value; }
        }
        /// <summary>
        /// Shown in the title bar; GetProfileDiplayName falls back to ProfileName when this is
        /// empty.
        /// </summary>
        public string ProfileDisplayName
        {
            get { return m_profiledisplayname; }
            set { m_profiledisplayname = value; }
        }

        /// <summary>
        /// Opaque connection handle passed to ClientIf and TplClient; null makes type loading and
        /// searching stop with an alert.
        /// </summary>
        public object RemoteClient
        {
            get { return m_remoteclient; }
            set { m_remoteclient = value; }
        }

        private object m_remoteclient = null;
        private string m_username = "";
        private string m_profilename = "";
        private string m_profiledisplayname = "";
        private bool m_allowdelete = true;
        /// <summary>
        /// Results of the last search, written through Search's out parameter; export, selection
        /// mapping, the status text and the export tool's enabled state all read it.
        /// </summary>
        private List<TemplateKey> m_tplkeys = new List<TemplateKey>();

        /// <summary>
        /// One detection type from the server: Type is its code, DisplayName its label,
        /// DisplayIndex its 1-based position in load order, which equals its combo item index.
        /// </summary>
        private class TemplateDetectKey
        {
            public int DisplayIndex
            {
                get { return m_displayindex; }
                set { m_displayindex = value; }
            }
            public string Type
            {
                get { return m_type; }
                set { m_type = value; }
            }
            public string DisplayName
            {
                get { return m_displayname; }
                set { m_displayname = value; }
            }
            private string m_type = "";
            private string m_displayname = "";
            private int m_displayindex = 0;
        }
        /// <summary>
        /// Filled by GetTemplateTypes in server order; GetTemplateTypeSearch indexes it with the
        /// combo index minus one.
        /// </summary>
        private List<TemplateDetectKey> m_tpldetectkeys = new List<TemplateDetectKey>();

        /// <summary>
        /// DisplayStatus runs here while m_tplkeys is still empty, so the status bar starts with
        /// the search prompt; GetEntryAssembly can return null, so the icon is only taken when it
        /// does not.
        /// </summary>
        public frmdbctQuery()
		{
			InitializeComponent();
            UIFactory.Instance.AddForm(this);
            DisplayStatus();
            Assembly execassy = Assembly.GetEntryAssembly();
            if (execassy != null)
            {
                Icon execassyicon = Icon.ExtractAssociatedIcon(execassy.Location);
                this.Icon = execassyicon;
            }
		}

        /// <summary>
        /// Hides the toolbar and menu delete tools when deletion is not allowed; the context menu
        /// delete item is instead kept from showing by the m_allowdelete check before each popup.
        /// </summary>
        private void CommandAvailability()
        {
            this.ultraToolbarsManager1.Tools["tbiDelete"].SharedProps.Visible = m_allowdelete;
            this.ultraToolbarsManager1.Tools["mniDelete"].SharedProps.Visible = m_allowdelete;
        }
        /// <summary>
        /// Runs after LoadLineGridSettings, so these properties always win over the saved layout;
        /// built-in row deletion is off because the Delete key is handled in
        /// gvSearchResults_KeyDown.
        /// </summary>
        private void DefaultGridSettings()
        {
            this.gvSearchResults.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.gvSearchResults.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortMulti;
            this.gvSearchResults.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.WithinBand;
            this.gvSearchResults.DisplayLayout.Override.CellClickAction = CellClickAction.RowSelect;
            this.gvSearchResults.DisplayLayout.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.ColumnChooserButton;
            this.gvSearchResults.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
            this.gvSearchResults.DisplayLayout.ColumnChooserEnabled = Infragistics.Win.DefaultableBoolean.True;
            this.gvSearchResults.DisplayLayout.Override.RowSizing = RowSizing.Fixed;
            this.gvSearchResults.DisplayLayout.Override.DefaultRowHeight = 20;
        }
        /// <summary>
        /// Menu, toolbar and context menu each have their own tool key for the same command, so
        /// several cases share one action.
        /// </summary>
        private void ultraToolbarsManager1_ToolClick(object sender, ToolClickEventArgs e)
        {
            switch (e.Tool.Key)
            {
                case "mniExit":
                    this.Close();
                    break;
                case "mniSelectAll":
                case "tbiSelectAll":
                    SelectAll();
                    break;
                case "mniSearch":
                case "tbiSearch":
                    ProcessSearch(true);
                    break;
                case "mnircDelete":
                case "mniDelete":
                case "tbiDelete":
                    DeleteSelection();
                    break;
                case "mnircRestoreDefaultColumns":
                case "mniRestoreDefaultColumns":
                    RestoreGridDefaults();
                    break;
                case "mniAlwaysRetStruct":
                    ToggleTemplateStuctureState();
                    break;
                case "mniExportSearchResults":
                    string strfilename = GetSaveToFileName();
                    // GetSaveToFileName returns null when the dialog is cancelled, so nothing is
                    // written then.
                    if(!string.IsNullOrEmpty(strfilename))
                        ExportToCsv(strfilename, m_tplkeys);
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Reruns the search with the toggle's current Checked state and without the no-match
        /// message, so the listed results follow the new mode.
        /// </summary>
        private void ToggleTemplateStuctureState()
        {
            ProcessSearch(false);
        }

        /// <summary>
        /// Delete is enabled only while the grid has an active row; export only while the last
        /// search returned at least one key.
        /// </summary>
        private void UpdateToolBar()
		{
			bool boolselectedrow = (this.gvSearchResults.ActiveRow != null);

            this.ultraToolbarsManager1.Tools["tbiDelete"].SharedProps.Enabled = boolselectedrow;
            this.ultraToolbarsManager1.Tools["mniDelete"].SharedProps.Enabled = boolselectedrow;
            this.ultraToolbarsManager1.Tools["mniExportSearchResults"].SharedProps.Enabled = (m_tplkeys.Count > 0);
		}

        private void timer1_Tick(object sender, System.EventArgs e)
        {
            // OnFormShown makes blocking server calls and may show message boxes, so the timer
            // stops first and no tick runs it again while one is open.
            timer1.Enabled = false;
            OnFormShown();
        }
        /// <summary>
        /// Order matters: types load first so results can show type names, columns are built before
        /// the saved layout is applied to them, the defaults then override that layout, and cell
        /// alignment is set on the final columns.
        /// </summary>
        private void OnFormShown()
        {
            DisplayTemplateTypes();
            BuildColumns();
            LoadLineGridSettings();
            DefaultGridSettings();
            RefreshHeaders();
            UpdateToolBar();
            SelectControl(utxtPrimaryId);
        }
        /// <summary>
        /// Setting ActiveControl can throw, for example while the form is not yet fully shown, so
        /// any failure is ignored and focus simply stays where it was.
        /// </summary>
        private void SelectControl(Control ctl)
        {
            try
            {
                this.ActiveControl = ctl;
            }
            catch { }
        }
        /// <summary>
        /// With types loaded, the first real type is preselected; for example 3 server types give 4
        /// items and SelectedIndex 1. When loading fails the combo stays empty, SelectedIndex stays
        /// -1, and GetTemplateTypeSearch then yields 0, meaning all types.
        /// </summary>
        private void DisplayTemplateTypes()
        {
            if (!GetTemplateTypes()) return;
            ucbTemplateType.Items.Add(MessageFactory.GetString("DbCapTemplates_PropSearchAll", "-- Search all --"));
            foreach (TemplateDetectKey tdk in m_tpldetectkeys)
            {
                ucbTemplateType.Items.Add(tdk.DisplayName);
            }
            if (ucbTemplateType.Items.Count > 1) ucbTemplateType.SelectedIndex = 1;
            else if (ucbTemplateType.Items.Count > 0)
                ucbTemplateType.SelectedIndex = 0;
        }
        /// <summary>
        /// Each server entry is a string array with the code at index 0 and the label at index 1;
        /// an empty label falls back to the code. The returned value is the server call's result,
        /// while the list is rebuilt from whatever entries came back.
        /// </summary>
        private bool GetTemplateTypes()
        {
            int itemp = 1;
            string strerrmsg = "";
            List<string[]> detecttypeslist = null;
            m_tpldetectkeys.Clear();

            if (m_remoteclient == null)
            {
                ErrorAlert("Template Manager", "Server connection is unavailable.");
                return false;
            }
            if (string.IsNullOrEmpty(m_profilename))
            {
                ErrorAlert("Template Manager", "Profile has not been specified.");
                return false;
            }
            // The wait cursor brackets the blocking server call and is reset right after it
            // returns.
            WaitCursorEnabled(true);
            bool retorcommerr = ClientIf.TryGetDetectionTypes(m_remoteclient, 
                m_profilename, ref detecttypeslist, ref strerrmsg);
            WaitCursorEnabled(false);

			TemplateDetectKey tdk;
            foreach(string[] onedetectype in detecttypeslist)
			{
				tdk = new TemplateDetectKey();

				tdk.Type = onedetectype[0];
				tdk.DisplayName = onedetectype[1];
				if (string.IsNullOrEmpty(tdk.DisplayName)) tdk.DisplayName = tdk.Type;
				tdk.DisplayIndex = itemp;

				m_tpldetectkeys.Add(tdk);
				itemp++;
			}
            return retorcommerr;
        }
        /// <summary>
        /// bdisplaynotfound is true only for a user-started search; refreshes after a delete or a
        /// toggle pass false so an empty result shows no message box.
        /// </summary>
        private void ProcessSearch(bool bdisplaynotfound)
        {
            bool retstructonly = true;
            UltraToolbarsManager tbsmgr = this.ultraToolbarsManager1;
            StateButtonTool tlRetStructOnly = tbsmgr.Tools["mniAlwaysRetStruct"] as StateButtonTool;
            retstructonly = tlRetStructOnly.Checked;

            // When Search fails the grid keeps its old rows.
            if (!Search(retstructonly, out m_tplkeys)) return;
            DisplayResults(m_tplkeys);
            if (bdisplaynotfound)
            {
                if (m_tplkeys.Count == 0)
                {
                    WarningAlert(MessageFactory.GetString("DbCapTemplates_MessageBox_Title", "Template Manager"),
                        MessageFactory.GetString("DbCapTemplates_Search_NoMatches", "No matches were found for search criteria"));
                }
            }
        }
        /// <summary>
        /// Rebinding to a fresh table makes the grid build its columns afresh, which drops moved,
        /// hidden or resized columns; the old table is then bound again so the rows stay. The
        /// selection is clamped: active row 5 with 3 rows selects row 2, and no active row selects
        /// row 0.
        /// </summary>
        private void RestoreGridDefaults()
		{
			int itemp11 = GetSelectedRow();
			DataTable dt1 = (DataTable) this.gvSearchResults.DataSource;
			BuildColumns();
            RefreshHeaders();
			this.gvSearchResults.DataSource = dt1;
			this.gvSearchResults.Refresh();
			if (this.gvSearchResults.Rows.Count > 0)
			{
				if (itemp11 >= this.gvSearchResults.Rows.Count)     // Attempt to restore row selected
					SelectSpecified(this.gvSearchResults.Rows.Count - 1);
				else if (itemp11 == -1)
					SelectSpecified(0);
				else
					SelectSpecified(itemp11);
			}

			UpdateToolBar();
		}
        /// <summary>
        /// The seven columns are positional: DisplayResults fills indices 0 to 6 and ExportToCsv
        /// writes the same order, so a change here must be made in all three. Clearing DataSource
        /// first releases the old table before the new one is bound.
        /// </summary>
        private void BuildColumns()
        {
            this.gvSearchResults.DataSource = null;
            DataTable dt1 = new DataTable();
            dt1.Columns.Add(MessageFactory.GetString("DbCapTemplates_Results_TemplateCatagory", "Template Catagory"), typeof(string));
            dt1.Columns.Add(MessageFactory.GetString("DbCapTemplates_Results_PrimaryIdentifier", "Primary Identifier"), typeof(string));
            dt1.Columns.Add(MessageFactory.GetString("DbCapTemplates_Results_SecondaryIdentifier", "Secondary Identifier"), typeof(string));
            dt1.Columns.Add(MessageFactory.GetString("DbCapTemplates_Results_UserData", "User Data"), typeof(string));
            dt1.Columns.Add(MessageFactory.GetString("DbCapTemplates_Results_DetectionText", "Detection Text"), typeof(string));
            dt1.Columns.Add(MessageFactory.GetString("DbCapTemplates_Results_TemplateType", "Template Type"), typeof(string));
            dt1.Columns.Add(MessageFactory.GetString("DbCapTemplates_Results_UserName", "User Name"), typeof(string));

            this.gvSearchResults.DataSource = dt1;
        }
        /// <summary>
        /// The start folder comes from the registry, with an empty default when unset; after a
        /// successful choice the chosen file's folder is stored for the next export.
        /// </summary>
        private string GetSaveToFileName()
        {
            saveFileDialog1.InitialDirectory = QuaneRo.RegEdit.GetSetting(
                "HKEY_CURRENT_USER\\Software\\Example Vendor\\DbCapture\\Settings", "ExportResultsPath", "");

            saveFileDialog1.Title = MessageFactory.GetString(
                "DbCapTemplates_ExportResults_Title", "Export Search Results");
            saveFileDialog1.Filter = "CSV (*.csv)|*.csv";
            if (saveFileDialog1.ShowDialog() == DialogResult.Cancel) return null;
            
            if (!String.IsNullOrEmpty(saveFileDialog1.FileName))
                QuaneRo.RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\Example Vendor\\DbCapture\\Settings",
                    "ExportResultsPath", Path.GetDirectoryName(saveFileDialog1.FileName));

            return saveFileDialog1.FileName;            
        }
        /// <summary>
        /// Exports from m_tplkeys rather than the grid, so grid sorting or grouping does not change
        /// the order; each field is wrapped in double quotes, there is no header row, and the type
        /// column holds the display name.
        /// </summary>
        private void ExportToCsv(string filename, List<TemplateKey> tplkeys)
		{
			StreamWriter sw = null;
            try
            {
                // The false argument overwrites an existing file; Encoding.Default is the system
                // code page on the .NET Framework.
                sw = new StreamWriter(filename, false, Encoding.Default);
                foreach (TemplateKey tplkey in tplkeys)
                    sw.WriteLine("\"" + tplkey.TemplateCatagory + "\",\"" +
                        tplkey.PrimaryID + "\",\"" + tplkey.SecondaryID + "\",\"" +
                        tplkey.UserData + "\",\"" + tplkey.DetectionText + "\",\"" +
						GetTemplateTypeDescription(tplkey.TemplateType) + "\",\"" +
                        tplkey.UserName + "\"");
            }
            catch (Exception exp)
            {
                ErrorAlert("Template Manager", exp.Message);
            }
            finally
            {
                // Closes the file on both success and failure, so a partially written file is
                // still released.
                if (sw != null) sw.Close();
            }
        }
        /// <summary>
        /// Reuses the table bound by BuildColumns, so that must have run first; rows are added in
        /// list order so row index equals the list index used by GetSelection.
        /// </summary>
        private void DisplayResults(List<TemplateKey> tplkeys)
		{
			int itemp11 = GetSelectedRow();

            DataTable dt1 = (DataTable) this.gvSearchResults.DataSource;
			dt1.Rows.Clear();
            object[] oneset;
			foreach(TemplateKey onetplkey in tplkeys)
			{
				oneset = new object[7];
				oneset[0] = onetplkey.TemplateCatagory;
				oneset[1] = onetplkey.PrimaryID;
				// A primary template has no secondary identifier, so the grid shows a dash; the
				// CSV export writes the empty value instead.
				oneset[2] = "-";
				if (!string.IsNullOrEmpty(onetplkey.SecondaryID)) oneset[2] = onetplkey.SecondaryID;
				oneset[3] = onetplkey.UserData;
				oneset[4] = onetplkey.DetectionText;
                oneset[5] = GetTemplateTypeDescription(onetplkey.TemplateType);
				oneset[6] = onetplkey.UserName;
				dt1.Rows.Add(oneset);
			}
			if (this.gvSearchResults.Rows.Count > 0)
			{
				if (itemp11 >= this.gvSearchResults.Rows.Count) // Attempt to restore row selected
					SelectSpecified(this.gvSearchResults.Rows.Count - 1);
				else if (itemp11 == -1)
					SelectSpecified(0);
				else
					SelectSpecified(itemp11);
			}

			UpdateToolBar();
			DisplayStatus();
        }
        /// <summary>
        /// Shows the count of the last search, or the search prompt when it found nothing or none
        /// has run yet.
        /// </summary>
        private void DisplayStatus()
        {
			if (m_tplkeys.Count > 0)
                usbMain.Text = string.Format(MessageFactory.GetString("DbCapTemplates_NumberTemplatesFound", 
					"Number of templates found {0}."), m_tplkeys.Count);
			else
                usbMain.Text = MessageFactory.GetString("DbCapTemplates_SearchPrompt", 
					"Perform template search.");
        }
        /// <summary>
        /// A code that is not an integer gives "UNKNOWN FORMAT"; an integer code with no loaded
        /// type, or one whose label is empty, is shown as the code itself. For example "7" with a
        /// loaded type {Type "7", DisplayName "Alpha"} gives "Alpha", while "x7" gives "UNKNOWN
        /// FORMAT".
        /// </summary>
        private string GetTemplateTypeDescription(string strtpltype)
        {
            int itpltype = 0;
            if (!int.TryParse(strtpltype, out itpltype)) return "UNKNOWN FORMAT";
            
            TemplateDetectKey tdk = FindTemplateTypeKey(strtpltype);
			if (tdk == null) return strtpltype;

			if (string.IsNullOrEmpty(tdk.DisplayName))
				return strtpltype;
			else
				return tdk.DisplayName;
        }
        /// <summary>
        /// Compares codes case-insensitively by upper-casing both sides and returns the first
        /// match, or null when none matches.
        /// </summary>
        private TemplateDetectKey FindTemplateTypeKey(string strtype)
        {
            for (int itemp1 = 0; itemp1 < m_tpldetectkeys.Count; itemp1++)
                if (m_tpldetectkeys[itemp1].Type.ToUpper() == strtype.ToUpper())
                {
                    return m_tpldetectkeys[itemp1];
                }
            return null;
        }
        /// <summary>
        /// Returns 0 for search-all, for an index outside the list, and for a non-numeric code, and
        /// Search turns 0 into the all-types marker. For example SelectedIndex 2 reads
        /// m_tpldetectkeys[1].Type.
        /// </summary>
        private int GetTemplateTypeSearch()
        {
            int nintltype = 0;
            if (ucbTemplateType.SelectedIndex == 0) return 0;

            int nindex = ucbTemplateType.SelectedIndex - 1;

            if (nindex < 0 || nindex >= m_tpldetectkeys.Count) return 0;
            if (!int.TryParse(m_tpldetectkeys[nindex].Type, out nintltype)) return 0;
        
            return nintltype;
        }
        /// <summary>
        /// The three lists are parallel: entry i in criterias, operators and values together form
        /// one condition. Text fields add a prefix match only when filled, so with every box empty
        /// and the checkbox clear only the type filter is sent.
        /// </summary>
        private bool Search(bool alwaysretstruct, out List<TemplateKey> tplkeys)
        {
            string strerrmsg = "";
            int nintltype = 0;
            tplkeys = new List<TemplateKey>();

            if (m_remoteclient == null)
            {
                ErrorAlert("Template Manager", "Server connection is unavailable.");
                return false;
            }
            if (string.IsNullOrEmpty(m_profilename))
            {
                ErrorAlert("Template Manager", "Profile has not been specified.");
                return false;
            }

            List<string> criterias = new List<string>();
            List<string> operators = new List<string>();
            List<string> values = new List<string>();
            string strtpl = "";
            nintltype = GetTemplateTypeSearch();
            // "##ALL##" is sent in place of a numeric type when no single type is chosen.
            if (nintltype == 0)
                strtpl = "##ALL##";
            else
                strtpl = nintltype.ToString();

            if (!string.IsNullOrEmpty(utxtDetectionText.Text))
            {
                criterias.Add("DETECTIONTEXT");
                operators.Add("BEGINS");
                values.Add(utxtDetectionText.Text);
            }
            if (!string.IsNullOrEmpty(utxtUserData.Text))
            {
                criterias.Add("USERDATA");
                operators.Add("BEGINS");
                values.Add(utxtUserData.Text);
            }
            if (!string.IsNullOrEmpty(utxtUserName.Text))
            {
                criterias.Add("USER");
                operators.Add("BEGINS");
                values.Add(utxtUserName.Text);
            }
            if (!string.IsNullOrEmpty(utxtPrimaryId.Text))
            {
                criterias.Add("PRIMARYIDENTIFIER");
                operators.Add("BEGINS");
                values.Add(utxtPrimaryId.Text);
            }
            if(ucbSecondaries.Checked)
            {
                // The secondaries checkbox limits results to templates whose number of secondaries
                // is greater than zero.
                criterias.Add("NUMBEROFSECONDARIES");
                operators.Add(">");
                values.Add("0");
            }
            
            WaitCursorEnabled(true);
            bool retorcommerr = TplClient.Search(m_remoteclient, m_profilename, strtpl,
                criterias, operators, values, alwaysretstruct, out tplkeys, ref strerrmsg);
            WaitCursorEnabled(false);
            // An error alert is shown here; the caller only stops on the false result.
            if (!retorcommerr)
                ErrorAlert(MessageFactory.GetString("DbCapTemplates_MessageBox_Title", "Template Manager"),
                    MessageFactory.GetString("DbCapTemplates_Search_OperationFailed", "Search operation failed, contact administrator."));
            return retorcommerr;
        }
        private void WaitCursorEnabled(bool enabled)
        {
            if(enabled)
                this.Cursor = Cursors.WaitCursor;
            else
                this.Cursor = Cursors.Default;
        }

		/// <summary>
		/// The Windows Forms timer ticks only through the message loop, so the first tick comes
		/// after the form has painted.
		/// </summary>
		private void frmQuery_Shown(object sender, System.EventArgs e)
		{
			timer1.Enabled = true;	// To allow screen update/refresh before continue
		}

		/// <summary>
		/// Shows both messages on separate lines; note that ErrorAlert uses the warning icon, while
		/// WarningAlert uses the asterisk icon.
		/// </summary>
		public static void ErrorAlert(string title, string msg1, string msg2)
		{
			MessageBox.Show(msg1 + "\n" + msg2, title, 
				MessageBoxButtons.OK, MessageBoxIcon.Warning);
		}
		public static void ErrorAlert(string title, string msg1)
		{
			MessageBox.Show(msg1, title, 
				MessageBoxButtons.OK, MessageBoxIcon.Warning);
		}
		public static void WarningAlert(string title, string msg1, string msg2)
		{
			MessageBox.Show(msg1 + "\n" + msg2, title, 
				MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
		}
		public static void WarningAlert(string title, string msg1)
		{
			MessageBox.Show(msg1, title, 
				MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
		}

		private void ultraGroupBox1_Click(object sender, EventArgs e)
		{

		}

		/// <summary>
		/// Load runs before Shown, so AllowDelete and the profile must already be set. ToolClick is
		/// detached while the toggle is set from the registry so that changing its state cannot
		/// start a search before the types and columns exist, then attached again.
		/// </summary>
		private void frmQuery_Load(object sender, EventArgs e)
		{
			CommandAvailability();
            GetWindowSettings();
            this.ultraToolbarsManager1.ToolClick -= ultraToolbarsManager1_ToolClick;
            this.Text = string.Format(MessageFactory.GetString("DbCapTemplates_Title","Query Templates:{0}"), GetProfileDiplayName());
            SetTemaplateStructureMode();
            this.ultraToolbarsManager1.ToolClick += ultraToolbarsManager1_ToolClick;
		}

        /// <summary>
        /// Only "1" or "true" in any case checks the toggle; a missing or empty value, or any other
        /// text, leaves it unchecked.
        /// </summary>
        private void SetTemaplateStructureMode()
        {
            UltraToolbarsManager tbsmgr = this.ultraToolbarsManager1;
            StateButtonTool tlparseoff = tbsmgr.Tools["mniAlwaysRetStruct"] as StateButtonTool;

            string strvalue = QuaneRo.RegEdit.GetSetting(
                "HKEY_CURRENT_USER\\Software\\Example Vendor\\DbCapture\\Settings", "ReturnedTemplateStructMode", "");
            if (strvalue == "1" || strvalue.ToUpper() == "TRUE")
                tlparseoff.Checked = true;
            else
                tlparseoff.Checked = false;
        }
        /// <summary>
        /// Writes "1" when checked and an empty string when not, which SetTemaplateStructureMode
        /// reads back as unchecked.
        /// </summary>
        private void SaveTemplateStructureMode()
        {
            string strvalue = "";
            UltraToolbarsManager tbsmgr = this.ultraToolbarsManager1;
            StateButtonTool tlparseoff = tbsmgr.Tools["mniAlwaysRetStruct"] as StateButtonTool;
        
            if (tlparseoff.Checked) strvalue = "1";
            QuaneRo.RegEdit.SaveSetting(
                "HKEY_CURRENT_USER\\Software\\Example Vendor\\DbCapture\\Settings", 
                "ReturnedTemplateStructMode", strvalue);
        }

        private string GetProfileDiplayName()
        {
            if (string.IsNullOrEmpty(m_profiledisplayname)) return m_profilename;
            return m_profiledisplayname;
        }

        private void ucbSecondaries_CheckedChanged(object sender, EventArgs e)
        {

        }

        private void ultraTextEditor1_ValueChanged(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Hit-tests the click point. A right-click on a cell or row keeps a multi-row selection,
        /// but with zero or one row selected it selects and activates the clicked row; it then
        /// offers only Delete. A right-click on a column header offers only Restore Default
        /// Columns. The popup shows only when deletion is allowed, so neither item appears
        /// otherwise.
        /// </summary>
        private void gvSearchResults_MouseDown(object sender, MouseEventArgs e)
		{
			UltraGridRow oneselectrow = null;
            UIElement elem = gvSearchResults.DisplayLayout.UIElement.ElementFromPoint(new Point(e.X, e.Y));
            if (elem == null) return;
			
			UltraGridCell cell = elem.GetContext(typeof(UltraGridCell)) as UltraGridCell;
			if(cell != null)
			{
				if (e.Button == MouseButtons.Right)
				{
					oneselectrow = cell.Row;
					if (oneselectrow == null) return;
					if (gvSearchResults.Selected.Rows.Count <= 1)
					{
						gvSearchResults.Selected.Rows.Clear();
						oneselectrow.Selected = true;
						oneselectrow.Activate();
					}

                    this.ultraToolbarsManager1.Tools["mnircRestoreDefaultColumns"].SharedProps.Visible = false;
                    this.ultraToolbarsManager1.Tools["mnircDelete"].SharedProps.Visible = true;
					if(m_allowdelete) this.ultraToolbarsManager1.ShowPopup("PopupMenuTool1");
				}
			}
			else
			{
				UltraGridColumn onegridcol = elem.GetContext(typeof(UltraGridColumn)) as UltraGridColumn;
				if (onegridcol != null)
				{
					if (e.Button == MouseButtons.Right)
                    {
                        this.ultraToolbarsManager1.Tools["mnircRestoreDefaultColumns"].SharedProps.Visible = true;
                        this.ultraToolbarsManager1.Tools["mnircDelete"].SharedProps.Visible = false;
						if(m_allowdelete) this.ultraToolbarsManager1.ShowPopup("PopupMenuTool1");
					}
				}
				else
				{
					UltraGridRow onerow = elem.GetContext(typeof(UltraGridRow)) as UltraGridRow;
					if (onerow != null)
					{
						if (e.Button == MouseButtons.Right)
						{
							if (gvSearchResults.Selected.Rows.Count <= 1)
							{
								gvSearchResults.Selected.Rows.Clear();
								onerow.Selected = true;
								onerow.Activate();
							}

                            this.ultraToolbarsManager1.Tools["mnircRestoreDefaultColumns"].SharedProps.Visible = false;
                            this.ultraToolbarsManager1.Tools["mnircDelete"].SharedProps.Visible = true;
							if(m_allowdelete) this.ultraToolbarsManager1.ShowPopup("PopupMenuTool1");
						}
					}
				}
			}
		}
        /// <summary>
        /// Sets vertical centring of text and images on every column of the first band; columns
        /// made by BuildColumns start without it, so this runs after each rebuild.
        /// </summary>
        private void RefreshHeaders()
        {
            int itemp1 = 0;

            for (itemp1 = 0; itemp1 < this.gvSearchResults.DisplayLayout.Bands[0].Columns.Count; itemp1++)
            {
                this.gvSearchResults.DisplayLayout.Bands[0].Columns[itemp1].CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle;
                this.gvSearchResults.DisplayLayout.Bands[0].Columns[itemp1].CellAppearance.ImageVAlign = Infragistics.Win.VAlign.Middle;
            }
        }

        /// <summary>
        /// Appends only while ncount is below 6, so with 8 failures the first 6 give one line each
        /// as "Doc" plus the id and message, separated by CR LF. The caller passes the count before
        /// incrementing it.
        /// </summary>
        private string ErrorConcatenate(string docid, int ncount, string strerrmsg, string strerrmsconcat)
		{
			if (ncount < 6)
			{
				if (strerrmsconcat != "") strerrmsconcat += "\r\n";
				strerrmsconcat += "Doc" + docid + ": " + strerrmsg;
			}
			return strerrmsconcat;
		}

		/// <summary>
		/// A key with an empty secondary identifier is a primary template; one such key chooses the
		/// stronger confirmation text.
		/// </summary>
		private bool SelectionContainsPrimaries(List<TemplateKey> tplselection)
		{
			foreach (TemplateKey tplkey in tplselection)
			{
				if (string.IsNullOrEmpty(tplkey.SecondaryID))
				{
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Returns the active row's index in the grid's rows, or -1 when there is no active row.
		/// </summary>
		private int GetSelectedRow()
		{
			if (gvSearchResults.ActiveRow != null)
			{
				return gvSearchResults.ActiveRow.Index;
			}
			return -1;
		}

        /// <summary>
        /// After one confirmation, secondaries are deleted in a first pass and primaries in a
        /// second. A negative return code stops the whole run at once with an alert and without
        /// refreshing the grid; 0 counts as a per-template failure and other values as success.
        /// When both passes finish, the search reruns quietly and a single warning reports any
        /// failures.
        /// </summary>
        public void DeleteSelection()
		{
			string strerrmsconcat = "", strerrmsg = "";
			int nerrcount = 0, nretcode = 0;
			
			List<TemplateKey> tplselection = GetSelection();
			if (tplselection.Count == 0) return;

			string strquestion = "";
			if (SelectionContainsPrimaries(tplselection))
				strquestion = MessageFactory.GetString("DbCapTemplates_Delete_ConfirmSecondaryRefs",
					"Any secondary templates referencing a primary template will also be deleted.\r\nDo you wish to continue?");
			else
				strquestion = MessageFactory.GetString("DbCapTemplates_Delete_Confirm", 
					"Are you sure you want to delete selection?");

			DialogResult result1 = MessageBox.Show(strquestion, 
					MessageFactory.GetString("DbCapTemplates_MessageBox_Title","Template Manager"),
					MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);
            if (result1 == DialogResult.No) return;

			for(int jtemp = 0; jtemp < tplselection.Count; jtemp++)
			{
				if (!string.IsNullOrEmpty(tplselection[jtemp].SecondaryID))
				{
                    WaitCursorEnabled(true);
                    nretcode = TplClient.DeleteTemplate(m_remoteclient, m_username,
						m_profilename, tplselection[jtemp].TemplateType, tplselection[jtemp].PrimaryID,
						tplselection[jtemp].SecondaryID, ref strerrmsg);
                    WaitCursorEnabled(false);
					if (nretcode < 0)
                    {
                        ErrorAlert(MessageFactory.GetString("DbCapTemplates_MessageBox_Title", "Template Manager"),
                            MessageFactory.GetString("DbCapTemplates_Delete_OperationFailed", "Delete operation failed, contact administrator."));
						return;
                    }
					if (nretcode == 0)
						strerrmsconcat = ErrorConcatenate(tplselection[jtemp].PrimaryID, nerrcount++, strerrmsg, strerrmsconcat); 
				}
			}
			for(int jtemp = 0; jtemp < tplselection.Count; jtemp++)
			{
				if (string.IsNullOrEmpty(tplselection[jtemp].SecondaryID))
				{
                    WaitCursorEnabled(true);
                    nretcode = TplClient.DeleteTemplate(m_remoteclient, m_username,
						m_profilename, tplselection[jtemp].TemplateType, tplselection[jtemp].PrimaryID,
						tplselection[jtemp].SecondaryID, ref strerrmsg);
                    WaitCursorEnabled(false);
                    if (nretcode < 0)
                    {
                        ErrorAlert(MessageFactory.GetString("DbCapTemplates_MessageBox_Title", "Template Manager"),
                            MessageFactory.GetString("DbCapTemplates_Delete_OperationFailed", "Delete operation failed, contact administrator."));
                        return;
                    }
					if (nretcode == 0)
						strerrmsconcat = ErrorConcatenate(tplselection[jtemp].PrimaryID, nerrcount++, strerrmsg, strerrmsconcat); 
				}
			}
            ProcessSearch(false);
            if (nerrcount > 0)
                WarningAlert(MessageFactory.GetString("DbCapTemplates_MessageBox_Title", "Template Manager"),
                    MessageFactory.GetString("DbCapTemplates_Delete_OperationsFailed", "One or more template delete operations were not completed"));
        }

		/// <summary>
		/// ListIndex is the row's position in the bound table and does not change with sorting, so
		/// it indexes m_tplkeys directly; an index past the end of the list is skipped.
		/// </summary>
		private List<TemplateKey> GetSelection()
		{
			List<TemplateKey> tplselection = new List<TemplateKey>();
            List<string[]> viewstables = new List<string[]>();
			int itemp1 = 0;

			for (int jtemp = 0; jtemp < this.gvSearchResults.Selected.Rows.Count; jtemp++)
			{
				UltraGridRow onegird = this.gvSearchResults.Selected.Rows[jtemp];
				itemp1 = onegird.ListIndex;
                if (itemp1 < m_tplkeys.Count)
                    tplselection.Add(m_tplkeys[itemp1]);
			}
			return tplselection;
		}

		/// <summary>
		/// Adds every top-level row to the selection without changing the active row.
		/// </summary>
		private void SelectAll()
		{
			this.gvSearchResults.Selected.Rows.AddRange((UltraGridRow[])this.gvSearchResults.Rows.All);
		}

		/// <summary>
		/// Also clears the active row, which UpdateToolBar uses to decide whether delete is
		/// enabled.
		/// </summary>
		private void SelectNone()
		{
			this.gvSearchResults.Selected.Rows.Clear();
			this.gvSearchResults.ActiveRow = null;
		}

		/// <summary>
		/// Always clears the selection first; an index outside the rows leaves nothing selected and
		/// the active row unchanged.
		/// </summary>
		private void SelectSpecified(int rowidx)
		{
			this.gvSearchResults.Selected.Rows.Clear();
			if (rowidx >= 0 && rowidx < this.gvSearchResults.Rows.Count)
			{
				this.gvSearchResults.ActiveRow = this.gvSearchResults.Rows[rowidx];
				this.gvSearchResults.Selected.Rows.Add(this.gvSearchResults.ActiveRow);
			}
		}

		private void gvSearchResults_KeyPress(object sender, KeyPressEventArgs e)
		{
		}

		/// <summary>
		/// The key press is suppressed even when deletion is not allowed, so the grid never handles
		/// Delete itself.
		/// </summary>
		private void gvSearchResults_KeyDown(object sender, KeyEventArgs e)
		{
            if (e.KeyCode == Keys.Delete)
            {
                if(m_allowdelete) DeleteSelection();
                e.SuppressKeyPress = true;
            }
		}

		private void gvSearchResults_AfterSelectChange(object sender, AfterSelectChangeEventArgs e)
		{
		}

		/// <summary>
		/// GetTempPath ends with a separator, so the file is the DbCapture folder in the user's
		/// temp directory; with no saved file the grid keeps its defaults.
		/// </summary>
		private void LoadLineGridSettings()
		{
			string reppath = Path.GetTempPath() + "DbCapture";
			string repfile = "tplmgr_bands.xml";
			string pathfilename = reppath + "\\" + repfile;
			if (File.Exists(pathfilename))
			{
				gvSearchResults.DisplayLayout.LoadFromXml(pathfilename, Infragistics.Win.UltraWinGrid.PropertyCategories.All);
			}
		}

		/// <summary>
		/// Creates the folder on first save; failure to create it or to write the layout is
		/// ignored, so closing is never blocked.
		/// </summary>
		private void SaveLineGridSettings()
		{
			string reppath = Path.GetTempPath() + "DbCapture";
			string repfile = "tplmgr_bands.xml";
			string pathfilename = reppath + "\\" + repfile;

			if (!Directory.Exists(reppath))
			{
				try
				{
					Directory.CreateDirectory(reppath);
				}
				catch
				{
					return;
				}
			}
			try
			{
				gvSearchResults.DisplayLayout.SaveAsXml(pathfilename, Infragistics.Win.UltraWinGrid.PropertyCategories.All);
			}
			catch (Exception)
			{
				// Can't save, no problem, don't do anything 
			}
		}

		/// <summary>
		/// Nothing here cancels closing; the three saves run each time FormClosing is raised.
		/// </summary>
		private void frmdbctQuery_FormClosing(object sender, FormClosingEventArgs e)
		{
            SaveTemplateStructureMode();
			SaveWindowSettings();
			SaveLineGridSettings();
		}
		/// <summary>
		/// Bounds are stored only in the normal state, so a maximized window does not overwrite the
		/// restore size. The state is skipped when minimized, so the previously stored state is
		/// kept.
		/// </summary>
		private void SaveWindowSettings()
		{
			if (this.WindowState == FormWindowState.Normal)
			{
				QuaneRo.RegEdit.SaveSetting(
					"HKEY_CURRENT_USER\\Software\\Example Vendor\\DbCapture\\Forms\\TplMgrMainForm",
					"Left", this.Left);
				QuaneRo.RegEdit.SaveSetting(
					"HKEY_CURRENT_USER\\Software\\Example Vendor\\DbCapture\\Forms\\TplMgrMainForm",
					"Top", this.Top);
				QuaneRo.RegEdit.SaveSetting(
					"HKEY_CURRENT_USER\\Software\\Example Vendor\\DbCapture\\Forms\\TplMgrMainForm",
					"Width", this.Width);
				QuaneRo.RegEdit.SaveSetting(
					"HKEY_CURRENT_USER\\Software\\Example Vendor\\DbCapture\\Forms\\TplMgrMainForm",
					"Height", this.Height);
			}
			if (this.WindowState != FormWindowState.Minimized)
				QuaneRo.RegEdit.SaveSetting(
					"HKEY_CURRENT_USER\\Software\\Example Vendor\\DbCapture\\Forms\\TplMgrMainForm",
					"State", (int)this.WindowState);
		}
		/// <summary>
		/// With no stored values the form is 850 by 430 and centred on the primary working area;
		/// for a 1920 by 1040 area at (0,0), x = 960 - 425 = 535 and y = 520 - 215 = 305.
		/// MinimumSize still clamps stored sizes below 790 by 285.
		/// </summary>
		private void GetWindowSettings()
		{
			int formwidth = 850;
			int formheight = 430;
			int defaultx = (Screen.PrimaryScreen.WorkingArea.Width - Screen.PrimaryScreen.WorkingArea.X) / 2 - formwidth / 2;
			int defaulty = (Screen.PrimaryScreen.WorkingArea.Height - Screen.PrimaryScreen.WorkingArea.Y) / 2 - formheight / 2;
			this.Left = QuaneRo.RegEdit.GetSetting(
				"HKEY_CURRENT_USER\\Software\\Example Vendor\\DbCapture\\Forms\\TplMgrMainForm",
				"Left", defaultx);
			this.Top = QuaneRo.RegEdit.GetSetting(
				"HKEY_CURRENT_USER\\Software\\Example Vendor\\DbCapture\\Forms\\TplMgrMainForm",
				"Top", defaulty);
			this.Width = QuaneRo.RegEdit.GetSetting(
				"HKEY_CURRENT_USER\\Software\\Example Vendor\\DbCapture\\Forms\\TplMgrMainForm",
				"Width", formwidth);
			this.Height = QuaneRo.RegEdit.GetSetting(
				"HKEY_CURRENT_USER\\Software\\Example Vendor\\DbCapture\\Forms\\TplMgrMainForm",
				"Height", formheight);

			FormWindowState formstate = (FormWindowState)
				QuaneRo.RegEdit.GetSetting(
					"HKEY_CURRENT_USER\\Software\\Example Vendor\\DbCapture\\Forms\\TplMgrMainForm",
					"State", (int)FormWindowState.Normal);
			// Only a stored Maximized state is applied; any other value leaves the window in its
			// normal state.
			if (formstate == FormWindowState.Maximized)
				this.WindowState = formstate;
		}
	}
}
