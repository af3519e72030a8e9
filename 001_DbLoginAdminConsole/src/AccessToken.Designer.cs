namespace DbLogin.AdminConsole
{
    partial class AccessToken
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
            this.lblTokens = new Infragistics.Win.Misc.UltraLabel();
            this.gvTokens = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.btnAllocate = new Infragistics.Win.Misc.UltraButton();
            this.btnLoggedOnUsers = new Infragistics.Win.Misc.UltraButton();
            this.btnRefresh = new Infragistics.Win.Misc.UltraButton();
            this.btnClose = new Infragistics.Win.Misc.UltraButton();
            ((System.ComponentModel.ISupportInitialize)(this.gvTokens)).BeginInit();
            this.SuspendLayout();
            // 
            // lblTokens
            // 
            this.lblTokens.Location = new System.Drawing.Point(12, 9);
            this.lblTokens.Name = "lblTokens";
            this.lblTokens.Size = new System.Drawing.Size(300, 18);
            this.lblTokens.TabIndex = 0;
            this.lblTokens.Text = "Access tokens";
            // 
            // gvTokens
            // 
            this.gvTokens.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.gvTokens.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            this.gvTokens.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            this.gvTokens.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single;
            this.gvTokens.Location = new System.Drawing.Point(12, 30);
            this.gvTokens.Name = "gvTokens";
            this.gvTokens.Size = new System.Drawing.Size(560, 300);
            this.gvTokens.TabIndex = 1;
            this.gvTokens.DoubleClickRow += new Infragistics.Win.UltraWinGrid.DoubleClickRowEventHandler(this.gvTokens_DoubleClickRow);
            // 
            // btnAllocate
            // 
            this.btnAllocate.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnAllocate.Location = new System.Drawing.Point(582, 30);
            this.btnAllocate.Name = "btnAllocate";
            this.btnAllocate.Size = new System.Drawing.Size(120, 23);
            this.btnAllocate.TabIndex = 2;
            this.btnAllocate.Text = "Allocate...";
            this.btnAllocate.Click += new System.EventHandler(this.btnAllocate_Click);
            // 
            // btnLoggedOnUsers
            // 
            this.btnLoggedOnUsers.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnLoggedOnUsers.Location = new System.Drawing.Point(582, 59);
            this.btnLoggedOnUsers.Name = "btnLoggedOnUsers";
            this.btnLoggedOnUsers.Size = new System.Drawing.Size(120, 23);
            this.btnLoggedOnUsers.TabIndex = 3;
            this.btnLoggedOnUsers.Text = "Logged On Users...";
            this.btnLoggedOnUsers.Click += new System.EventHandler(this.btnLoggedOnUsers_Click);
            // 
            // btnRefresh
            // 
            this.btnRefresh.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnRefresh.Location = new System.Drawing.Point(582, 88);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(120, 23);
            this.btnRefresh.TabIndex = 4;
            this.btnRefresh.Text = "Refresh";
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // btnClose
            // 
            this.btnClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Location = new System.Drawing.Point(582, 307);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(120, 23);
            this.btnClose.TabIndex = 5;
            this.btnClose.Text = "Close";
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // AccessToken
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.ClientSize = new System.Drawing.Size(714, 342);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.btnRefresh);
            this.Controls.Add(this.btnLoggedOnUsers);
            this.Controls.Add(this.btnAllocate);
            this.Controls.Add(this.gvTokens);
            this.Controls.Add(this.lblTokens);
            this.KeyPreview = true;
            this.MinimizeBox = false;
            this.Name = "AccessToken";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Access Tokens";
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.AccessToken_KeyUp);
            ((System.ComponentModel.ISupportInitialize)(this.gvTokens)).EndInit();
            this.ResumeLayout(false);
        }

        private Infragistics.Win.Misc.UltraLabel lblTokens;
        private Infragistics.Win.UltraWinGrid.UltraGrid gvTokens;
        private Infragistics.Win.Misc.UltraButton btnAllocate;
        private Infragistics.Win.Misc.UltraButton btnLoggedOnUsers;
        private Infragistics.Win.Misc.UltraButton btnRefresh;
        private Infragistics.Win.Misc.UltraButton btnClose;
    }
}
