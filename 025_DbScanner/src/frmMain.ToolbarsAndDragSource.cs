/*
 * Decides which scan-wizard and main toolbar commands are enabled, based on the batches selected
 * in the main grid, and restores the default toolbar and pane layout. BuildScanWizardByBatch makes
 * sure something is selected, simulating a cell click if needed. It then gathers profile ids,
 * batches and their states through BuildBatchStateProfilesLists, starts from the all-off state of
 * UpdateScanWizardToolbarStatus(false), and enables tools one rule at a time.
 * BuildSelectedObjectsFromGrid rebuilds the shared m_SelectedObjects list, which the double-click
 * handlers need before calling ImageReview. Two nested classes connect the list view as a drag
 * source and the grid as a drop target to the Infragistics DragDropManager.
 */
#region USING DIRECTIVES

using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Resources;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinListBar;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinMaskedEdit;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinToolbars;
using ContentAlignment = System.Drawing.ContentAlignment;
using DbLoginLib;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;
using Environment = System.Environment;
using Task = System.Threading.Tasks.Task;
using System.Linq;

#endregion

namespace DbScanner
{
    public partial class frmMain : Form
    {
        #region Toolbar ToolClick Handlers

		/// <summary>
		/// Updates the scan wizard toolbar for the selected batches.
		/// </summary>
		private void BuildScanWizardByBatch()
		{
			// These lists receive the profile ids, the batches and the batch states of the current
			// selection from BuildBatchStateProfilesLists further down.
			List<BatchState> lstBatchState = new List<BatchState>();
			List<string> lstProfileId = new List<string>();
			List<Batch> lstBatch = new List<Batch>();
			List<string> lstSourceId = new List<string>();
			List<string> lstDocSetId = new List<string>();
			UncheckedProfileList();
			// With an empty selection, a click on the first cell of the active row is simulated,
			// or else on the first grid row, so that gridMain_ClickCell can fill
			// m_SelectedObjects; the sender passed is null.
			if (m_SelectedObjects.Count == 0)
			{
				if (gridMain.ActiveRow != null)
				{
					ClickCellEventArgs e = new ClickCellEventArgs(gridMain.ActiveRow.Cells[0]);
					gridMain_ClickCell(null, e);
				}
				else if (gridMain.Rows.Count > 0)
				{

					ClickCellEventArgs e = new ClickCellEventArgs(gridMain.Rows[0].Cells[0]);
					gridMain_ClickCell(null, e);
				
				}
				
				// Still nothing selected, for example in an empty grid: every wizard tool is
				// turned off, scanning is allowed only if a scan profile is already set, and
				// export is always allowed.
				if (m_SelectedObjects.Count == 0)
				{
					UpdateScanWizardToolbarStatus(false);
					tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiScanImage"].SharedProps.Enabled = (m_scanProfile != null);
					tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiExport"].SharedProps.Enabled = true;
					return;
				}
			}
			this.BuildBatchStateProfilesLists(lstProfileId, lstBatch,
											  lstBatchState);
			// Tools are configured only when exactly one state entry and at most one profile id
			// come back; for example, two entries in lstBatchState leave everything disabled. The
			// one exception keeps export available when one state is reported and the first batch
			// is Validated.
			if (lstProfileId.Count > 1 || lstBatchState.Count > 1 ||
				lstBatchState.Count < 1)
			{
				UpdateScanWizardToolbarStatus(false);
                if (lstBatchState.Count == 1 )
                {
                    if (lstBatch.Count>0 && lstBatch[0].State == BatchState.Validated)
                    {
                        tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiExport"].SharedProps.Enabled = true;
                    }
                }
                return;
			}
			if (lstSourceId.Count > 1 || lstDocSetId.Count > 1)
			{
				UpdateScanWizardToolbarStatus(false);
				tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiScanImage"].SharedProps.Enabled = false;
				return;
			}
			// Without a profile id the method stops here; because UpdateScanWizardToolbarStatus
			// was not called on this path, the tools keep whatever state they had before.
			if (lstProfileId.Count == 0)
			    return;
			// The profile from the first id becomes the current m_scanProfile and sets up the
			// wizard toolbar; tag validation starts enabled and the state rules below narrow it.
			m_scanProfile = m_ProfileList.GetProfileById(lstProfileId[0]);
			this.PopulateScanWizardToolbar(m_scanProfile);
			tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiTagValidation"].SharedProps.Enabled = true;
			// Invalid batches: page-count adjustment is offered only for a single batch, and any
			// batch whose profile has PageCountChecking blocks tag validation.
			if (lstBatchState[0] == BatchState.Invalid)
			{
				if (lstBatch.Count == 1)
				{
					tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiAdjustDocumentPageCount"].SharedProps.Enabled = true;
				}
				foreach (Batch batch in lstBatch)
				{
					if (batch.Profile.PageCountChecking)
						tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiTagValidation"].SharedProps.Enabled = false;
				}
			}
			// Validated or Checked batches can be image-reviewed; any batch whose profile requires
			// image review blocks tag validation, and the Reviewed state below enables it again.
			if (lstBatchState[0] == BatchState.Validated || lstBatchState[0] == BatchState.Checked)
			{
				tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiImageReview"].SharedProps.Enabled = true;
				foreach (Batch batch in lstBatch)
				{
					if (batch.Profile.ImageReviewRequired)
						tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiTagValidation"].SharedProps.Enabled = false;
				}

			}
			if (lstBatchState[0] == BatchState.Reviewed)
				tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiTagValidation"].SharedProps.Enabled = true;

			// Undo rules: for Unchecked batches, undo is enabled only if some document in some
			// selected batch has a nonzero lDocVerified; for every other state except Invalid,
			// undo is enabled.
			if (lstSourceId.Count == 0 || lstDocSetId.Count == 0)
			{
				if (lstBatchState[0] == BatchState.Unchecked)
				{
					tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiUndo"].SharedProps.Enabled = false;
					foreach (Batch batch in lstBatch)
					{
						if (batch.Documents.Find(x => x.lDocVerified != 0) != null)
						{
							tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiUndo"].SharedProps.Enabled = true;
						}
					}
				}
				else if (lstBatchState[0] != BatchState.Invalid)
					tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiUndo"].SharedProps.Enabled = true;
			}
			// These settings run last and override earlier ones: a Validated batch loses tag
			// validation and page-count adjustment even if a rule above enabled them, a Checked
			// batch loses page-count adjustment, and export ends up enabled in every state that
			// reaches this point.
			if (lstBatchState[0] == BatchState.Validated)
			{
				tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiTagValidation"].SharedProps.Enabled = false;
				tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiAdjustDocumentPageCount"].SharedProps.Enabled = false;
				tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiExport"].SharedProps.Enabled = true;
			}
			else
			{
				tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiExport"].SharedProps.Enabled = true;
				if (lstBatchState[0] == BatchState.Checked)
				{
					tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiAdjustDocumentPageCount"].SharedProps.Enabled = false;
				}
			}
		}

