/*
 * Shows the overlays fetched from OverlayBC in a single-selection list and lets the user open the
 * selected one, either as images in an ImageView dialog or, when the Edit box is checked, in an
 * external graphics editor. Only one form exists at a time: CreateInst builds it on demand and
 * OnClosed clears it. Load creates the business objects, fills the list, sets the Edit box and
 * enables Open, and both Open and double-click go through OpenOverlay. After an edit, a changed
 * file time triggers an upload through OverlayBC.Update, and closing the form deletes the files
 * listed by FaxSettingBC.GetOverlayFiles.
 */
using System;
using System.Text;
using System.Windows.Forms;
using SolviFen.BusinessLogic;
using SolviFen.Presentation.Helpers;
using SolviFen.BusinessEntities;
using SyriRia;

namespace SolviFen.Presentation
{
    /// <summary>
    /// Presentation class for Overlays.
    /// </summary>
    public class OverlaysView : BaseForm
    {
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel OverlaysView_Fill_Panel;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkEdit;
        private Infragistics.Win.UltraWinListView.UltraListView lvOverlays;
        private Infragistics.Win.Misc.UltraButton btnExit;
        private Infragistics.Win.Misc.UltraButton btnOpen;
        private Infragistics.Win.Misc.UltraPanel ultraPanel1;

        private FaxSettingBC _faxSettingBC;
        private OverlayBC _overlayBC;
        /// <summary>
        /// Overlays read in DisplayOverlaysNames; OpenOverlay maps a list item back to an entry
        /// here by its key.
        /// </summary>
        private Overlay[] _overlaysNames;
        /// <summary>
        /// Backing field of CreateInst; reset to null in OnClosed.
        /// </summary>
        private static OverlaysView _mInst;

        #region Getters

        /// <summary>
        /// Gets the single instance of this form, creating it when needed.
        /// </summary>
        public static OverlaysView CreateInst
        {
            get
            {     
                if(_mInst == null) {
                    _mInst = new OverlaysView();  
                }
                    
                return _mInst;
            }
        }
        #endregion

        /// <summary>
        /// Default constructor.
        /// </summary>
        private OverlaysView()
        {
            InitializeComponent();

            //Add globalization info.
            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);
        }

