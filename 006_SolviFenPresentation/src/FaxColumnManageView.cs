/*
 * Lets the user pick which columns of a grid are shown and in what order, using two list views:
 * available (hidden) columns on the left and displayed columns on the right. Each list item
 * carries either a ColumnProperty or an UltraGridColumn in its Tag. The lists are filled either
 * from ColumnProperty data passed to the constructor, or by DisplayFromGrid reading band 0 of the
 * grid set through AdminGrid. Add, Remove and the move buttons only rearrange list items. OK
 * writes position and visibility back into the tagged objects, calls SaveLayout on the grid and
 * closes. Cancel closes without writing anything.
 */
namespace SolviFen.Presentation
{
    using SolviFen.BusinessEntities;
    using SolviFen.BusinessLogic;
    using SolviFen.Presentation.Helpers;
    using ZALBEREN.CustomControls;
    using ZALBEREN.Globalization;
    using Infragistics.Win;
    using Infragistics.Win.Misc;
    using Infragistics.Win.UltraWinGrid;
    using Infragistics.Win.UltraWinListView;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    public class FaxColumnManageView : BaseForm
    {
        /// <summary>
        /// Holds the columns that are not shown. Together with lvDisplayed, each column item sits
        /// in exactly one of the two lists at a time, because Add and Remove move items between
        /// them rather than copying them.
        /// </summary>
        private UltraListView lvAvaiblable;
        private UltraListView lvDisplayed;
        private UltraButton btnAdd;
        private IContainer components;
        private UltraButton btnRemove;
        private UltraButton btnMoveUp;
        private UltraButton btnMoveDown;
        private UltraButton btnOK;
        private UltraButton btnCancel;
        /// <summary>
        /// Starts as a new, empty grid, so AdminGrid must be assigned before DisplayFromGrid has
        /// any columns to read. btnOK_Click calls SaveLayout on whichever grid this holds.
        /// </summary>
        private UltraGridCustom m_grid = new UltraGridCustom();

        public event ColumnArranged OnColumnArranged;

        public FaxColumnManageView()
        {
            this.InitializeComponent();

            //handling localization...
            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);
        }

