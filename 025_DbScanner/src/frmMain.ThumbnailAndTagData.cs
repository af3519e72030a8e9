/*
 * Fills the main form's two detail views from what is selected in gridMain. lvwDetail gets one
 * thumbnail item for each front or back scan image file that exists. lvTagData gets a list of
 * batches, documents and destination field values. FillThumbnailImagesDataMain works from the
 * table name of the first selected row (Batch, Document, Page or Profile) and sets scanMode and
 * m_SelectedObject from it. It then rebuilds m_SelectedObjects from the Batch, Document and Page
 * objects of all selected rows. FillTagData gets each document's profile sources through
 * SetDocProfileVars and GetDocProfileDestFields, skips hidden fields through IsDFHidden and labels
 * the rest with GetFieldDisplayName.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Text;
using System.Web;
using System.Windows.Forms;
using DbAcquire;
using DbCapAdmin;
using DbCapCommon;
using DbCapRemote;
using DbImageViewer;
using DbLoginLib;
using DbScanner.Helpers;
using DBQuery.BusinessEntity;
using DBQuery.BusinessLogic;
using DBQuery.Common;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinListBar;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.UltraWinToolbars;
using SkinSoft.VisualStyler;
using System.Linq;
using ZALBEREN.ProfileUtilities;
using ZALBEREN.Globalization;
using DbScanner.BusinessEntities;
using DbScanner.Properties;
using ZALBEREN.Infrastructure.Common;

namespace DbScanner
{
	/// <summary>
	/// Summary description for frmMain.
	/// </summary>
	public partial class frmMain : System.Windows.Forms.Form
        {

            /// <summary>
            /// Rebuilds lvwDetail for the current grid selection. Only the first selected row
            /// decides which images are shown and which scanMode is set, and scanMode is left
            /// unchanged while isRunningOneClick is true.
            /// </summary>
            private void FillThumbnailImagesDataMain(GroupBy selectedObject)
            {
                // With no selected row the method returns before the handler is detached or the
                // list is cleared, so the previous thumbnails stay on screen.
                if (gridMain.Selected.Rows.Count == 0)
                {
                    return;
                }

                // The toolbar toggle decides whether any thumbnails are built for Batch and
                // Document rows; the Page branch below does not read it and always shows its
                // images.
                StateButtonTool ShowThumbnailSizesButton = tbmMainToolbar.Tools["tbiThumbnailImages"] as StateButtonTool;
                bool displayThumbnailImages = ShowThumbnailSizesButton.Checked;
                // The selection handler is detached while the list is cleared and refilled, so
                // clearing and adding items does not raise lvwDetail_ItemSelectionChanged. It is
                // attached again, with EndUpdate, wherever the method returns.
                lvwDetail.ItemSelectionChanged -= lvwDetail_ItemSelectionChanged;
                lvwDetail.Items.Clear();
                lvwDetail.BeginUpdate();

                lvwDetail.ContextMenu = ctxThumbnailImages;
                // Only the first selected row fills the list; all selected rows are read again
                // near the end, but only to rebuild m_SelectedObjects.
                DataRowView drv = gridMain.Selected.Rows[0].ListObject as DataRowView;
                // A row whose list object is not a DataRowView leaves the list empty. The handler
                // is attached again here because this return skips the end of the method.
                if (drv == null)
                {
                    lvwDetail.EndUpdate();
                    lvwDetail.ItemSelectionChanged += lvwDetail_ItemSelectionChanged;
                    return;
                }
                // The front-only toggle does not drop back images for pages that have both files:
                // in the Batch and Document branches such a page still yields an F item and a B
                // item. A page without a front file name yields no item in either mode.
                StateButtonTool chkOnlyDisplayFrontPages = tbmMainToolbar.Tools["tbiOnlyDisplayFrontPage"] as StateButtonTool;

                UltraListViewItem item = null;
                // pProfile is not assigned after this line, so the check before
                // BuildScanWizardByBatch at the end passes on every path that reaches it.
                ScanProfile pProfile = null;

                if (drv.Row.Table.TableName == "Batch")
                {
                    Batch batch = drv["ReferObject"] as Batch;
                    if (batch != null)
                    {
                        // Outside one-click mode, selecting a batch sets the next scan to create a
                        // new batch.
                        if (!isRunningOneClick)
                            scanMode = ScanMode.CreateNewBatch;

                        // m_SelectedObject holds the object of the first selected row. A row whose
                        // ReferObject is missing leaves the previous value in place.
                        this.m_SelectedObject = batch;

                        int pageCount = 0;
                        string table_id = string.Empty;//fileds defined
                        string path = batch.Path;//find the path for the fields
                        string fileName = string.Empty;//the scanned image file name, retrieved from documents
                        foreach (Document doc in batch.Documents)
                        {
                            // The counter restarts at 1 for each document, and items are labelled
                            // DocumentName:PgNX with X being F or B. For example, the second page
                            // of document Doc1 gives Doc1:Pg2F and Doc1:Pg2B, with files looked up
                            // under the batch's Path.
                            pageCount = 1;//display number of pg

                            if (displayThumbnailImages)
                            {
                                foreach (Page page in doc.Pages)
                                {
                                    // Front-only mode: a page with both file names gets F and B
                                    // items, a page with only a front file name gets just an F
                                    // item, and a page without a front file name gets nothing.
                                    if (chkOnlyDisplayFrontPages.Checked)
                                    {
                                        //Only dispaly the first page of the 2 scanned images, since it contrains the main fields.
                                        if (!string.IsNullOrEmpty(page.ScanImage.FrontFileName) && !string.IsNullOrEmpty(page.ScanImage.BackFileName))
                                        {
                                            table_id = "Pg" + pageCount + "F";

                                            // The item's value is the Page itself and its Tag
                                            // becomes a FileInfo for the image. An item is added
                                            // only when its file exists, so a missing file leaves
                                            // a gap in the list without shifting the page numbers
                                            // of later items.
                                            item = new UltraListViewItem(page.ParentDocument.Name + ":" + table_id, new object[] { page});
                                            fileName = Path.Combine(path, page.ScanImage.FrontFileName);
                                            if (File.Exists(fileName))
                                            {
                                                item.Appearance.Image = GetThumbnail(fileName);
                                                item.Tag = new FileInfo(fileName);
                                                lvwDetail.Items.Add(item);
                                            }

                                            table_id = "Pg" + pageCount + "B";

                                            item = new UltraListViewItem(page.ParentDocument.Name + ":" + table_id, new object[] { page });
                                            fileName = Path.Combine(path, page.ScanImage.BackFileName);
                                            if (File.Exists(fileName))
                                            {
                                                item.Tag = new FileInfo(fileName);
                                                item.Appearance.Image = GetThumbnail(fileName);
                                                lvwDetail.Items.Add(item);
                                            }
                                        }
                                        else if (!string.IsNullOrEmpty(page.ScanImage.FrontFileName) && string.IsNullOrEmpty(page.ScanImage.BackFileName))
                                        {
                                            table_id = "Pg" + pageCount + "F";

                                            item = new UltraListViewItem(page.ParentDocument.Name + ":" + table_id, new object[] { page });
                                            fileName = Path.Combine(path, page.ScanImage.FrontFileName);
                                            if (File.Exists(fileName))
                                            {
                                                item.Tag = new FileInfo(fileName);
                                                item.Appearance.Image = GetThumbnail(fileName);
                                                lvwDetail.Items.Add(item);
                                            }
                                        }

                                    }
                                    else
                                    {
                                        // Full mode: the F and B items are both tried whenever the
                                        // front file name is set, and each is added only if its
                                        // combined path is an existing file.
                                        table_id = "Pg" + pageCount + "F";
                                        //seperate each page images with FrontFileName and Backfilename comining from page.scanimage
                                        if (!string.IsNullOrEmpty(page.ScanImage.FrontFileName))
                                        {
                                            item = new UltraListViewItem(page.ParentDocument.Name + ":" + table_id, new object[] { page });
                                            fileName = Path.Combine(path, page.ScanImage.FrontFileName);
                                            if (File.Exists(fileName))
                                            {
                                                item.Tag = new FileInfo(fileName);
                                                item.Appearance.Image = GetThumbnail(fileName);
                                                lvwDetail.Items.Add(item);
                                            }

                                            table_id = "Pg" + pageCount + "B";

                                            item = new UltraListViewItem(page.ParentDocument.Name + ":" + table_id, new object[] { page });
                                            fileName = Path.Combine(path, page.ScanImage.BackFileName);
                                            if (File.Exists(fileName))
                                            {
                                                item.Tag = new FileInfo(fileName);
                                                item.Appearance.Image = GetThumbnail(fileName);
                                                lvwDetail.Items.Add(item);
                                            }
                                        }
                                    }
                                    // The counter advances for every page, including pages that
                                    // produced no item, so each label follows the page's position
                                    // in its document.
                                    pageCount = pageCount + 1;
                                }
                            }
                        }
                    }

                }
                else if (drv.Row.Table.TableName == "Document")
                {
                    Document doc = drv["ReferObject"] as Document;
                    if (doc != null)
                    {
                        // Outside one-click mode, selecting a document sets scanMode to
                        // AppendToBatch.
                        if (!isRunningOneClick)
                            scanMode = ScanMode.AppendToBatch;
                        m_SelectedObject = doc;
                        //populate thumbnail tab content
                        int pageCount = 1;//display number of page
                        string table_id = string.Empty;
                        string path = doc.ParentBatch.Path;
                        string fileName = string.Empty;
                        foreach (Page page in doc.Pages)
                        {
                            if (displayThumbnailImages)
                            {
                                //Only dispaly the first page of the 2 scanned images, since it contrains the main fields.
                                if (chkOnlyDisplayFrontPages.Checked)
                                {
                                    // Pages with both file names follow the same rule as in the
                                    // batch branch: F and B items even in front-only mode.
                                    if (!string.IsNullOrEmpty(page.ScanImage.FrontFileName) && !string.IsNullOrEmpty(page.ScanImage.BackFileName))
                                    {
                                        table_id = "Pg" + pageCount + "F";

                                        item = new UltraListViewItem(page.ParentDocument.Name + ":" + table_id, new object[] { page });
                                        fileName = Path.Combine(path, page.ScanImage.FrontFileName);
                                        if (File.Exists(fileName))
                                        {
                                            item.Tag = new FileInfo(fileName);
                                            item.Appearance.Image = GetThumbnail(fileName);
                                            lvwDetail.Items.Add(item);
                                        }

                                        table_id = "Pg" + pageCount + "B";

                                        item = new UltraListViewItem(page.ParentDocument.Name + ":" + table_id, new object[] { page });
                                        fileName = Path.Combine(path, page.ScanImage.BackFileName);
                                        if (File.Exists(fileName))
                                        {
                                            item.Tag = new FileInfo(fileName);
                                            item.Appearance.Image = GetThumbnail(fileName);
                                            lvwDetail.Items.Add(item);
                                        }
                                    }
                                    else if (!string.IsNullOrEmpty(page.ScanImage.FrontFileName) && string.IsNullOrEmpty(page.ScanImage.BackFileName))
                                    {

                                        // This front-only case also tries a B item. With an empty
                                        // back file name, the combined path names the batch folder
                                        // and not a file, so File.Exists returns false and no B
                                        // item is added.
                                        table_id = "Pg" + pageCount + "F";

                                        item = new UltraListViewItem(page.ParentDocument.Name + ":" + table_id, new object[] { page });
                                        fileName = Path.Combine(path, page.ScanImage.FrontFileName);
                                        if (File.Exists(fileName))
                                        {
                                            item.Tag = new FileInfo(fileName);
                                            item.Appearance.Image = GetThumbnail(fileName);
                                            lvwDetail.Items.Add(item);
                                        }

                                        table_id = "Pg" + pageCount + "B";

                                        item = new UltraListViewItem(page.ParentDocument.Name + ":" + table_id, new object[] { page });
                                        fileName = Path.Combine(path, page.ScanImage.BackFileName);
                                        if (File.Exists(fileName))
                                        {
                                            item.Tag = new FileInfo(fileName);
                                            item.Appearance.Image = GetThumbnail(fileName);
                                            lvwDetail.Items.Add(item);
                                        }
                                    }
                                }
                                else
                                {
                                    // Full mode as in the batch branch: when the front file name
                                    // is missing, neither image of the page is listed.
                                    table_id = "Pg" + pageCount + "F";

                                    if (!string.IsNullOrEmpty(page.ScanImage.FrontFileName))
                                    {
                                        item = new UltraListViewItem(page.ParentDocument.Name + ":" + table_id, new object[] { page });
                                        fileName = Path.Combine(path, page.ScanImage.FrontFileName);
                                        if (File.Exists(fileName))
                                        {
                                            item.Tag = new FileInfo(fileName);
                                            item.Appearance.Image = GetThumbnail(fileName);
                                            lvwDetail.Items.Add(item);
                                        }

                                        table_id = "Pg" + pageCount + "B";

                                        item = new UltraListViewItem(page.ParentDocument.Name + ":" + table_id, new object[] { page });
                                        fileName = Path.Combine(path, page.ScanImage.BackFileName);
                                        if (File.Exists(fileName))
                                        {
                                            item.Tag = new FileInfo(fileName);
                                            item.Appearance.Image = GetThumbnail(fileName);
                                            lvwDetail.Items.Add(item);
                                        }
                                    }
                                }
                                // The counter advances only inside the thumbnail branch, which is
                                // also the only place it is read.
                                pageCount = pageCount + 1;
                            }
                        }
                    }
                }

                else if (drv.Row.Table.TableName == "Page")
                {
                    // The grid row name loses a trailing F/B, F or B before it is reused, so
                    // Pg3F/B becomes Pg3 and Pg3B becomes Pg3. F/B is tested first because a name
                    // ending in F/B also ends in B.
                    string Name = drv["Name"].ToString();
                    Page page = drv["ReferObject"] as Page;
                    string path = page.ParentDocument.ParentBatch.Path;
                    if (Name.EndsWith("F/B"))
                    {
                        Name = Name.Substring(0, Name.Length - "F/B".Length);
                    }
                    else if (Name.EndsWith("F"))
                    {
                        Name = Name.Substring(0, Name.Length - "F".Length);
                    }
                    else if (Name.EndsWith("B"))
                    {
                        Name = Name.Substring(0, Name.Length - "B".Length);
                    }
                    if (page != null)
                    {
                        // Outside one-click mode, selecting a page sets scanMode to AppendToPage.
                        if (!isRunningOneClick)
                            scanMode = ScanMode.AppendToPage;
                        // The front file is shown by default. In front-only mode the back file is
                        // used instead when the trimmed name still contains a B.
                        string fileName = page.ScanImage.FrontFileName;
                        if (chkOnlyDisplayFrontPages.Checked)
                        {
                            if (Name.Contains("B"))
                            {
                                fileName = page.ScanImage.BackFileName;
                            }
                        }
                        m_SelectedObject = page;
                        if (!string.IsNullOrEmpty(fileName))
                        {
                            if (File.Exists(Path.Combine(path, fileName)))
                            {
                                // This item is always labelled with F, even when front-only mode
                                // picked the back file above.
                                item = new UltraListViewItem(page.ParentDocument.Name + ":" + Name + "F", new object[] { page });
                                item.Tag = new FileInfo(Path.Combine(path, fileName));
                                item.Appearance.Image = GetThumbnail(Path.Combine(path, fileName));
                                lvwDetail.Items.Add(item);
                            }
                        }

                        // Outside front-only mode, the back image is added as a second item
                        // labelled with B, if its file exists.
                        if (!chkOnlyDisplayFrontPages.Checked)
                        {
                            fileName = page.ScanImage.BackFileName;
                            if (!string.IsNullOrEmpty(fileName))
                            {
                                if (File.Exists(Path.Combine(path, fileName)))
                                {
                                    item = new UltraListViewItem(page.ParentDocument.Name + ":" + Name + "B", new object[] { page });
                                    item.Tag = new FileInfo(Path.Combine(path, fileName));
                                    item.Appearance.Image = GetThumbnail(Path.Combine(path, fileName));
                                    lvwDetail.Items.Add(item);
                                }
                            }
                        }
                    }
                }
                else if (drv.Row.Table.TableName == "Profile")
                {
                    // A profile row puts the next scan into new-batch mode (outside one-click
                    // mode) and fills the scan wizard; no thumbnails are added, so the list stays
                    // empty.
                    if (!isRunningOneClick)
                        scanMode = ScanMode.CreateNewBatch;
                    // isClickRow stays true while PopulateScanWizard and the later
                    // BuildScanWizardByBatch run, and it is cleared at the end of the method.
                    isClickRow = true;
                    PopulateScanWizard();
                }
                // m_SelectedObjects is replaced, not appended to. It holds the Batch, Document and
                // Page objects of the selected rows in the order of gridMain.Selected.Rows;
                // Profile rows and rows without a matching object are skipped.
                m_SelectedObjects = new List<object>();
                for (int index = 0; index < gridMain.Selected.Rows.Count; index++)
                {
                    drv = gridMain.Selected.Rows[index].ListObject as DataRowView;
                    if (drv != null)
                    {
                        if (drv.Row.Table.TableName == "Batch")
                        {
                            Batch batch = drv["ReferObject"] as Batch;
                            if (batch != null)
                            {
                                m_SelectedObjects.Add(batch);
                            }
                        }
                        else if (drv.Row.Table.TableName == "Document")
                        {
                            Document doc = drv["ReferObject"] as Document;
                            if (doc != null)
                            {
                                m_SelectedObjects.Add(doc);
                            }
                        }
                        else if (drv.Row.Table.TableName == "Page")
                        {
                            Page page = drv["ReferObject"] as Page;
                            if (page != null)
                            {
                                m_SelectedObjects.Add(page);
                            }
                        }
                    }
                }
                // Runs before EndUpdate and before the selection handler is attached again.
                ThumbnailImageSizesComboBox_ToolValueChanged();
                lvwDetail.EndUpdate();
                lvwDetail.ItemSelectionChanged += lvwDetail_ItemSelectionChanged;
                if (pProfile == null)
                {
                    BuildScanWizardByBatch();
                }
                // Clears the flag that the Profile branch set.
                isClickRow = false;
            }



            /// <summary>
            /// retrieves the DestinationFields object list for the specified document's profile and destination
            /// use to check hide value when running batch in one click mode
            /// if destinationtype is dbcapture then matches the table's display name against the doc's destinationname,
            /// else matches the table name against the doc's destinationname
            /// </summary>
            /// <param name="document"></param>
            /// <returns>list of destinationfields from profile table for the specific destination specified in doc, null if not successful</returns>
            public List<DestinationField> GetDocProfileDestFields(Document document)
            {
                ScanProfile pfl;
                DestinationTable tbl;
                try
                {
                    // The profile is looked up again by id in m_ProfileList. Find returns the
                    // first matching table, so when two tables share a name, the earlier table's
                    // fields are used.
                    pfl = m_ProfileList.GetProfileById(document.ParentBatch.Profile.ProfileId);
                    if (document.ParentBatch.Profile.Destination == DestinationType.DbCapture)
                    {
                        tbl = pfl.Tables.Find(item => item.DisplayName == document.DestinationName);
                    }
                    else
                    {
                        tbl = pfl.Tables.Find(item => item.TableName == document.DestinationName);
                    }
                    if (tbl != null)
                    {
                        return tbl.Fields;
                    }
                }
                catch
                {;}
                // Reached when no table matched, or when any exception in the lookup, such as a
                // document without a parent batch, was caught by the empty catch. IsDFHidden
                // treats this null as nothing hidden.
                return null;
            }


            /// <summary>
            /// Chooses a field label in this order: the tag's own display name, then the display
            /// name from pArc, then the one from pCap, and last the raw field name. For example,
            /// with dName empty and pArc holding INV_NO with the display name Invoice &amp;amp; No,
            /// the result is Invoice &amp; No; a field name not found in either source comes back
            /// unchanged.
            /// </summary>
            private string GetFieldDisplayName(string fName, string dName, ProfileData pCap, DocumentType pArc)
            {
                
                Field docField;
                FieldData capField;
                if (!string.IsNullOrEmpty(dName))
                {
                    // Display names are stored HTML-encoded, so an entity such as "&amp;" is
                    // decoded to "&" before display.
                    return HttpUtility.HtmlDecode(dName);
                }
                if (pCap == null && pArc == null)
                {
                    return fName;
                }
                // pArc wins when both sources are given. SetDocProfileVars sets at most one of
                // them, so in FillTagData only one source is ever present.
                if (pArc != null)
                {
                    docField = pArc.Fields.Find(item => item.FieldName == fName);
                    if (docField == null || string.IsNullOrEmpty(docField.FieldDisplayName))
                    {
                        return (fName);
                    }
                    return (HttpUtility.HtmlDecode(docField.FieldDisplayName));
                }
                else if (pCap != null)
                {
                    capField = pCap.Fields.Find(item=>item.Name == fName);
                    if (capField == null || string.IsNullOrEmpty(capField.DisplayName))
                    {
                        return fName;
                    }
                    return HttpUtility.HtmlDecode(capField.DisplayName);
                }

                return fName;
            }

            /// <summary>
            /// For a document with a known destination, exactly one output is set and the other is
            /// cleared, so values from the previous document in FillTagData's loops never carry
            /// over. A null document or an Indeterminate destination clears both outputs.
            /// </summary>
            private void SetDocProfileVars(Document doc, ref ProfileData profileCapture, ref DocumentType doctype)
            {
                //get item specific settings
                if (doc == null || doc.DestinationType == DestinationType.Indeterminate)
                {
                    profileCapture = null;
                    doctype = null;
                    return;
                }

                if (doc.DestinationType == DestinationType.DbCapture)
                {
                    // A DbCapture document takes its capture profile from the SelectedTable of the
                    // batch profile, not from the document's own DestinationName.
                    profileCapture = DbScannerHelper.SelectProfileByName(doc.ParentBatch.Profile.SelectedTable);
                    doctype = null;
                }
                else
                {
                    // Other destinations build the document type from the document's
                    // DestinationName.
                    doctype = DbScannerHelper.BuildDocumentTypeField(doc.DestinationName);
                    profileCapture = null;
                }
            }


            /// <summary>
            /// Returns true only when dfl has an entry with this field name whose Hide flag is set;
            /// a null list or an unknown name leaves the field visible. When names repeat, Find
            /// checks the first entry.
            /// </summary>
            private bool IsDFHidden(List<DestinationField>dfl, string fieldName)
            {
                if (dfl == null)
                {
                    return false;
                }
                DestinationField field = dfl.Find(item => item.FieldName == fieldName);
                if (field == null)
                {
                    return false;
                }
                return field.Hide;
            }
            /// <summary>
            /// Lists tag data for the selected objects: a black batch header, then a gray document
            /// header indented by spc1, then one row per visible destination field indented by spc2
            /// with its DefaultValue in the value column.
            /// </summary>
            private void FillTagData()
            {
                // The list is cleared before the selection check, so an empty selection leaves it
                // empty.
                lvTagData.Items.Clear();
                String spc1 = "  ";
                String spc2 = "    ";

                if (gridMain.Selected.Rows.Count <= 0)
                {
                    return;
                }
                UltraListViewItem pItem = null;
                DataRowView drv = null;
                List<object> target = new List<object>();
                List<DestinationField> dfl = null;
                ProfileData profileCapture = null;
                DocumentType doctype =null;
            
                // Each selected row adds its ReferObject in the order of gridMain.Selected.Rows.
                // If the first object is not a Batch, Document or Page, no branch below runs and
                // the list stays empty.
                foreach (UltraGridRow row in gridMain.Selected.Rows)
                {
                    drv = row.ListObject as DataRowView;
                    target.Add(drv["ReferObject"]);
                }

                lvTagData.BeginUpdate();
                
                // The type of the first selected object picks the branch, and only the selected
                // objects of that same type are listed.
                if (target[0] is Batch)
                {
                    // A selected batch lists all of its documents, whether or not those documents
                    // are selected in the grid.
                    foreach (Batch batch in target.OfType<Batch>())
                    {
                        pItem = new UltraListViewItem(MessageFactory.GetString("TreeView_Batch_Name") + ": " + batch.Name, new object[] { "" });
                        pItem.Appearance.BackColor = Color.Black;
                        pItem.Appearance.ForeColor = Color.White;
                        lvTagData.Items.Add(pItem);
                        
                        foreach (Document doc in batch.Documents) 
                        {
                            // Profile sources and the list of hidden fields are fetched again for
                            // each document, since each document has its own destination type and
                            // name.
                            SetDocProfileVars(doc, ref profileCapture, ref doctype);
                            dfl = GetDocProfileDestFields(doc);
                            pItem = new UltraListViewItem(spc1 + MessageFactory.GetString("TreeView_DocumentName") + ": " + doc.Name, new object[] { "" });
                            pItem.Appearance.BackColor = Color.DarkGray;
                            lvTagData.Items.Add(pItem);
                            foreach (DestinationField tag in doc.DestinationFields)
                            {
                                if (!IsDFHidden(dfl, tag.FieldName))
                                {
                                    if (doc.DestinationType == DestinationType.DbCapture)
                                    {
                                        pItem = new UltraListViewItem(spc2 + GetFieldDisplayName(tag.FieldName, tag.DisplayName, profileCapture, doctype), new object[] { tag.DefaultValue });
                                    }
                                    else
                                    {
                                        pItem = new UltraListViewItem(spc2 + GetFieldDisplayName(tag.FieldName, tag.DisplayName, profileCapture, doctype), new object[] { tag.DefaultValue });
                                    }
                                    lvTagData.Items.Add(pItem);
                                }
                            }
                        }
                    }
                }
                else if (target[0] is Document)
                {
                    Batch parent = null;
                    foreach (Document doc in target.OfType<Document>())
                    {
                        SetDocProfileVars(doc, ref profileCapture, ref doctype);
                        dfl = GetDocProfileDestFields(doc);
                        // parent holds the batch of the previous document, so a batch header is
                        // written only when the batch changes. Documents selected as A1, A2, B1,
                        // A3 give headers for A, then B, then A again.
                        if (parent == null || !parent.Equals(doc.ParentBatch))
                        {
                            parent = doc.ParentBatch;
                            pItem = new UltraListViewItem(MessageFactory.GetString("TreeView_Batch_Name") + ": " + parent.Name, new object[] { "" });
                            pItem.Appearance.BackColor = Color.Black;
                            pItem.Appearance.ForeColor = Color.White;
                            lvTagData.Items.Add(pItem);
                        }
                        pItem = new UltraListViewItem(spc1 + MessageFactory.GetString("TreeView_DocumentName") + ": " + doc.Name, new object[] { "" });
                        pItem.Appearance.BackColor = Color.DarkGray;
                        lvTagData.Items.Add(pItem);
                        foreach (DestinationField tag in doc.DestinationFields)
                        {
                            if (!IsDFHidden(dfl, tag.FieldName))
                            {
                                if (doc.DestinationType == DestinationType.DbCapture)
                                {
                                    pItem = new UltraListViewItem(spc2 + GetFieldDisplayName(tag.FieldName, tag.DisplayName, profileCapture, doctype), new object[] { tag.DefaultValue });
                                }
                                else
                                {
                                    pItem = new UltraListViewItem(spc2 + GetFieldDisplayName(tag.FieldName, tag.DisplayName, profileCapture, doctype), new object[] { tag.DefaultValue });
                                }
                                lvTagData.Items.Add(pItem);
                            }
                        }
                    }
                }
                else if (target[0] is Page)
                {
                    // Pages add no rows of their own. Each run of pages from one document yields
                    // that document's header and fields once, under a batch header that is written
                    // when the batch changes; for example, pages 1 and 2 of Doc1 followed by page
                    // 1 of Doc2 give one header each for Doc1 and Doc2.
                    Batch parentBatch = null;
                    Document parentDocument = null;
                    foreach (Page page in target.OfType<Page>())
                    {
                        if (parentBatch == null || !parentBatch.Equals(page.ParentDocument.ParentBatch))
                        {
                            parentBatch = page.ParentDocument.ParentBatch;
                            
                            pItem = new UltraListViewItem(MessageFactory.GetString("TreeView_Batch_Name") + ": " + parentBatch.Name, new object[] { "" });
                            pItem.Appearance.BackColor = Color.Black;
                            pItem.Appearance.ForeColor = Color.White;
                            lvTagData.Items.Add(pItem);
                        }
                        if (parentDocument == null || !parentDocument.Equals(page.ParentDocument))
                        {
                            parentDocument = page.ParentDocument;
                            // Profile sources and dfl are worked out only when the document
                            // changes, and they are reused for the following pages of the same
                            // document.
                            SetDocProfileVars(parentDocument, ref profileCapture, ref doctype);
                            pItem = new UltraListViewItem(spc1 + MessageFactory.GetString("TreeView_DocumentName") + ": " + parentDocument.Name, new object[] { "" });
                            pItem.Appearance.BackColor = Color.DarkGray;
                            lvTagData.Items.Add(pItem);

                            dfl = GetDocProfileDestFields(parentDocument);
                            foreach (DestinationField tag in parentDocument.DestinationFields)
                            {
                                if (!IsDFHidden(dfl, tag.FieldName))
                                {
                                    if (parentDocument.DestinationType == DestinationType.DbCapture)
                                    {
                                        pItem = new UltraListViewItem(spc2 + GetFieldDisplayName(tag.FieldName, tag.DisplayName, profileCapture, doctype), new object[] { tag.DefaultValue });
                                    }
                                    else
                                    {
                                        pItem = new UltraListViewItem(spc2 + GetFieldDisplayName(tag.FieldName, tag.DisplayName, profileCapture, doctype), new object[] { tag.DefaultValue });
                                    }
                                    lvTagData.Items.Add(pItem);
                                }
                            }
                        }
                    }
                }
                // Painting resumes here; every branch above adds its rows between BeginUpdate and
                // this call.
                lvTagData.EndUpdate();
            }

	}
}
