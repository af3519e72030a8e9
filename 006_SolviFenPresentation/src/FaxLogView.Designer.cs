namespace SolviFen.Presentation
{
    partial class FaxLogView
    {
        private System.ComponentModel.IContainer components;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager toolbarsManager;
        private System.Windows.Forms.Panel FaxLogView_Fill_Panel;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FaxLogView_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FaxLogView_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FaxLogView_Toolbars_Dock_Area_Top;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FaxLogView_Toolbars_Dock_Area_Bottom;
        private System.Windows.Forms.PrintDialog printDialog;
        private Infragistics.Win.Printing.UltraPrintDocument printDocument;
        private System.Windows.Forms.RichTextBox rtxtFaxLog;

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("mnFaxLog");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnFile");
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar2 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("tbFaxLog");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiPrint");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnFile");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniPrint");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniPrint");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiPrint");
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FaxLogView));
            this.FaxLogView_Fill_Panel = new System.Windows.Forms.Panel();
            this._FaxLogView_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.toolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._FaxLogView_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._FaxLogView_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._FaxLogView_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.printDialog = new System.Windows.Forms.PrintDialog();
            this.printDocument = new Infragistics.Win.Printing.UltraPrintDocument(this.components);
            this.rtxtFaxLog = new System.Windows.Forms.RichTextBox();
            ((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).BeginInit();
            this.SuspendLayout();
            // 
            // FaxLogView_Fill_Panel
            // 
            this.FaxLogView_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default;
            this.FaxLogView_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.FaxLogView_Fill_Panel.Location = new System.Drawing.Point(0, 64);
            this.FaxLogView_Fill_Panel.Name = "FaxLogView_Fill_Panel";
            this.FaxLogView_Fill_Panel.Size = new System.Drawing.Size(584, 300);
            this.FaxLogView_Fill_Panel.TabIndex = 0;
            // 
            // _FaxLogView_Toolbars_Dock_Area_Left
            // 
            this._FaxLogView_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FaxLogView_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._FaxLogView_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._FaxLogView_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FaxLogView_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 64);
            this._FaxLogView_Toolbars_Dock_Area_Left.Name = "_FaxLogView_Toolbars_Dock_Area_Left";
            this._FaxLogView_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 300);
            this._FaxLogView_Toolbars_Dock_Area_Left.ToolbarsManager = this.toolbarsManager;
            // 
            // toolbarsManager
            // 
            this.toolbarsManager.DesignerFlags = 1;
            this.toolbarsManager.DockWithinContainer = this;
            this.toolbarsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.toolbarsManager.LockToolbars = true;
            this.toolbarsManager.RuntimeCustomizationOptions = Infragistics.Win.UltraWinToolbars.RuntimeCustomizationOptions.None;
            this.toolbarsManager.ShowQuickCustomizeButton = false;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.IsMainMenuBar = true;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool1});
            ultraToolbar1.ShowInToolbarList = false;
            ultraToolbar1.Text = "mnFaxLog";
            ultraToolbar2.DockedColumn = 0;
            ultraToolbar2.DockedRow = 1;
            ultraToolbar2.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool1});
            ultraToolbar2.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar2.Settings.FillEntireRow = Infragistics.Win.DefaultableBoolean.True;
            ultraToolbar2.Settings.UseLargeImages = Infragistics.Win.DefaultableBoolean.True;
            ultraToolbar2.ShowInToolbarList = false;
            ultraToolbar2.Text = "tbFaxLog";
            this.toolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1,
            ultraToolbar2});
            this.toolbarsManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.toolbarsManager.ToolbarSettings.GrabHandleStyle = Infragistics.Win.UltraWinToolbars.GrabHandleStyle.NoGlyph;
            popupMenuTool2.SharedPropsInternal.Caption = "&File";
            popupMenuTool2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool2});
            appearance1.Image = global::SolviFen.Presentation.Properties.Resources.Printer24;
            buttonTool3.SharedPropsInternal.AppearancesSmall.Appearance = appearance1;
            buttonTool3.SharedPropsInternal.Caption = "Print";
            buttonTool4.SharedPropsInternal.AllowMultipleInstances = false;
            appearance2.Image = global::SolviFen.Presentation.Properties.Resources.Printer24;
            buttonTool4.SharedPropsInternal.AppearancesLarge.Appearance = appearance2;
            buttonTool4.SharedPropsInternal.Caption = "Print";
            buttonTool4.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            this.toolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool2,
            buttonTool3,
            buttonTool4});
            this.toolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.toolbarsManager_ToolClick);
            // 
            // _FaxLogView_Toolbars_Dock_Area_Right
            // 
            this._FaxLogView_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FaxLogView_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._FaxLogView_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._FaxLogView_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FaxLogView_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(584, 64);
            this._FaxLogView_Toolbars_Dock_Area_Right.Name = "_FaxLogView_Toolbars_Dock_Area_Right";
            this._FaxLogView_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 300);
            this._FaxLogView_Toolbars_Dock_Area_Right.ToolbarsManager = this.toolbarsManager;
            // 
            // _FaxLogView_Toolbars_Dock_Area_Top
            // 
            this._FaxLogView_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FaxLogView_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._FaxLogView_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._FaxLogView_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FaxLogView_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._FaxLogView_Toolbars_Dock_Area_Top.Name = "_FaxLogView_Toolbars_Dock_Area_Top";
            this._FaxLogView_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(584, 64);
            this._FaxLogView_Toolbars_Dock_Area_Top.ToolbarsManager = this.toolbarsManager;
            // 
            // _FaxLogView_Toolbars_Dock_Area_Bottom
            // 
            this._FaxLogView_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FaxLogView_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._FaxLogView_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._FaxLogView_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FaxLogView_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 364);
            this._FaxLogView_Toolbars_Dock_Area_Bottom.Name = "_FaxLogView_Toolbars_Dock_Area_Bottom";
            this._FaxLogView_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(584, 0);
            this._FaxLogView_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.toolbarsManager;
            // 
            // printDialog
            // 
            this.printDialog.Document = this.printDocument;
            this.printDialog.UseEXDialog = true;
            // 
            // printDocument
            // 
            this.printDocument.BeginPrint += new System.Drawing.Printing.PrintEventHandler(this.printDocument_BeginPrint);
            this.printDocument.PrintPage += new System.Drawing.Printing.PrintPageEventHandler(this.printDocument_PrintPage);
            // 
            // rtxtFaxLog
            // 
            this.rtxtFaxLog.BackColor = System.Drawing.SystemColors.Window;
            this.rtxtFaxLog.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.rtxtFaxLog.Dock = System.Windows.Forms.DockStyle.Fill;
            this.rtxtFaxLog.Font = new System.Drawing.Font("Lucida Console", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rtxtFaxLog.Location = new System.Drawing.Point(0, 64);
            this.rtxtFaxLog.Name = "rtxtFaxLog";
            this.rtxtFaxLog.ReadOnly = true;
            this.rtxtFaxLog.Size = new System.Drawing.Size(584, 300);
            this.rtxtFaxLog.TabIndex = 0;
            this.rtxtFaxLog.Text = "";
            // 
            // FaxLogView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(584, 364);
            this.Controls.Add(this.rtxtFaxLog);
            this.Controls.Add(this.FaxLogView_Fill_Panel);
            this.Controls.Add(this._FaxLogView_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._FaxLogView_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._FaxLogView_Toolbars_Dock_Area_Top);
            this.Controls.Add(this._FaxLogView_Toolbars_Dock_Area_Bottom);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MinimumSize = new System.Drawing.Size(300, 200);
            this.Name = "FaxLogView";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Fax Log";
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.FaxLogView_KeyUp);
            ((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
