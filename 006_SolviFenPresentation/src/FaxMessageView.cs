/*
 * A Windows Forms plain-text editor built on a RichTextBox, used to edit fax messages, cover
 * layout text and configuration files. The constructor chooses modal mode (OK and Cancel shown,
 * status bar hidden) or window mode (status bar shown, buttons hidden), sets the title and menu
 * visibility from the window type, loads the starting file and records where OK should save.
 * Clicks from the main menu, the toolbar and the context menu all go through one ToolClick handler
 * to the edit, open, save and import helpers. The enabled state of the edit tools is recomputed
 * from the selection, the clipboard and the undo state after key and mouse releases and before a
 * menu drops down. An import appends a file after the existing text, checks the combined length
 * against MaxLength and selects the new text; m_lastActionIsFormat then lets the next key press
 * clear the undo history.
 */
using System;
using System.IO;
using System.Text;
using System.Windows.Forms;
using SolviFen.BusinessEntities;
using SolviFen.Presentation.Helpers;
using Infragistics.Win.UltraWinToolbars;
using ZALBEREN.Globalization;

namespace SolviFen.Presentation
{
    /// <summary>
    /// Text editor window for fax messages, cover layout text and configuration files.
    /// </summary>
    public class FaxMessageView : BaseForm
    {
        #region Private member variables

        private const int EM_EMPTYUNDOBUFFER = 205;

        /// <summary>
        /// Path given by the caller. OK writes the editor text to it as plain text only when it is
        /// non-empty, so a null or empty path means OK saves nothing.
        /// </summary>
        private string m_fileSaveToName;
        /// <summary>
        /// Set only after a successful import and reset by the next KeyDown, which also clears the
        /// undo history, so once typing begins Undo cannot revert the import.
        /// </summary>
        private bool m_lastActionIsFormat;
        /// <summary>
        /// Cached text. The getter returns this copy, not the live editor text, so edits become
        /// visible here only after OK is pressed with non-empty text.
        /// </summary>
        private string _textDisplay;

        private System.ComponentModel.IContainer components;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager toolbarsManager;
        private System.Windows.Forms.Panel FaxMessageView_Fill_Panel;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FaxMessageView_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FaxMessageView_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FaxMessageView_Toolbars_Dock_Area_Top;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FaxMessageView_Toolbars_Dock_Area_Bottom;
        private Infragistics.Win.UltraWinStatusBar.UltraStatusBar sbStatusBar;
        private Infragistics.Win.Misc.UltraButton btnCancel;
        private Infragistics.Win.Misc.UltraButton btnOK;
        private Infragistics.Win.Misc.UltraPanel ultraPanel1;
        private System.Windows.Forms.RichTextBox rtxtTextDisplay;

        #endregion

        #region Public Property

        /// <summary>
        /// Setting it copies the value into the editor and moves focus there. Callers read the
        /// edited text back after the form closes.
        /// </summary>
        public string TextDisplay
        {
            get { return _textDisplay; } 
            set 
            {
                _textDisplay = value;
                rtxtTextDisplay.Text = _textDisplay;
                rtxtTextDisplay.Focus();
            } 
        }

        /// <summary>
        /// IsOKProcess is used to flag whether the OK button was clicked.
        /// </summary>
        public bool IsOKProcess
        {
            // Set to true only by OK when the editor is non-empty. Cancel, closing the window, or
            // OK on empty text leave it at its default of false.
            get; set;
        }

        /// <summary>
        /// ConfigFileSave gets the ConfigFileSave property
        /// </summary>
        public string ConfigFileSave
        {
            // Returns the save path passed to the constructor, unchanged. Nothing in the form
            // alters it.
            get { return m_fileSaveToName; }
        }

        #endregion

        #region Constructors
        /// <summary>
        /// InitializeComponent must run first because every later step touches designer-created
        /// controls. OpenFile runs before SetToolBarButtons so the tool states reflect the loaded
        /// text. A missing or empty openFile leaves the editor empty.
        /// </summary>
        public FaxMessageView(
            WindowFaxMessageType windowType,
            DisplayMode displayMode,
            string openFile,
            string fileSaveToName)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
            UIFactory.Instance.AddForm(this);

            // In modal mode the buttons commit the edit. The status bar and its View menu toggle
            // are hidden together so the toggle cannot bring back a bar this mode does not use.
            if (displayMode == DisplayMode.MODALWINDOW) //Modal Window
            {
                sbStatusBar.Visible = false; //Visible Status Bar
                toolbarsManager.Tools["mniStatusBar"].SharedProps.Visible = false;
                btnOK.Visible = true;
                btnCancel.Visible = true;
            }
            else //Window
            {
                sbStatusBar.Visible = true; //Visible Status Bar
                toolbarsManager.Tools["mniStatusBar"].SharedProps.Visible = true;
                btnOK.Visible = false;
                btnCancel.Visible = false;
            }

