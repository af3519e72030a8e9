namespace DbAcquire
{
    partial class frmdbacKfxFileImportProps
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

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

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.gpColorMode = new System.Windows.Forms.GroupBox();
            this.cbColorMode = new System.Windows.Forms.ComboBox();
            this.gbFrontPageDelete = new System.Windows.Forms.GroupBox();
            this.lblFrontDeleteThreshold = new System.Windows.Forms.Label();
            this.lblFrontBytes = new System.Windows.Forms.Label();
            this.txtFrontDeleteThreshold = new System.Windows.Forms.MaskedTextBox();
            this.chkFrontDeleteEnabled = new System.Windows.Forms.CheckBox();
            this.gpRotation = new System.Windows.Forms.GroupBox();
            this.opt270 = new System.Windows.Forms.RadioButton();
            this.opt180 = new System.Windows.Forms.RadioButton();
            this.opt90 = new System.Windows.Forms.RadioButton();
            this.opt0 = new System.Windows.Forms.RadioButton();
            this.gpColorMode.SuspendLayout();
            this.gbFrontPageDelete.SuspendLayout();
            this.gpRotation.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(205, 198);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 14;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(122, 198);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 13;
            this.btnOK.Text = "OK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // gpColorMode
            // 
            this.gpColorMode.Controls.Add(this.cbColorMode);
            this.gpColorMode.Location = new System.Drawing.Point(12, 12);
            this.gpColorMode.Name = "gpColorMode";
            this.gpColorMode.Size = new System.Drawing.Size(368, 59);
            this.gpColorMode.TabIndex = 1;
            this.gpColorMode.TabStop = false;
            this.gpColorMode.Text = "Color Mode";
            // 
            // cbColorMode
            // 
            this.cbColorMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbColorMode.FormattingEnabled = true;
            this.cbColorMode.Location = new System.Drawing.Point(21, 19);
            this.cbColorMode.Name = "cbColorMode";
            this.cbColorMode.Size = new System.Drawing.Size(221, 21);
            this.cbColorMode.TabIndex = 2;
            this.cbColorMode.SelectedIndexChanged += new System.EventHandler(this.cbColorMode_SelectedIndexChanged);
            // 
            // gbFrontPageDelete
            // 
            this.gbFrontPageDelete.Controls.Add(this.lblFrontDeleteThreshold);
            this.gbFrontPageDelete.Controls.Add(this.lblFrontBytes);
            this.gbFrontPageDelete.Controls.Add(this.txtFrontDeleteThreshold);
            this.gbFrontPageDelete.Controls.Add(this.chkFrontDeleteEnabled);
            this.gbFrontPageDelete.Location = new System.Drawing.Point(12, 77);
            this.gbFrontPageDelete.Name = "gbFrontPageDelete";
            this.gbFrontPageDelete.Size = new System.Drawing.Size(368, 48);
            this.gbFrontPageDelete.TabIndex = 3;
            this.gbFrontPageDelete.TabStop = false;
            this.gbFrontPageDelete.Text = "Front Delete Blank Page Threshold";
            // 
            // lblFrontDeleteThreshold
            // 
            this.lblFrontDeleteThreshold.AutoSize = true;
            this.lblFrontDeleteThreshold.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.lblFrontDeleteThreshold.Location = new System.Drawing.Point(181, 21);
            this.lblFrontDeleteThreshold.Name = "lblFrontDeleteThreshold";
            this.lblFrontDeleteThreshold.Size = new System.Drawing.Size(27, 13);
            this.lblFrontDeleteThreshold.TabIndex = 6;
            this.lblFrontDeleteThreshold.Text = "Size";
            // 
            // lblFrontBytes
            // 
            this.lblFrontBytes.AutoSize = true;
            this.lblFrontBytes.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.lblFrontBytes.Location = new System.Drawing.Point(293, 21);
            this.lblFrontBytes.Name = "lblFrontBytes";
            this.lblFrontBytes.Size = new System.Drawing.Size(33, 13);
            this.lblFrontBytes.TabIndex = 7;
            this.lblFrontBytes.Text = "Bytes";
            // 
            // txtFrontDeleteThreshold
            // 
            this.txtFrontDeleteThreshold.Location = new System.Drawing.Point(249, 18);
            this.txtFrontDeleteThreshold.Mask = "00000";
            this.txtFrontDeleteThreshold.Name = "txtFrontDeleteThreshold";
            this.txtFrontDeleteThreshold.Size = new System.Drawing.Size(38, 20);
            this.txtFrontDeleteThreshold.TabIndex = 5;
            this.txtFrontDeleteThreshold.ValidatingType = typeof(int);
            // 
            // chkFrontDeleteEnabled
            // 
            this.chkFrontDeleteEnabled.AutoSize = true;
            this.chkFrontDeleteEnabled.Location = new System.Drawing.Point(21, 21);
            this.chkFrontDeleteEnabled.Name = "chkFrontDeleteEnabled";
            this.chkFrontDeleteEnabled.Size = new System.Drawing.Size(15, 14);
            this.chkFrontDeleteEnabled.TabIndex = 4;
            this.chkFrontDeleteEnabled.UseVisualStyleBackColor = true;
            this.chkFrontDeleteEnabled.CheckedChanged += new System.EventHandler(this.chkFrontDeleteEnabled_CheckedChanged);
            // 
            // gpRotation
            // 
            this.gpRotation.Controls.Add(this.opt270);
            this.gpRotation.Controls.Add(this.opt180);
            this.gpRotation.Controls.Add(this.opt90);
            this.gpRotation.Controls.Add(this.opt0);
            this.gpRotation.Location = new System.Drawing.Point(12, 131);
            this.gpRotation.Name = "gpRotation";
            this.gpRotation.Size = new System.Drawing.Size(368, 47);
            this.gpRotation.TabIndex = 8;
            this.gpRotation.TabStop = false;
            this.gpRotation.Text = "Rotation";
            // 
            // opt270
            // 
            this.opt270.AutoSize = true;
            this.opt270.Location = new System.Drawing.Point(271, 19);
            this.opt270.Name = "opt270";
            this.opt270.Size = new System.Drawing.Size(43, 17);
            this.opt270.TabIndex = 12;
            this.opt270.TabStop = true;
            this.opt270.Text = "270";
            this.opt270.UseVisualStyleBackColor = true;
            // 
            // opt180
            // 
            this.opt180.AutoSize = true;
            this.opt180.Location = new System.Drawing.Point(184, 19);
            this.opt180.Name = "opt180";
            this.opt180.Size = new System.Drawing.Size(43, 17);
            this.opt180.TabIndex = 11;
            this.opt180.TabStop = true;
            this.opt180.Text = "180";
            this.opt180.UseVisualStyleBackColor = true;
            // 
            // opt90
            // 
            this.opt90.AutoSize = true;
            this.opt90.Location = new System.Drawing.Point(99, 19);
            this.opt90.Name = "opt90";
            this.opt90.Size = new System.Drawing.Size(37, 17);
            this.opt90.TabIndex = 10;
            this.opt90.TabStop = true;
            this.opt90.Text = "90";
            this.opt90.UseVisualStyleBackColor = true;
            // 
            // opt0
            // 
            this.opt0.AutoSize = true;
            this.opt0.Location = new System.Drawing.Point(21, 19);
            this.opt0.Name = "opt0";
            this.opt0.Size = new System.Drawing.Size(31, 17);
            this.opt0.TabIndex = 9;
            this.opt0.TabStop = true;
            this.opt0.Text = "0";
            this.opt0.UseVisualStyleBackColor = true;
            // 
            // frmdbacKfxFileImportProps
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(393, 233);
            this.Controls.Add(this.gpRotation);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.gpColorMode);
            this.Controls.Add(this.gbFrontPageDelete);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmdbacKfxFileImportProps";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "File Import Properties";
            this.Load += new System.EventHandler(this.frmKfxFileImport_Load);
            this.Shown += new System.EventHandler(this.frmdbacKfxFileImportProps_Shown);
            this.gpColorMode.ResumeLayout(false);
            this.gbFrontPageDelete.ResumeLayout(false);
            this.gbFrontPageDelete.PerformLayout();
            this.gpRotation.ResumeLayout(false);
            this.gpRotation.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.GroupBox gpColorMode;
        private System.Windows.Forms.ComboBox cbColorMode;
        private System.Windows.Forms.GroupBox gbFrontPageDelete;
        private System.Windows.Forms.Label lblFrontDeleteThreshold;
        private System.Windows.Forms.Label lblFrontBytes;
        private System.Windows.Forms.MaskedTextBox txtFrontDeleteThreshold;
        private System.Windows.Forms.CheckBox chkFrontDeleteEnabled;
        private System.Windows.Forms.GroupBox gpRotation;
        private System.Windows.Forms.RadioButton opt270;
        private System.Windows.Forms.RadioButton opt180;
        private System.Windows.Forms.RadioButton opt90;
        private System.Windows.Forms.RadioButton opt0;
    }
}
