/*
 * Dialog that clones an existing acquisition source under a new name. It receives the acquisition
 * manager and the source to clone. When first shown it displays that source's name read-only and
 * proposes a numbered default name. OK trims and checks the new name, and a rejected name keeps
 * the dialog open. Otherwise SaveSource copies the source object, gives it a freshly indexed
 * folder, copies the original folder's contents there and writes the copy's ScanSource.xml. The
 * dialog then closes with a Cancel result whether or not saving succeeded, so callers learn the
 * outcome only by reloading.
 */
using ZALBEREN.Globalization;
using DbAcqCommon;
using static DbAcqCommon.Types;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Text;
using System.Windows.Forms;

using System.Xml.Serialization;

using DbImageViewer;
using DbAcquire;
using DbTWAIN;

namespace DbAcquire
{
    internal class frmdbacScanSourceCopy : Form
    {      
        private TextBox txtSourceNameFrom;
        private Button btnOK;
        private Button btnCancel;
        private Label lblSourceNameFrom;
        private TextBox txtName;
        private Label lblName;
        private ErrorProvider errorProvider1;
        private IContainer components = null;
        private AcqSource m_acqsource = null;             
        private DbImageAcquire m_acquire = null;          
        /// <summary>
        /// Set to true as soon as OK is pressed, before validation, so it stays true even when the
        /// name is rejected or the save fails.
        /// </summary>
        public bool OKClicked
        {
            get { return m_okclicked; }
            set { m_okclicked = value; }
        }
        private bool m_okclicked = false;                       
        private string errortitle = MessageFactory.GetString("DbAcquire_Title", "DbAcquire");
        /// <summary>
        /// The source box is made read-only so the name of the source being copied is shown but
        /// cannot be edited.
        /// </summary>
        public frmdbacScanSourceCopy(DbImageAcquire acquire, AcqSource acqsource)
        {
            InitializeComponent();
            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);
            m_acqsource = acqsource;
            m_acquire = acquire;               
            txtSourceNameFrom.ReadOnly = true;
        }
        /// <summary>
        /// A failed validation returns without setting DialogResult, so the modal dialog stays open
        /// for another try. Once SaveSource has run, the dialog always closes.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            m_okclicked = true;
            if (!ValidateSourceName()) return;
            SaveSource();
            this.DialogResult = DialogResult.Cancel;
        }
        private void SelectControl(Control ctl)
        {
            try
            {
                this.ActiveControl = ctl;
            }
            catch
            {
            }                   
        }
        /// <summary>
        /// Trims only space characters and writes the trimmed text back into the box. It rejects
        /// empty text and any name for which FindAcquisitionSource returns an object, marking the
        /// box with an error icon and moving focus to it.
        /// </summary>
        private bool ValidateSourceName()
        {
            txtName.Text = txtName.Text.Trim(' ');
            if (string.IsNullOrEmpty(txtName.Text))
            {
                errorProvider1.SetError(txtName, MessageFactory.GetString("DbAcquire_Err_InvalidSource", "You must enter a valid source name.")); SelectControl(txtName);
                return false;
            }
            if (m_acquire.FindAcquisitionSource(txtName.Text) != null)
            {
                errorProvider1.SetError(txtName, MessageFactory.GetString("DbAcquire_Err_SourceExists", "Source already exists with this name.")); SelectControl(txtName);
                return false;
            }
            return true;
        }
        private void SaveSource()
        {
            string strerror = "";
            // The copy gets its own folder and name, and every other setting comes from Copy on
            // the original. For example, a next directory index of 5 gives GetSourcesFolder() +
            // "Acquire5\".
            AcqSource acqsource = m_acqsource.Copy();
            int d = m_acquire.NextDirectoryIndex();
            acqsource.Folder = m_acquire.GetSourcesFolder() + "Acquire" + d + "\\";
            acqsource.Name = txtName.Text;

            if (!Globals.CopyFolder(m_acqsource.Folder, acqsource.Folder))
            {
                MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_UnableToCreateSourceFolder", "Unable to provide source storage."), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            // Written after the folder copy so the stored XML carries the new name and folder. If
            // writing fails, the new folder is purged so no half-built source remains.
            if (!acqsource.SaveXML(acqsource.Folder + "ScanSource.xml", ref strerror))
            {
                MessageBox.Show(strerror, errortitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                Globals.PurgeFolder(acqsource.Folder);
                return;
            }                              
        }
        private void frmdbacScanSourceCopy_Shown(object sender, EventArgs e)
        {
            txtSourceNameFrom.Text = m_acqsource.Name;
            ApplyDefaultName();
            SelectControl(txtName);
        }
        /// <summary>
        /// Strips a trailing numeric suffix in parentheses and appends the next count. For
        /// "Scanner(2)", '(' is at 7 and ')' is at 9, the last character, and "2" parses, so the
        /// base is "Scanner". If GetAcquisitionSourceOccurences returns 3, the proposal is
        /// "Scanner(4)". "Scanner(x)" and "A(1)B" keep the whole name as the base. An empty source
        /// name leaves the box unchanged.
        /// </summary>
        private void ApplyDefaultName()
        {
            string acqname = m_acqsource.Name;
            string basename = "";
            string defaultname = "";
            if (string.IsNullOrEmpty(acqname)) return;
            int i0 = acqname.LastIndexOf('(');
            int i1 = acqname.LastIndexOf(')');
            if (i0 >= 0 && i1 >= 0 && i0 < i1 && i1 == acqname.Length - 1)
            {
                string stri = acqname.Substring(i0 + 1, i1 - i0 - 1);
                int ix = 0;
                if (int.TryParse(stri, out ix))
                    basename = acqname.Substring(0, i0);
                else
                    basename = acqname;
            }
            else
                basename = acqname;
            int n = m_acquire.GetAcquisitionSourceOccurences(basename);
            defaultname = basename + "(" + (n + 1) + ")";            
            txtName.Text = defaultname;                                  
        }
        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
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
        /// Designer layout: OK is the AcceptButton and Cancel the CancelButton, so Enter and Esc
        /// trigger them. The Shown handler that fills both name boxes is attached here.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            this.txtSourceNameFrom = new TextBox();
            this.btnOK = new Button();
            this.btnCancel = new Button();
            this.lblSourceNameFrom = new Label();
            this.txtName = new TextBox();
            this.lblName = new Label();
            this.errorProvider1 = new ErrorProvider(this.components);
            ((ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.SuspendLayout();
            // 
            // txtSourceNameFrom
            // 
            this.txtSourceNameFrom.Location = new Point(206, 28);
            this.txtSourceNameFrom.Name = "txtSourceNameFrom";
            this.txtSourceNameFrom.Size = new Size(248, 20);
            this.txtSourceNameFrom.TabIndex = 2;
            // 
            // btnOK
            // 
            this.btnOK.Location = new Point(174, 128);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new Size(75, 23);
            this.btnOK.TabIndex = 0;
            this.btnOK.Text = "OK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point(264, 128);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(75, 23);
            this.btnCancel.TabIndex = 1;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            // 
            // lblSourceNameFrom
            // 
            this.lblSourceNameFrom.AutoSize = true;
            this.lblSourceNameFrom.Location = new Point(12, 31);
            this.lblSourceNameFrom.Name = "lblSourceNameFrom";
            this.lblSourceNameFrom.Size = new Size(64, 13);
            this.lblSourceNameFrom.TabIndex = 3;
            this.lblSourceNameFrom.Text = "Source from";
            // 
            // txtName
            // 
            this.txtName.Location = new Point(206, 66);
            this.txtName.Name = "txtName";
            this.txtName.Size = new Size(248, 20);
            this.txtName.TabIndex = 3;
            // 
            // lblName
            // 
            this.lblName.AutoSize = true;
            this.lblName.Location = new Point(12, 69);
            this.lblName.Name = "lblName";
            this.lblName.Size = new Size(97, 13);
            this.lblName.TabIndex = 5;
            this.lblName.Text = "New Source Name";
            // 
            // errorProvider1
            // 
            this.errorProvider1.BlinkStyle = ErrorBlinkStyle.NeverBlink;
            this.errorProvider1.ContainerControl = this;
            // 
            // frmdbacScanSourceCopy
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleMode = AutoScaleMode.Inherit;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(479, 163);
            this.Controls.Add(this.lblName);
            this.Controls.Add(this.txtName);
            this.Controls.Add(this.lblSourceNameFrom);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.txtSourceNameFrom);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmdbacScanSourceCopy";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Copy Scan Source";
            this.Shown += new EventHandler(this.frmdbacScanSourceCopy_Shown);
            ((ISupportInitialize)(this.errorProvider1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