            string title = string.Empty;
            // The title comes from a resource key chosen by the window type. The configuration and
            // cover layout types hide the File menu, which removes Open, Save and Import.
            // BASETEXTEDITOR and any unlisted value get an empty title and keep the designer's
            // menu visibility.
            switch (windowType)
            {
                case (WindowFaxMessageType.BASETEXTEDITOR):
                    {
                        title = ""; 
                        break;
                    }
                case (WindowFaxMessageType.EDITCONFIGURATIONFILE):
                    {
                        title = MessageFactory.GetString("WindowFaxMessageType_EditConfigurationFile");
                        toolbarsManager.Tools["mniDefaultWindowSize"].SharedProps.Visible = false;
                        toolbarsManager.Tools["mnFile"].SharedProps.Visible = false;
                        break;
                    }
                case (WindowFaxMessageType.EDITCOVERLAYOUTTEXT):
                    {
                        title = MessageFactory.GetString("WindowFaxMessageType_EditCoverLayoutText");
                        toolbarsManager.Tools["mniDefaultWindowSize"].SharedProps.Visible = false;
                        toolbarsManager.Tools["mnFile"].SharedProps.Visible = false;
                        break;
                    }
                case (WindowFaxMessageType.EDITFAXMESSAGE):
                    {
                        title = MessageFactory.GetString("WindowFaxMessageType_EditFaxMessage");
                        toolbarsManager.Tools["mniDefaultWindowSize"].SharedProps.Visible = true;
                        toolbarsManager.Tools["mnFile"].SharedProps.Visible = true;
                        break;
                    }
            }
            // Replaces the designer title "Fax Message", even when the title is empty.
            this.Text = title;

            //Open File
            OpenFile(openFile);

            //File Save To
            m_fileSaveToName = fileSaveToName;

            //Set Buttons on Toolbar
            SetToolBarButtons();

            //Focus On Text Display
            rtxtTextDisplay.Focus();
        }

        #endregion

        #region Dispose

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if(components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        #endregion

        #region ToolBarManager Event Handler
        /// <summary>
        /// Fires before any dropdown opens. It refreshes the main Edit menu items, which
        /// SetToolBarButtons does not touch.
        /// </summary>
        private void toolbarsManager_BeforeToolDropdown(object sender, BeforeToolDropdownEventArgs e)
        {
            SetEditMenu();
        }

        /// <summary>
        /// Keys prefixed mni (main menu), tbi (toolbar) and cmi (context menu) that share an action
        /// go to the same helper. Unknown keys are ignored.
        /// </summary>
        private void toolbarsManager_ToolClick(object sender, ToolClickEventArgs e)
        {
            switch (e.Tool.Key)
            {
                case "mniClose":
                    this.Close(); 
                    break;
                case "mniOpen":
                    OpenProcess();
                    break;
                case "mniSave":
                    // Always opens a Save As dialog; it never writes to m_fileSaveToName.
                    SaveAsProcess();
                    break;
                case "mniImportFile":
                    ImportProcess();
                    break;
                case "mniCut":
                case "tbiCut":
                case "cmiCut":
                    Cut();
                    break;
                case "mniCopy":
                case "tbiCopy":
                case "cmiCopy":
                    Copy();
                    break;
                case "mniPaste":
                case "tbiPaste":
                case "cmiPaste":
                    Paste();
                    break;
                case "mniUndo":
                case "tbiUndo":
                case "cmiUndo":
                    Undo();
                    break;
                case "mniDelete":
                case "cmiDelete":
                    Delete();
                    break;
                case "mniSelectAll":
                    SelectAll();
                    break;
                case "mniDefaultWindowSize":
                    SetDefaultWindowSize();
                    break;
                case "mniToolbar":
                    // These two keys are StateButtonTools in the designer, so their Checked value
                    // is used directly as the new visibility.
                    StateButtonTool objmniToolbar = e.Tool as StateButtonTool;
                    toolbarsManager.Toolbars["tbFaxMessage"].Visible = objmniToolbar.Checked;
                    break;
                case "mniStatusBar":
                    StateButtonTool objmniStatusbar = e.Tool as StateButtonTool;
                    sbStatusBar.Visible = objmniStatusbar.Checked;
                    break;
            }
        }
        #endregion

        #region Button Events
        private void btnOK_Click(object sender, EventArgs e)
        {
            // With empty text the form just closes, without setting IsOKProcess or saving.
            // Otherwise it flags OK, stores the text and, when a path was given, overwrites that
            // file.
            if(!String.IsNullOrEmpty(rtxtTextDisplay.Text))
            {
                IsOKProcess = true;

                TextDisplay = rtxtTextDisplay.Text;

                if (!string.IsNullOrEmpty(m_fileSaveToName))    //File is defined. Cover Layout Editor form does not use this event.
                {
                    // PlainText writes only the characters, with no rich text formatting.
                    rtxtTextDisplay.SaveFile(m_fileSaveToName, RichTextBoxStreamType.PlainText);
                }
            }
            this.Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            // btnCancel is also the form's CancelButton, so Esc reaches this handler too.
            this.Close();
        }

        #endregion

        #region Edit Events

        /// <summary>
        /// A right click opens the cmFaxMessage context menu. Every mouse release, with any button,
        /// recomputes the tool states because the selection may have changed.
        /// </summary>
        private void rtxtTextDisplay_MouseUp(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                toolbarsManager.ShowPopup("cmFaxMessage");
            }

            SetToolBarButtons();
        }

        /// <summary>
        /// A key release can change the text, the selection or the undo state, so the tools are
        /// refreshed.
        /// </summary>
        private void rtxtTextDisplay_KeyUp(object sender, KeyEventArgs e)
        {
            SetToolBarButtons();
        }

        private void rtxtTextDisplay_KeyDown(object sender, KeyEventArgs e)
        {
            // Consumes the flag set by a successful import before the keystroke edits the text.
            if (m_lastActionIsFormat)
            {
                m_lastActionIsFormat = false;
                EmptyUndoBuffer();  //The text format in the fax message editor are wiped after a user do some changes which can only undo by CTRL+Z in Word.
            }

            //RTF display/accept of rich text(font / colour change etc). Restricted to text type.            
            if (e.KeyCode == Keys.V && e.Modifiers == Keys.Control)
            {
                if (!Clipboard.ContainsText())
                {
                    MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Only_Allow_Text"));
                    Clipboard.Clear();
                }
            }
        }
        #endregion

