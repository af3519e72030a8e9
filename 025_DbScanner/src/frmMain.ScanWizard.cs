/*
 * Runs the main form's scan wizard and one-click features. It rebuilds one-click toolbar buttons
 * from the loaded scan profiles. It drives the step sequence kept in the shared
 * DbScannerHelper.oneClickToolbars list through its IsNextItem and IsProcessed flags. It fills
 * destination field defaults from barcodes or header values, steps selected batches back a state,
 * and colors grid rows from the profile log. Most methods share the form fields m_scanProfile,
 * m_ProfileList, runningForm and scanMode, so ReloadScanScanWizard must run after the profile list
 * changes to keep the selected profile, toolbar buttons and step flags consistent.
 */
using System;
using System.IO;
using System.Data;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using Microsoft.Win32;
using System.ComponentModel;
using System.Collections.Generic;

using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinListBar;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinTabControl;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using BusinessEntities = DbScanner.BusinessEntities;
using DbScanner.Helpers;
using DbAcquire;

namespace DbScanner
{
    public partial class frmMain : System.Windows.Forms.Form
    {
        #region Protected methods
        public void CreateNewDocument(ref BusinessEntities.Batch batch, ref BusinessEntities.Document doc)
        {
            // Passes an empty string as the third argument, so callers that need no extra value
            // can use the shorter form.
            CreateNewDocument(ref batch, ref doc, "");
        }

        public void PopulateFieldsFromBarcodes(List<Barcode> barcodes)
        {
            // With no barcodes the profile's field defaults are left as they were.
            if (barcodes == null || barcodes.Count < 1)
            {
                return;
            }

            // Only barcodes shaped like "$Name$Value" are used. For "$Invoice No$123" the second
            // '$' is at index 11, the name is the 10 characters after the first '$' with spaces
            // changed to underscores ("Invoice_No"), and the value is "123".
            int idx = -1;
            List<string> barcodeFieldNames = new List<string>();
            List<string> barcodeFieldValues = new List<string>();
            foreach (Barcode b in barcodes)
            {
                idx = b.Value.IndexOf("$", 1);
                // The search for the second '$' starts at index 1, so idx > 0 means a closing '$'
                // exists after the leading one; barcodes without it are ignored.
                if( b.Value.StartsWith("$") && idx > 0)
                {
                    barcodeFieldNames.Add(
                        b.Value.Substring(1, idx-1).Replace(" ", "_")
                        );

                    barcodeFieldValues.Add(b.Value.Substring(idx + 1));
                }
            }

            // Without any "$Name$Value" barcode nothing else is done.
            if(barcodeFieldNames.Count < 1)
            {
                return;
            }

            // Only fields of the profile's first table are matched. Names are compared exactly,
            // and when two barcodes share a name, IndexOf returns the first, so the first
            // barcode's value wins.
            foreach(BusinessEntities.DestinationField df in m_scanProfile.Tables[0].Fields)
            {
                idx = barcodeFieldNames.IndexOf(df.FieldName);

                if (idx >= 0)
                {
                    df.DefaultValue = barcodeFieldValues[idx];
                }
            }
        }

        /// <summary>
        /// Expects fieldValue[0] to be a field name and fieldValue[1] its value. Only fields
        /// flagged as batch or document header get the value; every such field with that name in
        /// the first table is updated.
        /// </summary>
        public void PopulateFromBatchDocHeader(string[] fieldValue)
        {
            foreach (BusinessEntities.DestinationField df in m_scanProfile.Tables[0].Fields)
            {
                if(df.FieldName == fieldValue[0])
                {
                    if(df.BatchHeader || df.DocumentHeader  )
                    {
                        df.DefaultValue = fieldValue[1];
                    }
                }
                   
             }
        }

        protected void SetScanWizardToolbarStatus(System.Collections.Hashtable hasParam)
        {
        }

        protected void UpdateScanProfileValue(BusinessEntities.ScanProfile scanProfile)
        {
            // Replaces the form's current profile reference; the toolbar and step flags are not
            // rebuilt here.
            this.m_scanProfile = scanProfile;
        }

