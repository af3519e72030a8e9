namespace DbLogin.AdminConsole
{
    partial class EditGroupUsers
    {
        private System.ComponentModel.IContainer components = null;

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
            this.lblUsers = new Infragistics.Win.Misc.UltraLabel();
            this.lblMembers = new Infragistics.Win.Misc.UltraLabel();
            this.lvUsers = new Infragistics.Win.UltraWinListView.UltraListView();
            this.lvMembers = new Infragistics.Win.UltraWinListView.UltraListView();
            this.btnAdd = new Infragistics.Win.Misc.UltraButton();
            this.btnRemove = new Infragistics.Win.Misc.UltraButton();
            this.btnOK = new Infragistics.Win.Misc.UltraButton();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            ((System.ComponentModel.ISupportInitialize)(this.lvUsers)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.lvMembers)).BeginInit();
            this.SuspendLayout();
            // 
            // lblUsers
            // 
            this.lblUsers.Location = new System.Drawing.Point(12, 9);
            this.lblUsers.Name = "lblUsers";
            this.lblUsers.Size = new System.Drawing.Size(200, 18);
            this.lblUsers.TabIndex = 0;
            this.lblUsers.Text = "Users";
            // 
            // lblMembers
            // 
            this.lblMembers.Location = new System.Drawing.Point(305, 9);
            this.lblMembers.Name = "lblMembers";
            this.lblMembers.Size = new System.Drawing.Size(200, 18);
            this.lblMembers.TabIndex = 1;
            this.lblMembers.Text = "Members";
            // 
            // lvUsers
            // 
            this.lvUsers.ItemSettings.HideSelection = false;
            this.lvUsers.ItemSettings.SelectionType = Infragistics.Win.UltraWinListView.SelectionType.Extended;
            this.lvUsers.Location = new System.Drawing.Point(12, 30);
            this.lvUsers.Name = "lvUsers";
            this.lvUsers.Size = new System.Drawing.Size(200, 300);
            this.lvUsers.TabIndex = 2;
            this.lvUsers.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.List;
            this.lvUsers.ViewSettingsList.ImageSize = new System.Drawing.Size(0, 0);
            this.lvUsers.ViewSettingsList.MultiColumn = false;
            this.lvUsers.ItemDoubleClick += new Infragistics.Win.UltraWinListView.ItemDoubleClickEventHandler(this.lvUsers_ItemDoubleClick);
            // 
            // lvMembers
            // 
            this.lvMembers.ItemSettings.HideSelection = false;
            this.lvMembers.ItemSettings.SelectionType = Infragistics.Win.UltraWinListView.SelectionType.Extended;
            this.lvMembers.Location = new System.Drawing.Point(305, 30);
            this.lvMembers.Name = "lvMembers";
            this.lvMembers.Size = new System.Drawing.Size(200, 300);
            this.lvMembers.TabIndex = 5;
            this.lvMembers.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.List;
            this.lvMembers.ViewSettingsList.ImageSize = new System.Drawing.Size(0, 0);
            this.lvMembers.ViewSettingsList.MultiColumn = false;
            this.lvMembers.ItemDoubleClick += new Infragistics.Win.UltraWinListView.ItemDoubleClickEventHandler(this.lvMembers_ItemDoubleClick);
            // 
            // btnAdd
            // 
            this.btnAdd.Location = new System.Drawing.Point(220, 130);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(75, 23);
            this.btnAdd.TabIndex = 3;
            this.btnAdd.Text = ">";
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // btnRemove
            // 
            this.btnRemove.Location = new System.Drawing.Point(220, 165);
            this.btnRemove.Name = "btnRemove";
            this.btnRemove.Size = new System.Drawing.Size(75, 23);
            this.btnRemove.TabIndex = 4;
            this.btnRemove.Text = "<";
            this.btnRemove.Click += new System.EventHandler(this.btnRemove_Click);
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(349, 340);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 6;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(430, 340);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 7;
            this.btnCancel.Text = "Cancel";
            // 
            // EditGroupUsers
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(517, 375);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnRemove);
            this.Controls.Add(this.btnAdd);
            this.Controls.Add(this.lvMembers);
            this.Controls.Add(this.lvUsers);
            this.Controls.Add(this.lblMembers);
            this.Controls.Add(this.lblUsers);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "EditGroupUsers";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Group Members";
            this.Load += new System.EventHandler(this.EditGroupUsers_Load);
            ((System.ComponentModel.ISupportInitialize)(this.lvUsers)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.lvMembers)).EndInit();
            this.ResumeLayout(false);
        }

        private Infragistics.Win.Misc.UltraLabel lblUsers;
        private Infragistics.Win.Misc.UltraLabel lblMembers;
        private Infragistics.Win.UltraWinListView.UltraListView lvUsers;
        private Infragistics.Win.UltraWinListView.UltraListView lvMembers;
        private Infragistics.Win.Misc.UltraButton btnAdd;
        private Infragistics.Win.Misc.UltraButton btnRemove;
        private Infragistics.Win.Misc.UltraButton btnOK;
        private Infragistics.Win.Misc.UltraButton btnCancel;
    }
}
