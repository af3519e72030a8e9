/*
 * Builds the right-click menu for the batch, document or page selected in gridMain, caches scaled
 * thumbnails of scanned images, and reloads the batch data tables. Each menu item carries a
 * command string in its Tag, and one shared Click handler passes that string to ExecuteCommand, so
 * a menu item and its command stay linked only by that Tag text. Whether an item is enabled
 * depends on the state of the selected object, whether exactly one grid row is selected, and some
 * global settings. Thumbnails are stored as ".thm" files beside the source image and reused on
 * later requests. The thumbnail-filling wrapper uses the fillingThumbnails field so that it does
 * not run twice at once.
 */
using System;
using System.Data;
using Infragistics.Win;
using Infragistics.Win.IGControls;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinMaskedEdit;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.UltraWinToolbars;
using System.Windows.Forms;
using System.Drawing;
using System.IO;
using DbImageViewer;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;
using ZALBEREN.Globalization;
using Thumbnail = System.Drawing.Image;

namespace DbScanner
{
	public partial class frmMain : Form
	{
        #region ContextMenu

        #region Populate Context Menu
        /// <summary>
        /// Adds the batch items to ctxGrid but never clears it, so any items already in the menu
        /// stay in front of these. It returns without adding anything when m_SelectedObject is not
        /// a Batch.
        /// </summary>
        private void PopulateBatchContextMenu()
        {
            Batch selectedBatch = m_SelectedObject as Batch;
            if (selectedBatch == null)
                return;

            // Rename, Delete and Append need exactly one selected row and a batch in state
            // Unchecked, Invalid or Reviewed. For example, a Checked batch with one row selected
            // gets these three items disabled, while View Batch Report, which only checks the row
            // count, stays enabled.
            bool enableMenu = ((gridMain.Selected.Rows.Count == 1) && ((selectedBatch.State == BatchState.Unchecked ||
               (selectedBatch.State == BatchState.Invalid) || (selectedBatch.State == BatchState.Reviewed))));
            MenuItem menu;

            menu = new IGMenuItem();
            menu.Text = MessageFactory.GetString("ContextMenu_Rename");
            menu.Tag = "cmiRenameBatch";
            menu.Click += new System.EventHandler(this.TreeViewContextMenu_Click);
            menu.Enabled = enableMenu;
            ctxGrid.MenuItems.Add(menu);

            menu = new IGMenuItem();
            menu.Text = MessageFactory.GetString("ContextMenu_Delete");
            menu.Tag = "cmiDeleteBatch";
            menu.Click += new System.EventHandler(this.TreeViewContextMenu_Click);
            menu.Enabled = enableMenu;
            ctxGrid.MenuItems.Add(menu);

            menu = new IGMenuItem();
            menu.Text = MessageFactory.GetString("ContextMenu_ViewBatchReport");
            menu.Tag = "cmiViewBatchReport";
            menu.Click += new System.EventHandler(this.TreeViewContextMenu_Click);
            menu.Enabled = gridMain.Selected.Rows.Count == 1;
            ctxGrid.MenuItems.Add(menu);

            menu = new IGMenuItem();
            menu.Text = MessageFactory.GetString("ContextMenu_AppendToBatch");
            menu.Tag = "cmiAppendToBatch";
            menu.Click += new System.EventHandler(this.TreeViewContextMenu_Click);
            menu.Enabled = enableMenu;
            ctxGrid.MenuItems.Add(menu);

            // The condition reads the grid's active row, not selectedBatch. int.Parse throws if
            // the Status cell text is not an integer. The extra item is added only when the value
            // is 4.
            if (int.Parse(gridMain.ActiveRow.Cells["Status"].Value.ToString()) == 4)
            {
                menu = new IGMenuItem();
                menu.Text = MessageFactory.GetString("ContextMenu_ViewEnteredValues");
                menu.Tag = "cmiViewEnteredValues";
                menu.Click += new System.EventHandler(this.TreeViewContextMenu_Click);
                menu.Enabled = gridMain.Selected.Rows.Count == 1;
                ctxGrid.MenuItems.Add(menu);
            }

            // Encrypt(security) Features for the Batch
            bool encEnabled = DbScannerHelper.EnableRC5Encryption;
            // With encryption turned on, Secure and Access are mutually exclusive: Secure is
            // enabled only for an unencrypted batch and Access only for an encrypted one, and both
            // also need a single selected row.
            if (encEnabled)
            {

                ctxGrid.MenuItems.Add(new IGMenuItem("-"));

                // Secure Batch 
                menu = new IGMenuItem();
                menu.Text = MessageFactory.GetString("ContextMenu_SecureBatch");
                menu.Tag = "cmiSecureCurrentBatch";
                menu.Enabled = !DbScannerHelper.BatchEncrypted(selectedBatch) && (gridMain.Selected.Rows.Count == 1);
                menu.Click += new System.EventHandler(this.TreeViewContextMenu_Click);
                ctxGrid.MenuItems.Add(menu);

                // Access Batch
                menu = new IGMenuItem();
                menu.Text = MessageFactory.GetString("ContextMenu_AccessBatch");
                menu.Tag = "cmiAccessCurrentBatch";
                menu.Enabled = DbScannerHelper.BatchEncrypted(selectedBatch) && (gridMain.Selected.Rows.Count == 1);
                menu.Click += new System.EventHandler(this.TreeViewContextMenu_Click);
                ctxGrid.MenuItems.Add(menu);
            }

            ctxGrid.MenuItems.Add(new IGMenuItem("-"));

            // View Image never has Enabled set, so it keeps its default and does not depend on
            // batch state or on how many rows are selected.
            menu = new IGMenuItem();
            menu.Text = MessageFactory.GetString("ContextMenu_ViewImage");
            menu.Tag = "cmiViewImage";
            menu.Click += new System.EventHandler(this.TreeViewContextMenu_Click);
            ctxGrid.MenuItems.Add(menu);

            // Change Destination is added, not just disabled, only when the batch profile's
            // destination is Indeterminate.
            if (selectedBatch.Profile.Destination == DestinationType.Indeterminate)
            {
                ctxGrid.MenuItems.Add(new IGMenuItem("-"));
                MenuItem menuChangeDestination = new IGMenuItem();
                menuChangeDestination.Text = MessageFactory.GetString("ContextMenu_ChangeDestination", "Change Destination");
                menuChangeDestination.Tag = "cmiChangeDestination";
                menuChangeDestination.Click += new EventHandler(TreeViewContextMenu_Click);
                ctxGrid.MenuItems.Add(menuChangeDestination);
            }

        }
        /// <summary>
        /// enableMenu ends up false when the selection is not a Document, when lDocVerified is 1,
        /// when the parent batch is Checked, or when the number of selected rows is not exactly
        /// one.
        /// </summary>
        private void PopulateDocumentContextMenu()
        {
            Document selectedDocument = m_SelectedObject as Document;
            bool enableMenu = (selectedDocument != null && selectedDocument.lDocVerified != 1);
            if (selectedDocument != null && selectedDocument.ParentBatch.State == BatchState.Checked)
            {
                enableMenu = false;
            }

            enableMenu = enableMenu && gridMain.Selected.Rows.Count == 1;

            MenuItem menu;

            menu = new IGMenuItem();
            menu.Text = MessageFactory.GetString("ContextMenu_AddPage");
            menu.Tag = "cmiAddPage";
            menu.Click += new System.EventHandler(this.TreeViewContextMenu_Click);
            menu.Enabled = enableMenu;
            ctxGrid.MenuItems.Add(menu);

            menu = new IGMenuItem();
            menu.Text = MessageFactory.GetString("ContextMenu_Rename");
            menu.Tag = "cmiRenameDocument";
            menu.Click += new System.EventHandler(this.TreeViewContextMenu_Click);
            menu.Enabled = enableMenu;
            ctxGrid.MenuItems.Add(menu);

            menu = new IGMenuItem();
            menu.Text = MessageFactory.GetString("ContextMenu_Delete");
            menu.Tag = "cmiDeleteDocument";
            menu.Click += new System.EventHandler(this.TreeViewContextMenu_Click);
            menu.Enabled = enableMenu;
            ctxGrid.MenuItems.Add(menu);

            menu = new IGMenuItem();
            menu.Text = MessageFactory.GetString("ContextMenu_RelegateToPreviousDocument");
            menu.Tag = "cmiRelegateToPreviousDocument";
            menu.Click += new System.EventHandler(this.TreeViewContextMenu_Click);
            menu.Enabled = enableMenu;
            ctxGrid.MenuItems.Add(menu);

            menu = new IGMenuItem();
            menu.Text = MessageFactory.GetString("ContextMenu_PastePage");
            menu.Tag = "cmiPastePage";
            menu.Click += new System.EventHandler(this.TreeViewContextMenu_Click);
            // Paste Page also needs a page held in m_CutPage. With no cut page it is disabled even
            // when every other condition passes.
            menu.Enabled = m_CutPage != null ? enableMenu : false;
            ctxGrid.MenuItems.Add(menu);

            ctxGrid.MenuItems.Add(new IGMenuItem("-"));

            menu = new IGMenuItem();
            menu.Text = MessageFactory.GetString("ContextMenu_ViewImage");
            menu.Tag = "cmiViewImage";
            menu.Click += new System.EventHandler(this.TreeViewContextMenu_Click);
            ctxGrid.MenuItems.Add(menu);

            // Unlike the batch menu, this also needs lDocVerified != 1. It does not look at the
            // batch state or the row count.
            if (selectedDocument.ParentBatch.Profile.Destination == DestinationType.Indeterminate && selectedDocument.lDocVerified != 1)
            {
                ctxGrid.MenuItems.Add(new IGMenuItem("-"));
                MenuItem menuChangeDestination = new IGMenuItem();
                menuChangeDestination.Text = MessageFactory.GetString("ContextMenu_ChangeDestination", "Change Destination");
                menuChangeDestination.Tag = "cmiChangeDestination";
                menuChangeDestination.Click += new EventHandler(TreeViewContextMenu_Click);
                ctxGrid.MenuItems.Add(menuChangeDestination);
            }
        }
        /// <summary>
        /// Uses the same pattern as the document menu, but a page with Status 3 or a Checked
        /// grandparent batch disables the editing items. allowDeleteSide decides whether Delete
        /// Side is created at all.
        /// </summary>
        private void PopulatePageContextMenu(bool allowDeleteSide)
        {
            Page selectedPage = m_SelectedObject as Page;
            bool enableMenu = (selectedPage != null && selectedPage.Status != 3);
            if (selectedPage != null && selectedPage.ParentDocument.ParentBatch.State == BatchState.Checked)
            {
                enableMenu = false;
            }

            enableMenu = enableMenu && gridMain.Selected.Rows.Count == 1;

            MenuItem menu;

            menu = new IGMenuItem();
            menu.Text = MessageFactory.GetString("ContextMenu_AddPage");
            menu.Tag = "cmiAddPage";
            menu.Click += new System.EventHandler(this.TreeViewContextMenu_Click);
            menu.Enabled = enableMenu;
            ctxGrid.MenuItems.Add(menu);

            menu = new IGMenuItem();
            menu.Text = MessageFactory.GetString("ContextMenu_DeletePage");
            menu.Tag = "cmiDeletePage";
            menu.Click += new System.EventHandler(this.TreeViewContextMenu_Click);
            menu.Enabled = enableMenu;
            ctxGrid.MenuItems.Add(menu);

            if (allowDeleteSide)
            {
                menu = new IGMenuItem();
                menu.Text = MessageFactory.GetString("ContextMenu_DeleteSide");
                menu.Tag = "cmiDeleteSide";
                menu.Click += new System.EventHandler(this.TreeViewContextMenu_Click);
                // Visibility and enablement are separate here: a one-sided page still gets the
                // item, but it is hidden. A two-sided page shows it, greyed out or not according
                // to enableMenu.
                menu.Visible = ((selectedPage != null) && (selectedPage.Sides == 2));
                menu.Enabled = enableMenu;
                ctxGrid.MenuItems.Add(menu);
            }

            menu = new IGMenuItem();
            menu.Text = MessageFactory.GetString("ContextMenu_ConvertToDocument");
            menu.Tag = "cmiConvertToDocument";
            menu.Click += new System.EventHandler(this.TreeViewContextMenu_Click);
            menu.Enabled = enableMenu;
            ctxGrid.MenuItems.Add(menu);

            menu = new IGMenuItem();
            menu.Text = MessageFactory.GetString("ContextMenu_ConvertToBatchHeader");
            menu.Tag = "cmiConvertToBatchHeader";
            menu.Click += new System.EventHandler(this.TreeViewContextMenu_Click);
            menu.Enabled = enableMenu;
            ctxGrid.MenuItems.Add(menu);

            ctxGrid.MenuItems.Add(new IGMenuItem("-"));

            menu = new IGMenuItem();
            menu.Text = MessageFactory.GetString("ContextMenu_ViewImage");
            menu.Tag = "cmiViewImage";
            menu.Click += new System.EventHandler(this.TreeViewContextMenu_Click);
            ctxGrid.MenuItems.Add(menu);

            // On a validation station the Rescan Page item is left out entirely, not just
            // disabled.
            if (!DbScannerHelper.ValidationStation)
            {
                menu = new IGMenuItem();
                menu.Text = MessageFactory.GetString("ContextMenu_RescanPage");
                menu.Tag = "cmiRescanPage";
                menu.Click += new System.EventHandler(this.TreeViewContextMenu_Click);
                menu.Enabled = enableMenu;
                ctxGrid.MenuItems.Add(menu);
            }
        }
        #endregion

