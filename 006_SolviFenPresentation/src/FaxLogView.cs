/*
 * Shows a plain-text log file in a read-only rich text box and can print it. CreateInst keeps one
 * window per WindowFaxLogType in a static dictionary, and OnClosed removes that entry so the next
 * request builds a new window. The constructor sets the title from the type, shows the print
 * toolbar only when asked, and loads the file, recording success in IsLogLoaded. For printing,
 * BeginPrint splits the text into lines once per job, and PrintPage then draws them page by page;
 * the shared linesPrinted cursor carries over from one page to the next.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using Infragistics.Win.Printing;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinToolbars;
using SyriRia;
using SolviFen.Presentation.Helpers;
using ZALBEREN.Globalization;
using SolviFen.BusinessLogic;
using SolviFen.BusinessEntities;

namespace SolviFen.Presentation
{
    public partial class FaxLogView : BaseForm
    {
        public FaxLogView(WindowFaxLogType windowType, string textFile, bool printOption)
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);

            // The toolbar holds only the Print menu and button, so hiding it removes printing from
            // this window.
            if (printOption)
                toolbarsManager.Visible = true;
            else
                toolbarsManager.Visible = false;

            // Any type not listed below, including BASETEXTLOG, leaves the window title empty.
            string title = string.Empty;
            switch (windowType)
            {
                case WindowFaxLogType.BASETEXTLOG:
                    title = "";
                    break;
                case WindowFaxLogType.FAXLOG:
                    title = MessageFactory.GetString("WindowFaxLogType_FaxLog");
                    break;
                case WindowFaxLogType.SCHEDULERLOG:
                    title = MessageFactory.GetString("WindowFaxLogType_SchedulerLog");
                    break;
                case WindowFaxLogType.SCHEDULERSTATUS:
                    title = MessageFactory.GetString("WindowFaxLogType_SchedulerStatus");
                    break;
                case WindowFaxLogType.COVERLAYOUTTEXT:
                    title = MessageFactory.GetString("WindowFaxLogType_CoverLayoutText");
                    break;
                case WindowFaxLogType.MODEMSTATUS:
                    title = MessageFactory.GetString("WindowFaxLogType_ModemStatus");
                    break;
                case WindowFaxLogType.MODEMCONFIGURE:
                    title = MessageFactory.GetString("WindowFaxLogType_ModemConfiguration");
                    break;
                case WindowFaxLogType.AUDITCOMPILESTATUS:
                    title = MessageFactory.GetString("WindowFaxLogType_AuditCompileStatus");
                    break;
                case WindowFaxLogType.AUDITSERVERPRINTSTATUS:
                    title = MessageFactory.GetString("WindowFaxLogType_AuditServerPrintStatus");
                    break;
            }

            _windowType = windowType;
            this.Text = title;
            LoadTextFile(textFile);
        }

        /// <summary>
        /// When a window for this type already exists it is returned unchanged, so logFile and
        /// printOption are ignored and the file is not reloaded.
        /// </summary>
        public static FaxLogView CreateInst(WindowFaxLogType type, string logFile, bool printOption)
        {
            FaxLogView logDialog = null;
            if (_mInst.ContainsKey(type))
            {
                logDialog = _mInst[type];
            }
            else
            {
                logDialog = new FaxLogView(type, logFile, printOption);
                _mInst.Add(type, logDialog);
            }

            return logDialog;
        }

        protected override void OnClosed(EventArgs e)
        {
            // Removing by type lets CreateInst build a fresh window next time instead of returning
            // this closed one.
            if (_mInst.ContainsKey(_windowType))
                _mInst.Remove(_windowType);

            base.OnClosed (e);
        }

        public bool IsLogLoaded
        {
            get { return _isLogLoaded;}
            set { _isLogLoaded = value;}
        }

        private void toolbarsManager_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            switch (e.Tool.Key)
            {
                case "mniPrint":
                case "tbiPrint":
                    PrintTextFile();
                    break;
            }
        }

        #region ULTRAPRINT
        private void printDocument_BeginPrint(object sender, System.Drawing.Printing.PrintEventArgs e)
        {
            // Split the lines to be printed.
            char[] param = { '\n' };

            // With Selection chosen in the dialog, only the highlighted text is printed.
            if (printDialog.PrinterSettings.PrintRange == System.Drawing.Printing.PrintRange.Selection)
                lines = rtxtFaxLog.SelectedText.Split(param);
            else
                lines = rtxtFaxLog.Text.Split(param);

            // Trim trailing '\r' chars.
            int i = 0;
            char[] trimParam = { '\r' };
            // Splitting on '\n' leaves the '\r' of "\r\n" endings, so "a\r\nb" becomes ["a\r",
            // "b"] and then ["a", "b"].
            foreach (string s in lines)
            {
                lines[i++] = s.TrimEnd(trimParam);
            }

            // The cursor is reset here so a second print job starts again from the first line.
            linesPrinted = 0;
        }

        private void printDocument_PrintPage(object sender, System.Drawing.Printing.PrintPageEventArgs e)
        {
            int x = e.MarginBounds.Left;
            int y = e.MarginBounds.Top;
            System.Drawing.Brush brush = new System.Drawing.SolidBrush(rtxtFaxLog.ForeColor);
            // Each line moves y down by a fixed 15 units. With a top margin of 100 and a bottom
            // margin of 1000, the page breaks after 60 lines, when y reaches 1000. The next
            // PrintPage call resumes at linesPrinted.
            while (linesPrinted < lines.Length)
            {
                e.Graphics.DrawString(lines[linesPrinted++], rtxtFaxLog.Font, brush, x, y);
                y += 15;
                if (y >= e.MarginBounds.Bottom)
                {
                    e.HasMorePages = true;
                    return;
                }
                e.HasMorePages = false;
            }
        }
        #endregion

        private void LoadTextFile(string textFile)
        {
            try
            {
                // The file is read as plain text, so any RTF markup in it appears literally.
                rtxtFaxLog.LoadFile(textFile, RichTextBoxStreamType.PlainText);
                _isLogLoaded = true;
            }
            catch
            {
                // Any failure, not only a missing file, ends here, and callers can check
                // IsLogLoaded to see the result.
                MessageBoxEx.ShowWarningMessage(MessageFactory.GetString("UnableToFindLog","SolviFen"));
                _isLogLoaded = false;
            }
        }

        private void PrintTextFile()
        {
            try
            {
                if (printDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    // StandardPrintController prints without the progress dialog that the default
                    // controller shows.
                    printDocument.PrintController = new System.Drawing.Printing.StandardPrintController();
                    printDocument.Print();
                }
            }
            catch (System.Exception)
            {
                // Any exception from the dialog or from printing is reported as a printer error.
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("OptionMesssageBoxView_InvalidPrinter"));
            }
        }

        private static Dictionary<WindowFaxLogType, FaxLogView> _mInst = new Dictionary<WindowFaxLogType, FaxLogView>();
        private bool _isLogLoaded;
        private WindowFaxLogType _windowType;

        //ultraprint
        private int linesPrinted;
        private string[] lines;

        private void FaxLogView_KeyUp(object sender, KeyEventArgs e)
        {
            // The form's KeyPreview setting lets it see F1 and F2 even while the text box has
            // focus. The key name, "F1" or "F2", is passed on to the help lookup.
            if (e.KeyCode == Keys.F1 || e.KeyCode == Keys.F2)
            {
                string keyname = e.KeyCode.ToString();
                SyriRia.HelpFile.GetHelp(this, "14", "", keyname);
                e.Handled = true;
            }
        }
    }
}
