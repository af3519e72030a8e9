namespace DbLogin.AdminConsole
{
    public partial class AddEnvironmentDialog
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
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
            this.lblEnvironmentToAdd = new Infragistics.Win.Misc.UltraLabel();
            this.uceEnvironmentToAdd = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.uosFromEnvironment = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            this.uceSelectFromEnvironment = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.uceExistingUser = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.uceEnvironmentUser = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.chkLeaveExisting = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            this.btnAdd = new Infragistics.Win.Misc.UltraButton();
            this.error = new System.Windows.Forms.ErrorProvider(this.components);
            this.uosFromUser = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            ((System.ComponentModel.ISupportInitialize)(this.uceEnvironmentToAdd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uosFromEnvironment)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceSelectFromEnvironment)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceExistingUser)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceEnvironmentUser)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.error)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uosFromUser)).BeginInit();
            this.SuspendLayout();
            // 
            // lblEnvironmentToAdd
            // 
            this.lblEnvironmentToAdd.Location = new System.Drawing.Point(14, 12);
            this.lblEnvironmentToAdd.Name = "lblEnvironmentToAdd";
            this.lblEnvironmentToAdd.Size = new System.Drawing.Size(316, 23);
            this.lblEnvironmentToAdd.TabIndex = 0;
            this.lblEnvironmentToAdd.Text = "Environment to add";
            // 
            // uceEnvironmentToAdd
            // 
            this.uceEnvironmentToAdd.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceEnvironmentToAdd.Location = new System.Drawing.Point(336, 8);
            this.uceEnvironmentToAdd.Name = "uceEnvironmentToAdd";
            this.uceEnvironmentToAdd.Size = new System.Drawing.Size(220, 21);
            this.uceEnvironmentToAdd.TabIndex = 1;
            this.uceEnvironmentToAdd.SelectionChanged += new System.EventHandler(this.uceEnvironmentToAdd_SelectionChanged);
            // 
            // uosFromEnvironment
            // 
            appearance1.TextVAlignAsString = "Middle";
            this.uosFromEnvironment.Appearance = appearance1;
            this.uosFromEnvironment.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            valueListItem1.DataValue = "ENVS";
            valueListItem1.DisplayText = "Copy applications from existing environments";
            valueListItem1.Tag = "CopyExisting";
            this.uosFromEnvironment.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1});
            this.uosFromEnvironment.ItemSpacingVertical = 15;
            this.uosFromEnvironment.Location = new System.Drawing.Point(14, 39);
            this.uosFromEnvironment.Name = "uosFromEnvironment";
            this.uosFromEnvironment.Size = new System.Drawing.Size(316, 27);
            this.uosFromEnvironment.TabIndex = 2;
            this.uosFromEnvironment.ValueChanged += new System.EventHandler(this.uosFromEnvironment_ValueChanged);
            // 
            // uceSelectFromEnvironment
            // 
            this.uceSelectFromEnvironment.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceSelectFromEnvironment.Location = new System.Drawing.Point(336, 44);
            this.uceSelectFromEnvironment.Name = "uceSelectFromEnvironment";
            this.uceSelectFromEnvironment.Size = new System.Drawing.Size(220, 21);
            this.uceSelectFromEnvironment.TabIndex = 1;
            // 
            // uceExistingUser
            // 
            appearance2.TextVAlignAsString = "Middle";
            this.uceExistingUser.Appearance = appearance2;
            this.uceExistingUser.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceExistingUser.Location = new System.Drawing.Point(336, 79);
            this.uceExistingUser.Name = "uceExistingUser";
            this.uceExistingUser.Size = new System.Drawing.Size(220, 21);
            this.uceExistingUser.TabIndex = 1;
            this.uceExistingUser.ValueChanged += new System.EventHandler(this.uceExistingUser_ValueChanged);
            // 
            // uceEnvironmentUser
            // 
            this.uceEnvironmentUser.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            this.uceEnvironmentUser.Location = new System.Drawing.Point(336, 106);
            this.uceEnvironmentUser.Name = "uceEnvironmentUser";
            this.uceEnvironmentUser.Size = new System.Drawing.Size(220, 21);
            this.uceEnvironmentUser.TabIndex = 1;
            // 
            // chkLeaveExisting
            // 
            this.chkLeaveExisting.Location = new System.Drawing.Point(13, 135);
            this.chkLeaveExisting.Name = "chkLeaveExisting";
            this.chkLeaveExisting.Size = new System.Drawing.Size(543, 20);
            this.chkLeaveExisting.TabIndex = 3;
            this.chkLeaveExisting.Text = "Leave existing users\' settings alone";
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(481, 164);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 4;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnAdd
            // 
            this.btnAdd.Location = new System.Drawing.Point(400, 164);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(75, 23);
            this.btnAdd.TabIndex = 4;
            this.btnAdd.Text = "Add";
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // error
            // 
            this.error.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
            this.error.ContainerControl = this;
            // 
            // uosFromUser
            // 
            appearance3.TextVAlignAsString = "Middle";
            this.uosFromUser.Appearance = appearance3;
            this.uosFromUser.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            valueListItem2.DataValue = "USERS";
            valueListItem2.DisplayText = "Copy applications from another user";
            valueListItem2.Tag = "CopyFromUser";
            this.uosFromUser.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem2});
            this.uosFromUser.ItemSpacingVertical = 15;
            this.uosFromUser.Location = new System.Drawing.Point(14, 72);
            this.uosFromUser.Name = "uosFromUser";
            this.uosFromUser.Size = new System.Drawing.Size(316, 33);
            this.uosFromUser.TabIndex = 2;
            this.uosFromUser.ValueChanged += new System.EventHandler(this.uosFromUser_ValueChanged);
            // 
            // AddEnvironmentDialog
            // 
            this.AcceptButton = this.btnAdd;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(579, 207);
            this.Controls.Add(this.btnAdd);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.chkLeaveExisting);
            this.Controls.Add(this.uosFromUser);
            this.Controls.Add(this.uosFromEnvironment);
            this.Controls.Add(this.uceEnvironmentUser);
            this.Controls.Add(this.uceExistingUser);
            this.Controls.Add(this.uceSelectFromEnvironment);
            this.Controls.Add(this.uceEnvironmentToAdd);
            this.Controls.Add(this.lblEnvironmentToAdd);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AddEnvironmentDialog";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Add Environment";
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.AddEnvironmentDialog_KeyUp);
            ((System.ComponentModel.ISupportInitialize)(this.uceEnvironmentToAdd)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uosFromEnvironment)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceSelectFromEnvironment)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceExistingUser)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uceEnvironmentUser)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.error)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uosFromUser)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private Infragistics.Win.Misc.UltraLabel lblEnvironmentToAdd;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceEnvironmentToAdd;
        private Infragistics.Win.UltraWinEditors.UltraOptionSet uosFromEnvironment;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceSelectFromEnvironment;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceExistingUser;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceEnvironmentUser;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkLeaveExisting;
        private Infragistics.Win.Misc.UltraButton btnCancel;
        private Infragistics.Win.Misc.UltraButton btnAdd;
        private System.Windows.Forms.ErrorProvider error;
        private Infragistics.Win.UltraWinEditors.UltraOptionSet uosFromUser;

    }
}
