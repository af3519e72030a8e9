/*
 * Lets the user edit a BIBarcodeProps object in a modal dialog: an enabled flag, a reverse-side
 * flag and a set of barcode types stored as bit flags in the integer BarcodeType. When the form is
 * shown, the two flags fill the check boxes, and each of the twelve types goes as localized text
 * into either the selected list or the capable list, depending on whether its bit is set. Add and
 * Remove move one row at a time between the two lists. OK writes the check boxes and the selected
 * list back into the props object and sets OKClicked, while Cancel writes nothing.
 */
using System;
using System.Text;
using System.Windows.Forms;
using DbAcqCommon;
using BIBarcodeType = DbAcqCommon.Types.BIBarcodeType;

namespace DbAcquire
{
    internal class frmdbacBIBarcodeProps : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.GroupBox gpType;
        private System.Windows.Forms.Button btnRemove;
        private System.Windows.Forms.Button btnAdd;
        private System.Windows.Forms.ListBox lstSelected;
        private System.Windows.Forms.ListBox lstCapable;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.CheckBox chkEnabled;
        private System.Windows.Forms.CheckBox chkReversePage;

        private AcqSource m_acqsource = null;
        /// <summary>
        /// The Display methods read this props object when the form is shown, and the Update
        /// methods write to it on OK, so it must be non-null before the form is shown.
        /// </summary>
        private BIBarcodeProps m_bibarcodeprops = null;
        /// <summary>
        /// Becomes true only in btnOK_Click, after all three Update methods have written to the
        /// props, so callers check it to learn whether the edits were applied.
        /// </summary>
        public bool OKClicked
        {
            get { return m_okclicked; }
            set { m_okclicked = value; }
        }
        bool m_okclicked = false;
        public BIBarcodeProps BIBarcodeProps
        {
            get { return m_bibarcodeprops; }
            set { m_bibarcodeprops = value; }
        }

        /// <summary>
        /// Display text for each barcode type, used both as list rows and as the keys that
        /// UpdateBarType maps back to flags. The constructor replaces each one with its localized
        /// form, so every later lookup compares against the localized text.
        /// </summary>
        string DESC_CODABAR = "Codabar";
        string DESC_CODE11 = "Code 11";
        string DESC_CODE128 = "Code 128";
        string DESC_CODE39 = "Code 39";
        string DESC_EAN13 = "EAN-13";
        string DESC_EAN8 = "EAN-8";
        string DESC_INDUSTRIAL20F5 = "Industrial 2 of 5";
        string DESC_INTERLEAVED2OF5 = "Interleaved 2 of 5";
        string DESC_MATRIX2OF5 = "Matrix 2 of 5";
        string DESC_PLESSEY = "Plessey";
        string DESC_UPCA = "UPC-A";
        string DESC_UPCE = "UPC-E";

        /// <summary>
        /// The descriptions are localized here, before Shown fills the lists, so the list rows and
        /// the later string comparisons use the same text.
        /// </summary>
        public frmdbacBIBarcodeProps(AcqSource acqsource,BIBarcodeProps bibarcodeprops)
        {
            InitializeComponent();
            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);
            this.m_acqsource = acqsource;
            this.m_bibarcodeprops = bibarcodeprops;

