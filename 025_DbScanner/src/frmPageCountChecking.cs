/*
 * Shows expected and actual batch, document and page counts side by side, lets the user type the
 * expected ones, and on OK records them and sets the state of the selected batches. The caller
 * fills lstSelectedBatch, and can pass a parameter table, before the form loads. Load then reads
 * the stored profile log of the first selected batch into the two count objects and the text
 * boxes. SetColor marks each actual box yellow while it differs from its expected box. On OK the
 * counts are parsed back and compared, and when a "ViewEnteredValues" parameter was passed they
 * are written through DbScannerHelper along with a Checked or Invalid state.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using Infragistics.Win;


using DbScanner.BusinessEntities;
using DbScanner.Helpers;


namespace DbScanner
{
    public partial class frmPageCountChecking : Form
    {
        

        #region Declaration
        /// <summary>
        /// Expected counts: Load fills them from the profile log and OK overwrites them from the
        /// expected boxes. OK also hands this object to UpdateProfilesLog.
        /// </summary>
        public ExpectedBatch expectedBatch;
        /// <summary>
        /// Actual counts, held in the same type as the expected ones. OK replaces this with a new
        /// instance parsed from the read-only actual boxes.
        /// </summary>
        public ExpectedBatch actualBatch;
        /// <summary>
        /// Parameters from the caller. With the parameterless constructor this stays empty, so OK
        /// skips every batch update. SetScanWizardToolbarStatus replaces it with a new table of
        /// results.
        /// </summary>
        Hashtable hasParam = new Hashtable();
        public ScanMode scanMode { get; set; }
        /// <summary>
        /// Stays "0" unless the caller's table has a "ViewEnteredValues" entry. It is passed back
        /// out with the toolbar-status parameters.
        /// </summary>
        public string ViewEnteredValues = "0";
        #endregion
        //For use to check and update state of selected batch
        public List<Batch> lstSelectedBatch = new List<Batch>();
        /// <summary>
        /// Receives error text by ref from the DbScannerHelper calls. Its value is not inspected in
        /// this class.
        /// </summary>
        private string errMsg = "";

        #region Constructor
        /// <summary>
        /// Registers the form with UIFactory and restores the last saved bounds and window state.
        /// When no setting exists it falls back to 200, 100 and 615 by 195, with state 0, which is
        /// FormWindowState.Normal. hasParam stays empty.
        /// </summary>
        public frmPageCountChecking()
        {
            InitializeComponent();

            UIFactory.Instance.AddForm(this);

            expectedBatch = new ExpectedBatch();
            actualBatch = new ExpectedBatch();
            this.Left = SyriRia.RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbScanner\\PageCountChecking", "Left", 200);
            this.Top = SyriRia.RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbScanner\\PageCountChecking", "Top", 100);
            this.Width = SyriRia.RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbScanner\\PageCountChecking", "Width", 615);
            this.Height = SyriRia.RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbScanner\\PageCountChecking", "Height", 195);
            FormWindowState formWindowState = (FormWindowState)SyriRia.RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbScanner\\PageCountChecking", "State", 0);
            this.WindowState = formWindowState;
        }
        /// <summary>
        /// Same setup as the parameterless constructor, but keeps the caller's table. The batch
        /// updates in the OK handler therefore run when that table contains "ViewEnteredValues".
        /// </summary>
        public frmPageCountChecking(Hashtable pHasParam)
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
            expectedBatch = new ExpectedBatch();
            actualBatch = new ExpectedBatch();

            hasParam = pHasParam;
            if (hasParam.Contains("ViewEnteredValues"))
            {
                // A null value stored under this key would throw on ToString.
                ViewEnteredValues = hasParam["ViewEnteredValues"].ToString();
            }
            this.Left = SyriRia.RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbScanner\\PageCountChecking", "Left", 200);
            this.Top = SyriRia.RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbScanner\\PageCountChecking", "Top", 100);
            this.Width = SyriRia.RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbScanner\\PageCountChecking", "Width", 615);
            this.Height = SyriRia.RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbScanner\\PageCountChecking", "Height", 195);
            FormWindowState formWindowState = (FormWindowState)SyriRia.RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbScanner\\PageCountChecking", "State", 0);
            this.WindowState = formWindowState;
            
        }
        #endregion

        #region btnOK
        /// <summary>
        /// Blank expected boxes become "0" first, so an empty box counts as zero instead of failing
        /// the parse. Any parse failure returns before Close is reached. One example is 3000000000,
        /// which the digits-only filter allows but which exceeds int.MaxValue.
        /// </summary>
        private void bntOK_Click(object sender, EventArgs e)
        {
            if (txtExpBatch.Text.Trim() == "") txtExpBatch.Text = "0";
            if (txtExpDocument.Text.Trim() == "") txtExpDocument.Text = "0";
            if (txtExpPage.Text.Trim() == "") txtExpPage.Text = "0";
            try
            {
                expectedBatch.NumOfBatch = int.Parse(txtExpBatch.Text);
                expectedBatch.NumOfDocument = int.Parse(txtExpDocument.Text);
                expectedBatch.NumOfPage = int.Parse(txtExpPage.Text);

                // The actual boxes are read-only, so these parses read the numbers Load wrote. An
                // empty actual box is not defaulted, and int.Parse("") throws here.
                actualBatch = new ExpectedBatch();
                actualBatch.NumOfBatch = int.Parse(txtActBatch.Text);
                actualBatch.NumOfDocument = int.Parse(txtActDocument.Text);
                actualBatch.NumOfPage = int.Parse(txtActPage.Text);

              
            }
            catch
            {
                return;
            }
            // Batch logging and state changes happen only when this key is present; its value is
            // not checked.
            if (hasParam.Contains("ViewEnteredValues"))
            {
               
                foreach (Batch item in lstSelectedBatch)
                {
                    // Starts with only this batch's name for UpdateProfilesLog. The same variable
                    // is then reused for the list of batches whose state is set.
                    List<string> lstProfilesLog = new List<string>();
                    lstProfilesLog.Add(item.Name);
                    // All three counts must match for the checked branch. For example, expected
                    // 1/10/50 against actual 1/10/49 takes the invalid branch.
                    if (expectedBatch.NumOfBatch == actualBatch.NumOfBatch &&
                      expectedBatch.NumOfDocument == actualBatch.NumOfDocument &&
                      expectedBatch.NumOfPage == actualBatch.NumOfPage)
                    {
                        errMsg = "";
                        DbScannerHelper.UpdateProfilesLog(lstProfilesLog, this.expectedBatch, ref errMsg);

                        BatchState state = BatchState.Checked;
                        item.State = state;
                        // A "BatchState" parameter overrides the state sent to
                        // UpdateBatchesStatus. item.State was already set to Checked on the line
                        // above.
                        if (hasParam.Contains("BatchState"))
                            state = (BatchState)hasParam["BatchState"];

                        // When the batch has a profile log, the state goes to every batch in its
                        // InvalidBatches, not to this batch alone. Without a log, the list still
                        // holds only this batch's name.
                        ProfileLog objProfileLog = DbScannerHelper.GetProfileLogByBatch(item.Name);

                        if (objProfileLog != null)
                        {
                            lstProfilesLog = new List<string>();
                            foreach (InvalidBatch objInvBatch in objProfileLog.InvalidBatches)
                            {
                                lstProfilesLog.Add(objInvBatch.Name);
                            }
                            
                        }
                        DbScannerHelper.UpdateBatchesStatus(lstProfilesLog, state, ref errMsg);
                        // Tag records the outcome. SetScanWizardToolbarStatus passes it on as
                        // "Close", and FormClosing compares it.
                        this.Tag = "OK";
                    }

                    else
                    {
                        // The entered expected counts are logged even when they differ from the
                        // actual ones.
                        DbScannerHelper.UpdateProfilesLog(lstProfilesLog, this.expectedBatch, ref errMsg);

                        // Same list handling as the matching branch, but the default state is
                        // Invalid, and the dialog result is set to OK with Tag "FAILED".
                        BatchState state = BatchState.Invalid;
                        if (hasParam.Contains("BatchState"))
                            state = (BatchState)hasParam["BatchState"];
                        ProfileLog objProfileLog = DbScannerHelper.GetProfileLogByBatch(item.Name);

                        if (objProfileLog != null)
                        {
                            lstProfilesLog = new List<string>();
                            foreach (InvalidBatch objInvBatch in objProfileLog.InvalidBatches)
                            {
                                lstProfilesLog.Add(objInvBatch.Name);

                            }
                        }

                        DbScannerHelper.UpdateBatchesStatus(lstProfilesLog, state, ref errMsg);
                        this.DialogResult = DialogResult.OK;
                        this.Tag = "FAILED";
                    }
                }
                


            }
            

            try
            {
                // Reached only after all six parses succeeded and the text is unchanged, so this
                // normally repeats expectedBatch.NumOfDocument.
                DbScannerHelper.LastNumOfDocEntered = int.Parse(txtExpDocument.Text);
            }
            catch
            {
                DbScannerHelper.LastNumOfDocEntered = 0;
            }
            this.Close();
        }




        #endregion

        #region frmPageCountChecking_Load
        /// <summary>
        /// Only the first selected batch's profile log is read. With no selection or no log, the
        /// boxes show whatever the two public count objects already hold. Any exception is
        /// swallowed, which can leave the boxes partly filled, and the colors are still applied.
        /// </summary>
        private void frmPageCountChecking_Load(object sender, EventArgs e)
        {
            try
            {
                ProfileLog objProfileLog = null;
                if (lstSelectedBatch.Count > 0)
                {
                    Batch item = lstSelectedBatch[0];
                    objProfileLog = DbScannerHelper.GetProfileLogByBatch(item.Name);
                    if (objProfileLog != null)
                    {
                        actualBatch.NumOfBatch = objProfileLog.ActBatch;
                        actualBatch.NumOfDocument = objProfileLog.ActDoc;
                        actualBatch.NumOfPage = objProfileLog.ActPage;

                        expectedBatch.NumOfBatch = objProfileLog.ExpBatch;
                        expectedBatch.NumOfDocument = objProfileLog.ExpDoc;
                        expectedBatch.NumOfPage = objProfileLog.ExpPage;
                    }
                }
                
                txtExpBatch.Text = expectedBatch.NumOfBatch.ToString();
                txtExpDocument.Text = expectedBatch.NumOfDocument.ToString();
                txtExpPage.Text = expectedBatch.NumOfPage.ToString();

                // The actual boxes are filled after the expected ones, so the explicit SetColor
                // calls below set the final colors.
                txtActBatch.Text = actualBatch.NumOfBatch.ToString();
                txtActDocument.Text = actualBatch.NumOfDocument.ToString();
                txtActPage.Text = actualBatch.NumOfPage.ToString();
            }
            catch
            {
                
            }
            SetColor(txtExpBatch, txtActBatch);
            SetColor(txtExpDocument, txtActDocument);
            SetColor(txtExpPage, txtActPage);
        }
        #endregion
        #region setScanWizardToolbarStatus
        /// <summary>
        /// Raised by SetScanWizardToolbarStatus. With no subscriber the invocation throws, and the
        /// empty catch there swallows it.
        /// </summary>
        public event Ultils.SetScanWizardToolbarStatus setScanWizardToolbarStatus;
        public string ToolbarName;

        /// <summary>
        /// Packs the dialog's results into a new table and raises setScanWizardToolbarStatus with
        /// it. The new table replaces hasParam, so this form no longer sees the caller's parameters
        /// afterward.
        /// </summary>
        private void SetScanWizardToolbarStatus()
        {
            hasParam = new Hashtable();
            hasParam.Add("ToolbarName", this.ToolbarName);
            hasParam.Add("dlgResult", this.DialogResult);
            hasParam.Add("Close", this.Tag);
            hasParam.Add("ExpectedBatch", this.expectedBatch);
            hasParam.Add("ActualBatch", this.actualBatch);
            hasParam.Add("ViewEnteredValues", this.ViewEnteredValues);
            hasParam.Add("SelectedBatch", lstSelectedBatch);
            List<string> lstSelectedBatchString = new List<string>();
            foreach (Batch objBatch in lstSelectedBatch)
            {
                lstSelectedBatchString.Add(objBatch.Name);
            }
            // "SelectedBatch" always carries the Batch list, while the list of names is added only
            // when at least one batch is selected.
            if (lstSelectedBatchString.Count > 0)
                hasParam.Add("lstSelectedBatch", lstSelectedBatchString);
            try
            {
                setScanWizardToolbarStatus(hasParam);
            }
            catch { }
        }

        #endregion

        #region btnCancel
        /// <summary>
        /// Closes without changing counts or batch states; btnCancel carries DialogResult.Cancel.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }
        #endregion 

        #region Save setting before extite
        /// <summary>
        /// Bounds are saved only in Normal state, so a maximized or minimized size never overwrites
        /// the restored one. The window state itself is not saved here.
        /// </summary>
        private void frmPageCountChecking_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (WindowState == FormWindowState.Normal)
            {
                SyriRia.RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbScanner\\PageCountChecking", "Left", this.Left);
                SyriRia.RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbScanner\\PageCountChecking", "Top", this.Top);
                SyriRia.RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbScanner\\PageCountChecking", "Width", this.Width);
                SyriRia.RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbScanner\\PageCountChecking", "Height", this.Height);
            }
            // This handler only ever sets e.Cancel to false, so it never blocks closing.
            if (((string)this.Tag != "CloseFromMain") && (hasParam.Count == 0))
                e.Cancel = false;
        }
        #endregion

        #region UpdateBatch
        /// <summary>
        /// Rereads the profile logs, then marks Checked every selected batch whose stored actual
        /// and expected counts all match. Batches without a log, or with any difference, are not
        /// sent. With no selection, UpdateBatchesStatus still gets an empty list.
        /// </summary>
        public void UpdateBatchToChecked()
        {

            List<string> lstProfilesLog = new List<string>();
            errMsg = "";

            DbScannerHelper.ReadProfilesLog();
            foreach (Batch item in lstSelectedBatch)
            {


                ProfileLog objProfileLog = DbScannerHelper.GetProfileLogByBatch(item.Name);
                if (objProfileLog != null)
                {
                    if (objProfileLog.ActBatch == objProfileLog.ExpBatch &&
                        objProfileLog.ActDoc == objProfileLog.ExpDoc &&
                        objProfileLog.ActPage == objProfileLog.ExpPage)
                    {
                        lstProfilesLog.Add(item.Name);
                    }
                }
            }
            DbScannerHelper.UpdateBatchesStatus(lstProfilesLog, BatchState.Checked, ref errMsg);
        }
        #endregion
        #region Validate QuantityBatch

        /// <summary>
        /// Digit filter repeated for all six boxes: control keys such as Backspace pass, and every
        /// other non-digit is dropped. Pasted text bypasses KeyPress, so OK's parses can still meet
        /// non-digits.
        /// </summary>
        private void txtExpBatch_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (!(char.IsControl(e.KeyChar)) && !(char.IsDigit(e.KeyChar)))
                e.Handled = true;
        }

        private void txtExpDocument_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (!(char.IsControl(e.KeyChar)) && !(char.IsDigit(e.KeyChar)))
                e.Handled = true;
        }

        private void txtExpPage_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (!(char.IsControl(e.KeyChar)) && !(char.IsDigit(e.KeyChar)))
                e.Handled = true;
        }

        /// <summary>
        /// The actual boxes are read-only, so this filter sees no typed edits there.
        /// </summary>
        private void txtActBatch_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (!(char.IsControl(e.KeyChar)) && !(char.IsDigit(e.KeyChar)))
                e.Handled = true;
        }

        private void txtActDocument_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (!(char.IsControl(e.KeyChar)) && !(char.IsDigit(e.KeyChar)))
                e.Handled = true;
        }

        private void txtActPage_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (!(char.IsControl(e.KeyChar)) && !(char.IsDigit(e.KeyChar)))
                e.Handled = true;
        }
        #endregion
        #region Set Color
        /// <summary>
        /// Each expected box recolors its actual counterpart as its text changes.
        /// </summary>
        private void txtExpBatch_TextChanged(object sender, EventArgs e)
        {
            SetColor(txtExpBatch, txtActBatch);
        }

        private void txtExpDocument_TextChanged(object sender, EventArgs e)
        {
            SetColor(txtExpDocument, txtActDocument);
        }

        private void txtExpPage_TextChanged(object sender, EventArgs e)
        {
            SetColor(txtExpPage, txtActPage);
        }

        /// <summary>
        /// Compares raw text, not numbers, so "007" against "7" is a mismatch and shows yellow,
        /// while equal text shows white. Nothing happens while no batch is selected. A new
        /// Appearance is assigned on every call.
        /// </summary>
        public void SetColor(Infragistics.Win.UltraWinEditors.UltraTextEditor txtExpectedValue, Infragistics.Win.UltraWinEditors.UltraTextEditor txtActualValue)
        {
            if (lstSelectedBatch.Count > 0)
            {
                Infragistics.Win.Appearance apperance = new Infragistics.Win.Appearance();

                if (txtExpectedValue.Text != txtActualValue.Text)
                {
                    apperance.BackColor = Color.Yellow;
                }
                else
                {
                    apperance.BackColor = Color.White;
                }
                txtActualValue.Appearance = apperance;
            }
        }
        #endregion
    }
}
