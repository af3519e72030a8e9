/*
 * Shows an options dialog that loads the stored fax settings into four tabs, validates the user's
 * edits and writes them back through FaxSettingBC and into the shared SolviFenConstants values.
 * The constructor fills the fixed combo lists, and Load then chooses which tabs and controls are
 * visible and, when bFaxImage is set, fills every control from one FaxSetting fetched from
 * FaxSettingBC. OK and Apply run IsDataValid, then UpdateProcessingEnabled and UpdateFaxSettings
 * in that order, because both write into the same faxSetting object that is finally persisted.
 * Version numbers held in SolviFenConstants decide whether the modem choice can be edited and
 * saved.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Text;
using System.Windows.Forms;
using SolviFen.BusinessEntities;
using SolviFen.BusinessLogic;
using ZALBEREN.Globalization;
using SolviFen.Presentation.Helpers;

namespace SolviFen.Presentation
{
    public partial class OptionsView : BaseForm
    {
        #region Membervariables
        FaxSettingBC faxSettingBC;
        /// <summary>
        /// Stays null until DisplayFaxSettings runs; UpdateFaxSettings checks for null, but
        /// UpdateProcessingEnabled and the combo loaders read it directly.
        /// </summary>
        FaxSetting faxSetting;
        ArchiveSettingBC archiveSettingBC;
        ArchiveSetting archiveSetting;
        private bool _mvarbFaxImage;
        private bool _mvarbArchiveImage;
        private bool _mvarbServerConnectAttempt;
        private bool _mvarFaxSettingsUpdated;
        #endregion Membervariables

        #region Properties
        /// <summary>
        /// These flags are read in OptionsView_Load, so a caller must set them between construction
        /// and showing the form; all three start as true.
        /// </summary>
        public bool bFaxImage
        {
            get { return _mvarbFaxImage; }
            set { _mvarbFaxImage = value; }
        }
        public bool bArchiveImage
        {
            get { return _mvarbArchiveImage; }
            set { _mvarbArchiveImage = value; }
        }
        public bool bServerConnectAttempt
        {
            get { return _mvarbServerConnectAttempt; }
            set { _mvarbServerConnectAttempt = value; }
        }
        /// <summary>
        /// Set to true by OK or Apply whenever the fax settings are written, even if the write then
        /// fails.
        /// </summary>
        public bool FaxSettingsUpdated
        {
            get { return _mvarFaxSettingsUpdated; }
            set { _mvarFaxSettingsUpdated = value; }
        }
        public ArchiveSetting ArchiveSetting
        {
            get { return archiveSetting; }
        }
        #endregion Properties

        #region Constructor
        public OptionsView()
        {
            InitializeComponent();

            // Registers this form with UIFactory right after the controls exist.
            UIFactory.Instance.AddForm(this);

            faxSettingBC = new FaxSettingBC();
            archiveSettingBC = new ArchiveSettingBC();

            _mvarbArchiveImage = true;
            _mvarbFaxImage = true;
            _mvarbServerConnectAttempt = true;
            _mvarFaxSettingsUpdated = false;

            //Fax Details
            this.DisplayMailFaxSendList();
            // The fixed lists are filled here, before Load, because DisplayFaxSettings picks their
            // entries by SelectedIndex and needs the items to be present already.
            this.DisplayPopupFaxSendList();
            this.DisplayPriorityFaxSendList();
            this.DisplayQualityFaxSendList();
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// The order matters: tab visibility first, then the processing combo, then the version
        /// check that disables the modem combo, and only then the stored values are loaded.
        /// </summary>
        private void OptionsView_Load(object sender, EventArgs e)
        {

            tabOptions.Tabs[2].Visible = false; //ARCHIVE DETAILS
            if (_mvarbFaxImage )
            {
                tabOptions.Tabs[0].Visible = true; //CLIENT
                tabOptions.Tabs[1].Visible = true; //FAX DETAILS
                tabOptions.Tabs[3].Visible = true; //MISCELLANEOUS
                tabOptions.Tabs[2].Visible = false; //ARCHIVE DETAILS
            }

            // The processing choice appears only when both the fax and the archive flags are set;
            // otherwise UpdateProcessingEnabled ignores it as well.
            if (_mvarbFaxImage && _mvarbArchiveImage)
            {
                lbProcessingEnabled.Visible = true;
                cbProcessingEnabled.Visible = true;

                LoadProcessingEnabled();
            }
            else
            {
                lbProcessingEnabled.Visible = false;
                cbProcessingEnabled.Visible = false;
            }

            OutOfDateVersionRestrict();

            if (_mvarbFaxImage)
            {
                DisplayFaxSettings();
            }
        }

        private void txtUserName_KeyUp(object sender, KeyEventArgs e)
        {
            // Keeps the Server Allocate button in step with the user name on every key release,
            // since allocation sends that name to the server.
            this.UpdateUserAllocateEnable();
        }

        private void txtClientNode_KeyPress(object sender, KeyPressEventArgs e)
        {
            ValidationHelper.Number_KeyPress(sender, e);
        }

        private void txtPhoneRecipFrom_KeyPress(object sender, KeyPressEventArgs e)
        {
            ValidationHelper.PhoneNumber_KeyPress(sender, e);
        }

        private void btnServerAllocate_Click(object sender, EventArgs e)
        {
            string strNodeNumber = string.Empty;
            // The text box changes only when a node number was actually assigned; on failure
            // AssignNodeNumber has already shown the error message.
            if (AssignNodeNumber(ref strNodeNumber))
            {
                txtClientNode.Text = strNodeNumber;
            }
        }

        private void btnImageEditorBrowse_Click(object sender, EventArgs e)
        {
            OpenFileDialog fileSelectDlg = new OpenFileDialog();
            fileSelectDlg.Filter = "Programs (*.exe)|*.exe|Bat files (*.bat)|*.bat|Com files (*.com)|*.com";
            fileSelectDlg.Title = MessageFactory.GetString("Options_SelectImage_Caption");
            //Replace the old path with the new one only when a new one is selected
            txtImageEditor.Text = fileSelectDlg.ShowDialog() == DialogResult.OK ? fileSelectDlg.FileName : txtImageEditor.Text;
            // The handler is called with null arguments, which works because it never reads them;
            // it refreshes the error icon for the chosen path.
            txtImageEditor_Validating(null, null);
            btnOK.Focus();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            if(IsDataValid())
            {
                bool res = false;
                this.UpdateProcessingEnabled();

                // Fax settings are written only while the Client, Fax Details and Miscellaneous
                // tabs are all visible, which Load guarantees when bFaxImage is true.
                if (tabOptions.Tabs[0].Visible == true && tabOptions.Tabs[1].Visible == true && tabOptions.Tabs[3].Visible == true)
                {
                    this._mvarFaxSettingsUpdated = true;
                    res = this.UpdateFaxSettings();
                }

                // Runs after UpdateFaxSettings, so it receives the NodeIdentify value just built
                // from the node text box.
                SolviFenViewHelper.TestForAdministrationPriviledges(SolviFenConstants.NodeIdentify);

                // The dialog closes only when the settings were written successfully; if the tab
                // check fails or the update reports -1, res stays false and the form stays open.
                if (res == true)
                {
                    this.Close();
                }
            }
        }

        /// <summary>
        /// Does the same work as OK without closing the form, and the result of UpdateFaxSettings
        /// is not checked here.
        /// </summary>
        private void btnApply_Click(object sender, EventArgs e)
        {
            if (IsDataValid())
            {
                this.UpdateProcessingEnabled();
                if (tabOptions.Tabs[0].Visible == true && tabOptions.Tabs[1].Visible == true && tabOptions.Tabs[3].Visible == true)
                {
                    this._mvarFaxSettingsUpdated = true;
                    this.UpdateFaxSettings();
                }

                btnOK.Focus();
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Only shows or clears the error icon; the event is never cancelled, so focus can still
        /// leave the field and IsDataValid repeats the check on OK or Apply.
        /// </summary>
        private void txtPhoneRecipFrom_Validating(object sender, CancelEventArgs e)
        {
            if (ValidationHelper.IsPhoneNumberValid(txtPhoneRecipFrom.Text))
                this.errorProvider.SetError(txtPhoneRecipFrom, String.Empty);
            else
                this.errorProvider.SetError(txtPhoneRecipFrom, ValidationHelper.INVALID_FORMAT);
        }

        /// <summary>
        /// An empty path is accepted, so the image editor is optional; a non-empty path must name
        /// an existing file.
        /// </summary>
        private void txtImageEditor_Validating(object sender, CancelEventArgs e)
        {
            if (string.IsNullOrEmpty(txtImageEditor.Text) || System.IO.File.Exists(txtImageEditor.Text))
                this.errorProvider.SetError(txtImageEditor, String.Empty);
            else
                this.errorProvider.SetError(txtImageEditor, ValidationHelper.INVALID_FORMAT);            
        }

        #region Validation
        /// <summary>
        /// Checks the phone number before the image editor path and stops at the first failure,
        /// switching to that field's tab and focusing it so the user can see the problem.
        /// </summary>
        private bool IsDataValid()
        {
            if (!ValidationHelper.IsPhoneNumberValid(txtPhoneRecipFrom.Text))
            {
                tabOptions.Tabs[1].Selected = true;
                tabOptions.Tabs[1].Active = true;
                txtPhoneRecipFrom.Focus();
                return false;
            }
            if (!string.IsNullOrEmpty(txtImageEditor.Text) && !System.IO.File.Exists(txtImageEditor.Text))
            {
                tabOptions.Tabs[3].Selected = true;
                tabOptions.Tabs[3].Active = true;
                txtImageEditor.Focus();
                return false;
            }
            return true;
        }
        #endregion Validation

        #region Load data
        private void DisplayMailFaxSendList()
        {
            cboMailFaxSend.Items.Add(0, MessageFactory.GetString("Fax_On_Never"));
            cboMailFaxSend.Items.Add(1, MessageFactory.GetString("Fax_On_Fail"));
            cboMailFaxSend.Items.Add(2, MessageFactory.GetString("Fax_On_Success"));
            cboMailFaxSend.Items.Add(3, MessageFactory.GetString("Fax_On_Always"));
        }

        private void DisplayPopupFaxSendList()
        {
            cboPopupFaxSend.Items.Add(0, MessageFactory.GetString("Fax_On_Never"));
            cboPopupFaxSend.Items.Add(1, MessageFactory.GetString("Fax_On_Fail"));
            cboPopupFaxSend.Items.Add(2, MessageFactory.GetString("Fax_On_Success"));
            cboPopupFaxSend.Items.Add(3, MessageFactory.GetString("Fax_On_Always"));
        }

        /// <summary>
        /// The position in this list, not the stored item value, carries the priority:
        /// DisplayFaxSettings selects index FaxPriority - 1 and UpdateFaxSettings saves
        /// SelectedIndex + 1, so priority 1 maps to index 0, "1 (high)", and index 8 maps back to
        /// 9.
        /// </summary>
        private void DisplayPriorityFaxSendList()
        {
            cboPriorityFaxSend.Items.Add(0, "1 (high)");
            cboPriorityFaxSend.Items.Add(1, "2");
            cboPriorityFaxSend.Items.Add(2, "3");
            cboPriorityFaxSend.Items.Add(2, "4");
            cboPriorityFaxSend.Items.Add(2, "5");
            cboPriorityFaxSend.Items.Add(2, "6");
            cboPriorityFaxSend.Items.Add(2, "7");
            cboPriorityFaxSend.Items.Add(2, "8");
            cboPriorityFaxSend.Items.Add(3, "9 (low)");
        }

        private void DisplayQualityFaxSendList()
        {
            cboQualityFaxSend.Items.Add(0, "0 (normal)");
            cboQualityFaxSend.Items.Add(1, "1 (fine)");
        }

        /// <summary>
        /// RefreshRate is stored as a position in this list, so a value of 2 selects "30 secs" and
        /// UpdateFaxSettings writes the selected position back.
        /// </summary>
        private void DisplayQueueRefreshList()
        {
            List<string> lstQueueRefreshValues = new List<string>();
            lstQueueRefreshValues.Add("Off");
            lstQueueRefreshValues.Add("15 secs");
            lstQueueRefreshValues.Add("30 secs");
            lstQueueRefreshValues.Add("1 min");
            lstQueueRefreshValues.Add("10 mins");
            lstQueueRefreshValues.Add("30 mins");
            lstQueueRefreshValues.Add("1 hour");
            cboQueueRefresh.DataSource = lstQueueRefreshValues;

            cboQueueRefresh.SelectedIndex = faxSetting.RefreshRate;
        }

        private void DisplayFaxSettings()
        {
            // Every control on the tabs is filled from this one FaxSetting instance, which the
            // update methods later change and pass back to FaxSettingBC.
            faxSetting = faxSettingBC.Get();

            List<string> mvarCoverNames = this.faxSettingBC.GetAvailableCoversNames();
            List<string> mvarModemNames = null;
            // Modem names are requested only when cover names came back; otherwise a null list is
            // handed to LoadComboModemNames.
            if (mvarCoverNames != null)
            {
                mvarModemNames = this.faxSettingBC.GetAvailableModemNames();
            }
            LoadComboCoverNames(mvarCoverNames);
            LoadComboModemNames(mvarModemNames);

            txtUserName.Text = faxSetting.UserName;
            txtClientPath.Text = faxSetting.ClientPath;
            // The stored node number goes through PadToNDigits with width 3, matching the
            // three-character limit on the text box.
            txtClientNode.Text = SolviFen.BusinessEntities.StringHelper.PadToNDigits(3, faxSetting.ClientNode.ToString());

            // With node editing off, both the text box and the allocate button are disabled; with
            // it on, the button state depends on whether a user name is present.
            if (SolviFenConstants.EditNodeNumber == true)
            {
                txtClientNode.Enabled = true;
                this.UpdateUserAllocateEnable();
            }
            else
            {
                txtClientNode.Enabled = false;
                btnServerAllocate.Enabled = false;
            }

            txtNameRecipFrom.Text = faxSetting.FaxFrom;            
            txtPhoneRecipFrom.Text = faxSetting.FaxPhone;
            // Quality, mail and popup settings are stored directly as list positions, so 0 selects
            // the first entry of each list.
            cboQualityFaxSend.SelectedIndex = faxSetting.FaxResolution;
            cboPriorityFaxSend.SelectedIndex = faxSetting.FaxPriority - 1;
            cboMailFaxSend.SelectedIndex = faxSetting.FaxMail;
            cboPopupFaxSend.SelectedIndex = faxSetting.ServerMail;

            if (faxSetting.PdrvRaiseAdmin == true)
                chkPdrvRaiseAdmin.Checked = true;
            else
                chkPdrvRaiseAdmin.Checked = false;

            if (faxSetting.FaxCopy == true)
                chkServerCopy.Checked = true;
            else
                chkServerCopy.Checked = false;


            txtImageEditor.Text = faxSetting.ImageEditor;
            this.DisplayQueueRefreshList();
        }
        #endregion
        #region Update
        /// <summary>
        /// Returns true only when faxSetting is loaded and FaxSettingBC.Update returns anything
        /// other than -1; the shared constants are changed before that call, so they keep the new
        /// values even when the update fails.
        /// </summary>
        private bool UpdateFaxSettings()
        {
            if (faxSetting != null)
            {
                SolviFenConstants.HomeDir = txtClientPath.Text;
                // The work directory is always the dbwork subfolder of the home directory, for
                // example C:\fax gives C:\fax\dbwork.
                SolviFenConstants.WorkDir = System.IO.Path.Combine(SolviFenConstants.HomeDir, "dbwork");
                SolviFenConstants.NodeIdentify = SolviFen.BusinessEntities.StringHelper.PadToNDigits(3, txtClientNode.Text);

                this.faxSetting.UserName = txtUserName.Text;
                this.faxSetting.FaxCopy = chkServerCopy.Checked;
                this.faxSetting.PdrvRaiseAdmin = chkPdrvRaiseAdmin.Checked;
                this.faxSetting.ImageEditor = txtImageEditor.Text;
                this.faxSetting.RefreshRate = cboQueueRefresh.SelectedIndex;
                this.faxSetting.FaxFrom = txtNameRecipFrom.Text;                
                this.faxSetting.FaxPhone = txtPhoneRecipFrom.Text;
                this.faxSetting.FaxResolution = cboQualityFaxSend.SelectedIndex;
                this.faxSetting.FaxPriority = cboPriorityFaxSend.SelectedIndex + 1;
                this.faxSetting.ServerMail = cboPopupFaxSend.SelectedIndex;
                this.faxSetting.FaxMail = cboMailFaxSend.SelectedIndex;

                this.faxSetting.DefaultCover = cboCover.Text;
                // An empty node box leaves the stored ClientNode unchanged; the text box takes at
                // most three characters, so the conversion stays small.
                if (!string.IsNullOrEmpty(txtClientNode.Text))
                    this.faxSetting.ClientNode = Convert.ToInt32(txtClientNode.Text);

                // The default modem is saved only under the same version condition that enables
                // the combo in OutOfDateVersionRestrict and LoadComboModemNames.
                if (SolviFenConstants.DllVersionNo == 257 && SolviFenConstants.ServerVersionNo >= 257)
                {
                    string strModemDefault = cboModem.Text;
                    if (strModemDefault.Contains("(G)"))
                    {
                        // Removes the last three characters and trims, which assumes the marker
                        // ends the text: "default (G)" has 11 characters, keeps the first 8,
                        // "default ", and trims to "default".
                        strModemDefault = strModemDefault.Substring(0, strModemDefault.Length - 3).Trim();
                    }
                    this.faxSetting.DefaultModem = strModemDefault;
                }

                if (faxSettingBC.Update(faxSetting) != -1)
                {
                    return true;
                }
            }

            return false;
        }

        private void UpdateProcessingEnabled()
        {
            // Maps the selected text onto the two global switches; if the text matches none of the
            // three choices, the globals keep their earlier values and those are still copied into
            // faxSetting.
            if (_mvarbFaxImage && _mvarbArchiveImage)
            {
                if (cbProcessingEnabled.Text == "Fax and Archive")
                {
                    SolviFenConstants.GlobalManualEnableFax = true;
                    SolviFenConstants.GlobalManualEnableArchive = true;
                }
                else if (cbProcessingEnabled.Text == "Fax Only")
                {
                    SolviFenConstants.GlobalManualEnableFax = true;
                    SolviFenConstants.GlobalManualEnableArchive = false;
                }
                else if (cbProcessingEnabled.Text == "Archive Only")
                {
                    SolviFenConstants.GlobalManualEnableFax = false;
                    SolviFenConstants.GlobalManualEnableArchive = true;
                }

                // The flags are stored as bool.ToString text, so "True" or "False", and are
                // persisted only by the later UpdateFaxSettings call.
                faxSetting.ManualEnableFax = SolviFenConstants.GlobalManualEnableFax.ToString();
                faxSetting.ManualEnableArchive = SolviFenConstants.GlobalManualEnableArchive.ToString();
            }
        }

        #endregion 
        private void UpdateUserAllocateEnable()
        {
            if (string.IsNullOrEmpty(txtUserName.Text))
            {
                this.btnServerAllocate.Enabled = false;
            }
            else
            {
                this.btnServerAllocate.Enabled = true;
            }
        }

        /// <summary>
        /// The list holds a single choice, so the combo, which Designer also leaves disabled,
        /// always shows "Fax Only".
        /// </summary>
        private void LoadProcessingEnabled()
        {
            List<string> lstProcessingValues = new List<string>();
            lstProcessingValues.Add("Fax Only");
            cbProcessingEnabled.DataSource = lstProcessingValues;
            cbProcessingEnabled.Text = "Fax Only";
        }

        private void LoadComboCoverNames(List<string> mvarCoverNames)
        {
            this.cboCover.DataSource = mvarCoverNames;
            // A stored default cover that is missing from the available list falls back to the
            // first name; with no stored default or no names, the first position is selected.
            if (mvarCoverNames != null && mvarCoverNames.Count > 0
                && !string.IsNullOrEmpty(faxSetting.DefaultCover))
            {
                if (mvarCoverNames.Contains(faxSetting.DefaultCover))
                {
                    cboCover.Text = faxSetting.DefaultCover;
                }
                else
                {
                    cboCover.Text = mvarCoverNames[0];
                }
            }
            else
            {
                cboCover.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// cboModem is the only combo not set to DropDownList, so its text can be a value outside
        /// the list, such as "default (G)" when no stored default or names exist.
        /// </summary>
        private void LoadComboModemNames(List<string> mvarModemNames)
        {
            this.cboModem.DataSource = mvarModemNames;
            if (SolviFenConstants.DllVersionNo == 257 && SolviFenConstants.ServerVersionNo >= 257)
            {
                if (mvarModemNames != null && mvarModemNames.Count > 0
                && !string.IsNullOrEmpty(faxSetting.DefaultModem))
                {
                    if (mvarModemNames.Contains(faxSetting.DefaultModem))
                    {
                        cboModem.Text = faxSetting.DefaultModem;
                    }
                    else
                    {
                        cboModem.Text = mvarModemNames[0];
                    }
                }
                else
                {
                    cboModem.Text = "default (G)";
                }
            }
            else
            {
                cboModem.SelectedIndex = 0;
            }
        }

        private void OutOfDateVersionRestrict()
        {
            // This is the exact negation of the version test used when loading and saving the
            // modem, so a disabled combo matches a modem value that is not saved.
            if (SolviFenConstants.DllVersionNo != 257 || SolviFenConstants.ServerVersionNo < 257)
            {
                this.cboModem.Enabled = false;
            }
        }

        /// <summary>
        /// AssignNodeNumber on the business component returns -1 or 0 for the two failure cases,
        /// each shown as its own error; any other number, such as 7, is padded with width 3 and
        /// returned through the ref parameter.
        /// </summary>
        private bool AssignNodeNumber(ref string strNodeNumber)
        {
            int AssignedNode = faxSettingBC.AssignNodeNumber(txtUserName.Text);
            if (AssignedNode == -1)
            {
                SolviFen.Presentation.Helpers.MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Options_ServerUndetected"));
                return false;
            }
            if (AssignedNode == 0)
            {
                SolviFen.Presentation.Helpers.MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Options_UnableToAssignNodeNumber"));
                return false;
            }
            strNodeNumber = AssignedNode.ToString();
            strNodeNumber = SolviFen.BusinessEntities.StringHelper.PadToNDigits(3, strNodeNumber);
            return true;
        }

        private void OptionsView_KeyUp(object sender, KeyEventArgs e)
        {
            // KeyPreview is set on the form, so F1 and F2 reach this handler even while a child
            // control has focus; the key name is passed on as the help topic text.
            if (e.KeyCode == Keys.F1 || e.KeyCode == Keys.F2)
            {
                string help = e.KeyCode.ToString();
                SyriRia.HelpFile.GetHelp(this, "14", "", help);
                e.Handled = true;
            }
        }
        #endregion Private Methods  
    }
}