        /// <summary>
        /// Every item in these menus uses this one handler. The casts depend on sender being a
        /// MenuItem and Tag being a string, which every item built above provides.
        /// </summary>
        private void TreeViewContextMenu_Click(object sender, System.EventArgs e)
        {
            MenuItem menuItem = (MenuItem)sender;
            string command = (string)(menuItem.Tag);
            ExecuteCommand(command);
        }
        #endregion

        #region Thumbnails
        /// <summary>
        /// The thumbnail path keeps the image's directory and base name but replaces its extension,
        /// so "scans\p1.tif" maps to "scans\p1.thm". Any exception from the delete is swallowed, so
        /// if the delete fails the file stays in place and the caller is not told.
        /// </summary>
        private void DeleteThumbnail(string fileName)
        {
            string thmFileName = Path.Combine(Path.GetDirectoryName(fileName), Path.GetFileNameWithoutExtension(fileName)) + ".thm";
            try
            {
                File.Delete(thmFileName);
            }
            catch (Exception)
            {
            }
        }
        /// <summary>
        /// Returns the cached thumbnail if one exists. Otherwise it renders a new 278x278 image,
        /// saves it to the ".thm" path, and returns it, so the next call for the same file takes
        /// the cached branch.
        /// </summary>
        private Thumbnail GetThumbnail(string fileName)
        {
            fileName = fileName.Replace('\\', Path.DirectorySeparatorChar); // Image.FromFile takes no backslash paths under Mono
            string thmFileName = Path.Combine(Path.GetDirectoryName(fileName), Path.GetFileNameWithoutExtension(fileName)) + ".thm";
            // write thumbnail file, return a 278px - by - 278px fixed size image
            Image tempImg;
            if (File.Exists(thmFileName))
            {
                // Image.FromFile keeps the file locked until the image is disposed. Copying into a
                // new Bitmap and disposing the loaded one releases the .thm file, so it can still
                // be deleted or overwritten later.
                tempImg = Image.FromFile(thmFileName);
                Bitmap img = new Bitmap(tempImg);
                tempImg.Dispose();
                tempImg = null;
                return img;
            }

            tempImg = Image.FromFile(fileName);

            // The canvas is always 278x278 and filled white, so whatever the scaled image does not
            // cover shows as white margins.
            Image image = new Bitmap(278, 278, System.Drawing.Imaging.PixelFormat.Format24bppRgb);
            Graphics graphics = Graphics.FromImage(image);
            graphics.FillRectangle(Brushes.White, 0, 0, image.Width, image.Height);
            graphics.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality;
            graphics.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.High;
            graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality;

            // An aspect ratio above 1 counts as landscape. A square image takes the portrait
            // branch, where width = 278 * 1, so it fills the whole canvas.
            double aspect = (double)tempImg.Width / (double)tempImg.Height;
            bool landscape = (aspect > 1);

            Rectangle r = new Rectangle();
            if (landscape)
            {
                // Landscape example: a 2000x1000 image has aspect 2, so r becomes 278 wide and 278
                // / 2 = 139 high.
                r.Width = image.Width;
                r.Height = (int)(image.Height / aspect);
            }
            else
            {
                // Portrait example: a 1000x2000 image has aspect 0.5, so r becomes 278 high and
                // 278 * 0.5 = 139 wide.
                r.Height = image.Height;
                r.Width = (int)(image.Width * aspect);
            }
            // Centres r using integer division. For a height of 139, Y = 139 - 69 = 70, leaving 70
            // pixels above and 69 below.
            r.X = image.Width / 2 - r.Width / 2;
            r.Y = image.Height / 2 - r.Height / 2;

            graphics.DrawImage(tempImg, r);

            // The thumbnail is written to disk before the source image is released and the result
            // returned, which is what lets later calls load it from cache.
            image.Save(thmFileName);

            tempImg.Dispose();

            return image;
        }
        #endregion