        protected void BuildOneClickToolbar()
        {
            // Without a server no one-click buttons are built, and any existing ones stay in
            // place.
            if( missingServer){ return; }

            if (runningForm != null)
            {
                runningForm.Close();
            }

             
            // Keys are collected first and removed in a second loop because removing tools while
            // enumerating the Tools collection would break the enumeration.
            List<string> toolNames = new List<string>();
            foreach (Infragistics.Win.UltraWinToolbars.ToolBase tb in this.tbmMainToolbar.Tools)
            {
                if (tb.Key.IndexOf(oneClickId) > -1)
                {
                    toolNames.Add(tb.Key);
                }
            }

            foreach (string s in toolNames)
            {
                // Each one-click key is removed from the manager's shared tool collection and then
                // from the one-click toolbar. The toolbar removal is wrapped so a missing toolbar
                // or tool does not stop the loop.
                this.tbmMainToolbar.Tools.Remove(new Infragistics.Win.UltraWinToolbars.ButtonTool(s));
                try
                {
                    this.tbmMainToolbar.Toolbars["tbmOneClickToolbar"].Tools.Remove(new Infragistics.Win.UltraWinToolbars.ButtonTool(s));
                }
                catch { }    // bypass any exception when removing button    

            }

            string btnKey ;
            Infragistics.Win.UltraWinToolbars.ButtonTool btn;
            foreach( BusinessEntities.ScanProfile sp in this.m_ProfileList)
            {
                if (sp.ToolbarOneClick)
                {
                    // The key joins oneClickId with the profile id, which is the same substring
                    // the cleanup above searches for, so buttons made here are found and removed
                    // on the next rebuild. The profile id is also stored in Tag for the click
                    // handler.
                    btnKey = oneClickId + sp.ProfileId;
                    btn = new Infragistics.Win.UltraWinToolbars.ButtonTool(btnKey);
                    if (this.tbmMainToolbar.Tools.Exists(btnKey))
                    {
                        this.tbmMainToolbar.Tools.Remove(btn);
                    }

                    btn.SharedProps.Caption = sp.ProfileName;
                    btn.SharedProps.Tag = sp.ProfileId;
                    btn.SharedProps.AppearancesLarge.Appearance.Image = GetOneClickIcon();

                    btn.InstanceProps.IsFirstInGroup = true; 
                    this.tbmMainToolbar.Tools.Add(btn);
                    try
                    {
                        // Inserting at position 0 puts each button at the front, so the toolbar
                        // shows them in reverse list order: profiles A then B appear as B, A.
                        this.tbmMainToolbar.Toolbars["tbmOneClickToolbar"].Tools.InsertTool(0, btnKey);
                    }
                    catch { }    // bypass any exception when inserting button    
                }
            }
        }

        protected void EnableScanWizardToolbar(bool enable)
        {
            // Applies the same enabled state to every tool on the scan wizard toolbar, including
            // Undo.
            foreach (Infragistics.Win.UltraWinToolbars.ToolBase tb in this.tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools)
            {
                tb.SharedProps.Enabled = enable;
            }
        }

        private Bitmap GetOneClickIcon()
        {
            return DbScanner.Properties.Resources.Printer_Forward24;
        }
         
        protected void UpdateProcessed(string processedToolbarName)
        {
            foreach (OneClickToolbar toolbar in DbScannerHelper.oneClickToolbars)
            {
                if (toolbar.Name == processedToolbarName)
                {
                    toolbar.IsProcessed = true;
                    // The scan properties and scan image steps stay enabled after being processed,
                    // so they can be run again; any other step's one-click button is disabled once
                    // done. Only the first entry with the name is updated.
                    if (!(processedToolbarName == "tbiScanProperties" || processedToolbarName == "tbiScanImage"))
                    {
                        this.tbmMainToolbar.Toolbars["tbmOneClickToolbar"].Tools[toolbar.Name].SharedProps.Enabled = false;
                    }
                    break;
                }
            }
        }

        protected void RunNextItem(string processedToolbarName)
        {
        }