        #region Windows Form Designer generated code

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

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(OverlaysView));
            this.OverlaysView_Fill_Panel = new System.Windows.Forms.Panel();
            this.ultraPanel1 = new Infragistics.Win.Misc.UltraPanel();
            this.chkEdit = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.btnExit = new Infragistics.Win.Misc.UltraButton();
            this.btnOpen = new Infragistics.Win.Misc.UltraButton();
            this.lvOverlays = new Infragistics.Win.UltraWinListView.UltraListView();
            this.OverlaysView_Fill_Panel.SuspendLayout();
            this.ultraPanel1.ClientArea.SuspendLayout();
            this.ultraPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.lvOverlays)).BeginInit();
            this.SuspendLayout();
            // 
            // OverlaysView_Fill_Panel
            // 
            this.OverlaysView_Fill_Panel.Controls.Add(this.ultraPanel1);
            this.OverlaysView_Fill_Panel.Controls.Add(this.lvOverlays);
            this.OverlaysView_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default;
            this.OverlaysView_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.OverlaysView_Fill_Panel.Location = new System.Drawing.Point(0, 0);
            this.OverlaysView_Fill_Panel.Name = "OverlaysView_Fill_Panel";
            this.OverlaysView_Fill_Panel.Size = new System.Drawing.Size(384, 310);
            this.OverlaysView_Fill_Panel.TabIndex = 0;
            // 
            // ultraPanel1
            // 
            this.ultraPanel1.ClientArea.Controls.Add(this.chkEdit);
            this.ultraPanel1.ClientArea.Controls.Add(this.btnExit);
            this.ultraPanel1.ClientArea.Controls.Add(this.btnOpen);
            this.ultraPanel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.ultraPanel1.Location = new System.Drawing.Point(0, 272);
            this.ultraPanel1.Name = "ultraPanel1";
            this.ultraPanel1.Size = new System.Drawing.Size(384, 38);
            this.ultraPanel1.TabIndex = 4;
            this.ultraPanel1.Text = "ultraPanel1";
            // 
            // chkEdit
            // 
            this.chkEdit.Location = new System.Drawing.Point(13, 9);
            this.chkEdit.Name = "chkEdit";
            this.chkEdit.Size = new System.Drawing.Size(155, 20);
            this.chkEdit.TabIndex = 1;
            this.chkEdit.Text = "Edit";
            this.chkEdit.CheckedValueChanged += new System.EventHandler(this.chkEdit_CheckedValueChanged);
            // 
            // btnExit
            // 
            this.btnExit.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnExit.Location = new System.Drawing.Point(299, 6);
            this.btnExit.Name = "btnExit";
            this.btnExit.Size = new System.Drawing.Size(75, 23);
            this.btnExit.TabIndex = 3;
            this.btnExit.Text = "Cancel";
            this.btnExit.Click += new System.EventHandler(this.btnExit_Click);
            // 
            // btnOpen
            // 
            this.btnOpen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOpen.Location = new System.Drawing.Point(218, 6);
            this.btnOpen.Name = "btnOpen";
            this.btnOpen.Size = new System.Drawing.Size(75, 23);
            this.btnOpen.TabIndex = 2;
            this.btnOpen.Text = "Open";
            this.btnOpen.Click += new System.EventHandler(this.btnOpen_Click);
            // 
            // lvOverlays
            // 
            this.lvOverlays.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.lvOverlays.ItemSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.False;
            this.lvOverlays.ItemSettings.SelectionType = Infragistics.Win.UltraWinListView.SelectionType.Single;
            this.lvOverlays.Location = new System.Drawing.Point(2, 2);
            this.lvOverlays.Name = "lvOverlays";
            this.lvOverlays.Size = new System.Drawing.Size(380, 271);
            this.lvOverlays.TabIndex = 0;
            this.lvOverlays.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details;
            this.lvOverlays.ViewSettingsDetails.AllowColumnMoving = false;
            this.lvOverlays.ViewSettingsDetails.ImageSize = new System.Drawing.Size(0, 0);
            this.lvOverlays.ViewSettingsIcons.ImageSize = new System.Drawing.Size(0, 0);
            this.lvOverlays.ViewSettingsList.ImageSize = new System.Drawing.Size(0, 0);
            this.lvOverlays.ViewSettingsList.MultiColumn = false;
            this.lvOverlays.ItemDoubleClick += new Infragistics.Win.UltraWinListView.ItemDoubleClickEventHandler(this.lvOverlays_ItemDoubleClick);
            // 
            // OverlaysView
            // 
            this.AcceptButton = this.btnOpen;
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.CancelButton = this.btnExit;
            this.ClientSize = new System.Drawing.Size(384, 310);
            this.Controls.Add(this.OverlaysView_Fill_Panel);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(300, 298);
            this.Name = "OverlaysView";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Overlays";
            this.Load += new System.EventHandler(this.OverlaysView_Load);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.OverlaysView_FormClosed);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.OverlaysView_KeyUp);
            this.OverlaysView_Fill_Panel.ResumeLayout(false);
            this.ultraPanel1.ClientArea.ResumeLayout(false);
            this.ultraPanel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.lvOverlays)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        #region Helpers

        /// <summary>
        /// Open has nothing to act on when the list holds no items, so it is disabled then and
        /// enabled otherwise.
        /// </summary>
        private void EnableControls()
        {
            if(lvOverlays.Items.Count == 0)
            {
                btnOpen.Enabled = false;
                return;
            }

            btnOpen.Enabled = true;
        }

	    #endregion

        #region Overrides

        /// <summary>
        /// Process the closing phase of this view.
        /// </summary>
        /// <param name="e">Event's args.</param>
        protected override void OnClosed(EventArgs e)
        {
            // Clearing the instance makes the next CreateInst build a new form instead of
            // returning this closed one.
            _mInst = null;

            base.OnClosed(e);
        }
        #endregion

        #region UI Events

        private void OverlaysView_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Deletes every file path the settings object reports as overlay files once the form
            // has closed; a null or empty list leaves nothing to do.
            string[] files = _faxSettingBC.GetOverlayFiles();

            if(files == null || files.Length <= 0)
	            return;

            for(int i = 0; i < files.Length; i++)
	            System.IO.File.Delete(files[i]);
        }

        private void OverlaysView_Load(object sender, EventArgs e)
        {
            _overlayBC = new OverlayBC();
            _faxSettingBC = new FaxSettingBC();

            DisplayOverlaysNames();
            SetEditOption();
            
            // Each time the form is activated it drops TopMost, undoing the TopMost = true that
            // LaunchedImageEditor sets when an edit leaves the file unchanged.
            Activated += (p, s)=>
	        {
		        TopMost = false;
	        };
            EnableControls();
        }

        private void lvOverlays_ItemDoubleClick(object sender, Infragistics.Win.UltraWinListView.ItemDoubleClickEventArgs e)
        {
	        OpenOverlay();
        }

        private void chkEdit_CheckedValueChanged(object sender, EventArgs e)
        {
	        // Stored as "1" or "0"; SetEditOption checks the box for any non-empty stored value other than "0".
	        string state = "0";

	        if(chkEdit.Checked)
		        state = "1";

	        _faxSettingBC.UpdateEditOverlayEditorPath(state);
        }

        private void btnExit_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void btnOpen_Click(object sender, EventArgs e)
        {
	        OpenOverlay();
        }

	    #endregion

        #region Utility Methods

        private void OpenOverlay()
        {
	        // Works on the first selected item only, since the list allows a single selection;
	        // with nothing selected it does nothing.
	        if(lvOverlays.SelectedItems.Count <= 0)
		        return;

	        Infragistics.Win.UltraWinListView.UltraListViewItem item = lvOverlays.SelectedItems[0];
	        // Item keys are overlay Ids as text, so this relies on the overlay with Id n sitting
	        // at array index n-1, e.g. key "3" reads _overlaysNames[2].
	        Overlay overlay = _overlaysNames[Convert.ToInt32(item.Key)-1];

	        if(chkEdit.Checked)
		        EditOverlay(overlay);
	        else
		        ViewOverlay(overlay);

	        //Set focus to the list view.
	        lvOverlays.Focus();
        }

        private bool ViewOverlay(Overlay overlay)
        {
	        int dNewOrientation = 0;

	        // A LocalHandle of zero or less is treated as an overlay that could not be retrieved,
	        // in both view and edit.
	        if(overlay.LocalHandle <= 0)
	        {
		        MessageBoxEx.ShowErrorMessage(ZALBEREN.Globalization.MessageFactory.GetString("Overlay_CannotRetrieve"));
		        return false;
	        }  

	        bool canNotBeConverted =_overlayBC.CanConvertToBMP(overlay);

	        // A true result from CanConvertToBMP leads to fetching the images and showing them
	        // modally; false reports the conversion error.
	        if(canNotBeConverted)
	        {
		        System.Collections.ArrayList al = _overlayBC.GetOverlayImages(0, 0, overlay.Id + 1);
 
		        ImageView imageView = new ImageView(ImageViewType.OVERLAYIMAGEVIEW, al, dNewOrientation);

		        imageView.ShowDialog();
	        }
	        else
	        {
                MessageBoxEx.ShowErrorMessage(ZALBEREN.Globalization.MessageFactory.GetString("Overlay_CannotConvertToBMP"));
		        return false;
	        }

	        return true;
        }

        private bool EditOverlay(Overlay overlay)
        {
	        if(overlay.LocalHandle <= 0)
	        {
                MessageBoxEx.ShowErrorMessage(ZALBEREN.Globalization.MessageFactory.GetString("Overlay_CannotRetrieve"));
		        return false;
	        }

            // Only an ImageFileType of 1 may be edited; any other value is rejected with an
            // invalid-format message.
            if (overlay.ImageFileType != 1)
	        {
				MessageBoxEx.ShowErrorMessage(ZALBEREN.Globalization.MessageFactory.GetString("Overlay_InvalidFormat"));
		        return false;
	        }

	        string path = _faxSettingBC.GetGraphicsEditorPath();

	        if(string.IsNullOrEmpty(path))
	        {
				MessageBoxEx.ShowWarningMessage(ZALBEREN.Globalization.MessageFactory.GetString("Overlay_NoAssociatedGraphics"));
		        return false;
	        }

	        if(System.IO.File.Exists(path) == false)
	        {
				MessageBoxEx.ShowWarningMessage(string.Format(ZALBEREN.Globalization.MessageFactory.GetString("Overlay_FileNotFound"), path));
		        // The configured editor no longer exists, so its stored path is cleared after
		        // warning the user.
		        _faxSettingBC.UpdateGraphicsEditorPath("");
		        return false;
	        }

	        return LaunchedImageEditor(path, overlay);
        }

        private bool LaunchedImageEditor(string command, Overlay overlay)
        {
	        // Dropping TopMost lets the editor's window appear above this form while it runs.
	        TopMost = false;
	        // The UTC last write time before and after the editor run decides whether the file was
	        // saved; equal times mean no upload.
	        DateTime oldTime = System.IO.File.GetLastWriteTimeUtc(overlay.LocalFileName);

	        string parms = "\"" + overlay.LocalFileName + "\"";

	        System.Diagnostics.ProcessStartInfo pi = new System.Diagnostics.ProcessStartInfo(command, parms);
	        System.Diagnostics.Process p = new System.Diagnostics.Process();

	        p.StartInfo = pi;
	        p.Start();

	        // Blocks the UI thread until the editor exits.
	        p.WaitForExit();

	        DateTime newTime = System.IO.File.GetLastWriteTimeUtc(overlay.LocalFileName);

	        if(oldTime != newTime)
	        {
		        // A negative result from Update counts as a failed upload.
		        int ret = _overlayBC.Update(overlay);

		        if(ret < 0)
		        {
					MessageBoxEx.ShowErrorMessage(ZALBEREN.Globalization.MessageFactory.GetString("Overlay_CannotPutToServer"));
			        return false;
		        }

                MessageBoxEx.ShowInformationMessage(string.Format(ZALBEREN.Globalization.MessageFactory.GetString("Overlay_CopyToServer"), overlay.LocalFileName));
		        return true;
	        }

	        // With no change detected the form is brought back to the front and focused.
	        TopMost = true;
	        Focus();
	        return false;
        }

        private void DisplayOverlaysNames()
        {
	        // A null result means the overlays could not be read and an empty array means there
	        // are none; either case shows an error and closes the form.
	        _overlaysNames = _overlayBC.GetAll();

	        if(_overlaysNames == null)
	        {
				MessageBoxEx.ShowErrorMessage(ZALBEREN.Globalization.MessageFactory.GetString("Overlay_CannotAccess"));
		        Close();
		        return;
	        }
	
	        if(_overlaysNames.Length == 0)
	        {
				MessageBoxEx.ShowErrorMessage(ZALBEREN.Globalization.MessageFactory.GetString("Overlay_NotFound"));
		        Close();
		        return;
	        }

	        foreach(Overlay overlay in _overlaysNames)
	            lvOverlays.Items.Add(overlay.Id.ToString(), overlay.ServerFileName);
	        
	        //Select first item.
	        lvOverlays.SelectedItems.Add(lvOverlays.Items[0]);
        }

        /// <summary>
        /// The Edit box is usable only in administration mode with a graphics editor path set; then
        /// its state comes from the stored edit option, otherwise it is disabled and unchecked.
        /// </summary>
        private void SetEditOption()
        {
	        if(SolviFenConstants.AdministrationMode)
	        {
		        string path = _faxSettingBC.GetGraphicsEditorPath();

		        if(String.IsNullOrEmpty(path))
		        {
			        chkEdit.Enabled = false;
			        chkEdit.Checked = false;
			        return;
		        }

                chkEdit.Enabled = true;
		        string val = _faxSettingBC.GetEditOverlayEditorPath();
		        chkEdit.Checked = !string.IsNullOrEmpty(val) && val != "0";
		        return;
	        }

	        chkEdit.Enabled = false;
	        chkEdit.Checked = false;
        }


        #endregion

        private void OverlaysView_KeyUp(object sender, KeyEventArgs e)
        {
            // KeyPreview is on, so F1 or F2 reach the form even when a child control has focus;
            // the key name, "F1" or "F2", is passed to HelpFile.GetHelp along with "14".
            if(e.KeyCode == Keys.F1 || e.KeyCode == Keys.F2)
            {
                string keybt = e.KeyCode.ToString();
                HelpFile.GetHelp(this, "14","",keybt);
                e.Handled = true;
            }
        }
    }
}
