/*
 * Lets a user edit a barcode settings object in a modal dialog: an enabled flag, a reverse-side
 * flag and a bitmask of barcode types. When the form is first shown, the object's values fill two
 * check boxes and split the type bits between two list boxes, selected and not selected. Each bit
 * appears by the description DbAcqCommon.AbFrEngine.BarcodeTypeToString gives for it. Add and
 * Remove move one entry at a time between the lists. Only the OK button writes the controls back
 * into the object and sets OKClicked; Cancel leaves the object untouched.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DbAcquire
{
    /// <summary>
    /// Summary description for frmdbacAbFrBarcodeProps.
    /// </summary>
    internal class frmdbacAbFrBarcodeProps : System.Windows.Forms.Form
    {
        DbAcqCommon.AcqSource m_acqsource;
        /// <summary>
        /// Settings object read by the Display methods and written by the Update methods, exposed
        /// to the caller through AbFrBarcodeProps.
        /// </summary>
        DbAcqCommon.AbFrBarcodeProps m_abfrbarcodeprops;
        /// <summary>
        /// Set only by btnOK_Click. Both buttons end the dialog with DialogResult.Cancel, so this
        /// flag is how a caller tells a confirmed edit from a cancelled one.
        /// </summary>
        private bool m_okclicked = false;

        #region privates
        private System.Windows.Forms.GroupBox gpType;
        private System.Windows.Forms.Button btnRemove;
        private System.Windows.Forms.Button btnAdd;
        private System.Windows.Forms.ListBox lstSelected;
        private System.Windows.Forms.ListBox lstCapable;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.CheckBox chkEnabled;
        private System.Windows.Forms.CheckBox chkReversePage;
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        #endregion

        public bool OKClicked 
        { 
            get { return m_okclicked; } 
            set { m_okclicked = value; }
        }

        public DbAcqCommon.AbFrBarcodeProps AbFrBarcodeProps { get { return m_abfrbarcodeprops; } set { m_abfrbarcodeprops = value; } }

        /// <summary>
        /// Stores the settings but does not display them; the controls stay empty until the Shown
        /// event runs frmdbacAbFrBarcodeProps_Shown.
        /// </summary>
        public frmdbacAbFrBarcodeProps( DbAcqCommon.AcqSource acqsource, DbAcqCommon.AbFrBarcodeProps abfrbarcodeprops)
		{
			InitializeComponent();
            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);

            m_acqsource = acqsource;
            m_abfrbarcodeprops = abfrbarcodeprops;
		}
		
        /// <summary>
        /// Setting DialogResult closes a modal dialog; btnCancel also carries DialogResult.Cancel
        /// from InitializeComponent.
        /// </summary>
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
        }

        private void DisplayReverseSide()
        {
            chkReversePage.Checked = m_abfrbarcodeprops.BarcodeReverseSide;
           
        }

        /// <summary>
        /// Each of the nineteen bits is tested once in each helper, with a nonzero test in one and
        /// a zero test in the other, so every listed type lands in exactly one of the two lists.
        /// </summary>
        private void DisplayBarTypes()
        {
            DisplaySelectedTypes();
            DisplayCapableTypes();
        }

        private void DisplayBarEnabled()
        {
            chkEnabled.Checked = m_abfrbarcodeprops.BarcodeModuleEnabled;
            
        }

        private void UpdateReverseSide()
        {
            m_abfrbarcodeprops.BarcodeReverseSide = chkReversePage.Checked;
        }

        private void UpdateBarEnabled()
        {
            m_abfrbarcodeprops.BarcodeModuleEnabled = chkEnabled.Checked;
        }
        
        /// <summary>
        /// Rebuilds the mask from zero by matching each description in lstSelected against the
        /// description of each known bit and adding that bit. With the selected list holding the
        /// descriptions for 64 and 8, the result is 72; an empty list gives 0. A description
        /// matching none of the nineteen adds nothing.
        /// </summary>
        private void UpdateBarType()
        {
            int bartype = 0;
            foreach (string barDesc in lstSelected.Items)
            {
                if (barDesc == DbAcqCommon.AbFrEngine.BarcodeTypeToString(32768)) bartype += 32768;
                else if (barDesc == DbAcqCommon.AbFrEngine.BarcodeTypeToString(64)) bartype += 64;
                else if (barDesc == DbAcqCommon.AbFrEngine.BarcodeTypeToString(8)) bartype += 8;
                else if (barDesc == DbAcqCommon.AbFrEngine.BarcodeTypeToString(1)) bartype += 1;
                else if (barDesc == DbAcqCommon.AbFrEngine.BarcodeTypeToString(2048)) bartype += 2048;
                else if (barDesc == DbAcqCommon.AbFrEngine.BarcodeTypeToString(65536)) bartype += 65536;
                else if (barDesc == DbAcqCommon.AbFrEngine.BarcodeTypeToString(4)) bartype += 4;
                else if (barDesc == DbAcqCommon.AbFrEngine.BarcodeTypeToString(16)) bartype += 16;
                else if (barDesc == DbAcqCommon.AbFrEngine.BarcodeTypeToString(512)) bartype += 512;
                else if (barDesc == DbAcqCommon.AbFrEngine.BarcodeTypeToString(256)) bartype += 256;
                else if (barDesc == DbAcqCommon.AbFrEngine.BarcodeTypeToString(2)) bartype += 2;
                else if (barDesc == DbAcqCommon.AbFrEngine.BarcodeTypeToString(1024)) bartype += 1024;
                else if (barDesc == DbAcqCommon.AbFrEngine.BarcodeTypeToString(16384)) bartype += 16384;
                else if (barDesc == DbAcqCommon.AbFrEngine.BarcodeTypeToString(32)) bartype += 32;
                else if (barDesc == DbAcqCommon.AbFrEngine.BarcodeTypeToString(4096)) bartype += 4096;
                else if (barDesc == DbAcqCommon.AbFrEngine.BarcodeTypeToString(131072)) bartype += 131072;
                else if (barDesc == DbAcqCommon.AbFrEngine.BarcodeTypeToString(8192)) bartype += 8192;
                else if (barDesc == DbAcqCommon.AbFrEngine.BarcodeTypeToString(262144)) bartype += 262144;
                else if (barDesc == DbAcqCommon.AbFrEngine.BarcodeTypeToString(128)) bartype += 128;

            }
            // Replaces the stored mask outright, so types moved back to lstCapable are cleared,
            // and any bit of the old mask outside the nineteen tested here is not carried over.
            m_abfrbarcodeprops.BarcodeType = bartype;

        }

        /// <summary>
        /// Appends without clearing, so it expects an empty list, as lstSelected is right after
        /// InitializeComponent.
        /// </summary>
        private void DisplaySelectedTypes()
        {

           // Entries are added in this fixed order, not by bit value; a mask of 72 (64 + 8) adds
           // the description for 64 first, then the one for 8.
           if ((m_abfrbarcodeprops.BarcodeType & 32768) > 0) lstSelected.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(32768));
           if ((m_abfrbarcodeprops.BarcodeType & 64) > 0) lstSelected.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(64));
           if ((m_abfrbarcodeprops.BarcodeType & 8) > 0) lstSelected.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(8));
           if ((m_abfrbarcodeprops.BarcodeType & 1) > 0) lstSelected.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(1));
           if ((m_abfrbarcodeprops.BarcodeType & 2048) > 0) lstSelected.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(2048));
           if ((m_abfrbarcodeprops.BarcodeType & 65536) > 0) lstSelected.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(65536));
           if ((m_abfrbarcodeprops.BarcodeType & 4) > 0) lstSelected.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(4));
           if ((m_abfrbarcodeprops.BarcodeType & 16) > 0) lstSelected.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(16));
           if ((m_abfrbarcodeprops.BarcodeType & 512) > 0) lstSelected.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(512));
           if ((m_abfrbarcodeprops.BarcodeType & 256) > 0) lstSelected.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(256));
           if ((m_abfrbarcodeprops.BarcodeType & 2) > 0) lstSelected.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(2));
           if ((m_abfrbarcodeprops.BarcodeType & 1024) > 0) lstSelected.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(1024));
           if ((m_abfrbarcodeprops.BarcodeType & 16384) > 0) lstSelected.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(16384));
           if ((m_abfrbarcodeprops.BarcodeType & 32) > 0) lstSelected.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(32));
           if ((m_abfrbarcodeprops.BarcodeType & 4096) > 0) lstSelected.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(4096));
           if ((m_abfrbarcodeprops.BarcodeType & 131072) > 0) lstSelected.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(131072));
           if ((m_abfrbarcodeprops.BarcodeType & 8192) > 0) lstSelected.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(8192));
           if ((m_abfrbarcodeprops.BarcodeType & 262144) > 0) lstSelected.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(262144));
           if ((m_abfrbarcodeprops.BarcodeType & 128) > 0) lstSelected.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(128));

        }

        /// <summary>
        /// Mirrors DisplaySelectedTypes with the test inverted: a type goes here when its bit is
        /// clear, so with a mask of 72 the other seventeen appear.
        /// </summary>
        private void DisplayCapableTypes()
        {

            if ((m_abfrbarcodeprops.BarcodeType & 32768) == 0) lstCapable.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(32768));
            if ((m_abfrbarcodeprops.BarcodeType & 64) == 0) lstCapable.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(64));
            if ((m_abfrbarcodeprops.BarcodeType & 8) == 0) lstCapable.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(8));
            if ((m_abfrbarcodeprops.BarcodeType & 1) == 0) lstCapable.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(1));
            if ((m_abfrbarcodeprops.BarcodeType & 2048) == 0) lstCapable.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(2048));
            if ((m_abfrbarcodeprops.BarcodeType & 65536) == 0) lstCapable.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(65536));
            if ((m_abfrbarcodeprops.BarcodeType & 4) == 0) lstCapable.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(4));
            if ((m_abfrbarcodeprops.BarcodeType & 16) == 0) lstCapable.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(16));
            if ((m_abfrbarcodeprops.BarcodeType & 512) == 0) lstCapable.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(512));
            if ((m_abfrbarcodeprops.BarcodeType & 256) == 0) lstCapable.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(256));
            if ((m_abfrbarcodeprops.BarcodeType & 2) == 0) lstCapable.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(2));
            if ((m_abfrbarcodeprops.BarcodeType & 1024) == 0) lstCapable.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(1024));
            if ((m_abfrbarcodeprops.BarcodeType & 16384) == 0) lstCapable.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(16384));
            if ((m_abfrbarcodeprops.BarcodeType & 32) == 0) lstCapable.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(32));
            if ((m_abfrbarcodeprops.BarcodeType & 4096) == 0) lstCapable.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(4096));
            if ((m_abfrbarcodeprops.BarcodeType & 131072) == 0) lstCapable.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(131072));
            if ((m_abfrbarcodeprops.BarcodeType & 8192) == 0) lstCapable.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(8192));
            if ((m_abfrbarcodeprops.BarcodeType & 262144) == 0) lstCapable.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(262144));
            if ((m_abfrbarcodeprops.BarcodeType & 128) == 0) lstCapable.Items.Add(DbAcqCommon.AbFrEngine.BarcodeTypeToString(128));
        }

        private DbAcqCommon.Types.AbbyyFRBarcodeType EnumBarType(string desc)
        {
            return (DbAcqCommon.Types.AbbyyFRBarcodeType)DbAcqCommon.AbFrEngine.BarcodeTypeToNumber(desc);
        }

        private string GetBarTypeString(DbAcqCommon.Types.AbbyyFRBarcodeType bartype)
        {
            return DbAcqCommon.AbFrEngine.BarcodeTypeToString((int)bartype);
        }

        /// <summary>
        /// Moves the selected entry of lstfrom to the end of lstto and selects it there; nothing
        /// happens when lstfrom has no selection.
        /// </summary>
        private void TransferRow(ListBox lstfrom, ListBox lstto)
        {
            int toindex = -1;
            int fromindex = -1;
            string fromvalue = "";

            if (lstfrom.SelectedIndex < 0) return;

            fromindex = lstfrom.SelectedIndex;
            // The value is read before RemoveAt, since the index no longer names it afterwards.
            fromvalue = lstfrom.Items[fromindex].ToString();

            lstfrom.Items.RemoveAt(fromindex);
            lstto.Items.Add(fromvalue);
            toindex = lstto.Items.Count - 1;
            lstto.SelectedIndex = toindex;

            // Keeps a selection in lstfrom so repeated clicks keep moving entries: the entry that
            // slid into the removed slot is selected, or the new last one if the removed entry was
            // last. With three entries and index 2 removed, two remain, 2 is past the end, and
            // index 1 is selected.
            if (lstfrom.Items.Count > 0)
            {
                if (fromindex <= lstfrom.Items.Count - 1) lstfrom.SelectedIndex = fromindex;
                else lstfrom.SelectedIndex = lstfrom.Items.Count - 1;
            }

        }


        /// <summary>
        /// Only the list contents change here; the settings object is not touched until OK.
        /// </summary>
        private void btnAdd_Click(object sender, EventArgs e)
        {
            TransferRow(lstCapable, lstSelected);
        }

        private void btnRemove_Click(object sender, EventArgs e)
        {
            TransferRow(lstSelected, lstCapable);
        }

        /// <summary>
        /// Shown fires the first time the form is displayed, which is why the list-filling helpers
        /// need no clearing.
        /// </summary>
        private void frmdbacAbFrBarcodeProps_Shown(object sender, EventArgs e)
        {
            DisplayBarTypes();
            DisplayBarEnabled();
            DisplayReverseSide();
        }

        /// <summary>
        /// Copies all three control values into the settings object; each Update call writes a
        /// different property, so their order does not matter.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            UpdateBarEnabled();
            UpdateBarType();
            UpdateReverseSide();
            m_okclicked = true;
            // The dialog closes with the same result as Cancel, so m_okclicked is what marks the
            // change.
            this.DialogResult = DialogResult.Cancel;
        }

        /// <summary>
        /// Frees designer components only when called from Dispose, not from a finalizer.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if(components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Builds and lays out the controls. Besides placement, it wires the Add, Remove, OK,
        /// Cancel and Shown handlers, and gives btnCancel a Cancel result so it closes the dialog
        /// by itself. It also makes OK and Cancel the form's Enter and Esc buttons.
        /// </summary>
        private void InitializeComponent()
        {
            this.gpType = new System.Windows.Forms.GroupBox();
            this.btnRemove = new System.Windows.Forms.Button();
            this.btnAdd = new System.Windows.Forms.Button();
            this.lstSelected = new System.Windows.Forms.ListBox();
            this.lstCapable = new System.Windows.Forms.ListBox();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.chkEnabled = new System.Windows.Forms.CheckBox();
            this.chkReversePage = new System.Windows.Forms.CheckBox();

            this.gpType.SuspendLayout();
            this.SuspendLayout();
            // 
            // gpType
            // 
            this.gpType.Controls.Add(this.btnRemove);
            this.gpType.Controls.Add(this.btnAdd);
            this.gpType.Controls.Add(this.lstSelected);
            this.gpType.Controls.Add(this.lstCapable);
            this.gpType.Location = new System.Drawing.Point(12, 80);
            this.gpType.Name = "gpType";
            this.gpType.Size = new System.Drawing.Size(484, 140);
            this.gpType.TabIndex = 6;
            this.gpType.TabStop = false;
            this.gpType.Text = "Type";
            // 
            // btnRemove
            // 
            this.btnRemove.Location = new System.Drawing.Point(196, 57);
            this.btnRemove.Name = "btnRemove";
            this.btnRemove.Size = new System.Drawing.Size(97, 23);
            this.btnRemove.TabIndex = 5;
            this.btnRemove.Text = "<< Remove";
            this.btnRemove.UseVisualStyleBackColor = true;
            this.btnRemove.Click += new System.EventHandler(this.btnRemove_Click);
            // 
            // btnAdd
            // 
            this.btnAdd.Location = new System.Drawing.Point(196, 19);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(97, 23);
            this.btnAdd.TabIndex = 4;
            this.btnAdd.Text = "Add >>";
            this.btnAdd.UseVisualStyleBackColor = true;
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // lstSelected
            // 
            this.lstSelected.FormattingEnabled = true;
            this.lstSelected.Location = new System.Drawing.Point(313, 19);
            this.lstSelected.Name = "lstSelected";
            this.lstSelected.Size = new System.Drawing.Size(155, 108);
            this.lstSelected.TabIndex = 3;
            // 
            // lstCapable
            // 
            this.lstCapable.FormattingEnabled = true;
            this.lstCapable.Location = new System.Drawing.Point(16, 19);
            this.lstCapable.Name = "lstCapable";
            this.lstCapable.Size = new System.Drawing.Size(155, 108);
            this.lstCapable.TabIndex = 2;
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(169, 245);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 7;
            this.btnOK.Text = "OK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(260, 245);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 8;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // chkEnabled
            // 
            this.chkEnabled.AutoSize = true;
            this.chkEnabled.Location = new System.Drawing.Point(28, 21);
            this.chkEnabled.Name = "chkEnabled";
            this.chkEnabled.Size = new System.Drawing.Size(65, 17);
            this.chkEnabled.TabIndex = 0;
            this.chkEnabled.Text = "Enabled";
            this.chkEnabled.UseVisualStyleBackColor = true;
            // 
            // chkReversePage
            // 
            this.chkReversePage.AutoSize = true;
            this.chkReversePage.Location = new System.Drawing.Point(28, 44);
            this.chkReversePage.Name = "chkReversePage";
            this.chkReversePage.Size = new System.Drawing.Size(118, 17);
            this.chkReversePage.TabIndex = 1;
            this.chkReversePage.Text = "Detect reverse side";
            this.chkReversePage.UseVisualStyleBackColor = true;
            // 
            // frmdbacAbFrBarcodeProps
            // 

            this.AcceptButton = this.btnOK;
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(508, 280);
            this.Controls.Add(this.chkReversePage);
            this.Controls.Add(this.chkEnabled);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.gpType);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmdbacAbFrBarcodeProps";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Barcode Module";
            this.Shown += new System.EventHandler(this.frmdbacAbFrBarcodeProps_Shown);
            this.gpType.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
			
	}


}