        protected string GetNextItem(string processedToolbarName)
        {
            // Returns the name of the entry right after the given step in the shared step list, or
            // an empty string if the name is not in the list.
            int idx = DbScannerHelper.oneClickToolbars.FindIndex(item => item.Name == processedToolbarName);
            if (idx >= 0)
            {
                return DbScannerHelper.oneClickToolbars[idx + 1].Name;
            }
            return "";
        }

        protected string GetNextItem()
        {
            // Returns the first step flagged as next. If no step is flagged, it falls back to the
            // scan image step.
            OneClickToolbar nextToolbar = DbScannerHelper.oneClickToolbars.Find(item => item.IsNextItem == true);
            if (nextToolbar != null)
            {
                return nextToolbar.Name;
            }
            return "tbiScanImage";
        }


        protected string GetPreItem(string processedToolbarName)
        {
            // Mirror of GetNextItem(string): returns the step just before the given one, or an
            // empty string when the name is not found.
            int idx = DbScannerHelper.oneClickToolbars.FindIndex(item => item.Name == processedToolbarName);
            if (idx >= 0)
            {
                return DbScannerHelper.oneClickToolbars[idx - 1].Name;
            }
            return "";
        }

        protected void EnableNextItem(string processedToolbarName)
        {
        }
         

        protected void Undo()
        {
            List<string> lstUndoneBatch = new List<string>();

            // Each selected batch, document or page is mapped to its owning batch. Other objects
            // are skipped.
            foreach (Object obj in m_SelectedObjects)
            {
                BusinessEntities.Batch batch = obj as BusinessEntities.Batch;
                if (batch == null)
                {
                    BusinessEntities.Document document = obj as BusinessEntities.Document;
                    if (document != null)
                    {
                        batch = document.ParentBatch;
                    }
                    else
                    {
                        BusinessEntities.Page page = obj as BusinessEntities.Page;
                        if (page != null)
                        {
                            batch = page.ParentDocument.ParentBatch;
                        }
                    }
                }

                if (batch == null) { continue; }

                // The batch is looked up again by name in the shared DbScannerHelper.Batches list,
                // so the state change applies to the instance the rest of the form uses, not to
                // the selected object.
                batch = DbScannerHelper.Batches.Find(item => item.Name == batch.Name);
                if (batch == null) { continue; }

                // The state goes back one step. When it lands on Reviewed or Unchecked,
                // verification is cleared: each document's verified flag is set to 0 and each
                // page's front and back image OK flags to false.
                batch.State = DbScannerHelper.GetPreStatus(batch);
                if ( batch.State == BatchState.Reviewed || batch.State == BatchState.Unchecked)
                {
                    foreach(BusinessEntities.Document d in batch.Documents)
                    {
                        d.lDocVerified = 0;
                        foreach(BusinessEntities.Page p in d.Pages)
                        {
                            p.ScanImage.FrontImageOk = false;
                            p.ScanImage.BackImageOk = false;
                        }
                    }
                }

                errMsg = "";
                // Saves the batch to its folder. If the write reports an error, the batch is left
                // out of the success list and the shared list is not updated.
                batch.Write(batch.Path + "//" + batch.Name, ref errMsg);
                if (errMsg != "") { continue; }

                lstUndoneBatch.Add(batch.Name);

                DbScannerHelper.UpdateBatches(batch);
            }

            if (lstUndoneBatch.Count > 0)
            {
                MessageBoxEx.ShowInformationMessage(
                        string.Join(", ", lstUndoneBatch.ToArray()) + " " +
                        ZALBEREN.Globalization.MessageFactory.GetString("UndoneSuccessfully"),
                        System.Windows.Forms.Application.ProductName);
                // After a successful undo the first undone batch becomes the selected object
                // before the tree view is refreshed.
                m_SelectedObject = DbScannerHelper.Batches.Find(item => item.Name == lstUndoneBatch[0]);
                UpdateTreeViewLayoutDisplay();
            }
            else
            {
                MessageBoxEx.ShowInformationMessage(
                    ZALBEREN.Globalization.MessageFactory.GetString("NoBatchUndone"),
                    System.Windows.Forms.Application.ProductName);
            }
        }

