namespace DbLogin.AdminConsole
{
    partial class ImportAppSchema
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
            this.components = new System.ComponentModel.Container();
            this.lblPool = new Infragistics.Win.Misc.UltraLabel();
            this.gvSchemas = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.lblFile = new Infragistics.Win.Misc.UltraLabel();
            this.txtFile = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.btnBrowse = new Infragistics.Win.Misc.UltraButton();
            this.btnImport = new Infragistics.Win.Misc.UltraButton();
            this.btnClose = new Infragistics.Win.Misc.UltraButton();
            this.dlgOpen = new System.Windows.Forms.OpenFileDialog();
            this.error = new System.Windows.Forms.ErrorProvider(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.gvSchemas)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtFile)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.error)).BeginInit();
            this.SuspendLayout();
            // 
            // lblPool
            // 
            this.lblPool.Location = new System.Drawing.Point(12, 9);
            this.lblPool.Name = "lblPool";
            this.lblPool.Size = new System.Drawing.Size(300, 18);
            this.lblPool.TabIndex = 0;
            this.lblPool.Text = "Application schemas in the pool";
            // 
            // gvSchemas
            // 
            this.gvSchemas.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            this.gvSchemas.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            this.gvSchemas.Location = new System.Drawing.Point(12, 30);
            this.gvSchemas.Name = "gvSchemas";
            this.gvSchemas.Size = new System.Drawing.Size(420, 220);
            this.gvSchemas.TabIndex = 1;
            this.gvSchemas.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.gvSchemas_InitializeLayout);
            // 
            // lblFile
            // 
            this.lblFile.Location = new System.Drawing.Point(12, 263);
            this.lblFile.Name = "lblFile";
            this.lblFile.Size = new System.Drawing.Size(70, 21);
            this.lblFile.TabIndex = 2;
            this.lblFile.Text = "Schema file";
            // 
            // txtFile
            // 
            this.txtFile.Location = new System.Drawing.Point(88, 260);
            this.txtFile.Name = "txtFile";
            this.txtFile.Size = new System.Drawing.Size(263, 21);
            this.txtFile.TabIndex = 3;
            // 
            // btnBrowse
            // 
            this.btnBrowse.Location = new System.Drawing.Point(357, 259);
            this.btnBrowse.Name = "btnBrowse";
            this.btnBrowse.Size = new System.Drawing.Size(75, 23);
            this.btnBrowse.TabIndex = 4;
            this.btnBrowse.Text = "Browse...";
            this.btnBrowse.Click += new System.EventHandler(this.btnBrowse_Click);
            // 
            // btnImport
            // 
            this.btnImport.Location = new System.Drawing.Point(276, 295);
            this.btnImport.Name = "btnImport";
            this.btnImport.Size = new System.Drawing.Size(75, 23);
            this.btnImport.TabIndex = 5;
            this.btnImport.Text = "Import";
            this.btnImport.Click += new System.EventHandler(this.btnImport_Click);
            // 
            // btnClose
            // 
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Location = new System.Drawing.Point(357, 295);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 23);
            this.btnClose.TabIndex = 6;
            this.btnClose.Text = "Close";
            // 
            // dlgOpen
            // 
            this.dlgOpen.Filter = "Application schema (*.xsd)|*.xsd";
            this.dlgOpen.Multiselect = true;
            // 
            // error
            // 
            this.error.ContainerControl = this;
            // 
            // ImportAppSchema
            // 
            this.AcceptButton = this.btnImport;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.ClientSize = new System.Drawing.Size(444, 330);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.btnImport);
            this.Controls.Add(this.btnBrowse);
            this.Controls.Add(this.txtFile);
            this.Controls.Add(this.lblFile);
            this.Controls.Add(this.gvSchemas);
            this.Controls.Add(this.lblPool);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ImportAppSchema";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Import Application Schema";
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.ImportAppSchema_KeyUp);
            ((System.ComponentModel.ISupportInitialize)(this.gvSchemas)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtFile)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.error)).EndInit();
            this.ResumeLayout(false);
        }

        private Infragistics.Win.Misc.UltraLabel lblPool;
        private Infragistics.Win.UltraWinGrid.UltraGrid gvSchemas;
        private Infragistics.Win.Misc.UltraLabel lblFile;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtFile;
        private Infragistics.Win.Misc.UltraButton btnBrowse;
        private Infragistics.Win.Misc.UltraButton btnImport;
        private Infragistics.Win.Misc.UltraButton btnClose;
        private System.Windows.Forms.OpenFileDialog dlgOpen;
        private System.Windows.Forms.ErrorProvider error;
    }
}
