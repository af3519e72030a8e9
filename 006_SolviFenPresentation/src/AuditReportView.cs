/*
 * Windows Forms window that shows a plain-text database audit report and lets the user run an
 * audit, print the text locally or ask the server to print it. Toolbar and menu clicks are routed
 * by tool key in tbReport_ToolClick to the action methods. Audit runs go through _faxBC, which
 * writes a status file and a report file at paths supplied by _faxSettingBC; the report is then
 * loaded into rtbReport. Local printing splits the box's text in BeginPrint, and PrintPage draws
 * it page by page, sharing the lines array and the linesPrinted counter. Both business objects are
 * created in InitializeInstance, so every action that uses them needs that to have run first.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Text;
using System.Windows.Forms;

using ZALBEREN.Globalization;
using Infragistics.Win.UltraWinToolbars;

using SolviFen.BusinessEntities;
using SolviFen.BusinessLogic;
using SolviFen.Presentation.Helpers;
using SolviFen.Presentation.Properties;
using SyriRia;

namespace SolviFen.Presentation
{
	public class AuditReportView : BaseForm
	{
		#region Control-events Handlers

		/// <summary>
		/// Menu items and toolbar buttons for the same action carry different keys, so each pair of
		/// keys falls through to one call; keys not listed are ignored.
		/// </summary>
		private void tbReport_ToolClick(object sender, ToolClickEventArgs e)
		{
			switch (e.Tool.Key)
			{
				case "mniRunDbAudit":
				case "tiRunDbAudit":
					RunDbAudit();
					break;

				case "mniLocalPrint":
					PrintAuditFileLocal();
					break;

				case "mniServerPrint":
				case "tiServerPrint":
					ServerPrint();
					break;

				case "mniServerPrintStatusFile":
					ServerPrintStatusFile();
					break;

				case "mniRunStatusFile":
					DbAuditRunStatusFile();
					break;

				case "tiLocalPrint":
					PrintAuditFileLocal();
					break;

				case "mniExit":
					Close();
					break;
			}
		}

		/// <summary>
		/// Called once per page, resuming at linesPrinted. Lines sit 15 units apart from the top
		/// margin, so with a top margin of 100 and a bottom margin of 1000, y reaches 1000 after 60
		/// lines and the page ends there. If lines is empty, HasMorePages is never assigned here
		/// and keeps its default of false.
		/// </summary>
		private void printDocument_PrintPage(object sender, PrintPageEventArgs e)
		{
			float x, y;
			Brush printBrush;
			x = e.MarginBounds.Left;
			y = e.MarginBounds.Top;
			printBrush = new SolidBrush(rtbReport.ForeColor);

			while (linesPrinted < lines.Length)
			{
				e.Graphics.DrawString(lines[linesPrinted++], rtbReport.Font, printBrush, x, y);
				y += 15.0f;
				// Returning with HasMorePages set makes the print system call this handler again
				// for the next page.
				if (y >= e.MarginBounds.Bottom)
				{
					e.HasMorePages = true;
					return;
				}

				e.HasMorePages = false;
			}
		}

		/// <summary>
		/// Resetting linesPrinted lets a second print start from the first line again.
		/// </summary>
		private void printDocument_BeginPrint(object sender, PrintEventArgs e)
		{
			char[] param = { '\n' };

			linesPrinted = 0;

			// Reads the range from the dialog kept in the printDialog field, so the user can print
			// only the selected text.
			if (printDialog.PrinterSettings.PrintRange == PrintRange.Selection)
			{
				lines = rtbReport.SelectedText.Split(param);
			}
			else
			{
				lines = rtbReport.Text.Split(param);
			}

			int i = 0;
			char[] trimParam = { '\r' };
			// Trailing '\r' characters are removed so CRLF text does not print a stray carriage
			// return; i tracks the index because foreach gives no position.
			foreach (string s in lines)
			{
				lines[i++] = s.TrimEnd(trimParam);
			}
		}

		/// <summary>
		/// Escape closes the form only when Shift is not held.
		/// </summary>
		private void rtbReport_KeyDown(object sender, KeyEventArgs e)
		{
			if (!e.Shift && e.KeyCode == Keys.Escape)
			{
				Close();
			}
		}
		#endregion

		#region Methods

		private void PrintAuditFileLocal()
		{
			PrintTextFile();
		}

		/// <summary>
		/// A new dialog is made on every call and kept in a field because BeginPrint reads its
		/// settings. StandardPrintController prints without showing a progress dialog. Any
		/// exception, from the dialog or from printing, shows the invalid-printer message.
		/// </summary>
		private void PrintTextFile()
		{
			try
			{
				printDialog = new PrintDialog();
				printDialog.ShowNetwork = true;

				if ( printDialog.ShowDialog() == DialogResult.OK )
				{
					System.Drawing.Printing.PrintDocument printDocument = new System.Drawing.Printing.PrintDocument();
					printDocument.PrinterSettings = printDialog.PrinterSettings;

					printDocument.BeginPrint += new PrintEventHandler(printDocument_BeginPrint);
					printDocument.PrintPage += new PrintPageEventHandler(printDocument_PrintPage);
					printDocument.PrintController = new StandardPrintController();
					printDocument.Print();
				}
			}
			catch ( Exception )
			{
				MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("OptionMesssageBoxView_InvalidPrinter"));
				return;
			}
		}

		private void ServerPrint()
		{
			string tempFile;
			int  ret;

			tempFile = _faxSettingBC.GetTemporaryConfigFilePath(2, "AUS");
			ret = _faxBC.DbCSFaxPrintDbAuditReport(SolviFenConstants.hServer, tempFile);

			// Any return value above -1, zero included, counts as success and opens the status
			// window.
			if( ret > -1 )
			{
				DisplayServerPrintStatus(tempFile);
			}
			else
			{
				MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("AuditReportView_CannotProcess_ServerPrint"));
				return;
			}
		}

		/// <summary>
		/// Reuses the path that ServerPrint writes to, so the status of an earlier server print can
		/// be reopened.
		/// </summary>
		private void ServerPrintStatusFile()
		{
			string tempFile;

			tempFile = _faxSettingBC.GetTemporaryConfigFilePath(2, "AUS");
			
			if( File.Exists(tempFile) )
			{
				DisplayServerPrintStatus(tempFile);
			}
			else
			{
				MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("AuditReportView_NoStatusFile"));
				return;
			}

		}

		private void DisplayServerPrintStatus(string auditStatusFile)
		{
			FaxLogView logView;
			logView = FaxLogView.CreateInst(WindowFaxLogType.AUDITSERVERPRINTSTATUS, auditStatusFile, false);
			logView.Show();
			logView.Focus();
		}

		/// <summary>
		/// Does nothing when the path is empty or the file is missing. The file's byte length is
		/// compared with the box's MaxLength, and a file that is too long is not loaded, so the
		/// previous text stays.
		/// </summary>
		private void LoadTextFile()
		{
			if( !string.IsNullOrEmpty(_auditReportFile ) )
			{

				if( File.Exists(_auditReportFile) )
				{
					FileInfo fi = new FileInfo(_auditReportFile);
					if( fi.Length > rtbReport.MaxLength  )
					{ 
						MessageBoxEx.ShowInformationMessage(MessageFactory.GetString("FaxMessage_ExceedLength_Message"), MessageFactory.GetString("FaxMessage_ExceedLength_Title"));
						return;
					}

					rtbReport.LoadFile(_auditReportFile, RichTextBoxStreamType.PlainText);
				}
			}
		}

		private void RunDbAudit()
		{
			string strMsg;
			DialogResult msgResult;
			strMsg = MessageFactory.GetString("AuditReportView_ConfirmRunDbAudit");
			// Literal backslash-n sequences in the localized text become real line breaks; a null
			// message becomes empty.
			strMsg = strMsg != null ? strMsg.Replace(@"\n", System.Environment.NewLine) : string.Empty;

			msgResult = MessageBoxEx.ShowYesNoConfirmation(strMsg);
			if( msgResult == DialogResult.Yes )
			{
				ProcessAuditMaintenance();
			}

		}

		private void ProcessAuditMaintenance()
		{
			string tempFile;
			tempFile = _faxSettingBC.GetTemporaryConfigFilePath((int)FileFolderType.MAIN, "AUR");

			ExecuteFaxAuditTrail(tempFile);
		}

		private void ExecuteFaxAuditTrail(string auditReportFile)
		{
			string auditStatusFile = string.Empty;
			int ret = 0;

			auditStatusFile = _faxSettingBC.GetTemporaryConfigFilePath((int)FileFolderType.MAIN, "AUS");

			// A negative result means the server was not detected and zero means the audit could
			// not run. Only a positive result opens the compile status window and then fetches the
			// report.
			ret = _faxBC.DbCSFaxRunDbAudit(SolviFenConstants.hServer, auditStatusFile);
			if( ret < 0 )
			{
				MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("FaxAdminView_DbAudit_Undetected_Server"));
				return;
			}
			if( ret == 0 )
			{
				MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("FaxAdminView_UnableRun_DbAudit"));
				return;
			}
			if( ret > 0 )
			{
				ViewAuditComplieStatus(auditStatusFile);
				GetAndDisplayAuditReport(auditStatusFile, auditReportFile);
			}
		}

		private void GetAndDisplayAuditReport(string auditStatusFile, string auditReportFile)
		{
			int ret = 0;

			ret = _faxBC.DbCSGetDbAuditReport(SolviFenConstants.hServer, auditReportFile);
			// Only a negative result fails, so zero still goes on to load the report.
			if( ret < 0 )
			{
				MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("FaxAdminView_GetAuditFile_Question"));
				return;
			}

			// Set before LoadTextFile because that method reads the field rather than taking a
			// parameter.
			_auditReportFile = auditReportFile;
			LoadTextFile();
		}

		private void DbAuditRunStatusFile()
		{
			string auditStatusFile;
			// This path comes from GetAuditStatusFile, not from the temporary-file path used when
			// running an audit.
			auditStatusFile = _faxSettingBC.GetAuditStatusFile();

			if( File.Exists(auditStatusFile) )
			{
				ViewAuditComplieStatus(auditStatusFile);
			}
			else
			{
				MessageBoxEx.ShowInformationMessage(MessageFactory.GetString("AuditReportView_NoStatusFile"));
				return;
			}
		}

		private void ViewAuditComplieStatus(string auditStatusFile)
		{
			FaxLogView logView;
			logView = FaxLogView.CreateInst(WindowFaxLogType.AUDITCOMPILESTATUS, auditStatusFile, false);
			logView.Show();
			logView.Focus();
		}
		#endregion

		#region overriden methods
		protected override void Dispose( bool disposing )
		{
			if ( disposing && (components != null) )
				components.Dispose();
			base.Dispose( disposing );
		}

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AuditReportView));
			Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar3 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("mainToolbar");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool5 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuFile");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool6 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuView");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuTools");
			Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("NavigateToolBar");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tiLocalPrint");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tiServerPrint");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tiRunDbAudit");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool4 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuFile");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniLocalPrint");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniServerPrint");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniExit");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool8 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuTools");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniRunDbAudit");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniLocalPrint");
			Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniServerPrint");
			Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniExit");
			Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniRunDbAudit");
			Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool7 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuView");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniRunStatusFile");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniServerPrintStatusFile");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool17 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniRunStatusFile");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool18 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniServerPrintStatusFile");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tiLocalPrint");
			Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tiServerPrint");
			Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tiRunDbAudit");
			Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
			this.tbReport = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this._AuditReportView_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._AuditReportView_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._AuditReportView_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._AuditReportView_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.rtbReport = new System.Windows.Forms.RichTextBox();
			((System.ComponentModel.ISupportInitialize)(this.tbReport)).BeginInit();
			this.SuspendLayout();
			// 
			// tbReport
			// 
			this.tbReport.DesignerFlags = 1;
			this.tbReport.DockWithinContainer = this;
			this.tbReport.DockWithinContainerBaseType = typeof(SolviFen.Presentation.BaseForm);
			this.tbReport.LockToolbars = true;
			this.tbReport.RuntimeCustomizationOptions = ((Infragistics.Win.UltraWinToolbars.RuntimeCustomizationOptions)(0));
			this.tbReport.ShowQuickCustomizeButton = false;
			ultraToolbar3.DockedColumn = 0;
			ultraToolbar3.DockedRow = 0;
			ultraToolbar3.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool5,
            popupMenuTool6,
            popupMenuTool1});
			appearance8.BorderColor = System.Drawing.Color.White;
			ultraToolbar3.Settings.Appearance = appearance8;
			ultraToolbar3.Settings.FillEntireRow = Infragistics.Win.DefaultableBoolean.True;
			ultraToolbar3.ShowInToolbarList = false;
			ultraToolbar3.Text = "mainToolbar";
			ultraToolbar1.DockedColumn = 0;
			ultraToolbar1.DockedRow = 1;
			buttonTool1.InstanceProps.IsFirstInGroup = true;
			ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool3,
            buttonTool5,
            buttonTool1});
			ultraToolbar1.Settings.FillEntireRow = Infragistics.Win.DefaultableBoolean.True;
			ultraToolbar1.ShowInToolbarList = false;
			ultraToolbar1.Text = "NavigateToolBar";
			this.tbReport.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar3,
            ultraToolbar1});
			popupMenuTool4.DropDownArrowStyle = Infragistics.Win.UltraWinToolbars.DropDownArrowStyle.Segmented;
			popupMenuTool4.SharedPropsInternal.Caption = "&File";
			popupMenuTool4.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			buttonTool9.InstanceProps.IsFirstInGroup = true;
			popupMenuTool4.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool2,
            buttonTool7,
            buttonTool9});
			popupMenuTool8.DropDownArrowStyle = Infragistics.Win.UltraWinToolbars.DropDownArrowStyle.Segmented;
			popupMenuTool8.SharedPropsInternal.Caption = "&Tools";
			popupMenuTool8.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool11});
			appearance11.Image = global::SolviFen.Presentation.Properties.Resources.Printer16;
			buttonTool10.SharedPropsInternal.AppearancesSmall.Appearance = appearance11;
			buttonTool10.SharedPropsInternal.Caption = "Local Print";
			appearance12.Image = global::SolviFen.Presentation.Properties.Resources.Printer_Forward16;
			buttonTool12.SharedPropsInternal.AppearancesSmall.Appearance = appearance12;
			buttonTool12.SharedPropsInternal.Caption = "Server Print";
			appearance13.Image = global::SolviFen.Presentation.Properties.Resources.Exit16;
			buttonTool13.SharedPropsInternal.AppearancesSmall.Appearance = appearance13;
			buttonTool13.SharedPropsInternal.Caption = "Exit";
			appearance14.Image = global::SolviFen.Presentation.Properties.Resources.RunDbAudit16;
			buttonTool14.SharedPropsInternal.AppearancesSmall.Appearance = appearance14;
			buttonTool14.SharedPropsInternal.Caption = "Run DbAudit";
			popupMenuTool7.DropDownArrowStyle = Infragistics.Win.UltraWinToolbars.DropDownArrowStyle.Segmented;
			popupMenuTool7.SharedPropsInternal.Caption = "&View";
			popupMenuTool7.SharedPropsInternal.Visible = false;
			popupMenuTool7.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool15,
            buttonTool16});
			buttonTool17.SharedPropsInternal.Caption = "DbAudit Run Status File";
			buttonTool18.SharedPropsInternal.Caption = "Server Print Status File";
			appearance15.Image = global::SolviFen.Presentation.Properties.Resources.Printer24;
			buttonTool4.SharedPropsInternal.AppearancesLarge.Appearance = appearance15;
			appearance16.Image = global::SolviFen.Presentation.Properties.Resources.Printer24;
			buttonTool4.SharedPropsInternal.AppearancesSmall.Appearance = appearance16;
			buttonTool4.SharedPropsInternal.Caption = "Local Print";
			appearance17.Image = global::SolviFen.Presentation.Properties.Resources.Printer_Forward24;
			buttonTool6.SharedPropsInternal.AppearancesLarge.Appearance = appearance17;
			appearance18.Image = global::SolviFen.Presentation.Properties.Resources.Printer24;
			buttonTool6.SharedPropsInternal.AppearancesSmall.Appearance = appearance18;
			buttonTool6.SharedPropsInternal.Caption = "Server Print";
			appearance19.Image = global::SolviFen.Presentation.Properties.Resources.RunDbAudit24;
			buttonTool8.SharedPropsInternal.AppearancesLarge.Appearance = appearance19;
			appearance20.Image = global::SolviFen.Presentation.Properties.Resources.ReportWithChart24;
			buttonTool8.SharedPropsInternal.AppearancesSmall.Appearance = appearance20;
			buttonTool8.SharedPropsInternal.Caption = "Run DbAudit";
			buttonTool8.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			this.tbReport.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool4,
            popupMenuTool8,
            buttonTool10,
            buttonTool12,
            buttonTool13,
            buttonTool14,
            popupMenuTool7,
            buttonTool17,
            buttonTool18,
            buttonTool4,
            buttonTool6,
            buttonTool8});
			this.tbReport.UseLargeImagesOnToolbar = true;
			this.tbReport.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.tbReport_ToolClick);
			// 
			// _AuditReportView_Toolbars_Dock_Area_Left
			// 
			this._AuditReportView_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._AuditReportView_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
			this._AuditReportView_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this._AuditReportView_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
			this._AuditReportView_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 64);
			this._AuditReportView_Toolbars_Dock_Area_Left.Name = "_AuditReportView_Toolbars_Dock_Area_Left";
			this._AuditReportView_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 300);
			this._AuditReportView_Toolbars_Dock_Area_Left.ToolbarsManager = this.tbReport;
			// 
			// _AuditReportView_Toolbars_Dock_Area_Right
			// 
			this._AuditReportView_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._AuditReportView_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
			this._AuditReportView_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this._AuditReportView_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
			this._AuditReportView_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(623, 64);
			this._AuditReportView_Toolbars_Dock_Area_Right.Name = "_AuditReportView_Toolbars_Dock_Area_Right";
			this._AuditReportView_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 300);
			this._AuditReportView_Toolbars_Dock_Area_Right.ToolbarsManager = this.tbReport;
			// 
			// _AuditReportView_Toolbars_Dock_Area_Top
			// 
			this._AuditReportView_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._AuditReportView_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
			this._AuditReportView_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this._AuditReportView_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
			this._AuditReportView_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
			this._AuditReportView_Toolbars_Dock_Area_Top.Name = "_AuditReportView_Toolbars_Dock_Area_Top";
			this._AuditReportView_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(623, 64);
			this._AuditReportView_Toolbars_Dock_Area_Top.ToolbarsManager = this.tbReport;
			// 
			// _AuditReportView_Toolbars_Dock_Area_Bottom
			// 
			this._AuditReportView_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._AuditReportView_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
			this._AuditReportView_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this._AuditReportView_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
			this._AuditReportView_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 364);
			this._AuditReportView_Toolbars_Dock_Area_Bottom.Name = "_AuditReportView_Toolbars_Dock_Area_Bottom";
			this._AuditReportView_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(623, 0);
			this._AuditReportView_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.tbReport;
			// 
			// rtbReport
			// 
			this.rtbReport.Dock = System.Windows.Forms.DockStyle.Fill;
			this.rtbReport.Font = new System.Drawing.Font("Lucida Console", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.rtbReport.Location = new System.Drawing.Point(0, 64);
			this.rtbReport.Name = "rtbReport";
			this.rtbReport.Size = new System.Drawing.Size(623, 300);
			this.rtbReport.TabIndex = 4;
			this.rtbReport.Text = "";
			this.rtbReport.KeyDown += new System.Windows.Forms.KeyEventHandler(this.rtbReport_KeyDown);
			// 
			// AuditReportView
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(623, 364);
			this.Controls.Add(this.rtbReport);
			this.Controls.Add(this._AuditReportView_Toolbars_Dock_Area_Left);
			this.Controls.Add(this._AuditReportView_Toolbars_Dock_Area_Right);
			this.Controls.Add(this._AuditReportView_Toolbars_Dock_Area_Top);
			this.Controls.Add(this._AuditReportView_Toolbars_Dock_Area_Bottom);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.KeyPreview = true;
			this.MinimumSize = new System.Drawing.Size(600, 400);
			this.Name = "AuditReportView";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Audit Report";
			this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.AuditReportView_KeyUp);
			((System.ComponentModel.ISupportInitialize)(this.tbReport)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		#region Private Fields
		private System.ComponentModel.IContainer components = null;

		#region Main Function Buttons

		private UltraToolbarsManager tbReport;
		private UltraToolbarsDockArea _AuditReportView_Toolbars_Dock_Area_Left;
		private UltraToolbarsDockArea _AuditReportView_Toolbars_Dock_Area_Right;
		private UltraToolbarsDockArea _AuditReportView_Toolbars_Dock_Area_Top;
		private UltraToolbarsDockArea _AuditReportView_Toolbars_Dock_Area_Bottom;
		#endregion
		private RichTextBox rtbReport;

		#region Private Fields
		private FaxBC _faxBC;
		private FaxSettingBC _faxSettingBC;
		/// <summary>
		/// While this stays empty, PopulateData shows nothing until the setter or an audit run
		/// gives it a path.
		/// </summary>
		private string _auditReportFile = string.Empty;
		/// <summary>
		/// Index of the next line to print; it carries over between PrintPage calls.
		/// </summary>
		private int linesPrinted;
		private string[] lines;
		#endregion

		#region Printing
		PrintDialog printDialog;
		#endregion Printing
		#endregion Fields

		/// <summary>
		/// Must be set before PopulateData runs for the report to appear when the form opens.
		/// </summary>
		public string AuditReportFile { set { _auditReportFile = value; } }

		#region Constructors
		public AuditReportView() 
		{
			InitializeComponent();

			UIFactory.Instance.AddForm( this );
		}
		#endregion

		#region Overrides

		protected override void InitializeInstance()
		{
			base.InitializeInstance();

			_faxBC = new FaxBC();
			_faxSettingBC = new FaxSettingBC();
		}

		protected override void PopulateData()
		{
			base.PopulateData();

			LoadTextFile();
		}
		#endregion

		#region Event handlers and related routine

		/// <summary>
		/// F1 and F2 pass their key name as the navigation id. KeyPreview is on, so this runs even
		/// while the text box has focus.
		/// </summary>
		private void AuditReportView_KeyUp(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.F1 || e.KeyCode  == Keys.F2 )
			{
				string navid = e.KeyCode.ToString();
				SyriRia.HelpFile.GetHelp(this, "14", "", navid);
				e.Handled = true;
			}
		}

		#endregion 
	}
}
