/*
 * Drives the fax queue grid of the admin form: it reads the server queue through _faxBC, narrows
 * it by the chosen queue name and search settings, binds the result to gv_FaxQueue and keeps the
 * user's selection across reloads. User actions such as printing, viewing, cancelling, retrying,
 * requeueing and switching the owner filter start from the grid selection or _selectedFax, and
 * most of them end in RefreshFaxQueue. RefreshFaxQueue runs ProcessQueueToFaxQuery,
 * ProcessFaxQueue and DisplayFaxQueue, then CheckQueuePopupReporting, and it always finishes in
 * SetRefreshRate, which rebuilds the tmQueueReqUpdate timer from the stored settings. Actions that
 * open a modal dialog switch that timer off while the dialog is open and restore it afterwards.
 * The methods share state through form fields such as printFaxes, _faxQueue, _filterFaxQueue,
 * _currentFaxQueue and the _timeCounter and _timeDuration pair.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;
using SolviFen.BusinessEntities;
using SolviFen.BusinessLogic;
using SolviFen.BusinessEntities.Enum;
using System.Collections;
using Infragistics.Win;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using SolviFen.Presentation.Helpers;

using ZALBEREN.CustomControls;
using ZALBEREN.Globalization;
using DbPrint;
using System.Drawing.Drawing2D;

namespace SolviFen.Presentation
{
    public partial class FaxAdminView : BaseForm
    {
        # region methods

        /// <summary>
        /// print out selected faxes
        /// </summary>
        private void PrintFaxes()
        {
            // Image file paths for the selected faxes are collected into the shared printFaxes
            // field and then handed to a DbPrintHandler. That handler serves as the PrintDocument
            // of a standard print dialog.
            DbPrintHandler printHandler = new DbPrintHandler();
            List<Fax> printingFaxes = GetSelectedFaxes();
            // The list is cleared before anything else so that files from an earlier print run are
            // not printed again. It is also cleared when nothing is selected, and in that case the
            // method returns without showing a dialog.
            printFaxes.Clear();
            if (printingFaxes == null || printingFaxes.Count == 0) { return; }
            foreach (Fax fax in printingFaxes)
            {
                // Each call appends the printable page files of one fax to printFaxes, so a fax
                // with no usable pages adds nothing.
                AddFaxToPrintJob(fax.FaxId);
            }
            
            // The dialog appears only when at least one page file was found, so a selection of
            // faxes with no printable images ends silently.
            if (printFaxes.Count > 0)
            {
                foreach (string f in printFaxes)
                {
                    // Paths reach PrintRefs in selection order, and within one fax in page order.
                    printHandler.PrintRefs.Add(f);
                }
                PrintDialog dlg = new PrintDialog();
                // ShowNetwork lets the dialog offer network printers as well as local ones.
                dlg.ShowNetwork = true;
                dlg.Document = printHandler;

                // Printing happens only when the user confirms with OK. Cancelling leaves the
                // collected paths in printFaxes until the next call clears them.
                if (dlg.ShowDialog() == DialogResult.OK)
                    try
                    {
                        // Any exception from printing is caught and shown with its full text
                        // instead of propagating out of the form.
                        printHandler.Print();
                    }
                    catch (Exception err)
                    {
                        MessageBox.Show(err.ToString(), "Print Image",
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
            }
        }

        private void AddFaxToPrintJob(int faxId)
        {
            string faxFile = string.Empty;
            int firstPage = 0;
            int lastPage = 0;
            // DbCSFaxGetImageList returns a status and fills the first and last page index through
            // its ref parameters. A negative status or a negative first page means there are no
            // images, and the method returns without touching printFaxes.
            int ret = _faxBC.DbCSFaxGetImageList(SolviFenConstants.hServer, faxId, ref firstPage, ref lastPage);

            if (ret <= -1) { return; }
            if (firstPage <= -1) { return; }
            bool printPreview = false;
            // The loop includes lastPage, so a firstPage of 0 and a lastPage of 2 request three
            // page files.
            for (int i = firstPage; i <= lastPage; i++)
            {
                // printPreview is reset before each call so a value from the previous page cannot
                // carry over. A page is kept only when the call sets the flag true and returns a
                // non-empty path.
                printPreview = false;
                faxFile = _faxBC.DbCSFaxGetImageFile(SolviFenConstants.hServer, faxId, i, ref printPreview);
                if (printPreview && !string.IsNullOrEmpty(faxFile))
                {
                    printFaxes.Add(faxFile);
                }
            }

        }

        /// <summary>
        /// calculate ratio to preview the fax
        /// </summary>
        /// <param name="maxWidth">the pixel number of bitmap width</param>
        /// <param name="maxHeight">the pixel number of bitmap height</param>
        /// <param name="img">a reference of bitmap which need to be caculated</param>
        /// <returns>the size view ratio</returns>
        private Size GetDimensions(int maxWidth, int maxHeight, ref Bitmap img)
        {
            // The bitmap size is scaled to fit inside maxWidth by maxHeight while keeping its
            // aspect ratio, and an image that already fits is returned at its own size and never
            // enlarged. img is only read here.
            int height = img.Height;
            int width = img.Width;
            if (height <= maxHeight && width <= maxWidth)
            {
                return new Size(width, height);
            }

            // Width is tried first, using the factor that makes the width exactly maxWidth. For a
            // 2000 by 1000 image in an 800 by 600 box the factor is 0.4 and the height becomes
            // 400, which fits, so the result is 800 by 400.
            float imgWH = (float)maxWidth / (float)width;
            if (height * imgWH <= maxHeight)
            {
                height = (int)(height * imgWH);
                return new Size(maxWidth, height);
            }
            else
            {
                // Otherwise height decides. A 1000 by 2000 image in the same box gives a width
                // factor of 0.8, but 2000 times 0.8 is 1600, which exceeds 600, so the factor
                // becomes 0.3 and the result is 300 by 600. The int cast truncates, so a scaled
                // side can come out a pixel short.
                imgWH = (float)maxHeight / (float)height;
                width = (int)(width * imgWH);
                return new Size(width, maxHeight);
            }
        }

        /// <summary>
        /// get a list of selected faxes from the fax queue gird
        /// </summary>
        /// <returns>a collection of faxes which are selected from the fax queue gird</returns>
        private List<Fax> GetSelectedFaxes()
        {
            List<Fax> selecedFaxes= new List<Fax>();
            // Every selected row adds exactly one entry, and a row whose ListObject is not a Fax
            // adds null. With no selection the result is an empty list rather than null.
            foreach (UltraGridRow gridRow in gv_FaxQueue.Selected.Rows.All)
            {
                selecedFaxes.Add(gridRow.ListObject as Fax);
            }
            
            return selecedFaxes;
        }

        /// <summary>
        /// API: send new faxes
        /// </summary>
        private void NewFax()
        {
            // The timer's earlier state is saved before it is switched off. A cancelled send then
            // restarts refreshing only if refreshing was running before the dialog opened.
            bool enableRefreshUpdate = tmQueueReqUpdate.Enabled;
            tmQueueReqUpdate.Enabled = false;

            FaxSendView faxSendForm = new FaxSendView();
            faxSendForm.FaxSendMode = FaxSendMode.NEW;
            faxSendForm.ShowDialog();

            // After a successful send, RefreshFaxQueue reloads the grid and itself calls
            // SetRefreshRate, so the timer is restored on this path too. Focus then returns to the
            // queue tree.
            if (faxSendForm.FaxOK)
            {
                RefreshFaxQueue();
                tvFaxQueue.Focus();
            }
            else
            {
                if (enableRefreshUpdate)
                {
                    SetRefreshRate();
                }
            }
        }

        /// <summary>
        /// API: view selected faxes
        /// </summary>
        private bool ViewFax()
        {
            // Callers must make sure _selectedFax is set; ViewFaxDisplay checks it before calling.
            int faxId = _selectedFax.FaxId; 
            int firstPage = 0;
            int lastPage = 0;
            // m_pagecount takes the page count recorded on the fax and is passed to the image
            // viewer together with the file list.
            m_pagecount = _selectedFax.Pages;

            int ret = _faxBC.DbCSFaxGetImageList(SolviFenConstants.hServer, faxId, ref firstPage, ref lastPage);
            // The return value is false only when the image list request returns -1, which
            // ViewFaxDisplay treats as a lost server connection. Every other outcome returns true,
            // including those where an error message has already been shown.
            if (ret == -1) { return false; }
            if (firstPage == -1) { MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Fax_NoAsscociatedFaxImages")); return true; }

            ArrayList faxImagesList = new ArrayList();
            string faxFile;

            // Every page from firstPage through lastPage must yield an image. The first page with
            // no preview flag or a null path stops the whole view with a message, so a partial set
            // of pages is never shown.
            for (int i = firstPage; i <= lastPage; i++)
            {
                bool printPreview = false;
                faxFile = _faxBC.DbCSFaxGetImageFile(SolviFenConstants.hServer, faxId, i, ref printPreview);
                if (printPreview == false)
                {
                    MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Fax_NoAsscociatedFaxImages"));
                    return true;
                }
                if (faxFile == null) 
                {
                    MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Fax_FaxImagesConvertionError"));
                    return true; 
                }

                faxImagesList.Add(faxFile);

            }

            // The viewer is shown modally, so the method returns only after the user closes it.
            ImageView imageViewerForm = new ImageView(ImageViewType.FAXIMAGEVIEW, faxImagesList, m_pagecount);
            imageViewerForm.ShowDialog();
            return true;
        }

        /// <summary>
        /// API: cancel selected faxes
        /// </summary>
        private void CancelFax()
        {
            // The timer is switched off first and is set up again by SetRefreshRate only after
            // every cancellation has succeeded.
            int ret = -1;
            tmQueueReqUpdate.Enabled = false;

            List<Fax> selectedFaxes = GetSelectedFaxes();

            foreach (Fax fax in selectedFaxes)
            {
                // Faxes are cancelled one at a time in selection order. The first -1 result ends
                // the loop and leaves any later faxes untouched. It then reports the lost
                // connection and returns without refreshing, so the timer stays off on that path.
                ret = _faxBC.DbCSFaxCancel(SolviFenConstants.hServer, fax.FaxId);

                if (ret == -1)
                {
                    ServerConnectionUndetected();
                    return;
                }
            }

            // RefreshFaxQueue already ends in SetRefreshRate, so the next call applies the same
            // timer settings a second time.
            RefreshFaxQueue();
            SetRefreshRate();
        }

        /// <summary>
        /// API: resend selected faxes
        /// </summary>
        private void RetryFax()
        {
            int ret = -1;
            tmQueueReqUpdate.Enabled = false;

            List<Fax> selectedFaxes = GetSelectedFaxes();

            foreach (Fax fax in selectedFaxes)
            {
                // This follows the same pattern as cancelling: each selected fax is resubmitted
                // through DbCSFaxAgain. A -1 result stops the loop before any later faxes, skips
                // the refresh and leaves the timer off.
                ret = _faxBC.DbCSFaxAgain(SolviFenConstants.hServer, fax.FaxId);

                if (ret == -1)
                {
                    ServerConnectionUndetected();
                    return;
                }
            }

            RefreshFaxQueue();
            SetRefreshRate();
        }


        /// <summary>
        /// open the selected fax images
        /// </summary>
        private void ViewFaxDisplay()
        {
            // Short-circuit evaluation means ViewFax runs only when a fax is selected, and with no
            // selection nothing happens.
            if (_selectedFax != null && !ViewFax())
            {
                ServerConnectionUndetected();
            }
        }

        /// <summary>
        /// view the log of the selected fax
        /// </summary>
        private void ViewFaxLog()
        {
            if (_selectedFax == null) { return; }
            // name the temporary file
            string faxLogFile = _faxSettingBC.GetTemporaryConfigFilePath(_selectedFax.FaxId, "L");

            // call API to transfer the log trace from server into local temporary file
            int trans = _faxBC.DbCSFaxGetLogFile(SolviFenConstants.hServer, _selectedFax.FaxId, faxLogFile);
            // A negative transfer result is treated as a lost connection and zero as a fax with no
            // log available. Any positive value goes on to open the log window.
            if (trans < 0)
            {
                ServerConnectionUndetected();
                return;
            }

            if (trans == 0)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("FaxAdminView_NotAvailableFax"));
                return;
            }

            // view the log
            FaxLogView frmView = FaxLogView.CreateInst(WindowFaxLogType.FAXLOG,
                                                        faxLogFile,
                                                        false);
            // The log window is shown modelessly, so the admin form stays usable while the log is
            // open.
            frmView.Show();
            frmView.Focus();
        }

        /// <summary>
        /// filter all the faxes to show
        /// </summary>
        private void ViewAllFaxes()
        {
            // The three filter buttons act as one group, and after this method or its two siblings
            // exactly one of them is checked.
            StateButtonTool clientFax = tbManager.Tools["btnClientFaxes"] as StateButtonTool;
            StateButtonTool myFax = tbManager.Tools["btmMyFaxes"] as StateButtonTool;
            StateButtonTool allFax = tbManager.Tools["btmAllFaxes"] as StateButtonTool;
            ToolbarsEventManager evntMgr = tbManager.EventManager;

            // StateButtonChecked events are suspended while the buttons are set, so changing
            // Checked here does not raise the toolbar's checked event. The events come back on
            // only after the queue has been reloaded and the first row selected.
            evntMgr.SetEnabled(ToolbarEventIds.StateButtonChecked, false);
            allFax.Checked = true;
            clientFax.Checked = false;
            myFax.Checked = false;
            // The display filter is stored in the business component before the reload and before
            // the first row is selected.
            _faxBC.SetDisplayFilter((int)FilterFaxType.AllFaxes);
            RefreshFaxQueue();
            SelectFirstListItem();
            evntMgr.SetEnabled(ToolbarEventIds.StateButtonChecked, true);
        }

        /// <summary>
        /// filter the faxes dispatched by other clients
        /// </summary>
        private void ViewOtherClientFax()
        {
            // This mirrors ViewAllFaxes, with the client-faxes button checked and
            // FilterFaxType.ClientFaxes passed to the business component.
            StateButtonTool clientFax = tbManager.Tools["btnClientFaxes"] as StateButtonTool;
            StateButtonTool myFax = tbManager.Tools["btmMyFaxes"] as StateButtonTool;
            StateButtonTool allFax = tbManager.Tools["btmAllFaxes"] as StateButtonTool;
            ToolbarsEventManager evntMgr = tbManager.EventManager;

            evntMgr.SetEnabled(ToolbarEventIds.StateButtonChecked, false);
            clientFax.Checked = true;
            myFax.Checked = false;
            allFax.Checked = false;
            _faxBC.SetDisplayFilter((int)FilterFaxType.ClientFaxes);
            RefreshFaxQueue();
            SelectFirstListItem();
            evntMgr.SetEnabled(ToolbarEventIds.StateButtonChecked, true);
        }

        /// <summary>
        /// filter the faxes dispatched by the current client
        /// </summary>
        private void ViewMyFax()
        {
            // This mirrors ViewAllFaxes, with the my-faxes button checked and
            // FilterFaxType.MyFaxes passed to the business component.
            StateButtonTool clientFax = tbManager.Tools["btnClientFaxes"] as StateButtonTool;
            StateButtonTool myFax = tbManager.Tools["btmMyFaxes"] as StateButtonTool;
            StateButtonTool allFax = tbManager.Tools["btmAllFaxes"] as StateButtonTool;
            ToolbarsEventManager evntMgr = tbManager.EventManager;

            evntMgr.SetEnabled(ToolbarEventIds.StateButtonChecked, false);
            myFax.Checked = true;
            clientFax.Checked = false;
            allFax.Checked = false;
            _faxBC.SetDisplayFilter((int)FilterFaxType.MyFaxes);
            RefreshFaxQueue();
            SelectFirstListItem();
            evntMgr.SetEnabled(ToolbarEventIds.StateButtonChecked, true);
        }

        /// <summary>
        /// show the fax properties details
        /// </summary>
        private void ViewFaxDetails()
        {
            // When no fax has been chosen yet, the grid's active row is used as a fallback,
            // provided its list object is a Fax.
            if ((_selectedFax == null) && (gv_FaxQueue.ActiveRow != null) && (gv_FaxQueue.ActiveRow.ListObject as Fax != null))
                _selectedFax = gv_FaxQueue.ActiveRow.ListObject as Fax;
            // _selectedFax can still be null here if there is no active row or it holds no Fax.
            if (_selectedFax == null) { return; }
            // The modal properties dialog receives the Fax object itself.
            FaxPropertiesView faxPropertiesForm = new FaxPropertiesView(_selectedFax);
            faxPropertiesForm.ShowDialog();
        }

        /// <summary>
        /// Requeue the selected faxes
        /// </summary>
        private void RequeueFaxSelection()
        {
            // As in NewFax, the earlier timer state is remembered. An empty selection or a
            // cancelled dialog then restarts refreshing only if it was running before.
            bool enableRefreshUpdate = tmQueueReqUpdate.Enabled;
            tmQueueReqUpdate.Enabled = false;

            List<Fax> selectedFaxes = GetSelectedFaxes();
            if (selectedFaxes.Count == 0)
            {
                if (enableRefreshUpdate)
                {
                    SetRefreshRate();
                }
                return;
            }

            // The selected Fax list goes into the send form, which runs in REQUEUE mode.
            FaxSendView faxSendForm = new FaxSendView(selectedFaxes);
            faxSendForm.FaxSendMode = FaxSendMode.REQUEUE;
            faxSendForm.ShowDialog();

            if (faxSendForm.FaxOK)
            {
                RefreshFaxQueue();
            }
            else
            {
                if (enableRefreshUpdate)
                {
                    SetRefreshRate();
                }
            }
        }

        /// <summary>
        /// according to the user's options to decide how fast the fax queue refresh in the setting
        /// </summary>
        private void SetRefreshRate()
        {
            // A server handle of zero turns the timer off and resets both counters to 1. Nothing
            // is then scheduled until a later call finds a non-zero handle.
            if (SolviFenConstants.hServer == 0)
            {
                tmQueueReqUpdate.Enabled = false;
                _timeCounter = 1;
                _timeDuration = 1;
                return;
            }

            tmQueueReqUpdate.Enabled = false;
            // The timer stays disabled when no setting is stored or when RefreshRate is 0; only a
            // non-zero rate turns it back on.
            FaxSetting faxSetting = _faxSettingBC.Get();
            if (faxSetting != null)
            {
                int refreshRate = faxSetting.RefreshRate;
                if (refreshRate != 0)
                {
                    // The timer ticks every second. Each rate code resets _timeCounter to 1 and
                    // sets a _timeDuration: code 1 gives 15, code 3 gives 60 and code 6 gives
                    // 36000.
                    tmQueueReqUpdate.Interval = 1000;	// 1000 milliseconds

                    switch (refreshRate)
                    {
                        case 1:
                            _timeCounter = 1;
                            _timeDuration = 15;
                            break;
                        case 2:
                            _timeCounter = 1;
                            _timeDuration = 30;
                            break;
                        case 3:
                            _timeCounter = 1;
                            _timeDuration = 60;
                            break;
                        case 4:
                            _timeCounter = 1;
                            _timeDuration = 600;
                            break;
                        case 5:
                            _timeCounter = 1;
                            _timeDuration = 1800;
                            break;
                        case 6:
                            _timeCounter = 1;
                            _timeDuration = 36000;
                            break;
                        // A code outside 1 to 6 leaves _timeCounter and _timeDuration as they
                        // were, while the timer is still enabled below.
                        default:
                            break;
                    }

                    tmQueueReqUpdate.Enabled = true;
                }
            }
        }

        private void SetQueueFilter()
        {
            // This only forwards to _faxSettingBC.UpdateQueueFilter and does not reload the grid.
            _faxSettingBC.UpdateQueueFilter();
        }

        /// <summary>
        /// refresh the fax queue
        /// </summary>
        private void RefreshFaxQueue()
        {
            // Selection is remembered by FaxId rather than by row, because the reload rebinds the
            // grid to a freshly read list.
            List<int> keepSelections = new List<int>();
            // With no current queue name nothing is read or reselected, but the timer is still
            // reconfigured at the end.
            if (!string.IsNullOrEmpty(_currentFaxQueue))
            {
                Fax fax;
                // Keep selection after refreshing queue.
                foreach (UltraGridRow gridRow in gv_FaxQueue.Selected.Rows)
                {
                    fax = gridRow.ListObject as Fax;
                    if (fax != null)
                    {
                        keepSelections.Add(fax.FaxId);
                    }
                }

                ProcessQueueToFaxQuery();
                // Whatever selection remains after the rebind is cleared, so only the remembered
                // faxes end up selected.
                gv_FaxQueue.Selected.Rows.Clear();

                // Keep selection after refreshing queue.
                foreach (int selItem in keepSelections)
                {
                    // Each remembered id is checked against every row. For ids 7 and 12 both rows
                    // are reselected, and the row for 12, handled last, becomes the active row.
                    // Ids no longer in the queue are simply not found.
                    foreach (UltraGridRow gridRow in gv_FaxQueue.Rows)
                    {
                        fax = gridRow.ListObject as Fax;
                        if (fax != null && fax.FaxId == selItem)
                        {
                            gridRow.Selected = true;
                            gv_FaxQueue.ActiveRow = gridRow;
                        }
                    }
                }

                // Popup reporting is checked only with a non-zero server handle.
                if (SolviFenConstants.hServer != 0)
                {
                    CheckQueuePopupReporting();
                }
            }

            SetRefreshRate();
        }

        /// <summary>
        /// The last read queue is walked, and each fax that has a ControlId gets a reporting code
        /// from the business component. Code 1 acts on a failed status, 2 on a successful one and 3
        /// on either, while a code of 0 or less skips the fax.
        /// </summary>
        private void CheckQueuePopupReporting()
        {
            // do not display pop up reported for reported faxes anymore
            FaxQueue aFaxQueue = new FaxQueue();
            Fax aFax = new Fax();
            int reported;
            bool updated = false;

            // aFaxQueue refers to _faxQueue, the queue read with the full status set, not to
            // _filterFaxQueue.
            aFaxQueue = _faxQueue;

            if (aFaxQueue != null)
            {
                reported = 0;
                bool reportingDone = false;

                foreach (Fax fax in aFaxQueue.Faxes)
                {
                    if (string.IsNullOrEmpty(fax.ControlId)) continue; // no reporting

                    reported = _faxBC.GetFaxReporting(fax);

                    if (reported <= 0) continue;

                    reportingDone = false;

                    if (reported == 1 || reported == 3)
                    {
                        // Status is compared with localized text from MessageFactory, so a match
                        // needs FaxStatus to hold that same display string.
                        if (fax.FaxStatus == MessageFactory.GetString("Faxed_Failed"))
                        {
                            _faxBC.UpdateFaxReportFail(fax);
                            aFax = fax;
                            reportingDone = true;
                        }
                    }

                    if (reported == 2 || reported == 3)
                    {
                        if (fax.FaxStatus ==  MessageFactory.GetString("Faxed_OK"))
                        {
                            _faxBC.UpdateFaxReportOk(fax);
                            aFax = fax;
                            reportingDone = true;
                        }
                    }

                    // The reporting entry is deleted only after an update was made. A fax whose
                    // status has not yet reached a reported outcome is therefore checked again on
                    // the next refresh.
                    if (reportingDone)
                    {
                        _faxBC.DeleteFaxReporting(fax);
                        updated = true;

                    }                    
                }
            }

            try
            {
                // At most one message box is shown per check, and it describes aFax, the last fax
                // updated in the loop. When several faxes were reported in one pass, only the last
                // of them appears.
                if (updated)
                {
                    // display result to user
                    string timeSent = aFax.DisplayFaxTime.ToString();
                    string from = aFax.FromName.ToString();
                    string toName = aFax.ToName.ToString();
                    string faxStatus = aFax.FaxStatus.ToString();
                    string displayMsg = "Sent: " + timeSent +
                        "\nTo: " + toName +
                        "\nFrom: " + from +
                        "\nStatus: " + faxStatus;

                    MessageBox.Show(displayMsg, "Fax Status", MessageBoxButtons.OK);
                }
            }
            catch (Exception ex)
            {
                // Any exception while building or showing the message is reported as an error
                // message instead of propagating into the refresh.
                MessageBoxEx.ShowErrorMessage(ex.Message);
            }
        }

        /// <summary>
        /// depend on filterChar string to process the fax queue
        /// </summary>
        private void ProcessQueueToFaxQuery()
        {
            string queueFilter = string.Empty;

            // Without a server handle nothing is read, and the grid keeps its current contents.
            if (SolviFenConstants.hServer == 0) { return; }

            // Each queue name selects a subset of the characters in the full set that
            // ProcessFaxQueue reads with. Equals on strings is ordinal, so the queue names must
            // match exactly, case included.
            if (_currentFaxQueue.Equals(SolviFenConstants.FAX_QUEUE))
                queueFilter = "Pp0123456789CxXfF+-EL";
            else if (_currentFaxQueue.Equals(SolviFenConstants.SUCCESSFULL_ENTITIES))
                queueFilter = "-";
            else if (_currentFaxQueue.Equals(SolviFenConstants.FAILED_ENTITIES))
                queueFilter = "+fF";
            else if (_currentFaxQueue.Equals(SolviFenConstants.WAITING_ENTITIES))
                queueFilter = "CL";
            else if (_currentFaxQueue.Equals(SolviFenConstants.INCOMPLETE_ENTITIES))
                queueFilter = "E";
            else if (_currentFaxQueue.Equals(SolviFenConstants.ACTIVE_ENTITIES))
                queueFilter = "pP0123456789";
            else if (_currentFaxQueue.Equals(SolviFenConstants.CANCELLED_ENTITIES))
                queueFilter = "xX";

            // The "=" is always appended, so FAILED_ENTITIES yields "+fF=" and a queue name that
            // matches no branch yields just "=".
            queueFilter += "=";

            ProcessFaxQueue(queueFilter);
        }

        /// <summary>
        /// process the selected fax queue and depend on the filter to show all queue
        /// </summary>
        /// <param name="filterChar">the filter string</param>
        private void ProcessFaxQueue(string filterChar)
        {
            int errNum = 0;
            bool onlyDisplay = true;
            string errFaxIds = string.Empty;
            string displayErrMsg = string.Empty;

            // Both queues are emptied before the read, so it starts from empty collections.
            _faxQueue.ResetQueue();
            _filterFaxQueue.ResetQueue();

            // Process queue based on selections
            if (!_faxBC.ReadFaxQueue(SolviFenConstants.hServer, 
                                    "Pp0123456789CxXfF+-EL=", 
                                    ref errNum, 
                                    ref errFaxIds, 
                                    ref _faxQueue, 
                                    filterChar, 
                                    ref _filterFaxQueue))
            {
                DialogResult result;

                // ReadFaxQueue fills _faxQueue using the full character set and _filterFaxQueue
                // using filterChar. On failure, a negative errNum means the queue itself could not
                // be obtained, while any other value points at individual fax entries listed in
                // errFaxIds.
                if (errNum < 0)
                {
                    // The codes -1, -2 and -3 pick specific messages and any other negative value
                    // picks a generic one. Each message is followed by the disconnection note.
                    switch (errNum)
                    {
                        case -1:
                            displayErrMsg = MessageFactory.GetString("FaxAdminView_Unable_Create_FaxQueue");
                            break;
                        case -2:
                            displayErrMsg = MessageFactory.GetString("FaxAdminView_Unable_Access_FaxQueue");
                            break;
                        case -3:
                            displayErrMsg = MessageFactory.GetString("FaxAdminView_Error_Reading_Fax");
                            break;
                        default:
                            displayErrMsg = MessageFactory.GetString("FaxAdminView_Error_Requesting");
                            break;
                    }

                    displayErrMsg += Environment.NewLine + MessageFactory.GetString("FaxAdminView_Disconnection");
                    MessageBoxEx.ShowWarningMessage(displayErrMsg, MessageFactory.GetString("FaxAdminView_GetFaxQueue"));

                    // The form is then put into its disconnected state and its controls are
                    // disabled. The search filter and the binding below still run on whatever the
                    // queues hold.
                    SetServerDisconnectedEnvironment();
                    RecordDisconnectStatus();
                    SetEnableControls(false);
                    onlyDisplay = false;
                }
                else
                {
                    // When present, errFaxIds is added on its own line after the illegal-entries
                    // text, followed by the question whether to disconnect.
                    displayErrMsg = MessageFactory.GetString("FaxAdminView_illegal_fax_entries");
                    if (!string.IsNullOrEmpty(errFaxIds))
                    {
                        displayErrMsg += Environment.NewLine + errFaxIds;
                    }
                    displayErrMsg += Environment.NewLine + MessageFactory.GetString("FaxAdminView_Disconnect_Question");

                    if (!onlyDisplay)
                    {
                        result = MessageBoxEx.ShowYesNoConfirmation(displayErrMsg, MessageFactory.GetString("FaxAdminView_GetFaxQueue"));
                        if (result == DialogResult.Yes)
                        {
                            SetServerDisconnectedEnvironment();
                            RecordDisconnectStatus();
                            SetEnableControls(false);
                        }
                        else
                        {
                            onlyDisplay = true;
                        }
                    }
                }
            }
            else
            {
                onlyDisplay = false;
            }

            // The search filter is applied to _filterFaxQueue, which DisplayFaxQueue binds.
            _faxBC.FilterQueue(_searchParameter, _columnCompare, ref _filterFaxQueue);

            // Binding runs on every path, whether or not the read succeeded.
            DisplayFaxQueue();
        }

        /// <summary>
        /// bind the fax queue to datasource and
        /// </summary>
        private void DisplayFaxQueue()
        {
            // The grid is bound through faxBindingSource to the filtered list only, not to
            // _faxQueue.
            faxBindingSource.DataSource = _filterFaxQueue.Faxes;
            gv_FaxQueue.DataSource = faxBindingSource;
            gv_FaxQueue.DataBind();
        }

        /// <summary>
        /// read all column name from db and ready to display to all views
        /// </summary>
        private void MakeColumns()
        {
            // The order matters: column properties are loaded into _availableColumns first, then
            // the chooser exclusions are applied, and then RearrangeColumns runs.
            _availableColumns = _columnPropertyBC.GetAll();
            ExcludeColumnsFromChooser();
            RearrangeColumns();
        }

        private void ArrangeColumns()
        {
            // Visible columns are keyed by their header's visible position. SortedDictionary.Add
            // throws if two visible columns share a position.
            SortedDictionary<int, ColumnProperty> keyProp = new SortedDictionary<int,ColumnProperty>();
            foreach (UltraGridColumn column in gv_FaxQueue.DisplayLayout.Bands[0].Columns)
            {
                if (!column.Hidden)
                {
                    keyProp.Add(column.Header.VisiblePosition, column.Tag as ColumnProperty);
                }
            }

            // The column manager dialog is given the grid itself and fills its view from it before
            // being shown modally.
            FaxColumnManageView frmFaxColPro = new FaxColumnManageView();
            frmFaxColPro.AdminGrid = gv_FaxQueue;
            frmFaxColPro.DisplayFromGrid();

            frmFaxColPro.ShowDialog();

        }

        private void ExcludeColumnsFromChooser()
        {
            // Only the first band of the grid is touched.
            UltraGridBand faxQueueBand = gv_FaxQueue.DisplayLayout.Bands[0];

            foreach (UltraGridColumn column in faxQueueBand.Columns)
            {
                // Fourteen fixed column keys are kept out of the column chooser. Every other
                // column is set back to False explicitly, so running this again clears any earlier
                // exclusion on those columns.
                switch (column.Key)
                {
                    case "Phone":
                        column.ExcludeFromColumnChooser = ExcludeFromColumnChooser.True;
                        break;
                    case "FaxStatus":
                        column.ExcludeFromColumnChooser = ExcludeFromColumnChooser.True;
                        break;
                    case "ToName":
                        column.ExcludeFromColumnChooser = ExcludeFromColumnChooser.True;
                        break;
                    case "DisplayFaxTime":
                        column.ExcludeFromColumnChooser = ExcludeFromColumnChooser.True;
                        break;
                    case "FaxId":
                        column.ExcludeFromColumnChooser = ExcludeFromColumnChooser.True;
                        break;
                    case "Pages":
                        column.ExcludeFromColumnChooser = ExcludeFromColumnChooser.True;
                        break;
                    case "UserName":
                        column.ExcludeFromColumnChooser = ExcludeFromColumnChooser.True;
                        break;
                    case "Priority":
                        column.ExcludeFromColumnChooser = ExcludeFromColumnChooser.True;
                        break;
                    case "FaxSubject":
                        column.ExcludeFromColumnChooser = ExcludeFromColumnChooser.True;
                        break;
                    case "FromName":
                        column.ExcludeFromColumnChooser = ExcludeFromColumnChooser.True;
                        break;
                    case "Company":
                        column.ExcludeFromColumnChooser = ExcludeFromColumnChooser.True;
                        break;
                    case "FaxGroup":
                        column.ExcludeFromColumnChooser = ExcludeFromColumnChooser.True;
                        break;
                    case "Printer":
                        column.ExcludeFromColumnChooser = ExcludeFromColumnChooser.True;
                        break;
                    case "CoverFile":
                        column.ExcludeFromColumnChooser = ExcludeFromColumnChooser.True;
                        break;
                    default:
                        column.ExcludeFromColumnChooser = ExcludeFromColumnChooser.False;
                        break;
                }
            }
        }

        #endregion methods
    }
}
