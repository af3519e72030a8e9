#region

using Infragistics.Win;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.Misc;
using System.Windows.Forms;

#endregion

namespace SolviFen.Presentation
{
    public partial class PhoneBookAddView
    {
        #region Class Methods

        #region Main - Public

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">True if it will dispose the managed components.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing
                && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        #endregion

        #region InitializeComponent

        private void InitializeComponent()
        {
            Infragistics.Win.Appearance APAppearance = new Infragistics.Win.Appearance();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PhoneBookAddView));
            this.lbDataSource = new Infragistics.Win.Misc.UltraLabel();
            this.lvContactsToAdd = new Infragistics.Win.UltraWinListView.UltraListView();
            this.btnPhonebooks = new Infragistics.Win.Misc.UltraButton();
            this.btnOK = new Infragistics.Win.Misc.UltraButton();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            this.cbDataSource = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            ((System.ComponentModel.ISupportInitialize)(this.lvContactsToAdd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbDataSource)).BeginInit();
            this.SuspendLayout();
            // 
            // lbDataSource
            // 
            APAppearance.TextVAlignAsString = "Middle";
            this.lbDataSource.Appearance = APAppearance;
            this.lbDataSource.Location = new System.Drawing.Point(13, 19);
            this.lbDataSource.Name = "lbDataSource";
            this.lbDataSource.Size = new System.Drawing.Size(122, 23);
            this.lbDataSource.TabIndex = 0;
            this.lbDataSource.Text = "Data Source";
            // 
            // lvContactsToAdd
            // 
            this.lvContactsToAdd.Location = new System.Drawing.Point(12, 52);
            this.lvContactsToAdd.Name = "lvContactsToAdd";
            this.lvContactsToAdd.Size = new System.Drawing.Size(569, 181);
            this.lvContactsToAdd.TabIndex = 2;
            this.lvContactsToAdd.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.List;
            this.lvContactsToAdd.ViewSettingsList.ImageSize = new System.Drawing.Size(0, 0);
            this.lvContactsToAdd.ViewSettingsList.MultiColumn = false;
            // 
            // btnPhonebooks
            // 
            this.btnPhonebooks.Location = new System.Drawing.Point(246, 239);
            this.btnPhonebooks.Name = "btnPhonebooks";
            this.btnPhonebooks.Size = new System.Drawing.Size(91, 23);
            this.btnPhonebooks.TabIndex = 3;
            this.btnPhonebooks.Text = "Phonebooks";
            this.btnPhonebooks.Click += new System.EventHandler(this.btnPhonebooks_Click);
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(425, 239);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 4;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(506, 239);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 5;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // cbDataSource
            // 
            this.cbDataSource.DisplayMember = "";
            this.cbDataSource.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.cbDataSource.Location = new System.Drawing.Point(141, 19);
            this.cbDataSource.Name = "cbDataSource";
            this.cbDataSource.Size = new System.Drawing.Size(440, 21);
            this.cbDataSource.TabIndex = 6;
            this.cbDataSource.SelectionChanged += new System.EventHandler(this.cbDataSource_SelectionChanged);
            // 
            // PhoneBookAddView
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(594, 274);
            this.Controls.Add(this.cbDataSource);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnPhonebooks);
            this.Controls.Add(this.lvContactsToAdd);
            this.Controls.Add(this.lbDataSource);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "PhoneBookAddView";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Add Contact";
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.PhoneBookAddView_KeyUp);
            ((System.ComponentModel.ISupportInitialize)(this.lvContactsToAdd)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbDataSource)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        #endregion

        #region Class Members

        #region Instance

        private System.ComponentModel.IContainer components;

        #endregion

        #region UI Objects

        private UltraLabel lbDataSource;
        private UltraListView lvContactsToAdd;
        private UltraButton btnPhonebooks;
        private UltraButton btnOK;
        private UltraButton btnCancel;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor cbDataSource;

        #endregion

        #endregion
    }
}