		/// <summary>
		/// Sets every scan-wizard tool to the same value. The default-tag and page-count-entry
		/// tools also change visibility, so passing false hides them as well as disabling them.
		/// </summary>
		private void UpdateScanWizardToolbarStatus(bool bEnable)
		{
			tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiScanProperties"].SharedProps.Enabled = bEnable;

			tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiDefaultTagSetting"].SharedProps.Visible = bEnable;
			tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiDocumentPageCountEntry"].SharedProps.Visible = bEnable;

			tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiDefaultTagSetting"].SharedProps.Enabled = bEnable;
			tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiDocumentPageCountEntry"].SharedProps.Enabled = bEnable;

			tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiScanImage"].SharedProps.Enabled = bEnable;
			tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiImageReview"].SharedProps.Enabled = bEnable;
			tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiAdjustDocumentPageCount"].SharedProps.Enabled = bEnable;
			tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiTagValidation"].SharedProps.Enabled = bEnable;
			tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiExport"].SharedProps.Enabled = bEnable;
			tbmMainToolbar.Toolbars["tbmScanWizardToolbar"].Tools["tbiUndo"].SharedProps.Enabled = bEnable;
		}
		private void UncheckedProfileList()
		{
			return;

		}
		/// <summary>
		/// Turns the main menu and toolbar commands on or off together; server setup and server
		/// configuration are set to enabled whatever value is passed.
		/// </summary>
		private void EnableAllToolbars(bool value)
		{

			this.tbmMainToolbar.Tools["mniRefreshBatches"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["tbiRefreshBatches"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["mniSecureBatches"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["mniSelectScanSourceAndProfile"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["tbiConfigureScanProfiles"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["mniAddEditLocalScanProfile"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["mniAddEditGlobalScanProfile"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["tbiConfigureScanSource"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["mniDefineSource1"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["mniDefineSource2"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["mniAssignProfileToSource1"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["mniAssignProfileToSource2"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["mniManageSource"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["tbiConfigureDocumentSets"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["mniConfigLocalDocumentSet"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["mniConfigGlobalDocumentSet"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["mniDeleteStaleLocks"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["mniDisplayTagData"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["mniCurrentStatus"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["tbiCurrentStatus"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["mniChangeEnvironment"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["tbiChangeEnvironment"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["mniChangeUser"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["tbiChangeUser"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["mniChangePassword"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["tbiChangePassword"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["mniChangeLanguage"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["tbiChangeLanguage"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["mniEnterSupportMode"].SharedProps.Enabled = value;
			this.tbmMainToolbar.Tools["mniServerSetUp"].SharedProps.Enabled = true;
			this.tbmMainToolbar.Tools["tbiServerConfiguration"].SharedProps.Enabled = true;
			try
			{
				// Every ButtonTool on the one-click toolbar follows value; tools of other kinds
				// are left unchanged.
				foreach (ToolBase tool in this.tbmMainToolbar.Toolbars["tbmOneClickToolbar"].Tools)
				{
					ButtonTool btn = tool as ButtonTool;
					if (btn != null)
						btn.SharedProps.Enabled = value;
				}

			}
			catch
			{

			}


			// The scan wizard is always disabled here, even when value is true;
			// BuildScanWizardByBatch is what enables its tools again.
			UpdateScanWizardToolbarStatus(false);
		}
		/// <summary>
		/// A double-click in the detail list opens the image review with the "tbiViewImage" key,
		/// using the current m_SelectedObjects.
		/// </summary>
		private void lvwDetail_DoubleClick(object sender, EventArgs e)
		{
			ImageReview("tbiViewImage", false);
		}
        /// <summary>
        /// Resets the toolbar and pane positions, since the window layout depends on the screen resolution.
        /// </summary>
        private void ResetToolbarPositions()
        {
            // Indexes refer to positions in the Toolbars collection: toolbar 0 gets row 0,
            // toolbars 1, 3 and 5 share row 1 from left to right, toolbar 4 gets row 2 and toolbar
            // 2 gets row 3. The loop applies this same placement three times.
            for(int i=0;i< 3;i++)
            { 

                this.tbmMainToolbar.BeginUpdate();
                this.tbmMainToolbar.Toolbars[0].Reposition(DockedPosition.Top, 0, 0, true);
                this.tbmMainToolbar.Toolbars[1].Reposition(DockedPosition.Top, 1, 0, true);
                this.tbmMainToolbar.Toolbars[3].Reposition(DockedPosition.Top, 1, 1, true);
                this.tbmMainToolbar.Toolbars[5].Reposition(DockedPosition.Top, 1, 2, true);  
                this.tbmMainToolbar.Toolbars[4].Reposition(DockedPosition.Top, 2, 0, true);
                this.tbmMainToolbar.Toolbars[2].Reposition(DockedPosition.Top, 3, 0, true);
                this.tbmMainToolbar.EndUpdate();

            }
            // Every toolbar is made visible again, including any the user had hidden.
            for (int i = 0; i < tbmMainToolbar.Toolbars.Count; i++)
            {
                tbmMainToolbar.Toolbars[i].Visible = true;
            }

            this.ultraDockManager1.BeginUpdate();
            try
            {

                // Thumbnails dock to the left, tag data to the right and documents to the top, all
                // looked up by pane key.
                this.ultraDockManager1.PaneFromKey("panelThumbnails").Dock(Infragistics.Win.UltraWinDock.DockedSide.Left);
                this.ultraDockManager1.PaneFromKey("panelTagData").Dock(Infragistics.Win.UltraWinDock.DockedSide.Right);

                this.ultraDockManager1.PaneFromKey("panelDocuments").Dock(Infragistics.Win.UltraWinDock.DockedSide.Top);
            }
            catch
            {

            }
            // EndUpdate is placed after the try/catch, so the dock manager leaves update mode even
            // when a docking call throws.
            this.ultraDockManager1.EndUpdate();
        }

        private void frmMain_KeyDown(object sender, KeyEventArgs e)
        {
            // F2 focuses the grid; F3 and F4 focus the tag data list and the detail list only when
            // they are visible. The key is marked handled even when the target panel is hidden.
            if (e.KeyCode == Keys.F2 || e.KeyCode == Keys.F3 || e.KeyCode == Keys.F4)
            {
                if (e.KeyCode == Keys.F2)
                    gridMain.Focus();
                if (e.KeyCode == Keys.F3 && lvTagData.Visible)
                    lvTagData.Focus();
                if (e.KeyCode == Keys.F4 && lvwDetail.Visible)
                    lvwDetail.Focus();
                e.Handled = true;
            }
            // Ctrl+Alt+R restores the default layout of toolbars and panes.
            if (e.Control && e.Alt && e.KeyCode == Keys.R)
            {
                ResetToolbarPositions();
                e.Handled = true;
            }           
        }
        #endregion Toolbar ToolClick Handlers
        /// <summary>
        /// Replaces m_SelectedObjects with a new list in grid selection order, taking the object
        /// from the ReferObject column and choosing its type by table name (Batch, Document or
        /// Page). Rows from other tables, rows that are not DataRowViews and values of another type
        /// are skipped.
        /// </summary>
        void BuildSelectedObjectsFromGrid()
        {
            m_SelectedObjects = new List<object>();
            DataRowView drv;
            for (int i = 0; i < this.gridMain.Selected.Rows.Count; i++)
            {
                drv = this.gridMain.Selected.Rows[i].ListObject as DataRowView;
                if (drv != null)
                {
                    if (drv.Row.Table.TableName == "Batch")
                    {
                        Batch bch = drv["ReferObject"] as Batch;
                        if (bch != null)
                        {
                            m_SelectedObjects.Add(bch);
                        }
                    }
                    else if(drv.Row.Table.TableName == "Document")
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
        }

        private void gridMain_DoubleClickCell(object sender, DoubleClickCellEventArgs e)
        {
            // Double-clicks on rows with fewer than five cells are ignored.
            if (e.Cell.Row.Cells.Count < 5)
            {
                return;
            }
            // The selection is rebuilt first so that ImageReview works on the rows currently
            // selected in the grid, not on an older m_SelectedObjects list.
            BuildSelectedObjectsFromGrid();
            this.ImageReview("tbiViewImage", false);
            return;
        }        
        
     

        /// <summary>
        /// Adapts an UltraListView to the DragDropManager, which reaches it only through the
        /// explicit interface members below; it keeps a reference to the owning form so it can flag
        /// drags that start in the list view.
        /// </summary>
        class WinListViewDragSource : DragDropManager.IDragSource
		{
			private frmMain _mainForm;
			#region Member Variables

			private UltraListView			_listView;
			private Cursor					_dragMoveCursor;
			private Cursor					_dragCopyCursor;

			#endregion //Member Variables

			#region Constructor

			/// <summary>
			/// Initializes a new <see cref="WinListViewDragSource"/> for use with the <see cref="DragDropManager"/>.
			/// </summary>
			public WinListViewDragSource(frmMain mainForm, UltraListView listView)
				: this(mainForm, listView, null, null)
			{
			}

			/// <summary>
			/// Initializes a new <see cref="WinListViewDragSource"/> for use with the <see cref="DragDropManager"/>.
			/// </summary>
			public WinListViewDragSource(frmMain mainForm, UltraListView listView, Cursor dragMoveCursor, Cursor dragCopyCursor)
			{
				// Only the list view is required; the form and both cursors are stored without
				// checks, and the shorter constructor passes null for the cursors.
				if (null == listView)
					throw new ArgumentNullException("listView");

				_listView = listView;
				_dragMoveCursor = dragMoveCursor;
				_dragCopyCursor = dragCopyCursor;
				_mainForm = mainForm;
			}

			#endregion //Constructor

			#region IDragSource Members
			
			UltraControlBase DragDropManager.IDragSource.Control 
			{
				get { return _listView; }
			}
			Cursor DragDropManager.IDragSource.DragMoveCursor 
			{
				get { return _dragMoveCursor; }
			}
			Cursor DragDropManager.IDragSource.DragCopyCursor 
			{
				get { return _dragCopyCursor; }
			}
			Type DragDropManager.IDragSource.HitTestElementType 
			{
				get { return typeof(UltraListViewItemUIElement); }
			}
			/// <summary>
			/// The selected items are copied into an array that becomes the drag data; for example,
			/// three selected items give a three-element array, and the same items supply the drag
			/// image.
			/// </summary>
			void DragDropManager.IDragSource.OnDragOperationStarting(DragDropManager.DragOperationStartingInfo info)
			{
				UltraListView listView = _listView;
				UltraListViewSelectedItemsCollection selected = listView.SelectedItems;
				UltraListViewItem[] items = new UltraListViewItem[selected.Count];
				selected.CopyTo(items, 0);

				// pass along the items being dragged
				//
				info.Data = items;

				// create drag image elements from each selected item
				//
				info.DragImageElements = GetDragImageElements(listView.View, items);
		
			}
			/// <summary>
			/// In Details view, each item contributes its image element and its main text area, so
			/// the capacity is twice the item count; in other views the whole item element is used.
			/// Items without a UIElement are skipped, and null is returned when there are no items.
			/// </summary>
			private static UIElement[] GetDragImageElements(UltraListViewStyle view, UltraListViewItem[] items)
			{
				// exit if nothing selected
				//
				if (null == items || items.Length == 0)
					return null;

				ArrayList list = new ArrayList(view == UltraListViewStyle.Details ? items.Length * 2 : items.Length);

				for (int i = 0; i < items.Length; i++)
				{
					UltraListViewItemUIElement itemElem = items[i].UIElement;
					if (null == itemElem)
						continue;

					switch (view)
					{
						case UltraListViewStyle.Details:
							// Elements must be added in the call ordinal order in which they appear in the UIElement tree.
							//
							list.Add(itemElem.GetDescendant(typeof(UltraListViewImageUIElement)));
							list.Add(itemElem.GetDescendant(typeof(UltraListViewMainItemTextAreaUIElement)));
							break;

						default:
							list.Add(itemElem);
							break;
					}
				}
				return	list.ToArray(typeof(UIElement)) as UIElement[];
			}

			/// <summary>
			/// The owning form's isDrapFromListView flag is set on every continuing callback;
			/// nothing in this class resets it.
			/// </summary>
			void DragDropManager.IDragSource.OnDragOperationContinuing(DragDropManager.DragOperationContinuingInfo info)
			{
				_mainForm.isDrapFromListView = true;
				return;
			}
			/// <summary>
			/// Completing a drag needs no cleanup in this source.
			/// </summary>
			void DragDropManager.IDragSource.OnDragOperationCompleting(DragDropManager.DragOperationCompletingInfo info)
			{
				return;
			}

			#endregion //IDragSource Members
		}

		partial class WinGridViewDropTarget : DragDropManager.IDropTarget
		{


			#region Constructor

			/// <summary>
			/// Initializes a new <see cref="WinGridViewDropTarget"/> for use with the <see cref="DragDropManager"/>.
			/// </summary>
			public WinGridViewDropTarget(frmMain mainform, UltraGrid gridView)
			{
				// A grid is required, while the form reference is stored without a check.
				if (null == gridView)
					throw new ArgumentNullException("gridView");
				_gridView = gridView;
				_mainForm = mainform;
			}

			#endregion //Constructor
			/// <summary>
			/// The owning form and the grid this drop target serves; both are set once, in the
			/// constructor.
			/// </summary>
			private frmMain _mainForm	;
			private	UltraGrid		_gridView;


			#region IDropTarget Members

			/// <summary>
			/// Exposes the wrapped grid as the control the DragDropManager uses for drops.
			/// </summary>
			Control DragDropManager.IDropTarget.Control
			{
				get	{ return _gridView; }
			}
			
			#endregion //IDropTarget Members

		}
    }
}
