namespace DbScanner
{
    partial class frmPageCountChecking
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
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmPageCountChecking));
            this.lblActBatch = new Infragistics.Win.Misc.UltraLabel();
            this.lblActDoc = new Infragistics.Win.Misc.UltraLabel();
            this.lblActPage = new Infragistics.Win.Misc.UltraLabel();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            this.btnOK = new Infragistics.Win.Misc.UltraButton();
            this.grbActualBatch = new Infragistics.Win.Misc.UltraGroupBox();
            this.txtActBatch = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtActDocument = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtActPage = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.grbExpectedBatch = new Infragistics.Win.Misc.UltraGroupBox();
            this.txtExpPage = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtExpDocument = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.txtExpBatch = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.lblExpBatch = new Infragistics.Win.Misc.UltraLabel();
            this.lblExpPage = new Infragistics.Win.Misc.UltraLabel();
            this.lblEpxDocument = new Infragistics.Win.Misc.UltraLabel();
            ((System.ComponentModel.ISupportInitialize)(this.grbActualBatch)).BeginInit();
            this.grbActualBatch.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtActBatch)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtActDocument)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtActPage)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.grbExpectedBatch)).BeginInit();
            this.grbExpectedBatch.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtExpPage)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtExpDocument)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtExpBatch)).BeginInit();
            this.SuspendLayout();
            // 
            // lblActBatch
            // 
            appearance1.TextVAlignAsString = "Middle";
            this.lblActBatch.Appearance = appearance1;
            this.lblActBatch.Location = new System.Drawing.Point(16, 24);
            this.lblActBatch.Name = "lblActBatch";
            this.lblActBatch.Size = new System.Drawing.Size(143, 23);
            this.lblActBatch.TabIndex = 81;
            this.lblActBatch.Text = "Number of batches";
            // 
            // lblActDoc
            // 
            appearance2.TextVAlignAsString = "Middle";
            this.lblActDoc.Appearance = appearance2;
            this.lblActDoc.Location = new System.Drawing.Point(16, 51);
            this.lblActDoc.Name = "lblActDoc";
            this.lblActDoc.Size = new System.Drawing.Size(143, 23);
            this.lblActDoc.TabIndex = 79;
            this.lblActDoc.Text = "Number of documents";
            // 
            // lblActPage
            // 
            appearance3.TextVAlignAsString = "Middle";
            this.lblActPage.Appearance = appearance3;
            this.lblActPage.Location = new System.Drawing.Point(16, 80);
            this.lblActPage.Name = "lblActPage";
            this.lblActPage.Size = new System.Drawing.Size(143, 23);
            this.lblActPage.TabIndex = 77;
            this.lblActPage.Text = "Number of pages";
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(515, 134);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 83;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOK
            // 
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Location = new System.Drawing.Point(434, 134);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 82;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.bntOK_Click);
            // 
            // grbActualBatch
            // 
            this.grbActualBatch.Controls.Add(this.txtActBatch);
            this.grbActualBatch.Controls.Add(this.txtActDocument);
            this.grbActualBatch.Controls.Add(this.txtActPage);
            this.grbActualBatch.Controls.Add(this.lblActBatch);
            this.grbActualBatch.Controls.Add(this.lblActPage);
            this.grbActualBatch.Controls.Add(this.lblActDoc);
            this.grbActualBatch.Location = new System.Drawing.Point(306, 12);
            this.grbActualBatch.Name = "grbActualBatch";
            this.grbActualBatch.Size = new System.Drawing.Size(284, 110);
            this.grbActualBatch.TabIndex = 84;
            this.grbActualBatch.Text = "Actual Batch";
            // 
            // txtActBatch
            // 
            this.txtActBatch.Location = new System.Drawing.Point(165, 24);
            this.txtActBatch.Name = "txtActBatch";
            this.txtActBatch.ReadOnly = true;
            this.txtActBatch.Size = new System.Drawing.Size(105, 21);
            this.txtActBatch.TabIndex = 93;
            this.txtActBatch.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtActBatch_KeyPress);
            // 
            // txtActDocument
            // 
            this.txtActDocument.Location = new System.Drawing.Point(165, 51);
            this.txtActDocument.Name = "txtActDocument";
            this.txtActDocument.ReadOnly = true;
            this.txtActDocument.Size = new System.Drawing.Size(105, 21);
            this.txtActDocument.TabIndex = 92;
            this.txtActDocument.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtActDocument_KeyPress);
            // 
            // txtActPage
            // 
            this.txtActPage.Location = new System.Drawing.Point(165, 78);
            this.txtActPage.Name = "txtActPage";
            this.txtActPage.ReadOnly = true;
            this.txtActPage.Size = new System.Drawing.Size(105, 21);
            this.txtActPage.TabIndex = 90;
            this.txtActPage.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtActPage_KeyPress);
            // 
            // grbExpectedBatch
            // 
            this.grbExpectedBatch.Controls.Add(this.txtExpPage);
            this.grbExpectedBatch.Controls.Add(this.txtExpDocument);
            this.grbExpectedBatch.Controls.Add(this.txtExpBatch);
            this.grbExpectedBatch.Controls.Add(this.lblExpBatch);
            this.grbExpectedBatch.Controls.Add(this.lblExpPage);
            this.grbExpectedBatch.Controls.Add(this.lblEpxDocument);
            this.grbExpectedBatch.Location = new System.Drawing.Point(12, 12);
            this.grbExpectedBatch.Name = "grbExpectedBatch";
            this.grbExpectedBatch.Size = new System.Drawing.Size(284, 110);
            this.grbExpectedBatch.TabIndex = 85;
            this.grbExpectedBatch.Text = "Expected Batch";
            // 
            // txtExpPage
            // 
            this.txtExpPage.Location = new System.Drawing.Point(165, 80);
            this.txtExpPage.Name = "txtExpPage";
            this.txtExpPage.Size = new System.Drawing.Size(105, 21);
            this.txtExpPage.TabIndex = 96;
            this.txtExpPage.TextChanged += new System.EventHandler(this.txtExpPage_TextChanged);
            this.txtExpPage.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtExpPage_KeyPress);
            // 
            // txtExpDocument
            // 
            this.txtExpDocument.Location = new System.Drawing.Point(165, 53);
            this.txtExpDocument.Name = "txtExpDocument";
            this.txtExpDocument.Size = new System.Drawing.Size(105, 21);
            this.txtExpDocument.TabIndex = 95;
            this.txtExpDocument.TextChanged += new System.EventHandler(this.txtExpDocument_TextChanged);
            this.txtExpDocument.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtExpDocument_KeyPress);
            // 
            // txtExpBatch
            // 
            this.txtExpBatch.Location = new System.Drawing.Point(165, 24);
            this.txtExpBatch.Name = "txtExpBatch";
            this.txtExpBatch.Size = new System.Drawing.Size(105, 21);
            this.txtExpBatch.TabIndex = 94;
            this.txtExpBatch.TextChanged += new System.EventHandler(this.txtExpBatch_TextChanged);
            this.txtExpBatch.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtExpBatch_KeyPress);
            // 
            // lblExpBatch
            // 
            appearance4.TextVAlignAsString = "Middle";
            this.lblExpBatch.Appearance = appearance4;
            this.lblExpBatch.Location = new System.Drawing.Point(16, 24);
            this.lblExpBatch.Name = "lblExpBatch";
            this.lblExpBatch.Size = new System.Drawing.Size(143, 23);
            this.lblExpBatch.TabIndex = 81;
            this.lblExpBatch.Text = "Number of batches";
            // 
            // lblExpPage
            // 
            appearance5.TextVAlignAsString = "Middle";
            this.lblExpPage.Appearance = appearance5;
            this.lblExpPage.Location = new System.Drawing.Point(16, 80);
            this.lblExpPage.Name = "lblExpPage";
            this.lblExpPage.Size = new System.Drawing.Size(143, 23);
            this.lblExpPage.TabIndex = 77;
            this.lblExpPage.Text = "Number of pages";
            // 
            // lblEpxDocument
            // 
            appearance6.TextVAlignAsString = "Middle";
            this.lblEpxDocument.Appearance = appearance6;
            this.lblEpxDocument.Location = new System.Drawing.Point(16, 51);
            this.lblEpxDocument.Name = "lblEpxDocument";
            this.lblEpxDocument.Size = new System.Drawing.Size(143, 23);
            this.lblEpxDocument.TabIndex = 79;
            this.lblEpxDocument.Text = "Number of documents";
            // 
            // frmPageCountChecking
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.ClientSize = new System.Drawing.Size(609, 169);
            this.Controls.Add(this.grbExpectedBatch);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.grbActualBatch);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmPageCountChecking";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Page Count Entry";
            this.Load += new System.EventHandler(this.frmPageCountChecking_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmPageCountChecking_FormClosing);
            ((System.ComponentModel.ISupportInitialize)(this.grbActualBatch)).EndInit();
            this.grbActualBatch.ResumeLayout(false);
            this.grbActualBatch.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtActBatch)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtActDocument)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtActPage)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.grbExpectedBatch)).EndInit();
            this.grbExpectedBatch.ResumeLayout(false);
            this.grbExpectedBatch.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtExpPage)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtExpDocument)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtExpBatch)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
        private Infragistics.Win.Misc.UltraLabel lblActBatch;
        private Infragistics.Win.Misc.UltraLabel lblActDoc;
        private Infragistics.Win.Misc.UltraLabel lblActPage;
        private Infragistics.Win.Misc.UltraButton btnCancel;
        private Infragistics.Win.Misc.UltraButton btnOK;
        private Infragistics.Win.Misc.UltraGroupBox grbActualBatch;
        private Infragistics.Win.Misc.UltraGroupBox grbExpectedBatch;
        private Infragistics.Win.Misc.UltraLabel lblExpBatch;
        private Infragistics.Win.Misc.UltraLabel lblExpPage;
        private Infragistics.Win.Misc.UltraLabel lblEpxDocument;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtActPage;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtActBatch;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtActDocument;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtExpPage;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtExpDocument;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor txtExpBatch;
    }
}
