namespace DbScanner
{
    partial class frmDocumentSets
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

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.gvDocumentSets = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.lblName = new Infragistics.Win.Misc.UltraLabel();
            this.txtName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.gvDocuments = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.btnAddDocument = new Infragistics.Win.Misc.UltraButton();
            this.btnRemoveDocument = new Infragistics.Win.Misc.UltraButton();
            this.btnNew = new Infragistics.Win.Misc.UltraButton();
            this.btnSave = new Infragistics.Win.Misc.UltraButton();
            this.btnDelete = new Infragistics.Win.Misc.UltraButton();
            this.btnClose = new Infragistics.Win.Misc.UltraButton();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.gvDocumentSets)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gvDocuments)).BeginInit();
            this.SuspendLayout();
            // 
            // gvDocumentSets
            // 
            this.gvDocumentSets.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.gvDocumentSets.Location = new System.Drawing.Point(12, 12);
            this.gvDocumentSets.Name = "gvDocumentSets";
            this.gvDocumentSets.Size = new System.Drawing.Size(200, 300);
            this.gvDocumentSets.AfterRowActivate += new System.EventHandler(this.gvDocumentSets_AfterRowActivate);
            this.gvDocumentSets.TabIndex = 0;
            // 
            // lblName
            // 
            this.lblName.Location = new System.Drawing.Point(224, 15);
            this.lblName.Name = "lblName";
            this.lblName.Size = new System.Drawing.Size(80, 20);
            this.lblName.Text = "Set name:";
            this.lblName.TabIndex = 1;
            // 
            // txtName
            // 
            this.txtName.Location = new System.Drawing.Point(310, 12);
            this.txtName.Name = "txtName";
            this.txtName.Size = new System.Drawing.Size(250, 21);
            this.txtName.TabIndex = 2;
            // 
            // gvDocuments
            // 
            this.gvDocuments.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.gvDocuments.Location = new System.Drawing.Point(224, 42);
            this.gvDocuments.Name = "gvDocuments";
            this.gvDocuments.Size = new System.Drawing.Size(440, 239);
            this.gvDocuments.TabIndex = 3;
            // 
            // btnAddDocument
            // 
            this.btnAddDocument.Location = new System.Drawing.Point(224, 289);
            this.btnAddDocument.Name = "btnAddDocument";
            this.btnAddDocument.Size = new System.Drawing.Size(75, 23);
            this.btnAddDocument.Text = "Add";
            this.btnAddDocument.Click += new System.EventHandler(this.btnAddDocument_Click);
            this.btnAddDocument.TabIndex = 4;
            // 
            // btnRemoveDocument
            // 
            this.btnRemoveDocument.Location = new System.Drawing.Point(305, 289);
            this.btnRemoveDocument.Name = "btnRemoveDocument";
            this.btnRemoveDocument.Size = new System.Drawing.Size(75, 23);
            this.btnRemoveDocument.Text = "Remove";
            this.btnRemoveDocument.Click += new System.EventHandler(this.btnRemoveDocument_Click);
            this.btnRemoveDocument.TabIndex = 5;
            // 
            // btnNew
            // 
            this.btnNew.Location = new System.Drawing.Point(12, 320);
            this.btnNew.Name = "btnNew";
            this.btnNew.Size = new System.Drawing.Size(75, 23);
            this.btnNew.Text = "New";
            this.btnNew.Click += new System.EventHandler(this.btnNew_Click);
            this.btnNew.TabIndex = 6;
            // 
            // btnSave
            // 
            this.btnSave.Location = new System.Drawing.Point(93, 320);
            this.btnSave.Name = "btnSave";
            this.btnSave.Size = new System.Drawing.Size(75, 23);
            this.btnSave.Text = "Save";
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            this.btnSave.TabIndex = 7;
            // 
            // btnDelete
            // 
            this.btnDelete.Location = new System.Drawing.Point(174, 320);
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.Size = new System.Drawing.Size(75, 23);
            this.btnDelete.Text = "Delete";
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            this.btnDelete.TabIndex = 8;
            // 
            // btnClose
            // 
            this.btnClose.Location = new System.Drawing.Point(589, 320);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 23);
            this.btnClose.Text = "Close";
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            this.btnClose.TabIndex = 9;
            // 
            // errorProvider1
            // 
            this.errorProvider1.ContainerControl = this;
            // 
            // frmDocumentSets
            // 
            this.CancelButton = this.btnClose;
            this.ClientSize = new System.Drawing.Size(676, 355);
            this.Controls.Add(this.gvDocumentSets);
            this.Controls.Add(this.lblName);
            this.Controls.Add(this.txtName);
            this.Controls.Add(this.gvDocuments);
            this.Controls.Add(this.btnAddDocument);
            this.Controls.Add(this.btnRemoveDocument);
            this.Controls.Add(this.btnNew);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.btnDelete);
            this.Controls.Add(this.btnClose);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmDocumentSets";
            this.Text = "Document Sets";
            this.Load += new System.EventHandler(this.frmDocumentSets_Load);
            ((System.ComponentModel.ISupportInitialize)(this.gvDocumentSets)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gvDocuments)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private Infragistics.Win.UltraWinGrid.UltraGrid gvDocumentSets;
        private Infragistics.Win.Misc.UltraLabel lblName;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtName;
        private Infragistics.Win.UltraWinGrid.UltraGrid gvDocuments;
        private Infragistics.Win.Misc.UltraButton btnAddDocument;
        private Infragistics.Win.Misc.UltraButton btnRemoveDocument;
        private Infragistics.Win.Misc.UltraButton btnNew;
        private Infragistics.Win.Misc.UltraButton btnSave;
        private Infragistics.Win.Misc.UltraButton btnDelete;
        private Infragistics.Win.Misc.UltraButton btnClose;
        private System.Windows.Forms.ErrorProvider errorProvider1;
    }
}