        protected bool RunNextItem1(string name)
        {
            // Closes any open wizard form, then enables the scan wizard button of the first step
            // flagged as next. Returns false when no step is flagged.
            CloseRunningForm();

            OneClickToolbar nextToolbar = new OneClickToolbar();
            for (int i = 0; i < DbScannerHelper.oneClickToolbars.Count; i++)
            {
                if (DbScannerHelper.oneClickToolbars[i].IsNextItem == true)
                {
                    nextToolbar = DbScannerHelper.oneClickToolbars[i];
                     
                    Infragistics.Win.UltraWinToolbars.ButtonTool toolbar = (Infragistics.Win.UltraWinToolbars.ButtonTool)this.tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools[nextToolbar.Name];

                    toolbar.SharedProps.Enabled = true;

                    return true;
                }
            }

            return false;
        }
         

        protected void UpdateRunNextItem()
        {
            //Reset value of  IsNextItem     
            CloseRunningForm();
            OneClickToolbar nextToolbar = new OneClickToolbar();
            // Makes the scan image step the only one flagged as next.
            foreach( OneClickToolbar toolbar in DbScannerHelper.oneClickToolbars)
            {
                if (toolbar.Name == "tbiScanImage")
                {
                    toolbar.IsNextItem = true;
                }
                else
                {
                    toolbar.IsNextItem =false;
                }
            }
        }

        protected void InitNextItem()
        {
            //Reset value of  tbiScanProperties
            CloseRunningForm();
            OneClickToolbar nextToolbar = new OneClickToolbar();
            // Only in one-click or new-batch mode is the entry at index 1 flagged as next and its
            // scan wizard button enabled. Other entries' flags are left unchanged, and the list
            // must hold at least two entries.
            if (scanMode == ScanMode.OneClick || scanMode == ScanMode.CreateNewBatch)
            {
                DbScannerHelper.oneClickToolbars[1].IsNextItem = true;

                Infragistics.Win.UltraWinToolbars.ButtonTool toolbar = (Infragistics.Win.UltraWinToolbars.ButtonTool)this.tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools[DbScannerHelper.oneClickToolbars[1].Name];
                switch (scanMode)
                {
                    
                    default:
                        toolbar.SharedProps.Enabled = true;
                        break;
                }
            }
        }

        protected void ResetNextItem()
        {
            //Reset value of  tbiScanProperties
            for (int i = 0; i < DbScannerHelper.oneClickToolbars.Count; i++)
            {
                if (i == 1)
                {
                    DbScannerHelper.oneClickToolbars[i].IsNextItem = true;
                }
                else
                {
                    DbScannerHelper.oneClickToolbars[i].IsNextItem = false;
                }
            }
        }

        protected void AssignRunningForm(Form form)
        {
            // The previous form is always closed first, so at most one wizard form is tracked.
            // Passing null only closes the current one.
            CloseRunningForm();

            if (form != null)
            {
                runningForm = form;
            }
        }

        private void CloseRunningForm()
        {
            if (runningForm != null)
            {
                // The tag is set before Close so it is already on the form while the form's
                // closing events run.
                runningForm.Tag = "CloseFromMain";
                runningForm.Close();
            }
        }

        #endregion

        #region Public methods
        public void ReloadScanScanWizard(BusinessEntities.ScanProfiles profiles)
        {
            // A null profile list is treated as empty. With no profiles the wizard toolbar is
            // disabled and no profile is selected.
            m_ProfileList = profiles ?? new BusinessEntities.ScanProfiles();

            if (m_ProfileList.Count == 0)
            {
                EnableScanWizardToolbar(false);
                m_scanProfile = null;
            }
            else if (m_scanProfile == null)
            {
                m_scanProfile = m_ProfileList[0];
            }
            else
            {
                // The current profile and both active profiles are looked up again by id in the
                // new list, so the form holds the new list's objects rather than the old ones.
                m_scanProfile = m_ProfileList.GetProfileById(m_scanProfile.ProfileId);
            }

            // Rebuilt after the selected profile is resolved, using the new m_ProfileList.
            BuildOneClickToolbar();

            if (m_activeScanProfile1 != null)
            {
                m_activeScanProfile1 = m_ProfileList.GetProfileById(m_activeScanProfile1.ProfileId);
            }
            if (m_activeScanProfile2 != null)
            {
                m_activeScanProfile2 = m_ProfileList.GetProfileById(m_activeScanProfile2.ProfileId);
            }

            if (m_scanProfile != null)
            {
                runningProfileId = m_scanProfile.ProfileId;
            }
            else
            {
                runningProfileId = "";
            }

            // Each reload restarts the step sequence at index 1 and disables Undo until a later
            // action enables it.
            ResetNextItem();
            tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiUndo"].SharedProps.Enabled = false;
            PopulateScanSource1ComboBoxTool(m_ProfileList);
            PopulateScanSource2ComboBoxTool(m_ProfileList);
            UpdateTreeViewLayoutDisplay();
        }