        #region Import

        /// <summary>
        /// A pop up window is display for user to browse the text file to import.
        /// </summary>
        private void ImportProcess()
        {
            // The dialog opens filtered to .txt files. The flag is set only when ImportFile
            // succeeds. A rejected file (too long, or empty) leaves both the text and the flag
            // unchanged.
            OpenFileDialog openFileDialog1 = new OpenFileDialog();
            openFileDialog1.FileName = "*.txt";
            openFileDialog1.Filter = "Text Only (*.txt*)|*.txt| All Files (*.*)|*.*";
            openFileDialog1.FilterIndex = 1;
            if (openFileDialog1.ShowDialog() == DialogResult.OK)
            {
                if (ImportFile(openFileDialog1.FileName))
                {
                    m_lastActionIsFormat = true;
                }
            }
        }

        /// <summary>
        /// Import txt file to FaxMessage window
        /// </summary>
        private bool ImportFile(string importFileName)
        {
            // Stops at the first failing step, either reading the file or inserting its text.
            string extractedText = string.Empty;
            if (!ReadFile(importFileName, out extractedText)) return false;

            if (!InsertIntoTextEditor(extractedText)) return false;

            return true;
        }

        /// <summary>
        /// Compares the file size in bytes with MaxLength, which counts characters and is 128000 in
        /// the designer. A file over 128,000 bytes is therefore rejected before it is read, and
        /// extractedText stays empty.
        /// </summary>
        private bool ReadFile(string fileName, out string extractedText)
        {
            FileInfo file = new FileInfo(fileName);
            extractedText = string.Empty;
            if (file.Length > rtxtTextDisplay.MaxLength)
            {
                MessageBoxEx.ShowInformationMessage(MessageFactory.GetString("FaxMessage_ExceedLength_Message"), MessageFactory.GetString("FaxMessage_ExceedLength_TitleOpenFile"));
                return false;
            }

            // Reads the whole file in one call. File.OpenText reads it as UTF-8.
            StreamReader sr = File.OpenText(fileName);
            extractedText = sr.ReadToEnd();

            return true;
        }

        /// <summary>
        /// Returns false and changes nothing when importedText is null or empty.
        /// </summary>
        private bool InsertIntoTextEditor(string importedText)
        {
            if (!string.IsNullOrEmpty(importedText))
            {
                #region Insert Text

                string oldText = rtxtTextDisplay.Text;

                StringBuilder temp = new StringBuilder();
                if (string.IsNullOrEmpty(oldText)) //RTBTextDisplay.Text is empty
                {
                    temp.Append(importedText);
                }
                else  //RTBTextDisplay.Text already contains text
                {
                    // AppendLine adds Environment.NewLine each time, giving old text, a blank
                    // line, the imported text and a trailing newline. For example, old "A" and
                    // imported "B" become "A\r\n\r\nB\r\n", 7 characters.
                    temp.AppendLine(oldText);
                    temp.AppendLine();
                    temp.AppendLine(importedText);
                }

                #endregion

                #region Check Exceed Max Length
                
                // The check covers the combined text, including the added line breaks counted as
                // \r\n pairs. Over the limit, the editor keeps its old text.
                if (temp.Length > rtxtTextDisplay.MaxLength)
                {
                    MessageBoxEx.ShowInformationMessage(MessageFactory.GetString("FaxMessage_ExceedLength_Message"), MessageFactory.GetString("FaxMessage_ExceedLength_TitleImportFile"));
                    return false;
                }
                #endregion

                // Undo history is cleared before the replacement, so Undo cannot step back into
                // the old history.
                rtxtTextDisplay.ClearUndo();

                #region Display Texts
                
                rtxtTextDisplay.Text = temp.ToString();

                // When the editor was empty, no separators were added, so the whole content is the
                // imported text and all of it is selected.
                if (string.IsNullOrEmpty(oldText))
                {
                    rtxtTextDisplay.Select(0, rtxtTextDisplay.Text.Length); //To set focus on the texts if the RTBTextDisplay.Text is empty
                }
                else //To put the focus on the imported text
                {
                    // RichTextBox stores each line break as a single \n, so the imported text is
                    // measured the same way. The extra 1 accounts for the trailing newline from
                    // AppendLine. Example: the control holds "A\n\nB\n" (length 5) and the
                    // imported text is "B" (length 1), so the start is 5 - 1 - 1 = 3 and "B" is
                    // selected.
                    string importedTextTemp = importedText.Replace ("\r\n", "\n");
                    int startPosition = rtxtTextDisplay.Text.Length - importedTextTemp.Length-1;                     
                    // The selection is made only for a positive start; otherwise the editor keeps
                    // its current selection.
                    if (startPosition > 0)
                    {
                        rtxtTextDisplay.Select(rtxtTextDisplay.Text.Length - importedTextTemp.Length-1, importedTextTemp.Length);
                    }
                }

                #endregion

                return true;
            }

            return false;
        }

        #endregion

        #region Open / Save
        /// <summary>
        /// A pop up window is display for user to browse the historical file to open.
        /// </summary>
        private void OpenProcess()
        {
            // Starts in the Message folder under the application's startup path, with the .txt
            // filter preselected.
            OpenFileDialog objOpenFileDialog = new OpenFileDialog();
            objOpenFileDialog.InitialDirectory = Application.StartupPath + @"\Message";
            objOpenFileDialog.FileName = "*.txt";
            objOpenFileDialog.Filter = "Text Only (*.txt*)|*.txt| All Files (*.*)|*.*";
            objOpenFileDialog.FilterIndex = 1;
            if (objOpenFileDialog.ShowDialog() == DialogResult.OK)
            {
                OpenFile(objOpenFileDialog.FileName);
            }
        }

