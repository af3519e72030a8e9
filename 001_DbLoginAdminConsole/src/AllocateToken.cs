/*
 * Splits every user into an unallocated list and a grid of users holding counts for one token,
 * then writes those counts back through DbLoginIf. SelectedToken must be set before the form
 * loads: OnLoad fills the list from users whose NameLimits entry is missing or zero, and binds the
 * grid to the other entries. Moving users either way, and editing a count cell, change the token's
 * NameLimits values in memory and mark the form dirty. Save rejects empty count cells and totals
 * above NamedAllocLimit, then sends every NameLimits entry. Cancel with pending changes asks
 * whether to save, discard or stay.
 */
namespace DbLogin.AdminConsole
{
    using DbLogin.BusinessEntities;
    using Infragistics.Win;
    using Infragistics.Win.Misc;
    using Infragistics.Win.UltraWinListView;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Data;
    using System.Drawing;
    using System.Windows.Forms;
    using DbLogin.BusinessLogic;
    using DbLogin.CommonUtils;
    using ZALBEREN.Infrastructure.Common.MessageBoxEx;
    using Infragistics.Win.UltraWinGrid;
    using ZALBEREN.Globalization;
    using SyriRia;
    
    
    /// <summary>
    /// Form for Allocate Tokens
    /// </summary>
    public class AllocateToken : FormBase
    {
        #region Field Controls
        private IContainer components;
        private UltraLabel ultraLabel1;
        private UltraListView lvUsers;
        private UltraButton btnCancel;
        private UltraButton btnSave;
        private UltraButton btnRemoveLeft;
        private UltraButton btnCopyLeft;
        private UltraGrid gvAllocated;
        private UltraLabel ultraLabel2;
        #endregion

        #region Constructors
        /// <summary>
        /// Default Constructor
        /// </summary>
        public AllocateToken()
        {
            //
            // Required for Windows Form Designer support
            //
            this.InitializeComponent();
        }
        #endregion

        #region Protected Methods
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be
        /// disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Private Member Variables
        /// <summary>
        /// Supplies the message texts, grid captions and dialog title used by the prompts and
        /// headers below.
        /// </summary>
        private Constants Constants = new Constants();
        #endregion

