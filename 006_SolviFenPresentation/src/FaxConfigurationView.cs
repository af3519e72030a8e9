/*
 * Shows a small fixed-size dialog whose combo box lists five configuration file names, with the
 * first one selected. OK turns the selected position into a 1-based type number and passes it to
 * the FaxSettingBC object made in InitializeInstance. That object writes the file path into
 * _iniFile by reference, and then the dialog closes. Cancel sets the type to -1 and closes. After
 * the dialog closes, the caller reads ConfigFileType and IniFile.
 */
using System;
using System.Drawing;
using SolviFen.BusinessEntities;
using System.Windows.Forms;
using Infragistics.Win.UltraWinStatusBar;
using SolviFen.BusinessLogic;
using System.ComponentModel;
namespace SolviFen.Presentation

{
    public class FaxConfigurationView : BaseForm
    {
        /// <summary>
        /// btnOK_Click uses this, so InitializeInstance must have run before OK is clicked.
        /// </summary>
        private FaxSettingBC _faxSettingBC;
        /// <summary>
        /// Only the ref argument in btnOK_Click fills this; Cancel leaves it as it was.
        /// </summary>
        private string _iniFile = string.Empty;
        public string IniFile
        {
            get { return _iniFile; }
        }

        /// <summary>
        /// This is 0 until a button is clicked, 1 to 5 after OK, and -1 after Cancel; closing the
        /// window another way leaves it unchanged.
        /// </summary>
        public int ConfigFileType { get; set; }
        public FaxConfigurationView()
        {
            InitializeComponent();
            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);
        }

        protected override void InitializeInstance()
        {
            base.InitializeInstance();
            _faxSettingBC = new FaxSettingBC();
        }

        protected override void PopulateData()
        {
            base.PopulateData();
            GetConfigurationFileType();
        }

        /// <summary>
        /// The order of these entries sets the type numbers used by btnOK_Click, so inserting or
        /// reordering entries changes which file type is requested.
        /// </summary>
        private void GetConfigurationFileType()
        {
            cbList.Items.Add("SolviFen.ini");
            cbList.Items.Add("prn2Fax.ini");
            cbList.Items.Add("DbModem.ini");
            cbList.Items.Add("Epson.ini");
            cbList.Items.Add("DbPerms.ini");
            // Preselecting index 0 means OK gives type 1 even if the user never touches the list.
            cbList.SelectedIndex = 0;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {            
            // The type is 1-based: SolviFen.ini gives 1, DbPerms.ini gives 5.
            ConfigFileType = cbList.SelectedIndex + 1;
            _faxSettingBC.DbCSFaxGetIniFile(SolviFenConstants.hServer, ConfigFileType, ref _iniFile);
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            // -1 marks that no file was chosen; IniFile is not touched.
            ConfigFileType = -1;
            Close();
        }

        private void FaxConfigurationView_KeyUp(object sender, KeyEventArgs e)
        {
            // KeyPreview is set in InitializeComponent, so these keys reach the form even when a
            // child control has focus; Handled stops further handling of the key.
            if (e.KeyCode == Keys.F1 || e.KeyCode == Keys.F2)
            {
 SyriRia.HelpFile.GetHelp(this, "14", "", e.KeyCode.ToString());
                e.Handled = true;
            }
        }

        #region Windows Form Designer generated code

        private IContainer components = null;
        private Infragistics.Win.Misc.UltraLabel lblDescription;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cbList;
        private Infragistics.Win.Misc.UltraButton btnOK;
        private Infragistics.Win.Misc.UltraButton btnCancel;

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
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(FaxConfigurationView));
            this.lblDescription = new Infragistics.Win.Misc.UltraLabel();
            this.cbList = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.btnOK = new Infragistics.Win.Misc.UltraButton();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            ((ISupportInitialize)(this.cbList)).BeginInit();
            this.SuspendLayout();
            // 
            // lblDescription
            // 
            appearance1.TextVAlignAsString = "Middle";
            this.lblDescription.Appearance = appearance1;
            this.lblDescription.Location = new Point(12, 15);
            this.lblDescription.Name = "lblDescription";
            this.lblDescription.Size = new Size(79, 23);
            this.lblDescription.TabIndex = 0;
            this.lblDescription.Text = "Description";
            // 
            // cbList
            // 
            this.cbList.Location = new Point(97, 17);
            this.cbList.Name = "cbList";
            this.cbList.Size = new Size(185, 21);
            this.cbList.TabIndex = 1;
            // 
            // btnOK
            // 
            this.btnOK.Location = new Point(73, 52);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new Size(73, 23);
            this.btnOK.TabIndex = 2;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new Point(152, 52);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(73, 23);
            this.btnCancel.TabIndex = 2;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            // 
            // FaxConfigurationView
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(294, 89);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.cbList);
            this.Controls.Add(this.lblDescription);
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.Icon = ((Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FaxConfigurationView";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Configuration Files";
            this.KeyUp += new KeyEventHandler(this.FaxConfigurationView_KeyUp);
            ((ISupportInitialize)(this.cbList)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

    }
}
