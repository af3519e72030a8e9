/*
 * Holds the viewer-toolbar part of the batch viewer form: printing scanned page images, stepping
 * through pages across batches and documents, zooming, rotating and fitting the front and back
 * image viewers, and keeping the toolbar buttons in step. Navigation methods share the one-based
 * position fields batchIndex, documentIndex and _pageIndex, plus _pageCount, batch and document.
 * Each one calls SaveChanges first and stops if it returns false, then updates those fields and
 * calls LoadData and LoadPage. Most methods that set Checked turn off ToolValueChanged events on
 * tbmMain first and turn them back on afterwards, so changes made in code do not fire the toolbar
 * handlers again.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.IO;
using System.Threading;
using System.Drawing.Printing;
using System.Drawing.Imaging;

    
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;

using DBQuery.BusinessEntity;

using DbScanner.BusinessEntities;
using DbScanner.Helpers;

using Infragistics.Win;


namespace DbScanner
{
    public partial class frmViewBatch : Form
    {
        #region event handlers

        #region Print events

        /// <summary>
        /// Prints one image per call, taking the path at _currentPrintPage in _filePrints, scaled
        /// to fit the paper. _currentPrintPage and _totalPrintPages must be set before printing
        /// starts, because the print document keeps calling this handler while HasMorePages is
        /// true.
        /// </summary>
        private void prdPrintDoc_PrintPage(object sender, PrintPageEventArgs e)
        {
            // PaperSize values are in hundredths of an inch, and GetDimensions compares the
            // image's pixel size directly against them.
            int paperwidth = e.PageSettings.PaperSize.Width;
            int paperheight = e.PageSettings.PaperSize.Height;
            Bitmap bitMap = null;
            // Stored paths are joined with a backslash (see CollectFileName), so the separator is
            // swapped for the platform's one before the file is opened.
            bitMap = new Bitmap(_filePrints[this._currentPrintPage].Replace('\\', Path.DirectorySeparatorChar)); // Bitmap takes no backslash paths under Mono

            Size imageSize = GetDimensions(paperwidth, paperheight, ref bitMap);

            // Draws the whole source bitmap into a rectangle at the top-left of the page, sized by
            // GetDimensions.
            e.Graphics.DrawImage(bitMap, new Rectangle(0, 0, imageSize.Width, imageSize.Height),
                new Rectangle(0, 0, bitMap.Width, bitMap.Height), GraphicsUnit.Pixel);
            // Example: with 3 pages, printing index 2 moves the counter to 3, which is not below
            // 3, so HasMorePages becomes false and the job ends.
            _currentPrintPage = _currentPrintPage + 1;
            if (_currentPrintPage < _totalPrintPages)
            {
                e.HasMorePages = true;
            }
            else
            {
                e.HasMorePages = false;
            }
            // Blocks the printing thread for two seconds after every page, so an n-page job takes
            // at least 2n seconds.
            Thread.Sleep(2000);
        }

        /// <summary>
        /// Walks batches, then documents, then pages, in order, and adds the front path and then
        /// the back path for each side whose file name is not empty. A two-sided page adds two
        /// entries, so the list can be longer than the page count.
        /// </summary>
        private List<string> CollectFileName()
        {
            List<string> filePrints = new List<string>();
            foreach (Batch b in batches)
            {
                foreach (Document d in b.Documents)
                {
                    foreach (Page p in d.Pages)
                    {
                        // Each path is built from the page's own parent batch Path, not from the
                        // loop variable b.
                        if (p.ScanImage.FrontFileName != "")
                            filePrints.Add(p.ParentDocument.ParentBatch.Path + @"\" + p.ScanImage.FrontFileName);

                        if (p.ScanImage.BackFileName != "")
                            filePrints.Add(p.ParentDocument.ParentBatch.Path + @"\" + p.ScanImage.BackFileName);
                    }
                }
            }
            return filePrints;
        }

        /// <summary>
        /// Returns a size that fits inside maxWidth by maxHeight and keeps the image's aspect
        /// ratio, and never enlarges an image. It tries fitting to the width first and falls back
        /// to fitting the height. Example: 1700x2200 into 850x1100 gives a ratio of 0.5, a height
        /// of exactly 1100, so 850x1100. Example: 1000x3000 into 850x1100 gives a height of 2550 at
        /// full width, which is too tall, so the ratio becomes 1100/3000 and the result is
        /// 366x1100. img is only read.
        /// </summary>
        private Size GetDimensions(int maxWidth, int maxHeight, ref Bitmap img)
        {
            int new_height = img.Height;
            int new_width = img.Width;
            if (new_height <= maxHeight && new_width <= maxWidth)
                return new Size(new_width, new_height);

            float temp_height;
            float temp_width = maxWidth / (float)new_width;
            temp_height = new_height * temp_width;
            if (temp_height <= maxHeight)
            {
                // The int cast drops the fraction, so the result can be up to one unit smaller
                // than the exact scaled size.
                new_height = (int)(new_height * temp_width);
                return new Size(maxWidth, new_height);
            }

            temp_width = maxHeight / (float)new_height;
            new_width = (int)(new_width * temp_width);
            return new Size(new_width, maxHeight);
        }

        #endregion


        #region Toolbar events

        private void ProcessLink(string key)
        {
            ComboBoxTool linksComboTool = tbmMain.Tools[key] as ComboBoxTool;
        }

        #endregion


        #region zoom events
        /// <summary>
        /// Sets Checked on each key that resolves to a StateButtonTool and skips other keys without
        /// error. ToolValueChanged is off during the loop, so these changes raise no toolbar
        /// handlers.
        /// </summary>
        private void SetStateButtonChecked(string[] sbToolKey, bool isChecked)
        {
            ToolbarsEventManager toolbarEvents = tbmMain.EventManager;
            toolbarEvents.SetEnabled(ToolbarEventIds.ToolValueChanged, false);
            //employed for any StateButtonTool

            foreach (string key in sbToolKey)
            {
                StateButtonTool sbTool = tbmMain.Tools[key] as StateButtonTool;
                if (sbTool != null)
                    sbTool.Checked = isChecked;
            }
            toolbarEvents.SetEnabled(ToolbarEventIds.ToolValueChanged, true);
        }

        private void SetAnnotationGridVisible(bool isVisible)
        {
        }

        /// <summary>
        /// Updates the Annotation buttons based on the new state.
        /// </summary>
        private void UpdateAnnotationButtonState(bool isMenuClick)
        {
            // These four tools are used below without null checks, so the keys must exist with
            // these tool types.
            StateButtonTool sbtAnnotation = tbmMain.Tools["tbiDisplayAnnotation"] as StateButtonTool;
            StateButtonTool sbtInsert = tbmMain.Tools["tbiInsertAnnotation"] as StateButtonTool;
            StateButtonTool smbAnnotation = tbmMain.Tools["mniDisplayAnnotations"] as StateButtonTool;
            ButtonTool smbInsert = tbmMain.Tools["mniInsertAnnotation"] as ButtonTool;

            ToolbarsEventManager toolbarEvents = tbmMain.EventManager;
            toolbarEvents.SetEnabled(ToolbarEventIds.ToolValueChanged, false);

            // A menu click flips the toolbar's Display Annotation button. When it is unchecked it
            // is set to isMenuClick, which is true in this branch.
            if (isMenuClick)
            {
                if (sbtAnnotation.Checked)
                    sbtAnnotation.Checked = false;
                else
                    sbtAnnotation.Checked = isMenuClick;
            }

            // This method only ever enables the annotation toggle and table tools; nothing here
            // disables them.
            if (sbtAnnotation.Checked && _isAnnotationGraphical)
            {
                tbmMain.Tools["tbiToggleAnnotation"].SharedProps.Enabled = true;
                tbmMain.Tools["tbiAnnotationTable"].SharedProps.Enabled = true;
                smbInsert.SharedProps.Enabled = true;
            }

            // Insert Annotation is enabled only while annotations are displayed. When it is
            // disabled it is also unchecked, so insert mode cannot stay active while annotations
            // are hidden.
            sbtInsert.SharedProps.Enabled = sbtAnnotation.Checked;
            smbInsert.SharedProps.Enabled = sbtAnnotation.Checked;

            if (!sbtInsert.SharedProps.Enabled)
                sbtInsert.Checked = false;

            toolbarEvents.SetEnabled(ToolbarEventIds.ToolValueChanged, true);
        }
        #endregion

        #region rotate events
        /// <summary>
        /// Rotates the back viewer only when it is showing, then saves the change through
        /// SaveChanges; its return value is not used here.
        /// </summary>
        private void RotatePageLeft()
        {
            imvFront.Rotate(false);
            if (imvBack.Visible)
                imvBack.Rotate(false);

            this.SaveChanges();
        }

        private void RotatePageRight()
        {
            imvFront.Rotate(true);
            if (imvBack.Visible)
                imvBack.Rotate(true);

            this.SaveChanges();
        }
        #endregion

        #region zoom events

        /// <summary>
        /// Banding is turned off on both viewers, even a hidden back viewer. 1.25 and 0.80 multiply
        /// to 1, so one ZoomIn followed by one ZoomOut returns to the previous scale.
        /// </summary>
        private void ZoomIn()
        {
            imvFront.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.NoBanding;
            imvBack.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.NoBanding;

            imvFront.ZoomBy(1.25f);
            if (imvBack.Visible)
                imvBack.ZoomBy(1.25f);

            // An arbitrary zoom matches neither fit mode nor 100%, so all those buttons are
            // unchecked.
            this.ResetZoomButton();
        }

        private void ZoomOut()
        {
            imvFront.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.NoBanding;
            imvBack.BandingMode = DbImageViewer.uctlImageViewer.BandingEnums.NoBanding;

            imvFront.ZoomBy(0.80f);
            if (imvBack.Visible)
                imvBack.ZoomBy(0.80f);

            this.ResetZoomButton();
        }

        /// <summary>
        /// ScaleImage(1, 1) resets each viewer to actual size and applies a factor of 1. Only the
        /// toolbar's Zoom100 button is checked afterwards; mniZoom100 is not touched.
        /// </summary>
        private void Zoom100()
        {
            ScaleImage(scaleN: 1, scaleM: 1);
            this.SetStateButtonChecked(new string[] { "tbiFitPage", "tbiFitWidth", "mniFitWidth", "mniFitAll" }, false);
            this.SetStateButtonChecked(new string[] { "tbiZoom100" }, true);
        }

        private void ResetZoomButton()
        {
            this.SetStateButtonChecked(
                new string[] { "tbiFitPage", "tbiFitWidth", "mniFitWidth", "mniFitAll", "tbiZoom100", "mniZoom100" }, false);
        }

        /// <summary>
        /// Turns on fit-page mode in each visible viewer and unchecks the other zoom modes.
        /// tbiFitPage is checked here only for a menu click; otherwise its state is left as it is.
        /// UpdateButtonState runs after events are turned back on.
        /// </summary>
        private void FitInWindow(bool isMenuClick)
        {
            imvFront.FitPage = true;
            imvFront.RefreshImage();
            if (imvBack.Visible)
            {
                imvBack.FitPage = true;
                imvBack.RefreshImage();
            }

            ToolbarsEventManager toolbarEvents = tbmMain.EventManager;
            toolbarEvents.SetEnabled(ToolbarEventIds.ToolValueChanged, false);

            if (isMenuClick)
                (tbmMain.Tools["tbiFitPage"] as StateButtonTool).Checked = true;

            (tbmMain.Tools["tbiZoom100"] as StateButtonTool).Checked = false;
            (tbmMain.Tools["tbiFitWidth"] as StateButtonTool).Checked = false;

            toolbarEvents.SetEnabled(ToolbarEventIds.ToolValueChanged, true);
            UpdateButtonState();
        }

        /// <summary>
        /// Same sequence as FitInWindow, but for fit-to-width mode; tbiFitPage is the button
        /// unchecked this time.
        /// </summary>
        private void FitWidth(bool isMenuClick)
        {
            imvFront.FitToWidth();
            imvFront.RefreshImage();
            if (imvBack.Visible)
            {
                imvBack.FitToWidth();
                imvBack.RefreshImage();
            }
            
            ToolbarsEventManager toolbarEvents = tbmMain.EventManager;
            toolbarEvents.SetEnabled(ToolbarEventIds.ToolValueChanged, false);

            if (isMenuClick)
                (tbmMain.Tools["tbiFitWidth"] as StateButtonTool).Checked = true;

            (tbmMain.Tools["tbiZoom100"] as StateButtonTool).Checked = false;
            (tbmMain.Tools["tbiFitPage"] as StateButtonTool).Checked = false;

            toolbarEvents.SetEnabled(ToolbarEventIds.ToolValueChanged, true);
            UpdateButtonState();
        }

        #endregion 
    
        #region pages events

        /// <summary>
        /// Enables the toggle and front/back buttons from whether the current scan image has a back
        /// file. Toggle is further limited to when the dual front/back view is off. Example: a back
        /// file exists and tbiFrontAndBack is unchecked, so toggle is enabled; once dual view is
        /// checked, toggle is disabled.
        /// </summary>
        private void UpdateButtonState()
        {
            StateButtonTool sbtToggle = tbmMain.Tools["tbiToggle"] as StateButtonTool;

            StateButtonTool sbmToggle = tbmMain.Tools["mniTogglePage"] as StateButtonTool;

            StateButtonTool sbtFrontAndBack = tbmMain.Tools["tbiFrontAndBack"] as StateButtonTool;

            if (_pageCount == 1)
                this.SetStateButtonEnabled(new string[] { "tbiToggle", "mniTogglePage" }, false);

            if (String.IsNullOrEmpty(_scanImage.BackFileName))
                SetStateButtonEnabled(new string[] { "tbiFrontAndBack", "mniViewPageFrontBack", "tbiToggle", "mniTogglePage" }, false);
            else
                SetStateButtonEnabled(new string[] { "tbiFrontAndBack", "mniViewPageFrontBack", "tbiToggle", "mniTogglePage" }, true);

            tbmMain.EventManager.SetEnabled(ToolbarEventIds.ToolValueChanged, false);
            // These assignments run last, so they decide the final Enabled state of both toggle
            // tools.
            sbtToggle.SharedProps.Enabled = !sbtFrontAndBack.Checked && !String.IsNullOrEmpty(_scanImage.BackFileName);
            sbmToggle.SharedProps.Enabled = !sbtFrontAndBack.Checked && !String.IsNullOrEmpty(_scanImage.BackFileName);
            tbmMain.EventManager.SetEnabled(ToolbarEventIds.ToolValueChanged, true);

            this.UpdateWindowCaption();

        }

        /// <summary>
        /// Changes only Enabled and does not turn off toolbar events; keys that are not
        /// StateButtonTools are skipped.
        /// </summary>
        private void SetStateButtonEnabled(string[] keys, bool isEnabled)
        {
            StateButtonTool sbTool;
            foreach (string key in keys)
            {
                sbTool = tbmMain.Tools[key] as StateButtonTool;
                if (sbTool != null)
                    sbTool.SharedProps.Enabled = isEnabled;
            }
        }

        /// <summary>
        /// Like SetStateButtonEnabled but for ButtonTool keys, with ToolValueChanged turned off
        /// around the loop.
        /// </summary>
        private void ButtonToolEnabled(string[] keys, bool isEnabled)
        {
            ToolbarsEventManager tbtm = tbmMain.EventManager;
            tbtm.SetEnabled(ToolbarEventIds.ToolValueChanged, false);
            ButtonTool bTool;
            foreach (string key in keys)
            {
                bTool = tbmMain.Tools[key] as ButtonTool;
                if (bTool != null)
                    bTool.SharedProps.Enabled = isEnabled;
            }
            tbtm.SetEnabled(ToolbarEventIds.ToolValueChanged, true);
        }

        /// <summary>
        /// Sets Next/Last and Previous/First from the current position. Last always copies Next,
        /// and First always copies Previous. In Page mode, First and Last are hidden.
        /// </summary>
        private void UpdateNextPrevious()
        {
            StateButtonTool sbtToggle = tbmMain.Tools["tbiToggle"] as StateButtonTool;
            StateButtonTool sbtFront = tbmMain.Tools["tbiFront"] as StateButtonTool;
            ButtonTool btnNext = tbmMain.Tools["tbiNext"] as ButtonTool;
            ButtonTool btnPrevious = tbmMain.Tools["tbiPrevious"] as ButtonTool;
            ButtonTool btnFirst = tbmMain.Tools["tbiFirst"] as ButtonTool;
            ButtonTool btnLast = tbmMain.Tools["tbiLast"] as ButtonTool;
            
            if (viewImageMode == ViewImageMode.Batch)
            {
                // Here the indices are compared as zero-based: the last batch is batches.Count - 1
                // and the start is 0.
                if (batch.Documents.Count == 0 ||
                    (batchIndex == batches.Count - 1 && documentIndex == batches[batches.Count - 1].Documents.Count - 1 &&
                    _pageIndex == batches[batches.Count - 1].Documents[documentIndex].Pages.Count - 1))
                {
                    btnNext.SharedProps.Enabled = false;
                }
                else
                {
                    btnNext.SharedProps.Enabled = true;
                }
                btnLast.SharedProps.Enabled = btnNext.SharedProps.Enabled;

                if (batch.Documents.Count == 0 || (batchIndex == 0 && documentIndex == 0 && _pageIndex == 0))
                {
                    btnPrevious.SharedProps.Enabled = false;
                }
                else
                {
                    btnPrevious.SharedProps.Enabled = true;
                }
                btnFirst.SharedProps.Enabled = btnPrevious.SharedProps.Enabled;
            }
            else if (viewImageMode == ViewImageMode.Document)
            {
                if (documentIndex == batches[0].Documents.Count - 1 && _pageIndex == batches[0].Documents[documentIndex].Pages.Count - 1)
                {
                    btnNext.SharedProps.Enabled = false;
                }
                else
                {
                    btnNext.SharedProps.Enabled = true;
                }
                btnLast.SharedProps.Enabled = btnNext.SharedProps.Enabled;

                if (batchIndex == 0 && documentIndex == 0 && _pageIndex == 0)
                {
                    btnPrevious.SharedProps.Enabled = false;
                }
                else
                {
                    btnPrevious.SharedProps.Enabled = true;
                }
                btnFirst.SharedProps.Enabled = btnPrevious.SharedProps.Enabled;
            }
            else if (viewImageMode == ViewImageMode.Page)
            {
                btnFirst.SharedProps.Visible = false;
                btnLast.SharedProps.Visible = false;
            }

            // Runs in every mode after the branch above and sets the buttons again using one-based
            // indices, as the navigation methods keep them. Next is turned off for a single batch
            // with no documents, at the last page (or an empty last document) of the last batch,
            // or on the last batch when the current batch has no documents. Example: 2 batches,
            // where batch 2 has 3 documents and document 3 has 4 pages; batchIndex 2,
            // documentIndex 3 and _pageIndex 4 disable Next.
            if ((batches.Count == 1 && batch.Documents.Count == 0) ||
                    (batchIndex == batches.Count && documentIndex == batches[batches.Count - 1].Documents.Count &&
                    (_pageIndex == batches[batches.Count - 1].Documents[documentIndex - 1].Pages.Count ||
                    batches[batches.Count - 1].Documents[documentIndex - 1].Pages.Count == 0)) ||
                    (batchIndex == batches.Count && batch.Documents.Count == 0))
            {
                btnNext.SharedProps.Enabled = false;
            }
            else
            {
                btnNext.SharedProps.Enabled = true;
            }
            btnLast.SharedProps.Enabled = btnNext.SharedProps.Enabled;

            // Previous is turned off at batch 1, on document 0 or 1, with a page index of 1 or
            // less.
            if (batchIndex == 1 && (documentIndex == 1 || documentIndex == 0) && _pageIndex <= 1)
            {
                btnPrevious.SharedProps.Enabled = false;
            }
            else
            {
                btnPrevious.SharedProps.Enabled = true;
            }
            btnFirst.SharedProps.Enabled = btnPrevious.SharedProps.Enabled;
        }
        /// <summary>
        /// Only scaleN sets the factor: 1 gives 1, 2 gives 0.5 and 4 gives 0.25. ActualSize runs
        /// first, so the factor applies to the original size rather than adding to the current
        /// zoom.
        /// </summary>
        private void ScaleImage(int scaleN, int scaleM)
        {
            float intZoom = 0;
            if (scaleN == 1)
                intZoom = 1;
            else if (scaleN == 2)
                intZoom = .5F;
            else if (scaleN == 4)
                intZoom = .25F;

            imvFront.ActualSize();
            imvFront.ZoomBy(intZoom);
            if (imvBack.Visible)
            {
                imvBack.ActualSize();
                imvBack.ZoomBy(intZoom);
            }
        }

        /// <summary>
        /// Steps back one page using one-based indices, where a batchIndex of 0 counts as 1. At the
        /// first page of the first document of a batch, it moves to the last page of the last
        /// document of the previous batch. Example: batch 3, document 1, page 1, where batch 2 has
        /// 4 documents and document 4 has 2 pages, gives batch 2, document 4, page 2.
        /// </summary>
        private void GotoPreviousPage()
        {
            if (this.SaveChanges() == false)
                return;

            isNewDoc = false;

            if (batchIndex == 0)
                batchIndex = 1;
            // This branch must not be reached at batch 1, document 1, page 1, because batchIndex -
            // 1 would then be -1. UpdateNextPrevious disables Previous in that position.
            if (documentIndex == 1 && _pageIndex == 1)
            { lookupDropDowns.Clear();
                batchIndex--;
                documentIndex = batches[batchIndex - 1].Documents.Count;
                if (documentIndex > 0)
                {
                    // If the previous batch has no documents, the position becomes document 1,
                    // page 1 of that batch.
                    _pageIndex = batches[batchIndex - 1].Documents[documentIndex - 1].Pages.Count;
                }
                else
                {
                    documentIndex = 1;
                    _pageIndex = 1;
                }
                isNewDoc = true;
                LoadData(batchIndex, documentIndex);
            }
            else if (_pageIndex == 1 || _pageCount == 0)
            { lookupDropDowns.Clear();
                // The first page of a later document, or an empty current document (_pageCount 0),
                // moves to the last page of the previous document. document is taken from the
                // batch field, not reloaded through LoadData.
                documentIndex--;
                if (documentIndex > 0)
                {
                    _pageIndex = batches[batchIndex - 1].Documents[documentIndex - 1].Pages.Count;
                    document = batch.Documents[documentIndex - 1];
                }
                else
                {
                    document = null;
                    documentIndex = 1;
                    _pageIndex = 1;
                }
                isNewDoc = true;
            }
            else
            {
                _pageIndex--;
            }
            this.LoadPage();

            //If we are moving to a backwards page to a previous document with zero pages
            if (batchIndex < batches.Count && documentIndex == 0 && _pageIndex == 1)
                batchIndex--;
        }

        /// <summary>
        /// Steps forward one page. It moves to the next batch when the current batch is empty or
        /// its last page has been reached, but only if a later batch exists. Otherwise, at the end
        /// of a document it moves to page 1 of the next document; otherwise it adds 1 to
        /// _pageIndex. Example: document 2 of 3, page 5 of 5, gives document 3, page 1.
        /// </summary>
        private void GotoNextPage()
        {
            if (this.SaveChanges() == false)
                return;

            isNewDoc = false;
            if (batchIndex == 0)
                batchIndex = 1;
            if (batchIndex < batches.Count &&
                ((batch.Documents.Count == 0) || (documentIndex == batch.Documents.Count && (_pageIndex == _pageCount || _pageCount == 0))))
            {
                lookupDropDowns.Clear();
                batchIndex++;
                documentIndex = 1;
                _pageIndex = 1;
                isNewDoc = true;
                LoadData(batchIndex, documentIndex);
            }
            else if (_pageIndex == _pageCount || _pageCount == 0)
            {
                lookupDropDowns.Clear();
                documentIndex++;
                _pageIndex = 1;
                isNewDoc = true;
                // A next document must exist here. At the very last page, UpdateNextPrevious
                // disables Next, which keeps this index in range.
                document = batch.Documents[documentIndex - 1];
                _pageCount = document.Pages.Count;
            }
            else if (_pageIndex < _pageCount)
            {
                _pageIndex++;
            }

            this.LoadPage();
        }

        private void GotoLastPage()
        {
            if (this.SaveChanges() == false)
                return;

            lookupDropDowns.Clear();
            // Jumps to the last document of the last batch. The page count is read from the
            // document field after LoadData, so that field must match the loaded indices.
            batchIndex = batches.Count;
            documentIndex = batches[batchIndex - 1].Documents.Count;

            isNewDoc = true;
            LoadData(batchIndex, documentIndex);
            _pageCount = document.Pages.Count;
            _pageIndex = _pageCount;

            this.LoadPage();
        }

        /// <summary>
        /// Jumps to batch 1, document 1, page 1, clearing the cached lookup drop-downs as the other
        /// document changes do.
        /// </summary>
        private void GotoFirstPage()
        {
            if (this.SaveChanges() == false)
                return;

            lookupDropDowns.Clear();
            batchIndex = 1;
            documentIndex = 1;
            isNewDoc = true;
            LoadData(1, 1);
            _pageCount = document.Pages.Count;
            _pageIndex = 1;

            this.LoadPage();
        }

        /// <summary>
        /// Switches the single front viewer between the front and back image of the page, and hides
        /// the back viewer and its panel. m_isToggle records which side is showing. Both toggle
        /// tools get matching Checked state and icons, and events stay off until UpdateButtonState
        /// has run.
        /// </summary>
        private void ToggleImage()
        {
            bool isToggle = !m_isToggle;
            StateButtonTool sbt = tbmMain.Tools["tbiToggle"] as StateButtonTool;
            StateButtonTool sbm = tbmMain.Tools["mniTogglePage"] as StateButtonTool;

            ToolbarsEventManager toolbarEvents = tbmMain.EventManager;
            toolbarEvents.SetEnabled(ToolbarEventIds.ToolValueChanged, false);
            this.imvBack.Visible = false;
            splitContainer1.Panel2Collapsed = true;
            imvFront.CloseImage();
            if (isToggle)
            {
                sbt.Checked = true;
                sbm.Checked = true;

                // Each side is shown with its own stored rotation from _scanImage.
                imvFront.FileName = _backName;
                imvFront.Rotation = GetRotationEnumValue(_scanImage.BackRotation);
                (tbmMain.Tools["tbiToggle"] as StateButtonTool).SharedProps.AppearancesLarge.Appearance.Image = Properties.Resources.duplex_doc_toggle_front_back_reversed_24;
                (tbmMain.Tools["mniTogglePage"] as StateButtonTool).SharedProps.AppearancesLarge.Appearance.Image = Properties.Resources.duplex_doc_toggle_front_back_reversed_24;
                m_isToggle = true;
            }
            else
            {
                sbt.Checked = false;
                sbm.Checked = false;
                imvFront.FileName = _frontName;
                imvFront.Rotation = GetRotationEnumValue(_scanImage.FrontRotation); ;
                (tbmMain.Tools["tbiToggle"] as StateButtonTool).SharedProps.AppearancesLarge.Appearance.Image = Properties.Resources.duplex_doc_toggle_front_back_24;
                (tbmMain.Tools["mniTogglePage"] as StateButtonTool).SharedProps.AppearancesLarge.Appearance.Image = Properties.Resources.duplex_doc_toggle_front_back_24;
                m_isToggle = false;
            }

            imvFront.RefreshImage();

            UpdateButtonState();
            toolbarEvents.SetEnabled(ToolbarEventIds.ToolValueChanged, true);
        }
      
        /// <summary>
        /// isMenuClick directly sets the dual-view state: true shows both sides side by side, false
        /// returns to a single viewer. Turning dual view on disables and unchecks the toggle tools,
        /// because both sides are already visible.
        /// </summary>
        private void ShowDualPage(bool isMenuClick)
        {
            StateButtonTool sbtFrontBack = tbmMain.Tools["tbiFrontAndBack"] as StateButtonTool;
            StateButtonTool smbFrontBack = tbmMain.Tools["mniViewPageFrontBack"] as StateButtonTool;
            StateButtonTool sbtToggle = tbmMain.Tools["tbiToggle"] as StateButtonTool;
            StateButtonTool smbToggle = tbmMain.Tools["mniTogglePage"] as StateButtonTool;
            ButtonTool sbtRotateLeft = tbmMain.Tools["tbiRotateLeft"] as ButtonTool;
            ButtonTool sbtRotateRight = tbmMain.Tools["tbiRotateRight"] as ButtonTool;
            ButtonTool smbRotateLeft = tbmMain.Tools["mniRotateLeft"] as ButtonTool;
            ButtonTool smbRotateRight = tbmMain.Tools["mniRotateRight"] as ButtonTool;

            ToolbarsEventManager toolbarEvents = tbmMain.EventManager;
            toolbarEvents.SetEnabled(ToolbarEventIds.ToolValueChanged, false);

            if (isMenuClick)
                sbtFrontBack.Checked = true;
            else
                sbtFrontBack.Checked = false;

            if (sbtFrontBack.Checked)
            {
                sbtToggle.Checked = false;
                sbtToggle.SharedProps.Enabled = false;
                smbToggle.Checked = false;
                smbToggle.SharedProps.Enabled = false;

                // Both viewers are closed before new file names are set, then each loads its side
                // with its own rotation and refreshes.
                imvFront.CloseImage();
                imvBack.CloseImage();

                this.imvFront.Visible = true;
                imvFront.FileName = _frontName;
                imvFront.Rotation = GetRotationEnumValue(_scanImage.FrontRotation);
                imvFront.RefreshImage();

                this.imvBack.Visible = true;
                splitContainer1.Panel2Collapsed = false;
                imvBack.FileName = _backName;
                imvBack.Rotation = GetRotationEnumValue(_scanImage.BackRotation);
                imvBack.RefreshImage();

                (tbmMain.Tools["tbiFrontAndBack"] as StateButtonTool).SharedProps.AppearancesLarge.Appearance.Image = Properties.Resources.duplex_doc_one_or_both_sides24_2;
                (tbmMain.Tools["mniViewPageFrontBack"] as StateButtonTool).SharedProps.AppearancesSmall.Appearance.Image = Properties.Resources.duplex_doc_one_or_both_sides24_2;                        
            }
            else
            {
                // Leaving dual view clears m_isToggle, so the next ToggleImage call shows the back
                // side. The front viewer is not reloaded here.
                sbtToggle.SharedProps.Enabled = true;
                sbtToggle.Checked = false;
                smbToggle.SharedProps.Enabled = true;
                smbToggle.Checked = false;
                this.imvBack.Visible = false;
                m_isToggle = false;
                splitContainer1.Panel2Collapsed = true;

                (tbmMain.Tools["tbiFrontAndBack"] as StateButtonTool).SharedProps.AppearancesLarge.Appearance.Image = Properties.Resources.duplex_doc_one_or_both_sides24;
                (tbmMain.Tools["mniViewPageFrontBack"] as StateButtonTool).SharedProps.AppearancesSmall.Appearance.Image = Properties.Resources.duplex_doc_one_or_both_sides24;                
            }

            // Forces the form to repaint the changed areas right away, before events are turned
            // back on and the caption is updated.
            this.Update();

            toolbarEvents.SetEnabled(ToolbarEventIds.ToolValueChanged, true);
            UpdateWindowCaption();
        }
        #endregion

        #endregion
    }
}