            DESC_CODABAR = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Bar_Codabar", DESC_CODABAR);
            DESC_CODE11 = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Bar_Code11", DESC_CODE11);
            DESC_CODE128 = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Bar_Code128", DESC_CODE128);
            DESC_CODE39 = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Bar_Code39", DESC_CODE39);
            DESC_EAN13 = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Bar_EAN13", DESC_EAN13);
            DESC_EAN8 = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Bar_EAN8", DESC_EAN8);
            DESC_INDUSTRIAL20F5 = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Bar_Industrial2of5", DESC_INDUSTRIAL20F5);
            DESC_INTERLEAVED2OF5 = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Bar_Interleaved2of5", DESC_INTERLEAVED2OF5);
            DESC_MATRIX2OF5 = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Bar_Matrix2of5", DESC_MATRIX2OF5);
            DESC_PLESSEY = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Bar_Plessey", DESC_PLESSEY);
            DESC_UPCA = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Bar_UPCA", DESC_UPCA);
            DESC_UPCE = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Bar_UPCE", DESC_UPCE);
        }
        /// <summary>
        /// Copies both check boxes and the selected list into the props object, then marks
        /// OKClicked. The three updates can run in any order, because each one sets a different
        /// property.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            UpdateBarEnabled();
            UpdateBarType();
            UpdateReverseSide();
            m_okclicked = true;
            this.DialogResult = DialogResult.Cancel;
        }

        /// <summary>
        /// Only sets the result, so the props object keeps the values it had when the form opened.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
        }

        /// <summary>
        /// Fills the controls from the props when Shown fires. The lists start empty after
        /// InitializeComponent, so they must be populated here before the first display.
        /// </summary>
        private void frmdbacBIBarcodeProps_Shown(object sender, EventArgs e)
        {
            DisplayBarTypes();
            DisplayBarEnabled();
            DisplayReverseSide();
        }
        private void DisplayReverseSide()
        {
            chkReversePage.Checked = m_bibarcodeprops.BarcodeReverseSide;
        }

        /// <summary>
        /// Between them, the selected and capable lists hold each of the twelve types exactly once,
        /// because one list takes a nonzero result of a mask test and the other takes a zero result
        /// of the same test.
        /// </summary>
        private void DisplayBarTypes()
        {
            DisplaySelectedTypes();
            DisplayCapableTypes();
        }

        private void DisplayBarEnabled()
        {                       
            chkEnabled.Checked = m_bibarcodeprops.BarcodeModuleEnabled;
        }

        private void UpdateReverseSide()
        {
            m_bibarcodeprops.BarcodeReverseSide = chkReversePage.Checked;
        }

        private void UpdateBarEnabled()
        {
            m_bibarcodeprops.BarcodeModuleEnabled = chkEnabled.Checked;
        }
        /// <summary>
        /// Rebuilds BarcodeType from scratch out of the rows in the selected list, so any type
        /// moved back to the capable list drops out. TransferRow moves rows rather than copying
        /// them, so each description sits in only one list and no flag is added twice. For example,
        /// with Codabar and EAN-8 selected the result is (int)Codabar + (int)EAN8, and an empty
        /// list gives 0.
        /// </summary>
        private void UpdateBarType()
        {
            int bartype = 0; // none

            foreach (string desc in lstSelected.Items)
            {
                // Compares each row against the localized descriptions set in the constructor,
                // which is how a row maps back to its type flag.
                if (desc == DESC_CODABAR)
                    bartype += (int)BIBarcodeType.Codabar;
                else if (desc == DESC_CODE11)
                    bartype += (int)BIBarcodeType.Code11;
                else if (desc == DESC_CODE128)
                    bartype += (int)BIBarcodeType.Code128;
                else if (desc == DESC_CODE39)
                    bartype += (int)BIBarcodeType.Code39;
                else if (desc == DESC_EAN13)
                    bartype += (int)BIBarcodeType.EAN13;
                else if (desc == DESC_EAN8)
                    bartype += (int)BIBarcodeType.EAN8;
                else if (desc == DESC_INDUSTRIAL20F5)
                    bartype += (int)BIBarcodeType.Industrial20F5;
                else if (desc == DESC_INTERLEAVED2OF5)
                    bartype += (int)BIBarcodeType.Interleaved2of5;
                else if (desc == DESC_MATRIX2OF5)
                    bartype += (int)BIBarcodeType.Matrix2of5;
                else if (desc == DESC_PLESSEY)
                    bartype += (int)BIBarcodeType.Plessey;
                else if (desc == DESC_UPCA)
                    bartype += (int)BIBarcodeType.UPCA;
                else if (desc == DESC_UPCE)
                    bartype += (int)BIBarcodeType.UPCE;
            }

            m_bibarcodeprops.BarcodeType = bartype;
        }

        /// <summary>
        /// Tests each flag against BarcodeType with a bitwise AND and lists the description for
        /// every set bit. The rows always come out in this fixed order, not in the order the user
        /// picked them.
        /// </summary>
        private void DisplaySelectedTypes()
        {

            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.Codabar) > 0)
                lstSelected.Items.Add(DESC_CODABAR);
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.Code11) > 0)
                lstSelected.Items.Add(DESC_CODE11);
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.Code128) > 0)
                lstSelected.Items.Add(DESC_CODE128);
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.Code39) > 0)
                lstSelected.Items.Add(DESC_CODE39);
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.EAN13) > 0)
                lstSelected.Items.Add(DESC_EAN13);
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.EAN8) > 0)
                lstSelected.Items.Add(DESC_EAN8);
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.Industrial20F5) > 0)
                lstSelected.Items.Add(DESC_INDUSTRIAL20F5);
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.Interleaved2of5) > 0)
                lstSelected.Items.Add(DESC_INTERLEAVED2OF5);
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.Matrix2of5) > 0)
                lstSelected.Items.Add(DESC_MATRIX2OF5);
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.Plessey) > 0)
                lstSelected.Items.Add(DESC_PLESSEY);
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.UPCA) > 0)
                lstSelected.Items.Add(DESC_UPCA);
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.UPCE) > 0)
                lstSelected.Items.Add(DESC_UPCE);
        }

        /// <summary>
        /// Mirror of DisplaySelectedTypes that lists each type whose bit is clear, so a BarcodeType
        /// of 0 puts all twelve types here.
        /// </summary>
        private void DisplayCapableTypes()
        {
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.Codabar) == 0)
                lstCapable.Items.Add(DESC_CODABAR);
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.Code11) == 0)
                lstCapable.Items.Add(DESC_CODE11);
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.Code128) == 0)
                lstCapable.Items.Add(DESC_CODE128);
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.Code39) == 0)
                lstCapable.Items.Add(DESC_CODE39);
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.EAN13) == 0)
                lstCapable.Items.Add(DESC_EAN13);
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.EAN8) == 0)
                lstCapable.Items.Add(DESC_EAN8);
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.Industrial20F5) == 0)
                lstCapable.Items.Add(DESC_INDUSTRIAL20F5);
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.Interleaved2of5) == 0)
                lstCapable.Items.Add(DESC_INTERLEAVED2OF5);
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.Matrix2of5) == 0)
                lstCapable.Items.Add(DESC_MATRIX2OF5);
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.Plessey) == 0)
                lstCapable.Items.Add(DESC_PLESSEY);
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.UPCA) == 0)
                lstCapable.Items.Add(DESC_UPCA);
            if ((m_bibarcodeprops.BarcodeType & (int)BIBarcodeType.UPCE) == 0)
                lstCapable.Items.Add(DESC_UPCE);
        }
        /// <summary>
        /// Maps one description back to a single type. Text that matches none of the twelve
        /// descriptions falls back to Code39.
        /// </summary>
        private BIBarcodeType EnumBarType(string desc)
        {
            BIBarcodeType bartype = BIBarcodeType.Code39;
            if (desc == DESC_CODABAR)
                bartype = BIBarcodeType.Codabar;
            else if (desc == DESC_CODE11)
                bartype = BIBarcodeType.Code11;
            else if (desc == DESC_CODE128)
                bartype = BIBarcodeType.Code128;
            else if (desc == DESC_CODE39)
                bartype = BIBarcodeType.Code39;
            else if (desc == DESC_EAN13)
                bartype = BIBarcodeType.EAN13;
            else if (desc == DESC_EAN8)
                bartype = BIBarcodeType.EAN8;
            else if (desc == DESC_INDUSTRIAL20F5)
                bartype = BIBarcodeType.Industrial20F5;
            else if (desc == DESC_INTERLEAVED2OF5)
                bartype = BIBarcodeType.Interleaved2of5;
            else if (desc == DESC_MATRIX2OF5)
                bartype = BIBarcodeType.Matrix2of5;
            else if (desc == DESC_PLESSEY)
                bartype = BIBarcodeType.Plessey;
            else if (desc == DESC_UPCA)
                bartype = BIBarcodeType.UPCA;
            else if (desc == DESC_UPCE)
                bartype = BIBarcodeType.UPCE;
            return bartype;
        }

        /// <summary>
        /// Inverse of EnumBarType. A value that matches none of the twelve checked types returns an
        /// empty string.
        /// </summary>
        private string GetBarTypeString(BIBarcodeType bartype)
        {
            string desc = "";
            if (bartype == BIBarcodeType.Codabar)
                desc = DESC_CODABAR;
            else if (bartype == BIBarcodeType.Code11)
                desc = DESC_CODE11;
            else if (bartype == BIBarcodeType.Code128)
                desc = DESC_CODE128;
            else if (bartype == BIBarcodeType.Code39)
                desc = DESC_CODE39;
            else if (bartype == BIBarcodeType.EAN13)
                desc = DESC_EAN13;
            else if (bartype == BIBarcodeType.EAN8)
                desc = DESC_EAN8;
            else if (bartype == BIBarcodeType.Industrial20F5)
                desc = DESC_INDUSTRIAL20F5;
            else if (bartype == BIBarcodeType.Interleaved2of5)
                desc = DESC_INTERLEAVED2OF5;
            else if (bartype == BIBarcodeType.Matrix2of5)
                desc = DESC_MATRIX2OF5;
            else if (bartype == BIBarcodeType.Plessey)
                desc = DESC_PLESSEY;
            else if (bartype == BIBarcodeType.UPCA)
                desc = DESC_UPCA;
            else if (bartype == BIBarcodeType.UPCE)
                desc = DESC_UPCE;
            return desc;
        }

        /// <summary>
        /// Moves the selected row of lstfrom to the end of lstto and selects it there, then keeps a
        /// selection in lstfrom at the same position, or at the last row if that position is gone.
        /// Example: with three rows and index 2 selected, removing that row leaves two; 2 is past
        /// the last index 1, so index 1 is selected.
        /// </summary>
        private void TransferRow(ListBox lstfrom,ListBox lstto)
        {
            int idx2 = -1;
            int curidx = -1;
            string desc = "";

            // With no selection in the source list, the click does nothing.
            if (lstfrom.SelectedIndex < 0)
                return;

            curidx = lstfrom.SelectedIndex;

            desc = lstfrom.Items[curidx].ToString();

            // The text is read before RemoveAt, because removal shifts the later rows and curidx
            // would then point to a different row.
            lstfrom.Items.RemoveAt(curidx);

            lstto.Items.Add(desc);
            idx2 = lstto.Items.Count - 1;

            lstto.SelectedIndex = idx2;

            // When the source list becomes empty, no index is set, since setting SelectedIndex on
            // an empty ListBox to anything but -1 throws ArgumentOutOfRangeException.
            if (lstfrom.Items.Count > 0)
            {
                if (curidx > (lstfrom.Items.Count - 1))
                    lstfrom.SelectedIndex = lstfrom.Items.Count - 1;
                else
                    lstfrom.SelectedIndex = curidx;
            }

        }

        /// <summary>
        /// The moved type counts toward BarcodeType only once OK runs UpdateBarType.
        /// </summary>
        private void btnAdd_Click(object sender, EventArgs e)
        {
            TransferRow(lstCapable, lstSelected);
        }

        private void btnRemove_Click(object sender, EventArgs e)
        {            
            TransferRow(lstSelected,lstCapable);
        }

        /// <summary>
        /// Releases the designer container, if there is one, before the base Form cleanup runs.
        /// </summary>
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
            this.btnRemove.Location = new System.Drawing.Point(192, 57);
            this.btnRemove.Name = "btnRemove";
            this.btnRemove.Size = new System.Drawing.Size(97, 23);
            this.btnRemove.TabIndex = 5;
            this.btnRemove.Text = "<< Remove";
            this.btnRemove.UseVisualStyleBackColor = true;
            this.btnRemove.Click += new System.EventHandler(this.btnRemove_Click);
            // 
            // btnAdd
            // 
            this.btnAdd.Location = new System.Drawing.Point(192, 19);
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
            this.btnOK.Location = new System.Drawing.Point(173, 245);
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
            this.btnCancel.Location = new System.Drawing.Point(264, 245);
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
            // frmdbacBIBarcodeProps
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
            this.Name = "frmdbacBIBarcodeProps";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Barcode Module";
            this.Shown += new System.EventHandler(this.frmdbacBIBarcodeProps_Shown);
            this.gpType.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

    }
}