        #region Fill Data

        /// <summary>
        /// Clears every data table and then lets DbScannerHelper.GetBatchesData refill them. The
        /// tables are passed by ref, so the helper can replace the table instances these fields
        /// refer to.
        /// </summary>
        private void FillData()
        {
            // Clear all data tables.
            m_PageTable.Rows.Clear();
            m_DocumentTable.Rows.Clear();
            m_BatchTable.Rows.Clear();
            m_BatchesDataSet.Clear();
            m_DestinationTable.Rows.Clear();
            m_ProfileTable.Rows.Clear();

            // The toolbar's front-page-only toggle and m_ViewMode decide which rows GetBatchesData
            // loads.
            StateButtonTool filterForFrontTool = tbmMainToolbar.Tools["tbiOnlyDisplayFrontPage"] as StateButtonTool;

            DbScannerHelper.GetBatchesData(filterForFrontTool.Checked, m_ViewMode, ref m_BatchTable,
                ref m_DocumentTable, ref m_PageTable, ref m_ProfileTable, ref m_DestinationTable);            
        }

        /// <summary>
        /// If a fill is already running, the call returns straight away and does nothing, not even
        /// queueing work.
        /// </summary>
        private void FillThumbnailImagesData(GroupBy selectedObject)
        {
            if (fillingThumbnails)
                return;
            this.UseWaitCursor = true;
            string previousStatusText = this.statusBar.Text;
            this.statusBar.Text = MessageFactory.GetString("Filling_Thumbnails", "Filling thumbnails...");
            // DoEvents lets the wait cursor and the new status text appear before the thumbnail
            // work starts on the UI thread.
            Application.DoEvents();
            fillingThumbnails = true;

            FillThumbnailImagesDataMain(selectedObject);

            fillingThumbnails = false;
            this.UseWaitCursor = false;

            // Puts back whatever status text was showing before, not a fixed message.
            this.statusBar.Text = previousStatusText;
            
        }
        #endregion

    }
}