        public void ResetSelectedValue()
        {
            // Clears the profile selection, both active profiles and both scan sources. The
            // profile list is emptied in place rather than replaced.
            m_scanProfile = null;
            if (m_ProfileList != null)
            {
                m_ProfileList.Clear();
            }

            m_activeScanProfile1 = null;
            m_activeScanProfile2 = null;

            m_activeScanSource1 = "";
            m_activeScanSource2 = "";
        }

        public void SetColor(string batchName, ref List<string> lstInvalidBatch, ref List<string> lstBatch, bool isChange)
        {
            string lstActBatch = "";
            string lstExpBatch = "";
            // The profile log is loaded only while the invalid list is empty, so later calls reuse
            // the lists filled by the first one. "B1, B2" becomes "B1,B2" and splits into two
            // names; an empty string gives one empty entry.
            if (lstInvalidBatch.Count == 0)
            {
                profileLog = new BusinessEntities.ProfileLog();

                DbScannerHelper.m_profilesLog.GetByBatchList(batchName, ref lstActBatch, ref lstExpBatch, ref profileLog);

                lstActBatch = lstActBatch.Replace(", ", ",");
                string[] strActBatch = lstActBatch.Split(',');
                lstInvalidBatch.AddRange(strActBatch);
                lstExpBatch = lstExpBatch.Replace(", ", ",");
                string[] strExpBatch = lstExpBatch.Split(',');
                lstBatch.AddRange(strExpBatch);
            }


            // In the destination and profile views batch rows are child rows under group rows, so
            // the child bands are walked. In the other views batch rows are the top-level rows.
            if (m_ViewMode == GroupBy.Destination || m_ViewMode == GroupBy.Profile)
            {
                foreach (UltraGridRow row in this.gridMain.Rows)
                {
                    foreach (UltraGridChildBand childband in row.ChildBands)
                    {
                        foreach (UltraGridRow batchrow in childband.Rows)
                        {
                            UpdateColorStatus(batchrow,isChange);
                        }
                    }
                }

            
            }
            else
            {
                foreach (UltraGridRow row in this.gridMain.Rows)
                {
                    UpdateColorStatus(row, isChange);
                }
            }
        }

        private  void UpdateColorStatus(UltraGridRow row,bool isChange)
        {
            // Matches rows by the text of the Name cell against the form's lstInvalidBatch and
            // lstBatch fields.
            if (lstInvalidBatch.Contains(row.Cells["Name"].Text))
            {
                if (isChange == true)
                {
                    // Rows in the invalid list turn yellow when isChange is true, and the profile
                    // log's expected and actual batch, document and page counts are copied into
                    // expectedBatch and actualBatch.
                    row.Appearance.BackColor = System.Drawing.Color.Yellow;

                    expectedBatch.NumOfBatch = profileLog.ExpBatch;
                    expectedBatch.NumOfDocument = profileLog.ExpDoc;
                    expectedBatch.NumOfPage = profileLog.ExpPage;

                    actualBatch.NumOfBatch = profileLog.ActBatch;
                    actualBatch.NumOfDocument = profileLog.ActDoc;
                    actualBatch.NumOfPage = profileLog.ActPage;

                }
                else
                {
                    // Otherwise the row goes back to white, gets the new-batch icon and has its
                    // status set to Unchecked.
                    row.Appearance.BackColor = System.Drawing.Color.White;
                    row.Cells["Name"].Appearance.Image = global::DbScanner.Properties.Resources.New24;
                    // if row setted status  Repair set back status to new
                    row.Cells["Status"].Value = DbScanner.Helpers.BatchState.Unchecked;
                }

              
            }
            else if (lstBatch.Contains(row.Cells["Name"].Text))
            {


                // Batches in the expected list are shaded light gray; all other rows are white.
                row.Appearance.BackColor = System.Drawing.Color.FromArgb(225, 225, 225);
           
            }
            else
            {
                row.Appearance.BackColor = System.Drawing.Color.White;
            }
        }

