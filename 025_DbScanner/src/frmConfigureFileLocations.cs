/*
 * Lets the user view and edit a set of folder paths and a validation-station flag that are held as
 * static properties on DbScannerHelper. On load, LoadFolderConfig copies each property into its
 * control. Each "..." button opens a folder browser that starts at the field's current text and
 * writes the chosen path back into that field. OK runs ValidateData, and only if it passes does
 * SaveFolderConfig write every control back to DbScannerHelper before the form closes with
 * DialogResult.OK. Cancel closes without saving anything.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Text;
using System.Windows.Forms;
using DbScanner.Helpers;
using ZALBEREN.Globalization;
using System.IO;
using Infragistics.Win.Misc;

namespace DbScanner
{
    public class frmConfigureFileLocations : BaseForm
    {
        #region " Variables and Propperties "
        /// <summary>
        /// Read once in the Load handler, where any value above zero enables the validation-station
        /// check box, so it must be set before the form is shown to take effect.
        /// </summary>
        public int m_adminLevel = 0;
        #endregion
        #region " Event Procedures "
        private void frmConfigureFileLocations_Load(object sender, EventArgs e)
        {
            // Controls are filled before the check box is enabled or disabled. A disabled box
            // keeps its loaded Checked value, so SaveFolderConfig writes the stored flag back
            // unchanged for a non-admin user.
            LoadFolderConfig();

            chkValidationStation.Enabled = m_adminLevel > 0;
        }
        #endregion
        #region " Buttons Event Procedures "
        private void bntOK_Click(object sender, EventArgs e)
        {
            // On a failed check the form stays open with the error icon and focus on the first bad
            // field, and nothing is saved.
            if (ValidateData())
            {
                SaveFolderConfig();
                DialogResult = DialogResult.OK;
                this.Close();
            }
        }
        private void btnCancel_Click(object sender, EventArgs e)
        {
            // btnCancel is also the form's CancelButton, so pressing Esc ends up here too.
            DialogResult = DialogResult.Cancel;
            this.Close();
        }
        private void btnBatchScanFolder_Click(object sender, EventArgs e)
        {
            // Passing the current text makes the browser open at that folder, and returns the same
            // text if the user cancels.
            txtBatchScanFolder.Text = OpenFolderDialog(txtBatchScanFolder.Text);
        }
        private void btnBatchDeletedFolder_Click(object sender, EventArgs e)
        {
            txtBatchDeletedFolder.Text = OpenFolderDialog(txtBatchDeletedFolder.Text);
        }
        private void btnBatchExportToDbArchiveFolder_Click(object sender, EventArgs e)
        {
            txtBatchExportToDbArchiveFolder.Text = OpenFolderDialog(txtBatchExportToDbArchiveFolder.Text);
        }
        private void btnBatchExportToDbCaptureFolder_Click(object sender, EventArgs e)
        {
            txtBatchExportToDbCaptureFolder.Text = OpenFolderDialog(txtBatchExportToDbCaptureFolder.Text);
        }
        private void btnBatchExportedToDbArchiveFolder_Click(object sender, EventArgs e)
        {
            txtBatchExportedToDbArchiveFolder.Text = OpenFolderDialog(txtBatchExportedToDbArchiveFolder.Text);
        }
        private void btnBatchExportedToDbCaptureFolder_Click(object sender, EventArgs e)
        {
            txtBatchExportedToDbCaptureFolder.Text = OpenFolderDialog(txtBatchExportedToDbCaptureFolder.Text);
        }
        private void btnDefaultFileImport_Click(object sender, EventArgs e)
        {
            txtDefaultFileImport.Text = OpenFolderDialog(txtDefaultFileImport.Text);
        }
        #endregion
        #region " Private Functions "
        /// <summary>
        /// Returns the confirmed folder, or the rootfolder argument unchanged when the dialog is
        /// not confirmed, so cancelling never alters a field.
        /// </summary>
        private string OpenFolderDialog(string rootfolder)
        {
            string rtn = "";
            string iniFolder = "";
            FolderBrowserDialog fb = new FolderBrowserDialog();
            iniFolder = rootfolder;
            if (string.IsNullOrEmpty(iniFolder))
            {
                iniFolder = Application.ExecutablePath;
                // Cuts at the last backslash to drop the file name, e.g. C:\Tools\App.exe becomes
                // C:\Tools, so an empty field starts the browser in the executable's folder.
                iniFolder = iniFolder.Substring(0, iniFolder.LastIndexOf(@"\"));
            }
            fb.SelectedPath = iniFolder;//set the root folder  of the browser dialog
            DialogResult rs = fb.ShowDialog(this);//show the browser dialog
            if (rs == DialogResult.OK)//if user select a folder
            {
                rtn = fb.SelectedPath;
            }
            else
            {
                // Returns the original argument, which may be empty, rather than the executable
                // folder that was only used to seed the dialog.
                rtn = rootfolder;
            }
            return rtn;
        }
        /// <summary>
        /// Maps each stored setting to its control one-to-one, mirroring SaveFolderConfig; a new
        /// setting needs a line in both methods.
        /// </summary>
        private void LoadFolderConfig()
        {
            txtBatchScanFolder.Text = DbScannerHelper.BatchScanningFolder;
            txtBatchDeletedFolder.Text = DbScannerHelper.BatchDeletedFolder;
            txtBatchExportToDbArchiveFolder.Text = DbScannerHelper.BatchExportToDbArchiveFolder;
            txtBatchExportToDbCaptureFolder.Text = DbScannerHelper.BatchExportToDbCaptureFolder;
            txtBatchExportedToDbArchiveFolder.Text = DbScannerHelper.BatchExportedToDbArchiveFolder;
            txtBatchExportedToDbCaptureFolder.Text = DbScannerHelper.BatchExportedToDbCaptureFolder;
            txtDefaultFileImport.Text = DbScannerHelper.DefaultFileImportFolder;
            chkValidationStation.Checked = DbScannerHelper.ValidationStation;
        }
        /// <summary>
        /// The batch scan folder must be non-empty and must exist. The two export-to folders are
        /// checked as a pair: if either one is non-empty and exists, the method returns true. Only
        /// when neither exists does it raise an error, naming the archive field first. The deleted,
        /// exported-to and default import folders are never checked.
        /// </summary>
        private bool ValidateData()
        {
            // Removes icons left by an earlier failed attempt, so that only the current first
            // error is shown.
            errorProvider1.Clear();
            if (string.IsNullOrEmpty(txtBatchScanFolder.Text))
            {
                errorProvider1.SetError(txtBatchScanFolder, MessageFactory.GetString("Msg_Required_Field"));
                txtBatchScanFolder.Focus();
                return false;
            }
            else if (((string.IsNullOrEmpty(txtBatchScanFolder.Text) == false) && (System.IO.Directory.Exists(txtBatchScanFolder.Text) == false)))
            {
                errorProvider1.SetError(txtBatchScanFolder, MessageFactory.GetString("Msg_FolderNotExist"));
                txtBatchScanFolder.Focus();
                return false;
            }

            // Example: the archive path exists and the capture path is empty, so
            // isExportToArchiveExists is true, the block below is skipped, and the method returns
            // true.
            bool isExportToCaptureExists = false;
            bool isExportToArchiveExists = false;
            
            if (string.IsNullOrEmpty(txtBatchExportToDbArchiveFolder.Text) == false && Directory.Exists(txtBatchExportToDbArchiveFolder.Text))
                isExportToArchiveExists = true;
            if (string.IsNullOrEmpty(txtBatchExportToDbCaptureFolder.Text) == false && Directory.Exists(txtBatchExportToDbCaptureFolder.Text))
                isExportToCaptureExists = true;

            // Example: both export fields are empty, so both flags stay false and the archive
            // field gets the Msg_Required_Field error.
            if (!isExportToArchiveExists && !isExportToCaptureExists)
            {
                if (string.IsNullOrEmpty(txtBatchExportToDbArchiveFolder.Text))
                {
                    errorProvider1.SetError(txtBatchExportToDbArchiveFolder, MessageFactory.GetString("Msg_Required_Field"));
                    txtBatchExportToDbArchiveFolder.Focus();
                    return false;
                }
                else if (((string.IsNullOrEmpty(txtBatchExportToDbArchiveFolder.Text) == false) && (System.IO.Directory.Exists(txtBatchExportToDbArchiveFolder.Text) == false)))
                {
                    errorProvider1.SetError(txtBatchExportToDbArchiveFolder, MessageFactory.GetString("Msg_FolderNotExist"));
                    txtBatchExportToDbArchiveFolder.Focus();
                    return false;
                }


                if (string.IsNullOrEmpty(txtBatchExportToDbCaptureFolder.Text))
                {
                    errorProvider1.SetError(txtBatchExportToDbCaptureFolder, MessageFactory.GetString("Msg_Required_Field"));
                    txtBatchExportToDbCaptureFolder.Focus();
                    return false;
                }
                else if (((string.IsNullOrEmpty(txtBatchExportToDbCaptureFolder.Text) == false) && (System.IO.Directory.Exists(txtBatchExportToDbCaptureFolder.Text) == false)))
                {
                    errorProvider1.SetError(txtBatchExportToDbCaptureFolder, MessageFactory.GetString("Msg_FolderNotExist"));
                    txtBatchExportToDbCaptureFolder.Focus();
                    return false;
                }
            }
            return true;
        }
        /// <summary>
        /// Writes every field, including empty strings and folders that were not validated; it is
        /// called only after ValidateData returns true.
        /// </summary>
        private void SaveFolderConfig()
        {
            DbScannerHelper.BatchScanningFolder = txtBatchScanFolder.Text;
            DbScannerHelper.BatchDeletedFolder = txtBatchDeletedFolder.Text;
            DbScannerHelper.BatchExportToDbArchiveFolder = txtBatchExportToDbArchiveFolder.Text;
            DbScannerHelper.BatchExportToDbCaptureFolder = txtBatchExportToDbCaptureFolder.Text;
            DbScannerHelper.BatchExportedToDbArchiveFolder = txtBatchExportedToDbArchiveFolder.Text;
            DbScannerHelper.BatchExportedToDbCaptureFolder = txtBatchExportedToDbCaptureFolder.Text;
            DbScannerHelper.DefaultFileImportFolder = txtDefaultFileImport.Text;
            DbScannerHelper.ValidationStation = chkValidationStation.Checked;
        }
        #endregion

        /// <summary>
        /// Registration with UIFactory comes after InitializeComponent, so the form's controls
        /// already exist when the form is passed in.
        /// </summary>
        public frmConfigureFileLocations()
        {
            InitializeComponent();
            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);
        }

        /// <summary>
        /// components owns errorProvider1, which is created with it in InitializeComponent; the
        /// controls themselves are released through base.Dispose.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region " Designer code "

        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Creates and positions the controls and wires each browse button to its handler. It makes
        /// bntOK the AcceptButton, so Enter runs validation, and hooks Load to
        /// frmConfigureFileLocations_Load.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmConfigureFileLocations));

            this.lblBatchScanFolder = new Infragistics.Win.Misc.UltraLabel();
            this.lblBatchDeletedFolder = new Infragistics.Win.Misc.UltraLabel();
            this.lblBatchExportToDbArchiveFolder = new Infragistics.Win.Misc.UltraLabel();
            this.lblBatchExportToDbCaptureFolder = new Infragistics.Win.Misc.UltraLabel();
            this.lblBatchExportedToDbArchiveFolder = new Infragistics.Win.Misc.UltraLabel();
            this.lblBatchExportedToDbCaptureFolder = new Infragistics.Win.Misc.UltraLabel();
            this.txtBatchScanFolder = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtBatchDeletedFolder = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtBatchExportToDbArchiveFolder = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtBatchExportToDbCaptureFolder = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtBatchExportedToDbArchiveFolder = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtBatchExportedToDbCaptureFolder = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.btnBatchScanFolder = new Infragistics.Win.Misc.UltraButton();
            this.btnBatchDeletedFolder = new Infragistics.Win.Misc.UltraButton();
            this.btnBatchExportToDbArchiveFolder = new Infragistics.Win.Misc.UltraButton();
            this.btnBatchExportToDbCaptureFolder = new Infragistics.Win.Misc.UltraButton();
            this.btnBatchExportedToDbArchiveFolder = new Infragistics.Win.Misc.UltraButton();
            this.btnBatchExportedToDbCaptureFolder = new Infragistics.Win.Misc.UltraButton();
            this.bntOK = new Infragistics.Win.Misc.UltraButton();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            this.btnDefaultFileImport = new Infragistics.Win.Misc.UltraButton();
            this.txtDefaultFileImport = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblDefaultFileImport = new Infragistics.Win.Misc.UltraLabel();
            this.chkValidationStation = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);

            ((System.ComponentModel.ISupportInitialize)(this.txtBatchScanFolder)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtBatchDeletedFolder)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtBatchExportToDbArchiveFolder)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtBatchExportToDbCaptureFolder)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtBatchExportedToDbArchiveFolder)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtBatchExportedToDbCaptureFolder)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDefaultFileImport)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.SuspendLayout();
            // 
            // lblBatchScanFolder
            // 
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            appearance5.TextVAlignAsString = "Middle";
            this.lblBatchScanFolder.Appearance = appearance5;
            this.lblBatchScanFolder.Location = new System.Drawing.Point(13, 12);
            this.lblBatchScanFolder.Name = "lblBatchScanFolder";
            this.lblBatchScanFolder.Size = new System.Drawing.Size(219, 23);
            this.lblBatchScanFolder.TabIndex = 0;
            this.lblBatchScanFolder.Text = "Batch scan folder";
            // 
            // lblBatchDeletedFolder
            // 
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            appearance1.TextVAlignAsString = "Middle";
            this.lblBatchDeletedFolder.Appearance = appearance1;
            this.lblBatchDeletedFolder.Location = new System.Drawing.Point(13, 39);
            this.lblBatchDeletedFolder.Name = "lblBatchDeletedFolder";
            this.lblBatchDeletedFolder.Size = new System.Drawing.Size(219, 23);
            this.lblBatchDeletedFolder.TabIndex = 1;
            this.lblBatchDeletedFolder.Text = "Batch deleted folder";
            // 
            // lblBatchExportToDbArchiveFolder
            // 
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            appearance2.TextVAlignAsString = "Middle";
            this.lblBatchExportToDbArchiveFolder.Appearance = appearance2;
            this.lblBatchExportToDbArchiveFolder.Location = new System.Drawing.Point(13, 66);
            this.lblBatchExportToDbArchiveFolder.Name = "lblBatchExportToDbArchiveFolder";
            this.lblBatchExportToDbArchiveFolder.Size = new System.Drawing.Size(219, 23);
            this.lblBatchExportToDbArchiveFolder.TabIndex = 2;
            this.lblBatchExportToDbArchiveFolder.Text = "Batch export to DbArchive folder";
            // 
            // lblBatchExportToDbCaptureFolder
            // 
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            appearance3.TextVAlignAsString = "Middle";
            this.lblBatchExportToDbCaptureFolder.Appearance = appearance3;
            this.lblBatchExportToDbCaptureFolder.Location = new System.Drawing.Point(13, 93);
            this.lblBatchExportToDbCaptureFolder.Name = "lblBatchExportToDbCaptureFolder";
            this.lblBatchExportToDbCaptureFolder.Size = new System.Drawing.Size(219, 23);
            this.lblBatchExportToDbCaptureFolder.TabIndex = 3;
            this.lblBatchExportToDbCaptureFolder.Text = "Batch export to DbCapture folder";
            // 
            // lblBatchExportedToDbArchiveFolder
            // 
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            appearance4.TextVAlignAsString = "Middle";
            this.lblBatchExportedToDbArchiveFolder.Appearance = appearance4;
            this.lblBatchExportedToDbArchiveFolder.Location = new System.Drawing.Point(13, 120);
            this.lblBatchExportedToDbArchiveFolder.Name = "lblBatchExportedToDbArchiveFolder";
            this.lblBatchExportedToDbArchiveFolder.Size = new System.Drawing.Size(219, 23);
            this.lblBatchExportedToDbArchiveFolder.TabIndex = 4;
            this.lblBatchExportedToDbArchiveFolder.Text = "Batch exported to DbArchive folder";
            // 
            // lblBatchExportedToDbCaptureFolder
            // 
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            appearance6.TextVAlignAsString = "Middle";
            this.lblBatchExportedToDbCaptureFolder.Appearance = appearance6;
            this.lblBatchExportedToDbCaptureFolder.Location = new System.Drawing.Point(13, 147);
            this.lblBatchExportedToDbCaptureFolder.Name = "lblBatchExportedToDbCaptureFolder";
            this.lblBatchExportedToDbCaptureFolder.Size = new System.Drawing.Size(219, 23);
            this.lblBatchExportedToDbCaptureFolder.TabIndex = 5;
            this.lblBatchExportedToDbCaptureFolder.Text = "Batch exported to DbCapture folder";
            // 
            // txtBatchScanFolder
            // 
            this.txtBatchScanFolder.Location = new System.Drawing.Point(238, 12);
            this.txtBatchScanFolder.Name = "txtBatchScanFolder";
            this.txtBatchScanFolder.Size = new System.Drawing.Size(290, 21);
            this.txtBatchScanFolder.TabIndex = 1;
            // 
            // txtBatchDeletedFolder
            // 
            this.txtBatchDeletedFolder.Location = new System.Drawing.Point(238, 39);
            this.txtBatchDeletedFolder.Name = "txtBatchDeletedFolder";
            this.txtBatchDeletedFolder.Size = new System.Drawing.Size(290, 21);
            this.txtBatchDeletedFolder.TabIndex = 3;
            // 
            // txtBatchExportToDbArchiveFolder
            // 
            this.txtBatchExportToDbArchiveFolder.Location = new System.Drawing.Point(238, 66);
            this.txtBatchExportToDbArchiveFolder.Name = "txtBatchExportToDbArchiveFolder";
            this.txtBatchExportToDbArchiveFolder.Size = new System.Drawing.Size(290, 21);
            this.txtBatchExportToDbArchiveFolder.TabIndex = 4;
            // 
            // txtBatchExportToDbCaptureFolder
            // 
            this.txtBatchExportToDbCaptureFolder.Location = new System.Drawing.Point(238, 93);
            this.txtBatchExportToDbCaptureFolder.Name = "txtBatchExportToDbCaptureFolder";
            this.txtBatchExportToDbCaptureFolder.Size = new System.Drawing.Size(290, 21);
            this.txtBatchExportToDbCaptureFolder.TabIndex = 7;
            // 
            // txtBatchExportedToDbArchiveFolder
            // 
            this.txtBatchExportedToDbArchiveFolder.Location = new System.Drawing.Point(238, 120);
            this.txtBatchExportedToDbArchiveFolder.Name = "txtBatchExportedToDbArchiveFolder";
            this.txtBatchExportedToDbArchiveFolder.Size = new System.Drawing.Size(290, 21);
            this.txtBatchExportedToDbArchiveFolder.TabIndex = 9;
            // 
            // txtBatchExportedToDbCaptureFolder
            // 
            this.txtBatchExportedToDbCaptureFolder.Location = new System.Drawing.Point(238, 147);
            this.txtBatchExportedToDbCaptureFolder.Name = "txtBatchExportedToDbCaptureFolder";
            this.txtBatchExportedToDbCaptureFolder.Size = new System.Drawing.Size(290, 21);
            this.txtBatchExportedToDbCaptureFolder.TabIndex = 11;
            // 
            // btnBatchScanFolder
            // 
            this.btnBatchScanFolder.Location = new System.Drawing.Point(547, 12);
            this.btnBatchScanFolder.Name = "btnBatchScanFolder";
            this.btnBatchScanFolder.Size = new System.Drawing.Size(37, 23);
            this.btnBatchScanFolder.TabIndex = 2;
            this.btnBatchScanFolder.Text = "...";
            this.btnBatchScanFolder.Click += new System.EventHandler(this.btnBatchScanFolder_Click);
            // 
            // btnBatchDeletedFolder
            // 
            this.btnBatchDeletedFolder.Location = new System.Drawing.Point(547, 38);
            this.btnBatchDeletedFolder.Name = "btnBatchDeletedFolder";
            this.btnBatchDeletedFolder.Size = new System.Drawing.Size(37, 23);
            this.btnBatchDeletedFolder.TabIndex = 4;
            this.btnBatchDeletedFolder.Text = "...";
            this.btnBatchDeletedFolder.Click += new System.EventHandler(this.btnBatchDeletedFolder_Click);
            // 
            // btnBatchExportToDbArchiveFolder
            // 
            this.btnBatchExportToDbArchiveFolder.Location = new System.Drawing.Point(547, 64);
            this.btnBatchExportToDbArchiveFolder.Name = "btnBatchExportToDbArchiveFolder";
            this.btnBatchExportToDbArchiveFolder.Size = new System.Drawing.Size(37, 23);
            this.btnBatchExportToDbArchiveFolder.TabIndex = 6;
            this.btnBatchExportToDbArchiveFolder.Text = "...";
            this.btnBatchExportToDbArchiveFolder.Click += new System.EventHandler(this.btnBatchExportToDbArchiveFolder_Click);
            // 
            // btnBatchExportToDbCaptureFolder
            // 
            this.btnBatchExportToDbCaptureFolder.Location = new System.Drawing.Point(547, 91);
            this.btnBatchExportToDbCaptureFolder.Name = "btnBatchExportToDbCaptureFolder";
            this.btnBatchExportToDbCaptureFolder.Size = new System.Drawing.Size(37, 23);
            this.btnBatchExportToDbCaptureFolder.TabIndex = 8;
            this.btnBatchExportToDbCaptureFolder.Text = "...";
            this.btnBatchExportToDbCaptureFolder.Click += new System.EventHandler(this.btnBatchExportToDbCaptureFolder_Click);
            // 
            // btnBatchExportedToDbArchiveFolder
            // 
            this.btnBatchExportedToDbArchiveFolder.Location = new System.Drawing.Point(547, 118);
            this.btnBatchExportedToDbArchiveFolder.Name = "btnBatchExportedToDbArchiveFolder";
            this.btnBatchExportedToDbArchiveFolder.Size = new System.Drawing.Size(37, 23);
            this.btnBatchExportedToDbArchiveFolder.TabIndex = 10;
            this.btnBatchExportedToDbArchiveFolder.Text = "...";
            this.btnBatchExportedToDbArchiveFolder.Click += new System.EventHandler(this.btnBatchExportedToDbArchiveFolder_Click);
            // 
            // btnBatchExportedToDbCaptureFolder
            // 
            this.btnBatchExportedToDbCaptureFolder.Location = new System.Drawing.Point(547, 147);
            this.btnBatchExportedToDbCaptureFolder.Name = "btnBatchExportedToDbCaptureFolder";
            this.btnBatchExportedToDbCaptureFolder.Size = new System.Drawing.Size(37, 23);
            this.btnBatchExportedToDbCaptureFolder.TabIndex = 12;
            this.btnBatchExportedToDbCaptureFolder.Text = "...";
            this.btnBatchExportedToDbCaptureFolder.Click += new System.EventHandler(this.btnBatchExportedToDbCaptureFolder_Click);
            // 
            // bntOK
            // 
            this.bntOK.Location = new System.Drawing.Point(227, 235);
            this.bntOK.Name = "bntOK";
            this.bntOK.Size = new System.Drawing.Size(75, 23);
            this.bntOK.TabIndex = 16;
            this.bntOK.Text = "OK";
            this.bntOK.Click += new System.EventHandler(this.bntOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(308, 235);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 17;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnDefaultFileImport
            // 
            this.btnDefaultFileImport.Location = new System.Drawing.Point(547, 174);
            this.btnDefaultFileImport.Name = "btnDefaultFileImport";
            this.btnDefaultFileImport.Size = new System.Drawing.Size(37, 23);
            this.btnDefaultFileImport.TabIndex = 14;
            this.btnDefaultFileImport.Text = "...";
            this.btnDefaultFileImport.Click += new System.EventHandler(this.btnDefaultFileImport_Click);
            // 
            // txtDefaultFileImport
            // 
            this.txtDefaultFileImport.Location = new System.Drawing.Point(238, 176);
            this.txtDefaultFileImport.Name = "txtDefaultFileImport";
            this.txtDefaultFileImport.Size = new System.Drawing.Size(290, 21);
            this.txtDefaultFileImport.TabIndex = 13;
            // 
            // lblDefaultFileImport
            // 
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            appearance7.TextVAlignAsString = "Middle";
            this.lblDefaultFileImport.Appearance = appearance7;
            this.lblDefaultFileImport.Location = new System.Drawing.Point(13, 176);
            this.lblDefaultFileImport.Name = "lblDefaultFileImport";
            this.lblDefaultFileImport.Size = new System.Drawing.Size(219, 23);
            this.lblDefaultFileImport.TabIndex = 24;
            this.lblDefaultFileImport.Text = "Default file import folder";
            // 
            // chkValidationStation
            // 
            this.chkValidationStation.Location = new System.Drawing.Point(238, 204);
            this.chkValidationStation.Name = "chkValidationStation";
            this.chkValidationStation.Size = new System.Drawing.Size(290, 20);
            this.chkValidationStation.TabIndex = 15;
            this.chkValidationStation.Text = "Validation Station";
            // 
            // errorProvider1
            // 
            this.errorProvider1.ContainerControl = this;
            // 
            // frmConfigureFileLocations
            // 
            this.AcceptButton = this.bntOK;
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(596, 270);
            this.Controls.Add(this.chkValidationStation);
            this.Controls.Add(this.btnDefaultFileImport);
            this.Controls.Add(this.txtDefaultFileImport);
            this.Controls.Add(this.lblDefaultFileImport);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.bntOK);
            this.Controls.Add(this.btnBatchExportedToDbCaptureFolder);
            this.Controls.Add(this.btnBatchExportedToDbArchiveFolder);
            this.Controls.Add(this.btnBatchExportToDbCaptureFolder);
            this.Controls.Add(this.btnBatchExportToDbArchiveFolder);
            this.Controls.Add(this.btnBatchDeletedFolder);
            this.Controls.Add(this.btnBatchScanFolder);
            this.Controls.Add(this.txtBatchExportedToDbCaptureFolder);
            this.Controls.Add(this.txtBatchExportedToDbArchiveFolder);
            this.Controls.Add(this.txtBatchExportToDbCaptureFolder);
            this.Controls.Add(this.txtBatchExportToDbArchiveFolder);
            this.Controls.Add(this.txtBatchDeletedFolder);
            this.Controls.Add(this.txtBatchScanFolder);
            this.Controls.Add(this.lblBatchExportedToDbCaptureFolder);
            this.Controls.Add(this.lblBatchExportedToDbArchiveFolder);
            this.Controls.Add(this.lblBatchExportToDbCaptureFolder);
            this.Controls.Add(this.lblBatchExportToDbArchiveFolder);
            this.Controls.Add(this.lblBatchDeletedFolder);
            this.Controls.Add(this.lblBatchScanFolder);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmConfigureFileLocations";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "File Locations Settings";
            this.Load += new System.EventHandler(this.frmConfigureFileLocations_Load);
            ((System.ComponentModel.ISupportInitialize)(this.txtBatchScanFolder)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtBatchDeletedFolder)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtBatchExportToDbArchiveFolder)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtBatchExportToDbCaptureFolder)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtBatchExportedToDbArchiveFolder)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtBatchExportedToDbCaptureFolder)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDefaultFileImport)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private UltraLabel lblBatchScanFolder;
        private UltraLabel lblBatchDeletedFolder;
        private UltraLabel lblBatchExportToDbArchiveFolder;
        private UltraLabel lblBatchExportToDbCaptureFolder;
        private UltraLabel lblBatchExportedToDbArchiveFolder;
        private UltraLabel lblBatchExportedToDbCaptureFolder;

        /// <summary>
        /// The Text of these editors is what ValidateData checks and SaveFolderConfig stores; a
        /// browse button changes it only through OpenFolderDialog.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtBatchScanFolder;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtBatchDeletedFolder;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtBatchExportToDbArchiveFolder;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtBatchExportToDbCaptureFolder;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtBatchExportedToDbArchiveFolder;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtBatchExportedToDbCaptureFolder;

        private UltraButton btnBatchScanFolder;
        private UltraButton btnBatchDeletedFolder;
        private UltraButton btnBatchExportToDbArchiveFolder;
        private UltraButton btnBatchExportToDbCaptureFolder;
        private UltraButton btnBatchExportedToDbArchiveFolder;
        private UltraButton btnBatchExportedToDbCaptureFolder;
        private UltraButton bntOK;
        private UltraButton btnCancel;
        private UltraButton btnDefaultFileImport;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtDefaultFileImport;
        private UltraLabel lblDefaultFileImport;
        /// <summary>
        /// Its Checked state is loaded from and saved to DbScannerHelper.ValidationStation, and its
        /// Enabled state depends on m_adminLevel.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkValidationStation;
        /// <summary>
        /// Shows the MessageFactory text beside whichever editor ValidateData flags, and is cleared
        /// at the start of each validation.
        /// </summary>
        private System.Windows.Forms.ErrorProvider errorProvider1;
        #endregion
    }
}