        #region Private Methods
        private void InitializeComponent()
        {
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.lvUsers = new Infragistics.Win.UltraWinListView.UltraListView();
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            this.btnSave = new Infragistics.Win.Misc.UltraButton();
            this.btnRemoveLeft = new Infragistics.Win.Misc.UltraButton();
            this.btnCopyLeft = new Infragistics.Win.Misc.UltraButton();
            this.gvAllocated = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            ((System.ComponentModel.ISupportInitialize)(this.lvUsers)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gvAllocated)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraLabel1
            // 
            this.ultraLabel1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel1.Location = new System.Drawing.Point(5, 17);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(250, 18);
            this.ultraLabel1.TabIndex = 0;
            this.ultraLabel1.Text = "Unallocated Users";
            // 
            // lvUsers
            // 
            this.lvUsers.ItemSettings.HideSelection = false;
            this.lvUsers.Location = new System.Drawing.Point(5, 36);
            this.lvUsers.Name = "lvUsers";
            this.lvUsers.Size = new System.Drawing.Size(250, 450);
            this.lvUsers.TabIndex = 1;
            this.lvUsers.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.List;
            this.lvUsers.ViewSettingsList.ImageSize = new System.Drawing.Size(0, 0);
            this.lvUsers.ViewSettingsList.MultiColumn = false;
            this.lvUsers.DoubleClick += new System.EventHandler(this.lvUsers_DoubleClick);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(290, 498);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 2;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnSave
            // 
            this.btnSave.Location = new System.Drawing.Point(209, 498);
            this.btnSave.Name = "btnSave";
            this.btnSave.Size = new System.Drawing.Size(75, 23);
            this.btnSave.TabIndex = 3;
            this.btnSave.Text = "Save";
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // btnRemoveLeft
            // 
            this.btnRemoveLeft.Location = new System.Drawing.Point(262, 256);
            this.btnRemoveLeft.Name = "btnRemoveLeft";
            this.btnRemoveLeft.Size = new System.Drawing.Size(51, 23);
            this.btnRemoveLeft.TabIndex = 4;
            this.btnRemoveLeft.Text = "<<";
            this.btnRemoveLeft.Click += new System.EventHandler(this.btnRemoveLeft_Click);
            // 
            // btnCopyLeft
            // 
            this.btnCopyLeft.Location = new System.Drawing.Point(262, 227);
            this.btnCopyLeft.Name = "btnCopyLeft";
            this.btnCopyLeft.Size = new System.Drawing.Size(51, 23);
            this.btnCopyLeft.TabIndex = 4;
            this.btnCopyLeft.Text = ">>";
            this.btnCopyLeft.Click += new System.EventHandler(this.btnCopyLeft_Click);
            // 
            // gvAllocated
            // 
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.gvAllocated.DisplayLayout.Appearance = appearance1;
            this.gvAllocated.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
            this.gvAllocated.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.gvAllocated.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            this.gvAllocated.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            this.gvAllocated.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            this.gvAllocated.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.gvAllocated.DisplayLayout.GroupByBox.Hidden = true;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this.gvAllocated.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            this.gvAllocated.DisplayLayout.MaxColScrollRegions = 1;
            this.gvAllocated.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.gvAllocated.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.Highlight;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.gvAllocated.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this.gvAllocated.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.True;
            this.gvAllocated.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True;
            this.gvAllocated.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.gvAllocated.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance7.BackColor = System.Drawing.SystemColors.Window;
            this.gvAllocated.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = System.Drawing.Color.Silver;
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.gvAllocated.DisplayLayout.Override.CellAppearance = appearance8;
            this.gvAllocated.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.gvAllocated.DisplayLayout.Override.CellPadding = 0;
            appearance9.ImageHAlign = Infragistics.Win.HAlign.Right;
            this.gvAllocated.DisplayLayout.Override.DataErrorCellAppearance = appearance9;
            appearance10.BackColor = System.Drawing.SystemColors.Control;
            appearance10.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance10.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance10.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance10.BorderColor = System.Drawing.SystemColors.Window;
            this.gvAllocated.DisplayLayout.Override.GroupByRowAppearance = appearance10;
            appearance11.TextHAlignAsString = "Left";
            this.gvAllocated.DisplayLayout.Override.HeaderAppearance = appearance11;
            this.gvAllocated.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.gvAllocated.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance12.BackColor = System.Drawing.SystemColors.Window;
            appearance12.BorderColor = System.Drawing.Color.Silver;
            this.gvAllocated.DisplayLayout.Override.RowAppearance = appearance12;
            this.gvAllocated.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            appearance13.BackColor = System.Drawing.SystemColors.ControlLight;
            this.gvAllocated.DisplayLayout.Override.TemplateAddRowAppearance = appearance13;
            this.gvAllocated.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.gvAllocated.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.gvAllocated.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.gvAllocated.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
            this.gvAllocated.Location = new System.Drawing.Point(321, 36);
            this.gvAllocated.Name = "gvAllocated";
            this.gvAllocated.Size = new System.Drawing.Size(250, 450);
            this.gvAllocated.TabIndex = 5;
            this.gvAllocated.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.gvAllocated_AfterCellUpdate);
            this.gvAllocated.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.gvAllocated_InitializeRow);
            this.gvAllocated.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.gvAllocated_KeyPress);
            this.gvAllocated.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.gvAllocated_InitializeLayout);
            this.gvAllocated.BeforePerformAction += new Infragistics.Win.UltraWinGrid.BeforeUltraGridPerformActionEventHandler(this.gvAllocated_BeforePerformAction);
            // 
            // ultraLabel2
            // 
            this.ultraLabel2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ultraLabel2.Location = new System.Drawing.Point(322, 17);
            this.ultraLabel2.Name = "ultraLabel2";
            this.ultraLabel2.Size = new System.Drawing.Size(249, 18);
            this.ultraLabel2.TabIndex = 0;
            this.ultraLabel2.Text = "Allocated Users";
            // 
            // AllocateToken
            // 
            this.AcceptButton = this.btnSave;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(578, 533);
            this.Controls.Add(this.gvAllocated);
            this.Controls.Add(this.btnCopyLeft);
            this.Controls.Add(this.btnRemoveLeft);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.lvUsers);
            this.Controls.Add(this.ultraLabel2);
            this.Controls.Add(this.ultraLabel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AllocateToken";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "{0} Tokens";
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.AllocateToken_KeyUp);
            ((System.ComponentModel.ISupportInitialize)(this.lvUsers)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gvAllocated)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Read by OnLoad and every handler without a null check, so it must be assigned before the
        /// form is shown; the dialog edits this object's NameLimits values in place, before any
        /// save.
        /// </summary>
        public TokenInfo SelectedToken
        {
            get { return _selectedToken; }
            set { _selectedToken = value; }
        }
        private TokenInfo _selectedToken;

        #endregion

        #region Private Properties
        /// <summary>
        /// Set by allocating, unallocating, cell edits and a failed limit check, cleared only after
        /// a successful save; it decides whether Cancel prompts.
        /// </summary>
        private bool _isDirty;

        #endregion

        #region Event Handlers

        protected override void OnLoad(EventArgs e)
        {            
            // Replaces the designer's placeholder caption with a resource string formatted with
            // the token's display name.
            this.Text = string.Format(MessageFactory.GetString("AllocateToken_Title"), _selectedToken.DisplayName);            

            LoadUsers();
            // Binding must come before the Columns[1] lines below, because the grid's band only
            // has columns once the two-column table is bound; binding also raises
            // InitializeLayout, which reads _selectedToken through GetMask.
            BindingAllocateGrid();

            // Enter without modifier keys commits the row
            this.gvAllocated.KeyActionMappings.Add(new GridKeyActionMapping(Keys.Return, UltraGridAction.CommitRow, 0, UltraGridState.Row, SpecialKeys.All, SpecialKeys.None));
            
            // Column and Override settings together let the error set by SetColumnError in
            // InitializeRow show on the count cell only.
            this.gvAllocated.DisplayLayout.Bands[0].Columns[1].SupportDataErrorInfo = DefaultableBoolean.True;
            this.gvAllocated.DisplayLayout.Override.SupportDataErrorInfo = SupportDataErrorInfo.CellsOnly;

            UIFactory.Instance.AddForm(this);
            base.OnLoad(e);
        }

        /// <summary>
        /// Rebuilds the left list from scratch, so UnallocateUser can call it again without
        /// duplicating items; each item is keyed by user name, the key UnallocateUser later looks
        /// items up by, and tagged with its UserInfo for AllocateUser.
        /// </summary>
        private void LoadUsers()
        {
            UserBC bc = new UserBC();
            List<UserInfo> qry = bc.GetAllUsers();

            #region Load Unnallocated Users

            // Load Unallocated Users
            lvUsers.Items.Clear();

            foreach (UserInfo info in qry)
            {
                // A user counts as unallocated when the token has no entry for the name, or its
                // entry holds 0.
                if (!_selectedToken.NameLimits.CheckExist(info.UserName) || _selectedToken.NameLimits[info.UserName].Value == 0)
                {
                    UltraListViewItem item = lvUsers.Items.Add(info.UserName, info.UserName);
                    item.Tag = info;
                }
            }

            // Select First

            if (lvUsers.Items.Count > 0)
            {
                // Preselecting the first user lets the >> button or a double-click act at once.
                lvUsers.SelectedItems.Add(lvUsers.Items[0]);
            }

            #endregion
        }

        /// <summary>
        /// Cancelling dialog
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.CheckSaveChanges();
        }

        private void CheckSaveChanges()
        {
            if (_isDirty)
            {
                // The button's Cancel result would close the dialog whatever the answer.
                this.DialogResult = DialogResult.None;
                // Yes saves, No closes without writing to the database, Cancel keeps the dialog
                // open because DialogResult was reset to None above.
                DialogResult dialogResult =
                    MessageBox.Show(Constants.SAVE_CHANGE_CONFIRM, Constants.DBLOGIN_TITLE, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);

                if (dialogResult == DialogResult.Cancel)
                {
                    return;
                }

                if (DialogResult.Yes == dialogResult)
                {
                    // SaveChanges may fail validation and return without closing, which leaves the
                    // dialog open with the form still dirty.
                    this.SaveChanges();
                }
                else if (dialogResult == DialogResult.No)
                {
                    this.Close();
                }
            }
            else
            {
                // Nothing changed, so the dialog closes with OK and no prompt.
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
        }

        private void SaveChanges()
        {
            bool isMissedFieldData = false;
            foreach (UltraGridRow gvAllocatedRow in this.gvAllocated.Rows)
            {
                // An empty count cell blocks the whole save; the break shows the message once,
                // however many rows are empty.
                if (string.Empty.Equals(gvAllocatedRow.Cells[1].Value))
                {
                    isMissedFieldData = true;
                    MessageBoxEx.ShowErrorMessage(Constants.DATA_CORRECTION_MESSAGE);
                    break;
                }
            }
            if (isMissedFieldData)
            {
                return;
            }

            // Validate Allocation Against Limit
            if (!this.CheckForMaxAllocation())
            {
                // Example: limit 5 with values 2, 3 and 0 sums to 5 and passes; values 2 and 4 sum
                // to 6 and land here.
                MessageBoxEx.ShowErrorMessage(string.Format(Constants.MAX_ALLOCATED_MESSAGE, _selectedToken.NamedAllocLimit));
                // Stays dirty so a later Cancel still offers to save.
                _isDirty = true;
                return;
            }

            foreach (UserAllocate alloc in _selectedToken.NameLimits)
            {
                // Every entry is written, including those at 0, so users moved back to the left
                // list get a count of 0.
                DbLoginIf.DbCSSetUserCALCount(alloc.UserName, _selectedToken.CID, alloc.Value);
            }

            _isDirty = false;
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        /// <summary>
        /// Initialize the Grid Layout
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void gvAllocated_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            // The guard skips layouts without the two-column table; column 0 (user name) is
            // read-only and selects the row, column 1 (count) is editable.
            if (e.Layout.Bands[0].Columns.Count > 1)
            {
                e.Layout.Bands[0].Columns[0].Header.Caption = Constants.USER_CAPTION;
                e.Layout.Bands[0].Columns[1].Header.Caption = Constants.TOKEN_ALLOCATED;

                e.Layout.Bands[0].Columns[0].CellClickAction = CellClickAction.RowSelect;
                e.Layout.Bands[0].Columns[0].CellActivation = Activation.Disabled;

                e.Layout.Bands[0].Columns[1].CellClickAction = CellClickAction.Edit;
                e.Layout.Bands[0].Columns[1].CellActivation = Activation.AllowEdit;
                e.Layout.Bands[0].Columns[1].MaskInput = this.GetMask();
                e.Layout.Bands[0].Columns[1].NullText = string.Empty;
                // Clearing the cell stores an empty string rather than DBNull, which is the value
                // SaveChanges and gvAllocated_AfterCellUpdate test for.
                e.Layout.Bands[0].Columns[1].Nullable = Infragistics.Win.UltraWinGrid.Nullable.EmptyString;
                e.Layout.Bands[0].Columns[1].MinValue = 0;
            }
        }

        /// <summary>
        /// Builds one "9" per digit of NamedAllocLimit: a limit of 250 gives "999", so up to three
        /// digits can be typed; the real limit is only enforced by the total check when saving.
        /// </summary>
        private string GetMask()
        {
            string mask = string.Empty;
            int maxLen = this._selectedToken.NamedAllocLimit.ToString().Length;
            for (int i = 1; i <= maxLen; i++)
            {
                mask = mask + "9";
            }
            return mask;
        }

        private void lvUsers_DoubleClick(object sender, EventArgs e)
        {
            this.AllocateUser();
        }

        /// <summary>
        /// Binding Member allocated in the token to Grid
        /// </summary>
        private void BindingAllocateGrid()
        {
            UserAllocateList data = new UserAllocateList();
            DataTable table = new DataTable("AlloacatedUser");
            table.Columns.Add("UserName", typeof(string));
            // The count column is text, so the int in the first branch is stored converted to a
            // string.
            table.Columns.Add("Alloacated", typeof(string));
            foreach (UserAllocate user in this._selectedToken.NameLimits)
            {
                if (user.Value != 0)
                {
                    table.Rows.Add(new object[] { user.UserName, user.Value });
                }
                else
                {
                    // A zero count is shown empty, which InitializeRow then flags as required.
                    table.Rows.Add(new object[] { user.UserName, string.Empty });
                }
            }
            this.gvAllocated.SetDataBinding(table, "");
        }

        /// <summary>
        /// Allocate the user selected in the current listview
        /// </summary>
        private void AllocateUser()
        {
            // Ends as the index of the last item handled, read before its removal; after the loop
            // it picks the next selection. Example: with A, B, C and B (index 1) moved, C slides
            // to index 1 and is selected; with C (index 2) moved, 2 equals the new count so B, now
            // last, is selected.
            int firstItemIndex = 0;
            if (lvUsers.SelectedItems != null && lvUsers.SelectedItems.Count > 0)
            {
                // Captured before removal so SetFocusedItem can open that user's new count cell
                // for editing; appending string.Empty turns a null value into "".
                string firstItemCaption = lvUsers.SelectedItems[0].Value + string.Empty;
                // Loop through Selected Items
                foreach (UltraListViewItem item in lvUsers.SelectedItems.All)
                {
                    firstItemIndex = item.Index;
                    // Get Tagged Item
                    UserInfo info = item.Tag as UserInfo;

                    // Move to Selected
                    _selectedToken.NameLimits[info.UserName].Value = 1;

                    // Remove from Unallocated
                    lvUsers.Items.Remove(item);
                    // Cells[1] is filled before Cells[0], so InitializeRow sees this row without a
                    // user name and returns early.
                    UltraGridRow newRow = this.gvAllocated.Rows.Band.AddNew();
                    newRow.Cells[1].Value = "1";
                    newRow.Cells[0].Value = info.UserName;
                }

                _isDirty = true;

                SetFocusedItem(firstItemCaption);

                // Cleared before reselecting so only the one neighbouring item ends up selected.
                lvUsers.SelectedItems.Clear();

                if (lvUsers.Items.Count == 0)
                {
                    return;
                }

                if (firstItemIndex < lvUsers.Items.Count)
                {
                    lvUsers.SelectedItems.Add(lvUsers.Items[firstItemIndex]);
                }
                else if (firstItemIndex == lvUsers.Items.Count)
                {
                    lvUsers.SelectedItems.Add(lvUsers.Items[firstItemIndex -1 ]);
                }
            }
        }

        /// <summary>
        /// Looks for a grid row whose user name matches and puts its count cell into edit mode; if
        /// several rows match, the last one wins.
        /// </summary>
        private void SetFocusedItem(string firstAlloactedName)
        {
            // An empty name means no selection was captured, so nothing is focused.
            if (string.Empty.Equals(firstAlloactedName))
            {
                return;
            }
            foreach (UltraGridRow gridRow in this.gvAllocated.Rows)
            {
                if ((gridRow.Cells[0].Value + string.Empty) == firstAlloactedName)
                {
                    this.gvAllocated.ActiveCell = gridRow.Cells[1];
                    this.gvAllocated.PerformAction(UltraGridAction.EnterEditMode);
                }
            }
        }
   
        /// <summary>
        /// Unallocate the users selected in the grid
        /// </summary>
        private void UnallocateUser()
        {
            // Acts only on rows selected in the grid, which clicking the user-name column does.
            if (this.gvAllocated.Selected.Rows.Count > 0)
            {
                // Loop through Selected Items
                string firstItemCaption = string.Empty;
                System.Data.DataRowView rowView = null;
                foreach (UltraGridRow row in this.gvAllocated.Selected.Rows)
                {
                    // Get Item Name
                    rowView = (row.ListObject as System.Data.DataRowView);
                    if (rowView != null)
                    {
                        // The name of the last selected row is kept and reselected in the left
                        // list after the reload.
                        firstItemCaption = rowView.Row.ItemArray[0] + string.Empty;
                        _selectedToken.NameLimits[firstItemCaption].Value = 0;
                    }
                }
                CommonViewHelper.DeleteSelectedRow(this.gvAllocated);
                // Reload rather than insert, so the returning users take their place in the order
                // GetAllUsers gives, now that their values are 0.
                LoadUsers();
                // Looks the item up by its key, the user name set in LoadUsers.
                UltraListViewItem selectedItem = lvUsers.Items[firstItemCaption];
                lvUsers.SelectedItems.Clear();
                lvUsers.SelectedItems.Add(selectedItem);
                selectedItem.Activate();
                _isDirty = true;
            }
        }

        private void gvAllocated_AfterCellUpdate(object sender, CellEventArgs e)
        {
            // Only the cell being edited feeds back into NameLimits.
            if (!e.Cell.Activated)
            {
                return;
            }

            // Refresh the Value
            string userID = e.Cell.Row.Cells[0].Value + string.Empty;
            if (_selectedToken.NameLimits.CheckExist(userID))
            {
                if (!string.Empty.Equals(e.Cell.Row.Cells[1].Value))
                {
                    // The input mask limits the text to digits, so the conversion sees a whole
                    // number; an emptied cell becomes 0 below.
                    _selectedToken.NameLimits[userID].Value = Convert.ToInt32(e.Cell.Row.Cells[1].Value);
                }
                else
                {
                    _selectedToken.NameLimits[userID].Value = 0;
                }
                _isDirty = true;
            }
        }

        /// <summary>
        /// Save changes
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnSave_Click(object sender, EventArgs e)
        {
            this.SaveChanges();
        }

        /// <summary>
        /// Sums every NameLimits value, allocated or not, and fails only when the total exceeds
        /// NamedAllocLimit; a total equal to the limit passes.
        /// </summary>
        private bool CheckForMaxAllocation()
        {
            bool isAlloactionSucess = true;
            int userAllocated = 0;
            // Get Max Allocated
            foreach (UserAllocate alloc in _selectedToken.NameLimits)
            {
                userAllocated += alloc.Value;
            }

            if (userAllocated > _selectedToken.NamedAllocLimit)
            {
                isAlloactionSucess = false;
            }
            return isAlloactionSucess;
        }

        /// <summary>
        /// Copy the selected user(s) to allocated grid
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnCopyLeft_Click(object sender, EventArgs e)
        {
            if (lvUsers.SelectedItems != null && lvUsers.SelectedItems.Count > 0)
            {
                this.AllocateUser();
            }
        }

        /// <summary>
        /// Remove the selected user from the allocated grid to the unalloactaed list
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnRemoveLeft_Click(object sender, EventArgs e)
        {
            this.UnallocateUser();
        }

        /// <summary>
        /// Show Suitable error message below the grid's row
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void gvAllocated_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            // A row just created by AddNew has no user name yet; skipping it avoids flagging a row
            // before its values are filled.
            if (e.Row.Cells[0].Value == DBNull.Value)
            {
                return;
            }
            object dataValue = e.Row.Cells[1].Value;
            string errorMsg = string.Empty;
            if (dataValue == DBNull.Value || string.Empty.Equals(dataValue))
            {
                errorMsg = Constants.FIELD_REQUIRED;
            }
            else if (Convert.ToInt32(dataValue) == 0)
            {
                errorMsg = Constants.FIELD_REQUIRED;
                e.Row.Cells[1].Value = "";
            }
            DataRowView rowView = (e.Row.ListObject as DataRowView);
            // An empty message clears any earlier error, so a corrected cell loses its error mark.
            rowView.Row.SetColumnError(1, errorMsg);
        }

        private void gvAllocated_KeyPress(object sender, KeyPressEventArgs e)
        {
        }

        private void gvAllocated_BeforePerformAction(object sender, BeforeUltraGridPerformActionEventArgs e)
        {
            // Get Grid
            UltraGrid grid = (UltraGrid)sender;

            switch (e.UltraGridAction)
            {
                // Enter is mapped to CommitRow in OnLoad; cancelling it and moving to the next
                // row's count cell lets Enter step down the column, and on the last row nothing
                // happens.
                case UltraGridAction.CommitRow:
                    e.Cancel = true;
                    if (grid.ActiveRow.HasNextSibling())
                    {
                        UltraGridRow nextSibling = grid.ActiveRow.GetSibling(SiblingRow.Next);
                        grid.ActiveCell = nextSibling.Cells[1];
                        grid.PerformAction(UltraGridAction.EnterEditMode, false, false);
                    }
                    break;
                // The previous-row action is redirected the same way, to the count cell one row
                // up, with no effect on the first row.
                case UltraGridAction.PrevRow:
                    e.Cancel = true;
                    if (grid.ActiveRow.HasPrevSibling())
                    {
                        UltraGridRow previousSibling = grid.ActiveRow.GetSibling(SiblingRow.Previous);
                        grid.ActiveCell = previousSibling.Cells[1];
                        grid.PerformAction(UltraGridAction.EnterEditMode, false, false);
                    }
                    break;
            }
        }
        #endregion

        private void AllocateToken_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            // KeyPreview is on, so F1 reaches the form even while the grid or list has focus.
            if (e.KeyCode == Keys.F1)
            {
                string helpIndex = e.KeyCode.ToString();
                SyriRia.HelpFile.GetHelp(this, "18", "", helpIndex);
                e.Handled = true;
            }
        }        
    }
}