        /// <summary>
        /// Chains to the parameterless constructor, so the controls exist before the lists are
        /// filled. The Add button state is set last, once the available list has its final count.
        /// </summary>
        public FaxColumnManageView(ColumnProperty[] availableItems, SortedDictionary<int, ColumnProperty> sortedItems): this()
        {
            DisplayAvailableColumns(availableItems);
            DisplaySortedColumns(sortedItems);
            EnableAddButton();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Visible columns are keyed by their VisiblePosition in a SortedDictionary, so the
        /// displayed list follows on-screen order; two visible columns sharing a position make Add
        /// throw. Hidden columns go to the available list in band order, unless they are set to be
        /// excluded from the column chooser.
        /// </summary>
        public void DisplayFromGrid()
        {
            SortedDictionary<int, UltraGridColumn> sortedItems = new SortedDictionary<int, UltraGridColumn>();
            foreach (UltraGridColumn column in m_grid.DisplayLayout.Bands[0].Columns)
            {
                if (!column.Hidden)
                {
                    sortedItems.Add(column.Header.VisiblePosition, column);
                }
                else
                {
                    UltraListViewItem item = null;
                    if (column.ExcludeFromColumnChooser != ExcludeFromColumnChooser.True)
                    {
                        item = new UltraListViewItem(column.Header.Caption, new object[] { column.Key });
                        item.Tag = column;
                        this.lvAvaiblable.Items.Add(item);
                    }
                }
            }

            this.DisplaySortedColumns(sortedItems);
        }

        /// <summary>
        /// Add is enabled only while at least one column is available to add. This is called after
        /// construction and after every Add or Remove.
        /// </summary>
        private void EnableAddButton()
        {
            if (this.lvAvaiblable.Items.Count == 0)
            {
                this.btnAdd.Enabled = false;
            }
            else
            {
                this.btnAdd.Enabled = true;
            }
        }

        /// <summary>
        /// A null array adds nothing. Visible properties are skipped here because they are expected
        /// to come in through sortedItems.
        /// </summary>
        private void DisplayAvailableColumns(ColumnProperty[] availableItems)
        {
            if (availableItems != null)
            {
                UltraListViewItem item = null;
                foreach (ColumnProperty p in availableItems)
                {
                    item = new UltraListViewItem(p.Name, new object[] { p.Name });
                    item.Tag = p;
                    if (!p.Visible)
                    {
                        this.lvAvaiblable.Items.Add(item);
                    }
                }
            }
        }

        /// <summary>
        /// The items are enumerated in ascending key order, so the keys decide the display order,
        /// but the key values themselves are not kept.
        /// </summary>
        private void DisplaySortedColumns(SortedDictionary<int, ColumnProperty> sortedItems)
        {
            if (sortedItems != null)
            {
                UltraListViewItem item = null;
                foreach (KeyValuePair<int, ColumnProperty> p in sortedItems)
                {
                    item = new UltraListViewItem(p.Value.Name, new object[] { p.Value.Name });
                    item.Tag = p.Value;
                    this.lvDisplayed.Items.Add(item);
                }
            }
        }

        private void DisplaySortedColumns(SortedDictionary<int, UltraGridColumn> sortedItems)
        {
            if (sortedItems != null)
            {
                UltraListViewItem item = null;
                foreach (KeyValuePair<int, UltraGridColumn> p in sortedItems)
                {
                    item = new UltraListViewItem(p.Value.Header.Caption, new object[] { p.Value });
                    item.Tag = p.Value;
                    this.lvDisplayed.Items.Add(item);
                }
            }
        }

        /// <summary>
        /// A ColumnProperty is checked by its name against four constants, and a grid column by its
        /// key against four literals; btnRemove_Click refuses to remove a column that matches
        /// either check.
        /// </summary>
        private bool IsFixedColumns(ColumnProperty column)
        {
            return ((((column.Name == SolviFen.BusinessEntities.SolviFenConstants.TO_FAX_NO) || (column.Name == SolviFen.BusinessEntities.SolviFenConstants.FAX_STATUS)) || (column.Name == SolviFen.BusinessEntities.SolviFenConstants.TO_NAME)) || (column.Name == SolviFen.BusinessEntities.SolviFenConstants.DATE_SENT));
        }

        private bool IsFixedColumns(string columnKey)
        {
            return ((((columnKey == "Phone") || (columnKey == "FaxStatus")) || (columnKey == "ToName")) || (columnKey == "DisplayFaxTime"));
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Numbering starts at 1 and continues across both lists. For example, with 3 displayed
            // and 2 available items, the displayed ones get positions 1 to 3 and are made visible,
            // and the available ones get 4 and 5 and are hidden.
            int visiblePosition = 1;

            UltraGridColumn uiColumn = null;
            ColumnProperty property = null;
            foreach (UltraListViewItem ulv in this.lvDisplayed.Items)
            {
                property = ulv.Tag as ColumnProperty;
                if (property != null)
                {
                    property.Position = visiblePosition++;
                    property.Visible = true;
                    continue;
                }
                // Any item whose Tag is not a ColumnProperty is treated as an UltraGridColumn.
                uiColumn = ulv.Tag as UltraGridColumn;
                uiColumn.Header.VisiblePosition = visiblePosition++;
                uiColumn.Hidden = false;
            }

            foreach (UltraListViewItem ulv in this.lvAvaiblable.Items)
            {
                property = ulv.Tag as ColumnProperty;
                if (property != null)
                {
                    property.Position = visiblePosition++;
                    property.Visible = false;
                    continue;
                }
                uiColumn = ulv.Tag as UltraGridColumn;
                uiColumn.Header.VisiblePosition = visiblePosition++;
                uiColumn.Hidden = true;
            }

            // ColumnProperty changes live only in the property objects; the grid layout is saved
            // whichever kind of item the lists held.
            this.m_grid.SaveLayout();

            this.Close();
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            int selectedIndex = -1;
            foreach (UltraListViewItem itemToAdd in this.lvAvaiblable.SelectedItems.All)
            {
                selectedIndex = this.lvAvaiblable.Items.IndexOf(itemToAdd);
                this.lvAvaiblable.Items.Remove(itemToAdd);
                this.lvDisplayed.Items.Add(itemToAdd);

                //reset selected item..
                if (this.lvAvaiblable.Items.Count > 0)
                {
                    // This keeps a selection at the same place after removal. For example, with 4
                    // items, removing index 3 leaves 3 items; selectedIndex then equals Count, so
                    // it steps back and selects index 2.
                    if (selectedIndex == this.lvAvaiblable.Items.Count)
                    {
                        selectedIndex--;
                    }
                    this.lvAvaiblable.SelectedItems.Add(this.lvAvaiblable.Items[selectedIndex]);
                }

                this.lvDisplayed.SelectedItems.Add(itemToAdd);
            }
            EnableAddButton();
        }

        private void btnRemove_Click(object sender, EventArgs e)
        {
            int selectedIndex = -1;
            foreach (UltraListViewItem itemToRemove in this.lvDisplayed.SelectedItems.All)
            {
                // The Tag type decides which fixed-column check applies. At the first fixed column
                // the message shows and the loop stops, so selected items after it stay displayed,
                // while items moved before it stay moved.
                if ((itemToRemove.Tag is ColumnProperty) ? IsFixedColumns((ColumnProperty)itemToRemove.Tag) : IsFixedColumns((itemToRemove.Tag as UltraGridColumn).Key))
                {
                    MessageBoxEx.ShowInformationMessage(string.Format(MessageFactory.GetString("Unable_Remove_Column"), itemToRemove.Value.ToString()));
                    break;
                }
                selectedIndex = this.lvDisplayed.Items.IndexOf(itemToRemove);
                this.lvDisplayed.Items.Remove(itemToRemove);

                //selct item..
                if (this.lvDisplayed.Items.Count > 0)
                {
                    if (selectedIndex == this.lvDisplayed.Items.Count)
                    {
                        selectedIndex--;
                    }
                    this.lvDisplayed.SelectedItems.Add(this.lvDisplayed.Items[selectedIndex]);
                }

                // The removed column is appended at the end of the available list and selected
                // there.
                this.lvAvaiblable.Items.Add(itemToRemove);
                this.lvAvaiblable.SelectedItems.Add(itemToRemove);
            }
            EnableAddButton();
        }

        private void btnMoveUp_Click(object sender, EventArgs e)
        {
            if (this.lvDisplayed.SelectedItems.Count == 0)
            {
                return;
            }
            // Only the first selected item moves. It is removed and reinserted one slot earlier,
            // and the top item cannot move up.
            int index = this.lvDisplayed.SelectedItems[0].Index;
            if (index == 0)
            {
                return;
            }
            UltraListViewItem upItem = this.lvDisplayed.Items[index];
            this.lvDisplayed.Items.RemoveAt(index);
            this.lvDisplayed.Items.Insert(index - 1, upItem);
            this.lvDisplayed.SelectedItems.Add(this.lvDisplayed.Items[index - 1]);
        }

        private void btnMoveDown_Click(object sender, EventArgs e)
        {
            if (this.lvDisplayed.SelectedItems.Count == 0)
            {
                return;
            }
            int index = this.lvDisplayed.SelectedItems[0].Index;
            // The last item cannot move further down. Otherwise the item is reinserted one slot
            // later and reselected there.
            if (index == (this.lvDisplayed.Items.Count - 1))
            {
                return;
            }
            UltraListViewItem downItem = this.lvDisplayed.Items[index];
            this.lvDisplayed.Items.RemoveAt(index);
            this.lvDisplayed.Items.Insert(index + 1, downItem);
            this.lvDisplayed.SelectedItems.Add(this.lvDisplayed.Items[index + 1]);
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Both lists allow multiple selection and keep their selection shown while the buttons
        /// have focus. KeyPreview lets the form's KeyUp handler see key presses before the child
        /// controls do.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SolviFen.Presentation.FaxColumnManageView));
            this.lvAvaiblable = new Infragistics.Win.UltraWinListView.UltraListView();
            this.lvDisplayed = new Infragistics.Win.UltraWinListView.UltraListView();
            this.btnAdd = new Infragistics.Win.Misc.UltraButton();
            this.btnRemove = new Infragistics.Win.Misc.UltraButton();
            this.btnMoveUp = new Infragistics.Win.Misc.UltraButton();
            this.btnMoveDown = new Infragistics.Win.Misc.UltraButton();
            this.btnOK = new Infragistics.Win.Misc.UltraButton();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            ((System.ComponentModel.ISupportInitialize)(this.lvAvaiblable)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.lvDisplayed)).BeginInit();
            this.SuspendLayout();
            // 
            // lvAvaiblable
            // 
            this.lvAvaiblable.ItemSettings.HideSelection = false;
            this.lvAvaiblable.ItemSettings.SelectionType = Infragistics.Win.UltraWinListView.SelectionType.Multi;
            this.lvAvaiblable.Location = new System.Drawing.Point(12, 12);
            this.lvAvaiblable.Name = "lvAvaiblable";
            this.lvAvaiblable.Size = new System.Drawing.Size(280, 296);
            this.lvAvaiblable.TabIndex = 0;
            this.lvAvaiblable.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.List;
            this.lvAvaiblable.ViewSettingsList.ImageSize = new System.Drawing.Size(0, 0);
            this.lvAvaiblable.ViewSettingsList.MultiColumn = false;
            // 
            // lvDisplayed
            // 
            this.lvDisplayed.ItemSettings.HideSelection = false;
            this.lvDisplayed.ItemSettings.SelectionType = Infragistics.Win.UltraWinListView.SelectionType.Multi;
            this.lvDisplayed.Location = new System.Drawing.Point(430, 12);
            this.lvDisplayed.Name = "lvDisplayed";
            this.lvDisplayed.Size = new System.Drawing.Size(280, 296);
            this.lvDisplayed.TabIndex = 0;
            this.lvDisplayed.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.List;
            this.lvDisplayed.ViewSettingsList.ImageSize = new System.Drawing.Size(0, 0);
            this.lvDisplayed.ViewSettingsList.MultiColumn = false;
            // 
            // btnAdd
            // 
            this.btnAdd.Location = new System.Drawing.Point(303, 12);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(121, 23);
            this.btnAdd.TabIndex = 1;
            this.btnAdd.Text = "Add ->";
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // btnRemove
            // 
            this.btnRemove.Location = new System.Drawing.Point(303, 41);
            this.btnRemove.Name = "btnRemove";
            this.btnRemove.Size = new System.Drawing.Size(121, 23);
            this.btnRemove.TabIndex = 1;
            this.btnRemove.Text = "<- Remove";
            this.btnRemove.Click += new System.EventHandler(this.btnRemove_Click);
            // 
            // btnMoveUp
            // 
            this.btnMoveUp.Location = new System.Drawing.Point(430, 314);
            this.btnMoveUp.Name = "btnMoveUp";
            this.btnMoveUp.Size = new System.Drawing.Size(135, 23);
            this.btnMoveUp.TabIndex = 1;
            this.btnMoveUp.Text = "Move &Up";
            this.btnMoveUp.Click += new System.EventHandler(this.btnMoveUp_Click);
            // 
            // btnMoveDown
            // 
            this.btnMoveDown.Location = new System.Drawing.Point(575, 314);
            this.btnMoveDown.Name = "btnMoveDown";
            this.btnMoveDown.Size = new System.Drawing.Size(135, 23);
            this.btnMoveDown.TabIndex = 1;
            this.btnMoveDown.Text = "Move &Down";
            this.btnMoveDown.Click += new System.EventHandler(this.btnMoveDown_Click);
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(273, 351);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(82, 23);
            this.btnOK.TabIndex = 1;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(364, 351);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(82, 23);
            this.btnCancel.TabIndex = 1;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // FaxColumnManageView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(722, 386);
            this.Controls.Add(this.btnMoveDown);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnMoveUp);
            this.Controls.Add(this.btnRemove);
            this.Controls.Add(this.btnAdd);
            this.Controls.Add(this.lvDisplayed);
            this.Controls.Add(this.lvAvaiblable);
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FaxColumnManageView";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Arrange Columns";
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.FaxColumnManageView_KeyUp);
            ((System.ComponentModel.ISupportInitialize)(this.lvAvaiblable)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.lvDisplayed)).EndInit();
            this.ResumeLayout(false);
        }

        /// <summary>
        /// This is the grid whose band 0 columns DisplayFromGrid reads and whose layout the OK
        /// button saves.
        /// </summary>
        public UltraGridCustom AdminGrid
        {
            set { m_grid = value; }
            get { return m_grid; }
        }

        /// <summary>
        /// F1 and F2 both open help topic "14", passing the key name as the message id. The key is
        /// marked handled so the controls do not act on it as well.
        /// </summary>
        private void FaxColumnManageView_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if (e.KeyCode == System.Windows.Forms.Keys.F1 || e.KeyCode == System.Windows.Forms.Keys.F2)
            {
                String IDMessage = e.KeyCode.ToString();

                SyriRia.HelpFile.GetHelp(this, "14", "", IDMessage);
                e.Handled = true;
            }
        }



    }
}