        #endregion

        #region Private methods
        private void BuildBatchStateProfilesLists(List<string> scanProfiles, 
                                                  List<BusinessEntities.Batch> batches,
                                                  List<BatchState> States)
        {
            string key = "";
            bool isBatch = true;
            bool isDoc = true;
            bool isPage = true;

            // Fills the three output lists from the current selection without duplicates. Each
            // batch, document or page adds its owning batch, that batch's state and the batch's
            // profile id.
            foreach (Object obj in m_SelectedObjects)
            {
                BusinessEntities.Batch batch= obj as BusinessEntities.Batch;
                if (batch == null)
                {
                    // isBatch, isDoc and isPage stay true only when every selected object is of
                    // that kind, so a mixed selection leaves all three false and scanMode
                    // unchanged.
                    isBatch = false;
                }
                else
                {
                    key = batch.Name;
                    if (!batches.Contains(batch))
                    {
                        batches.Add(batch);
                    }
                    if (!States.Contains(batch.State))
                    {
                        States.Add(batch.State);
                    }

                    key = batch.Profile.ProfileId;
                    if (!scanProfiles.Contains(key))
                    {
                        scanProfiles.Add(key);
                    }
                }

                BusinessEntities.Document document = obj as BusinessEntities.Document;
                if (document == null)
                {
                    isDoc = false;
                }
                else
                {
                    key = document.ParentBatch.Name ;
                    if (!batches.Contains(document.ParentBatch))
                    {
                        batches.Add(document.ParentBatch);
                    }

                    key = document.ParentBatch.Profile.ProfileId + document.ParentBatch.Name +document.Name;
                    if (!States.Contains(document.ParentBatch.State))
                    {
                        States.Add(document.ParentBatch.State);
                    }

                    key = document.ParentBatch.Profile.ProfileId;
                    if (!scanProfiles.Contains(key))
                    {
                        scanProfiles.Add(key);
                    }
                }

                BusinessEntities.Page page = obj as BusinessEntities.Page;
                if (page == null)
                {
                    isPage = false;
                }
                else
                {
                    key = page.ParentDocument.ParentBatch.Name;
                    if (!batches.Contains(page.ParentDocument.ParentBatch))
                    {
                        batches.Add(page.ParentDocument.ParentBatch);
                    }


                    key = page.ParentDocument.ParentBatch.Profile.ProfileId + page.ParentDocument.ParentBatch.Name+ page.ParentDocument.Name+page.Name;
                    if (!States.Contains(page.ParentDocument.ParentBatch.State))
                    {
                        States.Add(page.ParentDocument.ParentBatch.State);
                    }

                    key = page.ParentDocument.ParentBatch.Profile.ProfileId;
                    if (!scanProfiles.Contains(key))
                    {
                        scanProfiles.Add(key);
                    }
                }
            }

            // The scan mode is chosen only when no wizard form is open. An empty selection leaves
            // isBatch true with no batches, giving AppendToBatch. All batches give CreateNewBatch,
            // all documents give AppendToBatch and all pages give AppendToDocument.
            if (runningForm == null)
            {
                if (isBatch && batches.Count < 1)
                {
                    scanMode = ScanMode.AppendToBatch;
                }
                else if( isBatch)
                {
                    scanMode = ScanMode.CreateNewBatch;
                }
                else if ( isDoc )
                {
                    scanMode = ScanMode.AppendToBatch;
                }
                else if (isPage)
                {
                    scanMode = ScanMode.AppendToDocument;
                }
            }
        
        }
        #endregion
    }
}
