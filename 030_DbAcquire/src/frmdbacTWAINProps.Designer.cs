namespace DbAcquire
{
    partial class frmdbacTWAINProps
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
            this.cbColorMode = new System.Windows.Forms.ComboBox();
            this.chkShowUI = new System.Windows.Forms.CheckBox();
            this.btnDefaults = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.gbFrontPageDelete = new System.Windows.Forms.GroupBox();
            this.lblFrontDeleteThreshold = new System.Windows.Forms.Label();
            this.lblFrontBytes = new System.Windows.Forms.Label();
            this.txtFrontDeleteThreshold = new System.Windows.Forms.MaskedTextBox();
            this.chkFrontDeleteEnabled = new System.Windows.Forms.CheckBox();
            this.gbBackPageDelete = new System.Windows.Forms.GroupBox();
            this.lblBackDeleteThreshold = new System.Windows.Forms.Label();
            this.lblBackBytes = new System.Windows.Forms.Label();
            this.txtBackDeleteThreshold = new System.Windows.Forms.MaskedTextBox();
            this.chkBackDeleteEnabled = new System.Windows.Forms.CheckBox();
            this.gbGeneral = new System.Windows.Forms.GroupBox();
            this.lblPageSize = new System.Windows.Forms.Label();
            this.cbPageSize = new System.Windows.Forms.ComboBox();
            this.lblResolution = new System.Windows.Forms.Label();
            this.cbResolution = new System.Windows.Forms.ComboBox();
            this.lblSource = new System.Windows.Forms.Label();
            this.cbSource = new System.Windows.Forms.ComboBox();
            this.gpColorMode = new System.Windows.Forms.GroupBox();
            this.gbFrontPageDelete.SuspendLayout();
            this.gbBackPageDelete.SuspendLayout();
            this.gbGeneral.SuspendLayout();
            this.gpColorMode.SuspendLayout();
            this.SuspendLayout();
            // 
            // cbColorMode
            // 
            this.cbColorMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbColorMode.FormattingEnabled = true;
            this.cbColorMode.Location = new System.Drawing.Point(12, 19);
            this.cbColorMode.Name = "cbColorMode";
            this.cbColorMode.Size = new System.Drawing.Size(226, 21);
            this.cbColorMode.TabIndex = 10;
            // 
            // chkShowUI
            // 
            this.chkShowUI.AutoSize = true;
            this.chkShowUI.Location = new System.Drawing.Point(415, 199);
            this.chkShowUI.Name = "chkShowUI";
            this.chkShowUI.Size = new System.Drawing.Size(123, 17);
            this.chkShowUI.TabIndex = 21;
            this.chkShowUI.Text = "Show User Interface";
            this.chkShowUI.UseVisualStyleBackColor = true;
            // 
            // btnDefaults
            // 
            this.btnDefaults.Location = new System.Drawing.Point(19, 243);
            this.btnDefaults.Name = "btnDefaults";
            this.btnDefaults.Size = new System.Drawing.Size(100, 23);
            this.btnDefaults.TabIndex = 24;
            this.btnDefaults.Text = "TWAIN Defaults";
            this.btnDefaults.UseVisualStyleBackColor = true;
            this.btnDefaults.Click += new System.EventHandler(this.btnDefaults_Click);
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(615, 243);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 22;
            this.btnOK.Text = "OK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(696, 243);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 23;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // gbFrontPageDelete
            // 
            this.gbFrontPageDelete.Controls.Add(this.lblFrontDeleteThreshold);
            this.gbFrontPageDelete.Controls.Add(this.lblFrontBytes);
            this.gbFrontPageDelete.Controls.Add(this.txtFrontDeleteThreshold);
            this.gbFrontPageDelete.Controls.Add(this.chkFrontDeleteEnabled);
            this.gbFrontPageDelete.Location = new System.Drawing.Point(403, 77);
            this.gbFrontPageDelete.Name = "gbFrontPageDelete";
            this.gbFrontPageDelete.Size = new System.Drawing.Size(368, 48);
            this.gbFrontPageDelete.TabIndex = 11;
            this.gbFrontPageDelete.TabStop = false;
            this.gbFrontPageDelete.Text = "Front Delete Blank Page Threshold";
            // 
            // lblFrontDeleteThreshold
            // 
            this.lblFrontDeleteThreshold.AutoSize = true;
            this.lblFrontDeleteThreshold.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.lblFrontDeleteThreshold.Location = new System.Drawing.Point(186, 22);
            this.lblFrontDeleteThreshold.Name = "lblFrontDeleteThreshold";
            this.lblFrontDeleteThreshold.Size = new System.Drawing.Size(27, 13);
            this.lblFrontDeleteThreshold.TabIndex = 14;
            this.lblFrontDeleteThreshold.Text = "Size";
            // 
            // lblFrontBytes
            // 
            this.lblFrontBytes.AutoSize = true;
            this.lblFrontBytes.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.lblFrontBytes.Location = new System.Drawing.Point(291, 22);
            this.lblFrontBytes.Name = "lblFrontBytes";
            this.lblFrontBytes.Size = new System.Drawing.Size(33, 13);
            this.lblFrontBytes.TabIndex = 15;
            this.lblFrontBytes.Text = "Bytes";
            // 
            // txtFrontDeleteThreshold
            // 
            this.txtFrontDeleteThreshold.Location = new System.Drawing.Point(247, 20);
            this.txtFrontDeleteThreshold.Mask = "00000";
            this.txtFrontDeleteThreshold.Name = "txtFrontDeleteThreshold";
            this.txtFrontDeleteThreshold.Size = new System.Drawing.Size(38, 20);
            this.txtFrontDeleteThreshold.TabIndex = 13;
            this.txtFrontDeleteThreshold.ValidatingType = typeof(int);
            // 
            // chkFrontDeleteEnabled
            // 
            this.chkFrontDeleteEnabled.AutoSize = true;
            this.chkFrontDeleteEnabled.Location = new System.Drawing.Point(11, 21);
            this.chkFrontDeleteEnabled.Name = "chkFrontDeleteEnabled";
            this.chkFrontDeleteEnabled.Size = new System.Drawing.Size(15, 14);
            this.chkFrontDeleteEnabled.TabIndex = 12;
            this.chkFrontDeleteEnabled.UseVisualStyleBackColor = true;
            this.chkFrontDeleteEnabled.CheckedChanged += new System.EventHandler(this.chkFrontDeleteEnabled_CheckedChanged);
            // 
            // gbBackPageDelete
            // 
            this.gbBackPageDelete.Controls.Add(this.lblBackDeleteThreshold);
            this.gbBackPageDelete.Controls.Add(this.lblBackBytes);
            this.gbBackPageDelete.Controls.Add(this.txtBackDeleteThreshold);
            this.gbBackPageDelete.Controls.Add(this.chkBackDeleteEnabled);
            this.gbBackPageDelete.Location = new System.Drawing.Point(403, 131);
            this.gbBackPageDelete.Name = "gbBackPageDelete";
            this.gbBackPageDelete.Size = new System.Drawing.Size(368, 48);
            this.gbBackPageDelete.TabIndex = 16;
            this.gbBackPageDelete.TabStop = false;
            this.gbBackPageDelete.Text = "Back Delete Blank Page Threshold";
            // 
            // lblBackDeleteThreshold
            // 
            this.lblBackDeleteThreshold.AutoSize = true;
            this.lblBackDeleteThreshold.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.lblBackDeleteThreshold.Location = new System.Drawing.Point(186, 21);
            this.lblBackDeleteThreshold.Name = "lblBackDeleteThreshold";
            this.lblBackDeleteThreshold.Size = new System.Drawing.Size(27, 13);
            this.lblBackDeleteThreshold.TabIndex = 19;
            this.lblBackDeleteThreshold.Text = "Size";
            // 
            // lblBackBytes
            // 
            this.lblBackBytes.AutoSize = true;
            this.lblBackBytes.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.lblBackBytes.Location = new System.Drawing.Point(291, 21);
            this.lblBackBytes.Name = "lblBackBytes";
            this.lblBackBytes.Size = new System.Drawing.Size(33, 13);
            this.lblBackBytes.TabIndex = 20;
            this.lblBackBytes.Text = "Bytes";
            // 
            // txtBackDeleteThreshold
            // 
            this.txtBackDeleteThreshold.Location = new System.Drawing.Point(247, 18);
            this.txtBackDeleteThreshold.Mask = "00000";
            this.txtBackDeleteThreshold.Name = "txtBackDeleteThreshold";
            this.txtBackDeleteThreshold.Size = new System.Drawing.Size(38, 20);
            this.txtBackDeleteThreshold.TabIndex = 18;
            this.txtBackDeleteThreshold.ValidatingType = typeof(int);
            // 
            // chkBackDeleteEnabled
            // 
            this.chkBackDeleteEnabled.AutoSize = true;
            this.chkBackDeleteEnabled.Location = new System.Drawing.Point(11, 21);
            this.chkBackDeleteEnabled.Name = "chkBackDeleteEnabled";
            this.chkBackDeleteEnabled.Size = new System.Drawing.Size(15, 14);
            this.chkBackDeleteEnabled.TabIndex = 17;
            this.chkBackDeleteEnabled.UseVisualStyleBackColor = true;
            this.chkBackDeleteEnabled.CheckedChanged += new System.EventHandler(this.chkBackDeleteEnabled_CheckedChanged);
            // 
            // gbGeneral
            // 
            this.gbGeneral.Controls.Add(this.lblPageSize);
            this.gbGeneral.Controls.Add(this.cbPageSize);
            this.gbGeneral.Controls.Add(this.lblResolution);
            this.gbGeneral.Controls.Add(this.cbResolution);
            this.gbGeneral.Controls.Add(this.lblSource);
            this.gbGeneral.Controls.Add(this.cbSource);
            this.gbGeneral.Location = new System.Drawing.Point(19, 12);
            this.gbGeneral.Name = "gbGeneral";
            this.gbGeneral.Size = new System.Drawing.Size(378, 167);
            this.gbGeneral.TabIndex = 2;
            this.gbGeneral.TabStop = false;
            this.gbGeneral.Text = "General";
            // 
            // lblPageSize
            // 
            this.lblPageSize.AutoSize = true;
            this.lblPageSize.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.lblPageSize.Location = new System.Drawing.Point(6, 86);
            this.lblPageSize.Name = "lblPageSize";
            this.lblPageSize.Size = new System.Drawing.Size(55, 13);
            this.lblPageSize.TabIndex = 7;
            this.lblPageSize.Text = "Page Size";
            // 
            // cbPageSize
            // 
            this.cbPageSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPageSize.FormattingEnabled = true;
            this.cbPageSize.Location = new System.Drawing.Point(162, 81);
            this.cbPageSize.MaxDropDownItems = 10;
            this.cbPageSize.Name = "cbPageSize";
            this.cbPageSize.Size = new System.Drawing.Size(193, 21);
            this.cbPageSize.TabIndex = 8;
            // 
            // lblResolution
            // 
            this.lblResolution.AutoSize = true;
            this.lblResolution.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.lblResolution.Location = new System.Drawing.Point(6, 57);
            this.lblResolution.Name = "lblResolution";
            this.lblResolution.Size = new System.Drawing.Size(84, 13);
            this.lblResolution.TabIndex = 5;
            this.lblResolution.Text = "Resolution (DPI)";
            // 
            // cbResolution
            // 
            this.cbResolution.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbResolution.FormattingEnabled = true;
            this.cbResolution.Location = new System.Drawing.Point(162, 54);
            this.cbResolution.Name = "cbResolution";
            this.cbResolution.Size = new System.Drawing.Size(193, 21);
            this.cbResolution.TabIndex = 6;
            // 
            // lblSource
            // 
            this.lblSource.AutoSize = true;
            this.lblSource.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.lblSource.Location = new System.Drawing.Point(6, 30);
            this.lblSource.Name = "lblSource";
            this.lblSource.Size = new System.Drawing.Size(41, 13);
            this.lblSource.TabIndex = 3;
            this.lblSource.Text = "Source";
            // 
            // cbSource
            // 
            this.cbSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbSource.FormattingEnabled = true;
            this.cbSource.Location = new System.Drawing.Point(162, 27);
            this.cbSource.Name = "cbSource";
            this.cbSource.Size = new System.Drawing.Size(193, 21);
            this.cbSource.TabIndex = 4;
            // 
            // gpColorMode
            // 
            this.gpColorMode.Controls.Add(this.cbColorMode);
            this.gpColorMode.Location = new System.Drawing.Point(403, 12);
            this.gpColorMode.Name = "gpColorMode";
            this.gpColorMode.Size = new System.Drawing.Size(368, 59);
            this.gpColorMode.TabIndex = 9;
            this.gpColorMode.TabStop = false;
            this.gpColorMode.Text = "Color Mode";
            // 
            // frmdbacTWAINProps
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(792, 278);
            this.Controls.Add(this.gpColorMode);
            this.Controls.Add(this.gbGeneral);
            this.Controls.Add(this.gbBackPageDelete);
            this.Controls.Add(this.gbFrontPageDelete);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnDefaults);
            this.Controls.Add(this.chkShowUI);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmdbacTWAINProps";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Device Properties";
            this.Shown += new System.EventHandler(this.frmdbacTWAINProps_Shown);
            this.gbFrontPageDelete.ResumeLayout(false);
            this.gbFrontPageDelete.PerformLayout();
            this.gbBackPageDelete.ResumeLayout(false);
            this.gbBackPageDelete.PerformLayout();
            this.gbGeneral.ResumeLayout(false);
            this.gbGeneral.PerformLayout();
            this.gpColorMode.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.ComboBox cbColorMode;
        private System.Windows.Forms.CheckBox chkShowUI;
        private System.Windows.Forms.Button btnDefaults;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.GroupBox gbFrontPageDelete;
        private System.Windows.Forms.CheckBox chkFrontDeleteEnabled;
        private System.Windows.Forms.MaskedTextBox txtFrontDeleteThreshold;
        private System.Windows.Forms.Label lblFrontBytes;
        private System.Windows.Forms.GroupBox gbBackPageDelete;
        private System.Windows.Forms.Label lblBackBytes;
        private System.Windows.Forms.MaskedTextBox txtBackDeleteThreshold;
        private System.Windows.Forms.CheckBox chkBackDeleteEnabled;
        private System.Windows.Forms.GroupBox gbGeneral;
        private System.Windows.Forms.Label lblPageSize;
        private System.Windows.Forms.ComboBox cbPageSize;
        private System.Windows.Forms.Label lblResolution;
        private System.Windows.Forms.ComboBox cbResolution;
        private System.Windows.Forms.Label lblSource;
        private System.Windows.Forms.ComboBox cbSource;
        private System.Windows.Forms.GroupBox gpColorMode;
        private System.Windows.Forms.Label lblBackDeleteThreshold;
        private System.Windows.Forms.Label lblFrontDeleteThreshold;
    }
}