        /// <summary>
        /// A null, empty or missing path is ignored silently. A file over MaxLength bytes shows a
        /// message and keeps the current text. Otherwise LoadFile replaces the whole content as
        /// plain text. Both the constructor and OpenProcess use this method.
        /// </summary>
        private void OpenFile(string openFile)
        {
            if (!string.IsNullOrEmpty(openFile) && File.Exists(openFile))
            {
                FileInfo file = new FileInfo(openFile);
                if(file.Length > rtxtTextDisplay.MaxLength)
                {
                    MessageBoxEx.ShowInformationMessage(MessageFactory.GetString("FaxMessage_ExceedLength_Message"), MessageFactory.GetString("FaxMessage_ExceedLength_Title"));
                    return;
                }
                rtxtTextDisplay.LoadFile(openFile, RichTextBoxStreamType.PlainText);
            }
        }

        /// <summary>
        /// A pop up window is display for user to browse and input the name of saved file.
        /// </summary>
        private void SaveAsProcess()
        {
            // Writes plain text to the chosen path. That path is not stored, so OK still saves
            // only to m_fileSaveToName.
            SaveFileDialog objSaveFileDialog = new SaveFileDialog();
            objSaveFileDialog.InitialDirectory = Application.StartupPath + @"\Message"; ;
            objSaveFileDialog.FileName = "*.txt";
            objSaveFileDialog.Filter = "Text Only (*.txt*)|*.txt| All Files (*.*)|*.*";
            objSaveFileDialog.FilterIndex = 1;

            if (objSaveFileDialog.ShowDialog() == DialogResult.OK)
            {
                rtxtTextDisplay.SaveFile(objSaveFileDialog.FileName, RichTextBoxStreamType.PlainText);
            }
        }

        #endregion

        #region Form Event Handler

        private void FaxMessageView_KeyUp(object sender, KeyEventArgs e)
        {
            // KeyPreview is true in the designer, so the form receives F1 and F2 even while the
            // editor has focus. The key name, "F1" or "F2", is passed as the hotkey.
            if (e.KeyCode == Keys.F1 || e.KeyCode == Keys.F2)
            {
                string hotkey = e.KeyCode.ToString();

                SyriRia.HelpFile.GetHelp(this, "14", "", hotkey);
                e.Handled = true;
            }
        }

        #endregion

        #region Button Control
        /// <summary>
        /// Window will display Default size when user clicked on Default On View menu
        /// </summary>
        private void SetDefaultWindowSize()
        {
            // Size changes made while the form is maximized would not show, so the form is
            // restored first. 600 by 400 sets the outer window size, not the client area.
            if (this.WindowState == FormWindowState.Maximized)
            {
                this.WindowState = FormWindowState.Normal;
            }
            this.Width = 600;
            this.Height = 400;
        }

        /// <summary>
        /// Updates the toolbar (tbi) and context menu (cmi) items. The clipboard is read once and
        /// reused for both Paste checks. Only the context menu has Delete.
        /// </summary>
        private void SetToolBarButtons()
        {
            var clipboardText = Clipboard.GetText();    

            toolbarsManager.Tools["tbiPaste"].SharedProps.Enabled = CanPaste(clipboardText);
            toolbarsManager.Tools["tbiCut"].SharedProps.Enabled = CanCut();
            toolbarsManager.Tools["tbiCopy"].SharedProps.Enabled = CanCopy();
            toolbarsManager.Tools["tbiUndo"].SharedProps.Enabled = CanUndo();

            toolbarsManager.Tools["cmiPaste"].SharedProps.Enabled = CanPaste(clipboardText);
            toolbarsManager.Tools["cmiCut"].SharedProps.Enabled = CanCut();
            toolbarsManager.Tools["cmiCopy"].SharedProps.Enabled = CanCopy();
            toolbarsManager.Tools["cmiUndo"].SharedProps.Enabled = CanUndo();
            toolbarsManager.Tools["cmiDelete"].SharedProps.Enabled = CanDelete();
        }

        /// <summary>
        /// Updates the main Edit menu. Unlike the other groups, it also includes Select All.
        /// </summary>
        private void SetEditMenu()
        {
            var clipboardText = Clipboard.GetText();

            toolbarsManager.Tools["mniPaste"].SharedProps.Enabled = CanPaste(clipboardText);
            toolbarsManager.Tools["mniCut"].SharedProps.Enabled = CanCut();
            toolbarsManager.Tools["mniCopy"].SharedProps.Enabled = CanCopy();
            toolbarsManager.Tools["mniUndo"].SharedProps.Enabled = CanUndo();
            toolbarsManager.Tools["mniDelete"].SharedProps.Enabled = CanDelete();
            toolbarsManager.Tools["mniSelectAll"].SharedProps.Enabled = CanSelectAll();
        }
        #endregion

        #region Can Action
        /// <summary>
        /// Cut, Copy and Delete all use the same test: a non-empty selection.
        /// </summary>
        private bool CanCut()
        {
            if (!String.IsNullOrEmpty(rtxtTextDisplay.SelectedText))
                return true;
            else
                return false;
        }
        private bool CanCopy()
        {
            if (!String.IsNullOrEmpty(rtxtTextDisplay.SelectedText))
                return true;
            else
                return false;
        }
        /// <summary>
        /// Tests only for non-empty clipboard text, while Paste itself checks whether the Text
        /// format is present.
        /// </summary>
        private bool CanPaste(string clipboardText)
        {
            if (!String.IsNullOrEmpty(clipboardText))
                return true;
            else
                return false;
        }

