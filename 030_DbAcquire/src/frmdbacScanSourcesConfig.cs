/*
 * Lists the acquisition sources found under one sources folder and lets the user create,
 * configure, copy and delete them. The form keeps m_sources, loaded from the acquisition manager,
 * in the same order as the list view rows. Configure, copy and delete use the selected row's index
 * directly as an index into that list. Each action works on disk through the manager or a child
 * dialog. Afterwards m_sources is reloaded and the rows are rebuilt, with the selection restored
 * by position. When the form is first shown with no sources, it opens the create dialog at once.
 * FimpRef is a separate plain holder of a file name with file and page indexes.
 */
using static DbAcqCommon.Types;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using DbAcqCommon;
using System.IO;
using ZALBEREN.Globalization;
namespace DbAcquire
{
    /// <summary>
    /// Plain holder pairing a file name with a file index and a page index, defaulting to an empty
    /// name and zeros.
    /// </summary>
    internal class FimpRef
    {
        private string m_filename = ""; 
        private int m_fileindex = 0;                   
        private int m_pageindex = 0;                   
        public string FileName
        {
            get { return m_filename; }
            set { m_filename = value; }
        }
        public int FileIndex
        {
            get { return m_fileindex; }
            set { m_fileindex = value; }
        }
        public int PageIndex
        {
            get { return m_pageindex; }
            set { m_pageindex = value; }
        }
    }
    internal class frmdbacScanSourcesConfig : Form
    {
        private ListView lvSources;
        private Button btnCreateNew;
        private Button btnConfig;
        private Button btnDelete;
        private Button btnClose;
        private Button btnCopy;
        private IContainer components = null;
        /// <summary>
        /// Root for the source folders. New folder paths are built by plain concatenation, so the
        /// root needs a trailing separator: "C:\Src\" + "Acquire3\" gives "C:\Src\Acquire3\", while
        /// "C:\Src" would give "C:\SrcAcquire3\".
        /// </summary>
        private string m_sourcesfolder = "";
        private DbImageAcquire m_acquire;
        private string errortitle = "DbAcquire";
        /// <summary>
        /// Reloaded in full after each change. Its order must match the list view rows, because row
        /// indexes are used to index it.
        /// </summary>
        private List<AcqSource> m_sources = new List<AcqSource>();
        private bool m_colorpermitted = false;
        /// <summary>
        /// Import folders passed only to the dialog for a newly created source.
        /// </summary>
        private string m_importfolder = "";
        private string m_postimportfolder = "";
        private string m_formcaption = "";
        public string ImportFolder
        {
            get { return m_importfolder; }
            set { m_importfolder = value; }
        }
        public string PostImportFolder
        {
            get { return m_postimportfolder; }
            set { m_postimportfolder = value; }
        }
        public string FormCaption
        {
            get { return m_formcaption; }
            set { m_formcaption = value; }
        }
        /// <summary>
        /// Passed to the create and configure dialogs that this form opens.
        /// </summary>
        public bool ColorPermitted
        {
            get { return m_colorpermitted; }
            set { m_colorpermitted = value; }
        }
        public frmdbacScanSourcesConfig(string sourcesfolder, DbImageAcquire acquire)
        {
            InitializeComponent();
            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);
            errortitle = MessageFactory.GetString("DbAcquire_Title", "DbAcquire");
            m_sourcesfolder = sourcesfolder;
            m_acquire = acquire;
        }
        /// <summary>
        /// Builds the two columns, source name and type, with localized headers; called once from
        /// Shown.
        /// </summary>
        private void LoadSourceListViewColumns()
        {
            lvSources.Columns.Clear();
            ColumnHeader col = lvSources.Columns.Add(MessageFactory.GetString("DbAcquire_frmScanSources_SourceCol", "Source"), 350, HorizontalAlignment.Left);
            col = lvSources.Columns.Add(MessageFactory.GetString("DbAcquire_frmScanSources_TypeCol", "Type"), 200, HorizontalAlignment.Left);
        }
        /// <summary>
        /// Replaces m_sources with what the manager reports for the sources folder; the rows stay
        /// untouched until UpdateSourcesDisplay runs.
        /// </summary>
        private void UpdateSources()
        {
            m_sources = m_acquire.GetSourcesProperties(m_sourcesfolder);
        }
        /// <summary>
        /// Remembers the selected row's position, rebuilds all rows from m_sources in a single
        /// AddRange, then reselects that position. It falls back to row 0 when there was no
        /// selection or the list shrank. For example, deleting row 2 of 3 leaves two rows, so row 0
        /// is selected.
        /// </summary>
        private void UpdateSourcesDisplay()
        {
            int selindex;
            if (lvSources.SelectedItems.Count > 0)
                selindex = lvSources.SelectedItems[0].Index;
            else
                selindex = 0;
            lvSources.Items.Clear();
            List<ListViewItem> items = new List<ListViewItem>();
            items.Clear();
            foreach (AcqSource acqsource in m_sources)
            {
                string typestr = "";
                ListViewItem itm = new ListViewItem();
                items.Add(itm);
                itm.Text = acqsource.Name;
                
                // Kofax sources are labelled by their FileImport flag, TWAIN sources as a scanner,
                // and any other type as file import.
                if(acqsource.AcquistionType == AcquisitionType.AT_KOFAX)
                {
                    if (acqsource.FileImport)
                        typestr = MessageFactory.GetString("DbAcquire_Kofax_FileImport_Source", "Kofax File Import");
                    else
                        typestr = MessageFactory.GetString("DbAcquire_Kofax_Scan_Source", "Kofax Scanner");
                }
                else if (acqsource.AcquistionType == AcquisitionType.AT_TWAIN)
                {
                    typestr = MessageFactory.GetString("DbAcquire_TWAIN_Scan_Source", "TWAIN Scanner");
                }
                else
                {
                    typestr = MessageFactory.GetString("DbAcquire_DbFileImport_Source", "File Import");
                }
                itm.SubItems.Add(typestr);
            }
            lvSources.Items.AddRange(items.ToArray());
            // Whenever at least one row exists, one ends up selected, so an empty selection
            // afterwards means an empty list; Shown relies on this.
            if (lvSources.Items.Count > 0)
            {
                if (selindex < lvSources.Items.Count)
                    lvSources.Items[selindex].Selected = true;
                else
                    lvSources.Items[0].Selected = true;
            }
        }
        private void btnCreateNew_Click(object sender, EventArgs e)
        {
            CreateSource();
            ControlsStatus();
        }
        /// <summary>
        /// Creates the sources root if needed, gives the new source the next indexed folder and
        /// stores its initial properties there before the property dialog opens. If the dialog is
        /// left without OK, the folder is purged, so an abandoned creation leaves nothing behind.
        /// </summary>
        private void CreateSource()
        {
            #region preco
            // With an empty root the folder path would be just "Acquire<n>\", so creation stops
            // here with a warning.
            if (string.IsNullOrEmpty(m_sourcesfolder))
            {
                MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_InvalidSourceRef", "Sources home directory reference is not valid."), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            try
            {
                // CreateDirectory accepts an existing folder, so an existing root passes. Any
                // exception is logged and reported, and creation stops.
                Directory.CreateDirectory(m_sourcesfolder);
            }
            catch (Exception ex)
            {
                Globals.LogErrorMessage(ex.ToString());
                MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_FailedToCreateSourceDir", "Failed to create sources home directory, check sources folder availability/permissions."), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            #endregion
            int n = m_acquire.NextDirectoryIndex();
            AcqSource src = new AcqSource();
            src.Folder = m_sourcesfolder + "Acquire" + n + "\\";
            // New sources start as file import. The dialog's SetAquisitionDefaults is called only
            // after the import folders have been assigned to it.
            src.AcquistionType = AcquisitionType.AT_FILEIMPORT;
            // Stored before the dialog opens, so the dialog edits a source that already exists on
            // disk.
            if (!CreateSourceContainer(src))
            {
                MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_UnableToCreateSourceFolder", "Unable to provide source storage."), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            frmdbacScanSourceConfig dlgprops = new frmdbacScanSourceConfig(m_acquire, src, frmdbacScanSourceConfig.OperationTypes.OP_PROPERTIES);
            dlgprops.CreateNew = true;
            dlgprops.ImportFolder = m_importfolder;
            dlgprops.PostImportFolder = m_postimportfolder;
            dlgprops.SetAquisitionDefaults();
            dlgprops.ColorPermitted = m_colorpermitted;
            dlgprops.AcqSource = src;
            dlgprops.ShowDialog();
            // Anything other than OK discards the folder that was just created and stored.
            if (!dlgprops.OKClicked)
            {
                Globals.PurgeFolder(src.Folder);
            }
            dlgprops.Close();
            // Reloads from the manager so the list reflects what was actually saved, including a
            // purged folder.
            UpdateSources();
            UpdateSourcesDisplay();
        }
        /// <summary>
        /// Returns false if the folder cannot be created (the exception is logged) or if
        /// SaveProperties reports failure.
        /// </summary>
        private bool CreateSourceContainer(AcqSource acqsource)
        {
            try
            {
                Directory.CreateDirectory(acqsource.Folder);
            }
            catch (Exception ex)
            {
                Globals.LogErrorMessage(ex.ToString());
                return false;
            }
            if (!m_acquire.SaveProperties(acqsource))
                return false;
            return true;
        }
        /// <summary>
        /// Removing the source's folder is the whole deletion; the caller reloads the list
        /// afterwards.
        /// </summary>
        private void DeleteSourceContainer(AcqSource acqsource)
        {
            Globals.PurgeFolder(acqsource.Folder);
        }
        /// <summary>
        /// Order matters: columns must exist before rows are added, and ControlsStatus and the
        /// empty-selection test read the rows that UpdateSourcesDisplay just built. An empty
        /// selection here means no sources exist, so the create dialog opens immediately.
        /// </summary>
        private void frmdbacScanSourcesConfig_Shown(object sender, EventArgs e)
        {
            if (!string.IsNullOrEmpty(m_formcaption))
                this.Text = m_formcaption;
            LoadSourceListViewColumns();
            UpdateSources();
            UpdateSourcesDisplay();
            ControlsStatus();
            if (lvSources.SelectedItems.Count == 0)
            {
                CreateSource();
                ControlsStatus();
            }
        }
        /// <summary>
        /// Setting DialogResult closes the modal form; no button here carries its own DialogResult.
        /// </summary>
        private void btnClose_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
        }
        private void btnConfig_Click(object sender, EventArgs e)
        {
            ConfigureSource();
            ControlsStatus();
        }
        /// <summary>
        /// Opens the property dialog for the selected source, then reloads from the manager so the
        /// rows show what the dialog saved.
        /// </summary>
        private void ConfigureSource()
        {
            int selindex = 0;
            if (lvSources.SelectedItems.Count == 0)
            {
                MessageBox.Show("You have not selected a source.", errortitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            selindex = lvSources.SelectedItems[0].Index;
            // Guards against the rows and m_sources disagreeing in length, since the row index is
            // used directly as the list index.
            if (selindex < 0 || selindex >= m_sources.Count)
            {
                MessageBox.Show("Source display is out of date.", errortitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            AcqSource src = m_sources[selindex];
            frmdbacScanSourceConfig dlgprops = new frmdbacScanSourceConfig(m_acquire, src, frmdbacScanSourceConfig.OperationTypes.OP_PROPERTIES);
            dlgprops.ColorPermitted = m_colorpermitted;
            dlgprops.AcqSource = src;            
            dlgprops.ShowDialog();
            dlgprops.Close();
            UpdateSources();
            UpdateSourcesDisplay();            
        }
        /// <summary>
        /// Only an explicit Yes deletes; ControlsStatus then updates the buttons for the rebuilt
        /// list.
        /// </summary>
        private void btnDelete_Click(object sender, EventArgs e)
        {
            DialogResult dlgres = MessageBox.Show(MessageFactory.GetString("DbAcquire_DeleteSourceConfirm", "Are you sure you want to delete scan source?"), errortitle, MessageBoxButtons.YesNo, MessageBoxIcon.Information);
            if (dlgres == DialogResult.Yes)
            {
                DeleteSource();
                ControlsStatus();
            }
        }
        /// <summary>
        /// Checks the selection and index the same way as ConfigureSource, purges that source's
        /// folder with no further prompt, then reloads.
        /// </summary>
        private void DeleteSource()
        {
            int selindex = 0;
            if (lvSources.SelectedItems.Count == 0)
            {
                MessageBox.Show("You have not selected a source.", errortitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            selindex = lvSources.SelectedItems[0].Index;
            if (selindex < 0 || selindex >= m_sources.Count)
            {
                MessageBox.Show("Source display is out of date.", errortitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            AcqSource acqsource = m_sources[selindex];
            DeleteSourceContainer(acqsource);
            UpdateSources();
            UpdateSourcesDisplay();
        }
        /// <summary>
        /// A double-click acts like Configure, but without the ControlsStatus refresh that the
        /// button runs.
        /// </summary>
        private void lvSources_DoubleClick(object sender, EventArgs e)
        {
            ConfigureSource();
        }
        /// <summary>
        /// Three states: with no rows the selection buttons are disabled and focus goes to Create;
        /// with rows but no selection they are disabled; with a selection they are enabled and
        /// focus goes to Configure.
        /// </summary>
        private void ControlsStatus()
        {
            if (lvSources.Items.Count == 0)
            {
                btnConfig.Enabled = false;
                btnDelete.Enabled = false;
                btnCopy.Enabled = false;
                TrySelectControl(btnCreateNew);
            }
            else
            {
                if (lvSources.SelectedItems.Count == 0)
                {
                    btnConfig.Enabled = false;
                    btnDelete.Enabled = false;
                    btnCopy.Enabled = false;
                }
                else
                {
                    TrySelectControl(btnConfig);
                    btnConfig.Enabled = true;
                    btnDelete.Enabled = true;
                    btnCopy.Enabled = true;
                }
            }
        }
        /// <summary>
        /// Any exception from setting ActiveControl is swallowed, so a failed focus change never
        /// interrupts the caller.
        /// </summary>
        private void TrySelectControl(Control objctl)
        {
            try
            {
                this.ActiveControl = objctl;
            }
            catch
            {
            }
        }

        private void btnCopy_Click(object sender, EventArgs e)
        {
            CopySource();
        }
        /// <summary>
        /// The copy dialog's OKClicked is not read. The list is reloaded either way, so a new copy
        /// appears if one was saved.
        /// </summary>
        private void CopySource()
        {
            int selindex = 0;
            if (lvSources.SelectedItems.Count == 0)
            {
                MessageBox.Show("You have not selected a source.", errortitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            selindex = lvSources.SelectedItems[0].Index;
            if (selindex < 0 || selindex >= m_sources.Count)
            {
                MessageBox.Show("Source display is out of date.", errortitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            AcqSource src = m_sources[selindex];
            frmdbacScanSourceCopy dlgprops = new frmdbacScanSourceCopy(m_acquire, src);            
            dlgprops.ShowDialog();
            dlgprops.Close();           
            UpdateSources();
            UpdateSourcesDisplay();        
        }
        /// <summary>
        /// Wired to Load but empty; all setup happens in Shown.
        /// </summary>
        private void frmdbacScanSourcesConfig_Load(object sender, EventArgs e)
        {
        }
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Designer layout: the list is single-select, full-row and in Details view. HideSelection
        /// is off so the selected row stays highlighted while a button has focus. No Accept or
        /// Cancel button is set; Close sets DialogResult itself.
        /// </summary>
        private void InitializeComponent()
        {
            this.lvSources = new ListView();
            this.btnCreateNew = new Button();
            this.btnConfig = new Button();
            this.btnDelete = new Button();
            this.btnClose = new Button();
            this.btnCopy = new Button();
            this.SuspendLayout();
            // 
            // lvSources
            // 
            this.lvSources.Dock = DockStyle.Top;
            this.lvSources.FullRowSelect = true;
            this.lvSources.HeaderStyle = ColumnHeaderStyle.Nonclickable;
            this.lvSources.HideSelection = false;
            this.lvSources.Location = new Point(0, 0);
            this.lvSources.MultiSelect = false;
            this.lvSources.Name = "lvSources";
            this.lvSources.Size = new Size(557, 155);
            this.lvSources.TabIndex = 0;
            this.lvSources.UseCompatibleStateImageBehavior = false;
            this.lvSources.View = View.Details;
            this.lvSources.DoubleClick += new EventHandler(this.lvSources_DoubleClick);
            // 
            // btnCreateNew
            // 
            this.btnCreateNew.Location = new Point(0, 171);
            this.btnCreateNew.Name = "btnCreateNew";
            this.btnCreateNew.Size = new Size(75, 23);
            this.btnCreateNew.TabIndex = 1;
            this.btnCreateNew.Text = "Create";
            this.btnCreateNew.UseVisualStyleBackColor = true;
            this.btnCreateNew.Click += new EventHandler(this.btnCreateNew_Click);
            // 
            // btnConfig
            // 
            this.btnConfig.Location = new Point(162, 171);
            this.btnConfig.Name = "btnConfig";
            this.btnConfig.Size = new Size(75, 23);
            this.btnConfig.TabIndex = 3;
            this.btnConfig.Text = "Configure";
            this.btnConfig.UseVisualStyleBackColor = true;
            this.btnConfig.Click += new EventHandler(this.btnConfig_Click);
            // 
            // btnDelete
            // 
            this.btnDelete.Location = new Point(243, 171);
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.Size = new Size(75, 23);
            this.btnDelete.TabIndex = 4;
            this.btnDelete.Text = "Delete";
            this.btnDelete.UseVisualStyleBackColor = true;
            this.btnDelete.Click += new EventHandler(this.btnDelete_Click);
            // 
            // btnClose
            // 
            this.btnClose.Location = new Point(482, 171);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new Size(75, 23);
            this.btnClose.TabIndex = 5;
            this.btnClose.Text = "Close";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new EventHandler(this.btnClose_Click);
            // 
            // btnCopy
            // 
            this.btnCopy.Location = new Point(81, 171);
            this.btnCopy.Name = "btnCopy";
            this.btnCopy.Size = new Size(75, 23);
            this.btnCopy.TabIndex = 2;
            this.btnCopy.Text = "Copy";
            this.btnCopy.UseVisualStyleBackColor = true;
            this.btnCopy.Click += new EventHandler(this.btnCopy_Click);
            // 
            // frmdbacScanSourcesConfig
            // 
            this.AutoScaleMode = AutoScaleMode.Inherit;
            this.ClientSize = new Size(557, 205);
            this.Controls.Add(this.btnCopy);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.btnDelete);
            this.Controls.Add(this.btnConfig);
            this.Controls.Add(this.btnCreateNew);
            this.Controls.Add(this.lvSources);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmdbacScanSourcesConfig";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Tag = "";
            this.Text = "Scan Sources";
            this.Load += new EventHandler(this.frmdbacScanSourcesConfig_Load);
            this.Shown += new EventHandler(this.frmdbacScanSourcesConfig_Shown);
            this.ResumeLayout(false);
        }
    }
}
