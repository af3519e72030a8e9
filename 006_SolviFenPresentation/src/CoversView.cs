/*
 * Lists the available fax cover files, lets the user open one, and removes cover files when the
 * window closes. Only one window exists at a time: CreateInst builds it on demand, and OnClosed
 * clears it. On Load, the list is filled from FaxSettingBC and the Open button is enabled if the
 * list has any items. Opening a cover by button or double-click goes through ProcessCover, which
 * fetches a local copy through FaxBC. The cover is then shown read-only, or in administration mode
 * edited and written back to the server.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Windows.Forms;
using System.IO;
using SolviFen.Presentation.Helpers;
using SolviFen.BusinessEntities;
using SolviFen.BusinessLogic;
using ZALBEREN.Globalization;

namespace SolviFen.Presentation
{
    public partial class CoversView : BaseForm
    {
        #region "Fields"

        /// <summary>
        /// Shared by ProcessCover, which fetches a cover, and EditCover, which writes the edited
        /// file back.
        /// </summary>
        FaxBC _faxBC = new FaxBC();

        /// <summary>
        /// Cleared in OnClosed so the next CreateInst builds a new form instead of returning the
        /// closed one.
        /// </summary>
        static CoversView _mInst = null;

        #endregion

        #region Constructors

        public static CoversView CreateInst
        {
            get
            {
                if (_mInst == null)
                {
                    _mInst = new CoversView();
                }
                return _mInst;
            }
        }

        private CoversView()
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
        }

        #endregion

        #region Methods

        /// <summary>
        /// A null list and an empty list each show their own error and close the form. Otherwise
        /// each name is added under a 1-based key, so the third name gets key "3", and the first
        /// item is preselected.
        /// </summary>
        private void DisplayCoversNames()
        {
            FaxSettingBC objFaxSetting = new FaxSettingBC();
            List<string> coverNames = objFaxSetting.GetAvailableCoversNames();

            if(coverNames == null)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("CoverView_AccessCoverFile_Error"));
                Close();
                return;
            }

            if(coverNames.Count == 0)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("CoverView_NoCoverDetected"));
                Close();
                return;
            }

            for(int i=0 ; i<coverNames.Count; i++)
            {
                lvCovers.Items.Add((i + 1).ToString(), coverNames[i]);
            }

            // Items[0] exists here because the empty case has already returned.
            lvCovers.SelectedItems.Add(lvCovers.Items[0]);
        }

        /// <summary>
        /// FaxBC.ProcessCover fills localFile through the ref argument; a result of zero or less
        /// counts as failure, and nothing is shown.
        /// </summary>
        private void ProcessCover(string serverFile, int itemIndex)
        {
            string localFile = string.Empty;
            int ret = _faxBC.ProcessCover(serverFile, itemIndex, ref localFile);
            
            if(ret <= 0)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("CoverView_UnableRetreve_Cover"));
                return;
            }
            
            //Show the cover
            if(SolviFenConstants.AdministrationMode)
            {
                EditCover(localFile, serverFile);
            }
            else
            {
                ViewCover(localFile);
            }
        }

        private void ViewCover(string localFile)
        {
            FaxLogView objView = new FaxLogView(WindowFaxLogType.COVERLAYOUTTEXT, localFile, false);
            objView.ShowDialog();
            
        }

        /// <summary>
        /// The dialog is given the local copy for both file arguments. Only a confirmed edit is
        /// uploaded over serverFile; only a negative upload result is reported as an error.
        /// </summary>
        private void EditCover(string localFile, string serverFile)
        {
            FaxMessageView objView = new FaxMessageView(WindowFaxMessageType.EDITCOVERLAYOUTTEXT, DisplayMode.DisplayConfirm
                                                            , localFile, localFile);
            objView.ShowDialog();
            if (objView.IsOKProcess)
            {
                //Save local change to the server
                int ret = _faxBC.DbCSPutCoverFile(serverFile, localFile);
                if (ret < 0)
                {
                    MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("CoverView_PutFileToServer_Error"));
                }
            }
        }

        protected override void OnClosed(EventArgs e)
        {
            _mInst = null;
            base.OnClosed(e);
        }

        #endregion

        #region Events

        private void btnOpen_Click(object sender, EventArgs e)
        {
            if(lvCovers.SelectedItems.Count > 0)
            {
                string fileName = lvCovers.SelectedItems[0].Text;
                // The key is the 1-based position set in DisplayCoversNames, so the first item
                // passes 1.
                int itemIndex = Convert.ToInt32(lvCovers.SelectedItems[0].Key);
                ProcessCover(fileName, itemIndex);
            }
        }

        private void btnExit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void lvCovers_ItemDoubleClick(object sender, Infragistics.Win.UltraWinListView.ItemDoubleClickEventArgs e)
        {
            string fileName = e.Item.Text;
            int itemIndex = Convert.ToInt32(e.Item.Key);
            ProcessCover(fileName, itemIndex);
        }

        #endregion

        /// <summary>
        /// Deletes each path that GetCoverFiles returns once the window has closed, so fetched
        /// cover files don't remain after the form is gone.
        /// </summary>
        private void CoversView_FormClosed(object sender, FormClosedEventArgs e)
        {
            FaxSettingBC objFaxSetting = new FaxSettingBC();
            string[] files = objFaxSetting.GetCoverFiles();
            if(files != null && files.Length > 0)
            {
                for(int i=0; i<files.Length; i++)
                {
                    File.Delete(files[i]);
                }
            }
        }

        private void CoversView_Load(object sender, EventArgs e)
        {
            DisplayCoversNames();
            EnableControls();
        }
        /// <summary>
        /// Keeps Open disabled when the list is empty, for example after DisplayCoversNames
        /// returned early.
        /// </summary>
        private void EnableControls()
        {
            if (lvCovers.Items.Count == 0)
            {
                btnOpen.Enabled = false;
            }
            else
            {
                btnOpen.Enabled = true;
            }
        }

        private void CoversView_KeyUp(object sender, KeyEventArgs e)
        {
            // KeyPreview on the form lets F1 and F2 reach here even when a child control has
            // focus; the key name ("F1" or "F2") is passed with help topic "14".
            if (e.KeyCode == Keys.F1 || e.KeyCode == Keys.F2)
            {
                string key = e.KeyCode.ToString();
                SyriRia.HelpFile.GetHelp(this, "14", "", key);
                e.Handled = true;
            }
        }

    }
}