        private bool CanUndo()
        {
            if (rtxtTextDisplay.CanUndo)
                return true;
            else
                return false;
        }
        private bool CanDelete()
        {
            if (!String.IsNullOrEmpty(rtxtTextDisplay.SelectedText))
                return true;
            else
                return false;
        }
        /// <summary>
        /// True whenever the editor holds at least one character.
        /// </summary>
        private bool CanSelectAll()
        {
            if (rtxtTextDisplay.Text.Length > 0)
                return true;
            else
                return false;
        }        
        /// <summary>
        /// True for any non-null, non-empty search string.
        /// </summary>
        private bool CanFindText(string searchText)
        {
            if (!String.IsNullOrEmpty(searchText))
                return true;
            else
                return false;
        }
        #endregion

        #region Edit Method
        
        /// <summary>
        /// With no selection, shows the Only_Allow_Text error instead of cutting.
        /// </summary>
        private void Cut()
        {
            if (CanCut())
            {
                rtxtTextDisplay.Cut();
            }
            else
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Only_Allow_Text"));
            }
        }
        private void Copy()
        {
            rtxtTextDisplay.Copy();
        }
        /// <summary>
        /// Pastes only when the clipboard offers the Text format; otherwise shows the
        /// Only_Allow_Text error.
        /// </summary>
        private void Paste()
        {
            if (Clipboard.GetDataObject().GetDataPresent(DataFormats.Text))
            {
                rtxtTextDisplay.Paste();
            }
            else
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Only_Allow_Text"));
            }
        }
        private void Undo()
        {
            rtxtTextDisplay.Undo();
        }
        /// <summary>
        /// Assigning an empty string removes the selected text. With no selection, nothing is
        /// removed.
        /// </summary>
        private void Delete()
        {
            rtxtTextDisplay.SelectedText = "";
        }
        /// <summary>
        /// Wraps ClearUndo. The first KeyDown after an import calls it.
        /// </summary>
        private void EmptyUndoBuffer()
        {
            rtxtTextDisplay.ClearUndo();
        }
        /// <summary>
        /// Focus comes first so keyboard input goes back to the editor after Select All is chosen
        /// from the menu.
        /// </summary>
        private void SelectAll()
        {
            rtxtTextDisplay.Focus();
            rtxtTextDisplay.Select(0, rtxtTextDisplay.Text.Length);
        }

        private void RichTextFind()
        {
        }

        #endregion

        #region Designer Generated Code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("mnFaxMessage");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnFile");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool8 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnEdit");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool13 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnView");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool15 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("cmFaxMessage");
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar2 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("tbFaxMessage");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool34 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiCut");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool35 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiCopy");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool36 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiPaste");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool37 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiUndo");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnFile");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniOpen");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSave");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniImportFile");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniClose");
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbarButtonToolOpen = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniOpen");
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbarButtonToolSave = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSave");
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbarButtonToolImportFile = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniImportFile");
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbarButtonToolClose = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniClose");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool6 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnEdit");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool23 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniUndo");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool24 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniCut");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool25 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniCopy");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool26 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniPaste");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool27 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDelete");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool28 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSelectAll");
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbarButtonToolUndo = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniUndo");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbarButtonToolCut = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniCut");
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbarButtonToolCopy = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniCopy");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbarButtonToolPaste = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniPaste");
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDelete");
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniSelectAll");
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.PopupMenuTool ultraToolbarPopupToolView = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnView");
            Infragistics.Win.UltraWinToolbars.StateButtonTool ultraToolbarStateButtonToolToolbar = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniToolbar", "");
            Infragistics.Win.UltraWinToolbars.StateButtonTool ultraToolbarStateButtonToolStatusBar = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniStatusBar", "");
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbarButtonToolDefaultWindowSize = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDefaultWindowSize");
            Infragistics.Win.UltraWinToolbars.StateButtonTool ultraToolbarStateButtonToolStatusBar1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniStatusBar", "");
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbarButtonToolDefaultWindowSize1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniDefaultWindowSize");
            Infragistics.Win.UltraWinToolbars.StateButtonTool ultraToolbarStateButtonToolToolbar1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("mniToolbar", "");
            Infragistics.Win.UltraWinToolbars.ProgressBarTool ultraToolbarProgressBarTool = new Infragistics.Win.UltraWinToolbars.ProgressBarTool("ProgressBarTool1");
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbarButtonToolCut1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiCut");
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbarButtonToolCopy1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiCopy");
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbarButtonToolPaste1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiPaste");
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbarButtonToolUndo1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("tbiUndo");
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.PopupMenuTool ultraToolbarPopupMenu = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("cmFaxMessage");
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbarButtonToolUndo2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiUndo");
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbarButtonToolCut2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiCut");
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbarButtonToolCopy2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiCopy");
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbarButtonToolPaste2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiPaste");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiDelete");
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbarButtonToolUndo3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiUndo");
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbarButtonToolCut3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiCut");
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbarButtonToolCopy3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiCopy");
            Infragistics.Win.UltraWinToolbars.ButtonTool ultraToolbarButtonToolPaste3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiPaste");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("cmiDelete");
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FaxMessageView));
            this.FaxMessageView_Fill_Panel = new System.Windows.Forms.Panel();
            this.rtxtTextDisplay = new System.Windows.Forms.RichTextBox();
            this.ultraPanel1 = new Infragistics.Win.Misc.UltraPanel();
            this.sbStatusBar = new Infragistics.Win.UltraWinStatusBar.UltraStatusBar();
            this.btnOK = new Infragistics.Win.Misc.UltraButton();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            this._FaxMessageView_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.toolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._FaxMessageView_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._FaxMessageView_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._FaxMessageView_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.FaxMessageView_Fill_Panel.SuspendLayout();
            this.ultraPanel1.ClientArea.SuspendLayout();
            this.ultraPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).BeginInit();
            this.SuspendLayout();
            // 
            // FaxMessageView_Fill_Panel
            // 
            this.FaxMessageView_Fill_Panel.Controls.Add(this.rtxtTextDisplay);
            this.FaxMessageView_Fill_Panel.Controls.Add(this.ultraPanel1);
            this.FaxMessageView_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default;
            this.FaxMessageView_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.FaxMessageView_Fill_Panel.Location = new System.Drawing.Point(0, 64);
            this.FaxMessageView_Fill_Panel.Name = "FaxMessageView_Fill_Panel";
            this.FaxMessageView_Fill_Panel.Size = new System.Drawing.Size(584, 300);
            this.FaxMessageView_Fill_Panel.TabIndex = 0;
            // 
            // rtxtTextDisplay
            // 
            this.rtxtTextDisplay.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.rtxtTextDisplay.Font = new System.Drawing.Font("Lucida Console", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rtxtTextDisplay.ForeColor = System.Drawing.SystemColors.WindowText;
            this.rtxtTextDisplay.HideSelection = false;
            this.rtxtTextDisplay.Location = new System.Drawing.Point(0, 0);
            this.rtxtTextDisplay.MaxLength = 128000;
            this.rtxtTextDisplay.Name = "rtxtTextDisplay";
            this.rtxtTextDisplay.Size = new System.Drawing.Size(584, 253);
            this.rtxtTextDisplay.TabIndex = 4;
            this.rtxtTextDisplay.Text = "";
            this.rtxtTextDisplay.KeyDown += new System.Windows.Forms.KeyEventHandler(this.rtxtTextDisplay_KeyDown);
            this.rtxtTextDisplay.MouseUp += new System.Windows.Forms.MouseEventHandler(this.rtxtTextDisplay_MouseUp);
            this.rtxtTextDisplay.KeyUp += new System.Windows.Forms.KeyEventHandler(this.rtxtTextDisplay_KeyUp);
            // 
            // ultraPanel1
            // 
            this.ultraPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            // 
            // ultraPanel1.ClientArea
            // 
            this.ultraPanel1.ClientArea.Controls.Add(this.sbStatusBar);
            this.ultraPanel1.ClientArea.Controls.Add(this.btnOK);
            this.ultraPanel1.ClientArea.Controls.Add(this.btnCancel);
            this.ultraPanel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.ultraPanel1.Location = new System.Drawing.Point(0, 256);
            this.ultraPanel1.Name = "ultraPanel1";
            this.ultraPanel1.Size = new System.Drawing.Size(584, 44);
            this.ultraPanel1.TabIndex = 3;
            this.ultraPanel1.Text = "ultraPanel1";
            // 
            // sbStatusBar
            // 
            this.sbStatusBar.Location = new System.Drawing.Point(0, 28);
            this.sbStatusBar.Name = "sbStatusBar";
            this.sbStatusBar.Size = new System.Drawing.Size(584, 16);
            this.sbStatusBar.TabIndex = 2;
            // 
            // btnOK
            // 
            this.btnOK.AcceptsFocus = false;
            this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOK.Location = new System.Drawing.Point(414, 4);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 0;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.AcceptsFocus = false;
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(495, 4);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 1;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // _FaxMessageView_Toolbars_Dock_Area_Left
            // 
            this._FaxMessageView_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FaxMessageView_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._FaxMessageView_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._FaxMessageView_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FaxMessageView_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 64);
            this._FaxMessageView_Toolbars_Dock_Area_Left.Name = "_FaxMessageView_Toolbars_Dock_Area_Left";
            this._FaxMessageView_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 300);
            this._FaxMessageView_Toolbars_Dock_Area_Left.ToolbarsManager = this.toolbarsManager;
            // 
            // toolbarsManager
            // 
            this.toolbarsManager.DesignerFlags = 1;
            this.toolbarsManager.DockWithinContainer = this;
            this.toolbarsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.toolbarsManager.LockToolbars = true;
            this.toolbarsManager.RuntimeCustomizationOptions = Infragistics.Win.UltraWinToolbars.RuntimeCustomizationOptions.None;
            this.toolbarsManager.ShowFullMenusDelay = 500;
            this.toolbarsManager.ShowQuickCustomizeButton = false;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.IsMainMenuBar = true;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool1,
            popupMenuTool8,
            popupMenuTool13,
            popupMenuTool15});
            ultraToolbar1.ShowInToolbarList = false;
            ultraToolbar1.Text = "mnFaxMessage";
            ultraToolbar2.DockedColumn = 0;
            ultraToolbar2.DockedRow = 1;
            ultraToolbar2.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool34,
            buttonTool35,
            buttonTool36,
            buttonTool37});
            ultraToolbar2.Settings.FillEntireRow = Infragistics.Win.DefaultableBoolean.True;
            ultraToolbar2.Settings.UseLargeImages = Infragistics.Win.DefaultableBoolean.True;
            ultraToolbar2.ShowInToolbarList = false;
            ultraToolbar2.Text = "tbFaxMessage";
            this.toolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1,
            ultraToolbar2});
            this.toolbarsManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.toolbarsManager.ToolbarSettings.GrabHandleStyle = Infragistics.Win.UltraWinToolbars.GrabHandleStyle.Hidden;
            popupMenuTool2.SharedPropsInternal.Caption = "&File";
            buttonTool3.InstanceProps.IsFirstInGroup = true;
            buttonTool4.InstanceProps.IsFirstInGroup = true;
            buttonTool11.InstanceProps.IsFirstInGroup = true;
            buttonTool12.InstanceProps.IsFirstInGroup = true;
            popupMenuTool2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool3,
            buttonTool4,
            buttonTool11,
            buttonTool12});
            appearance16.Image = global::SolviFen.Presentation.Properties.Resources.Open16;
            ultraToolbarButtonToolOpen.SharedPropsInternal.AppearancesSmall.Appearance = appearance16;
            ultraToolbarButtonToolOpen.SharedPropsInternal.Caption = "Open";
            appearance17.Image = global::SolviFen.Presentation.Properties.Resources.Save16;
            ultraToolbarButtonToolSave.SharedPropsInternal.AppearancesSmall.Appearance = appearance17;
            ultraToolbarButtonToolSave.SharedPropsInternal.Caption = "Save";
            appearance2.Image = global::SolviFen.Presentation.Properties.Resources.Import16;
            ultraToolbarButtonToolImportFile.SharedPropsInternal.AppearancesSmall.Appearance = appearance2;
            ultraToolbarButtonToolImportFile.SharedPropsInternal.Caption = "Import File";
            appearance1.Image = global::SolviFen.Presentation.Properties.Resources.Exit16;
            ultraToolbarButtonToolClose.SharedPropsInternal.AppearancesSmall.Appearance = appearance1;
            ultraToolbarButtonToolClose.SharedPropsInternal.Caption = "Close";
            popupMenuTool6.SharedPropsInternal.Caption = "&Edit";
            buttonTool24.InstanceProps.IsFirstInGroup = true;
            popupMenuTool6.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool23,
            buttonTool24,
            buttonTool25,
            buttonTool26,
            buttonTool27,
            buttonTool28});
            appearance3.Image = global::SolviFen.Presentation.Properties.Resources.Undo16;
            ultraToolbarButtonToolUndo.SharedPropsInternal.AppearancesSmall.Appearance = appearance3;
            ultraToolbarButtonToolUndo.SharedPropsInternal.Caption = "Undo";
            ultraToolbarButtonToolUndo.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlZ;
            appearance4.Image = global::SolviFen.Presentation.Properties.Resources.Cut16;
            ultraToolbarButtonToolCut.SharedPropsInternal.AppearancesSmall.Appearance = appearance4;
            ultraToolbarButtonToolCut.SharedPropsInternal.Caption = "Cut";
            ultraToolbarButtonToolCut.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlX;
            appearance5.Image = global::SolviFen.Presentation.Properties.Resources.Copy16;
            ultraToolbarButtonToolCopy.SharedPropsInternal.AppearancesSmall.Appearance = appearance5;
            ultraToolbarButtonToolCopy.SharedPropsInternal.Caption = "Copy";
            ultraToolbarButtonToolCopy.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlC;
            appearance6.Image = global::SolviFen.Presentation.Properties.Resources.Paste16;
            ultraToolbarButtonToolPaste.SharedPropsInternal.AppearancesSmall.Appearance = appearance6;
            ultraToolbarButtonToolPaste.SharedPropsInternal.Caption = "Paste";
            ultraToolbarButtonToolPaste.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlV;
            appearance7.Image = global::SolviFen.Presentation.Properties.Resources.Delete16;
            buttonTool8.SharedPropsInternal.AppearancesSmall.Appearance = appearance7;
            buttonTool8.SharedPropsInternal.Caption = "Delete";
            appearance8.Image = global::SolviFen.Presentation.Properties.Resources.SelectAllMessagesButton;
            buttonTool14.SharedPropsInternal.AppearancesSmall.Appearance = appearance8;
            buttonTool14.SharedPropsInternal.Caption = "Select All";
            buttonTool14.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlA;
            ultraToolbarPopupToolView.SharedPropsInternal.Caption = "&View";
            ultraToolbarStateButtonToolToolbar.Checked = true;
            ultraToolbarStateButtonToolStatusBar.Checked = true;
            ultraToolbarButtonToolDefaultWindowSize.InstanceProps.IsFirstInGroup = true;
            ultraToolbarPopupToolView.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            ultraToolbarStateButtonToolToolbar,
            ultraToolbarStateButtonToolStatusBar,
            ultraToolbarButtonToolDefaultWindowSize});
            ultraToolbarStateButtonToolStatusBar1.Checked = true;
            ultraToolbarStateButtonToolStatusBar1.SharedPropsInternal.Caption = "Status Bar";
            ultraToolbarButtonToolDefaultWindowSize1.SharedPropsInternal.Caption = "Default Window Size";
            ultraToolbarStateButtonToolToolbar1.Checked = true;
            ultraToolbarStateButtonToolToolbar1.SharedPropsInternal.Caption = "Toolbar";
            ultraToolbarProgressBarTool.SharedPropsInternal.Caption = "ProgressBarTool1";
            appearance9.Image = global::SolviFen.Presentation.Properties.Resources.Cut24;
            ultraToolbarButtonToolCut1.SharedPropsInternal.AppearancesLarge.Appearance = appearance9;
            ultraToolbarButtonToolCut1.SharedPropsInternal.Caption = "Cut";
            appearance10.Image = global::SolviFen.Presentation.Properties.Resources.Copy24;
            ultraToolbarButtonToolCopy1.SharedPropsInternal.AppearancesSmall.Appearance = appearance10;
            ultraToolbarButtonToolCopy1.SharedPropsInternal.Caption = "Copy";
            appearance11.Image = global::SolviFen.Presentation.Properties.Resources.Paste24;
            ultraToolbarButtonToolPaste1.SharedPropsInternal.AppearancesLarge.Appearance = appearance11;
            ultraToolbarButtonToolPaste1.SharedPropsInternal.Caption = "Paste";
            appearance12.Image = global::SolviFen.Presentation.Properties.Resources.Undo24;
            ultraToolbarButtonToolUndo1.SharedPropsInternal.AppearancesLarge.Appearance = appearance12;
            ultraToolbarButtonToolUndo1.SharedPropsInternal.Caption = "Undo";
            ultraToolbarPopupMenu.SharedPropsInternal.Caption = "cmFaxMessage";
            ultraToolbarPopupMenu.SharedPropsInternal.Visible = false;
            ultraToolbarButtonToolCut2.InstanceProps.IsFirstInGroup = true;
            ultraToolbarPopupMenu.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            ultraToolbarButtonToolUndo2,
            ultraToolbarButtonToolCut2,
            ultraToolbarButtonToolCopy2,
            ultraToolbarButtonToolPaste2,
            buttonTool9});
            ultraToolbarButtonToolUndo3.SharedPropsInternal.Caption = "Undo";
            ultraToolbarButtonToolUndo3.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlZ;
            ultraToolbarButtonToolCut3.SharedPropsInternal.Caption = "Cut";
            ultraToolbarButtonToolCut3.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlX;
            ultraToolbarButtonToolCopy3.SharedPropsInternal.Caption = "Copy";
            ultraToolbarButtonToolCopy3.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlC;
            ultraToolbarButtonToolPaste3.SharedPropsInternal.Caption = "Paste";
            ultraToolbarButtonToolPaste3.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.CtrlV;
            buttonTool13.SharedPropsInternal.Caption = "Delete";
            buttonTool13.SharedPropsInternal.Shortcut = System.Windows.Forms.Shortcut.Del;
            this.toolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool2,
            ultraToolbarButtonToolOpen,
            ultraToolbarButtonToolSave,
            ultraToolbarButtonToolImportFile,
            ultraToolbarButtonToolClose,
            popupMenuTool6,
            ultraToolbarButtonToolUndo,
            ultraToolbarButtonToolCut,
            ultraToolbarButtonToolCopy,
            ultraToolbarButtonToolPaste,
            buttonTool8,
            buttonTool14,
            ultraToolbarPopupToolView,
            ultraToolbarStateButtonToolStatusBar1,
            ultraToolbarButtonToolDefaultWindowSize1,
            ultraToolbarStateButtonToolToolbar1,
            ultraToolbarProgressBarTool,
            ultraToolbarButtonToolCut1,
            ultraToolbarButtonToolCopy1,
            ultraToolbarButtonToolPaste1,
            ultraToolbarButtonToolUndo1,
            ultraToolbarPopupMenu,
            ultraToolbarButtonToolUndo3,
            ultraToolbarButtonToolCut3,
            ultraToolbarButtonToolCopy3,
            ultraToolbarButtonToolPaste3,
            buttonTool13});
            this.toolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.toolbarsManager_ToolClick);
            this.toolbarsManager.BeforeToolDropdown += new Infragistics.Win.UltraWinToolbars.BeforeToolDropdownEventHandler(this.toolbarsManager_BeforeToolDropdown);
            // 
            // _FaxMessageView_Toolbars_Dock_Area_Right
            // 
            this._FaxMessageView_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FaxMessageView_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._FaxMessageView_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._FaxMessageView_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FaxMessageView_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(584, 64);
            this._FaxMessageView_Toolbars_Dock_Area_Right.Name = "_FaxMessageView_Toolbars_Dock_Area_Right";
            this._FaxMessageView_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 300);
            this._FaxMessageView_Toolbars_Dock_Area_Right.ToolbarsManager = this.toolbarsManager;
            // 
            // _FaxMessageView_Toolbars_Dock_Area_Top
            // 
            this._FaxMessageView_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FaxMessageView_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._FaxMessageView_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._FaxMessageView_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FaxMessageView_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._FaxMessageView_Toolbars_Dock_Area_Top.Name = "_FaxMessageView_Toolbars_Dock_Area_Top";
            this._FaxMessageView_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(584, 64);
            this._FaxMessageView_Toolbars_Dock_Area_Top.ToolbarsManager = this.toolbarsManager;
            // 
            // _FaxMessageView_Toolbars_Dock_Area_Bottom
            // 
            this._FaxMessageView_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FaxMessageView_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._FaxMessageView_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._FaxMessageView_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FaxMessageView_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 364);
            this._FaxMessageView_Toolbars_Dock_Area_Bottom.Name = "_FaxMessageView_Toolbars_Dock_Area_Bottom";
            this._FaxMessageView_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(584, 0);
            this._FaxMessageView_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.toolbarsManager;
            // 
            // FaxMessageView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(584, 364);
            this.Controls.Add(this.FaxMessageView_Fill_Panel);
            this.Controls.Add(this._FaxMessageView_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._FaxMessageView_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._FaxMessageView_Toolbars_Dock_Area_Top);
            this.Controls.Add(this._FaxMessageView_Toolbars_Dock_Area_Bottom);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MinimumSize = new System.Drawing.Size(300, 200);
            this.Name = "FaxMessageView";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Fax Message";
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.FaxMessageView_KeyUp);
            this.FaxMessageView_Fill_Panel.ResumeLayout(false);
            this.ultraPanel1.ClientArea.ResumeLayout(false);
            this.ultraPanel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
