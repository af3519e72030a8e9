/*
 * Lets the user view and edit the list of comms servers and work on each server's configuration
 * files. LoadData fetches the servers through _serverBC, and PopulateData turns each one into a
 * list view item that carries the Server in its Tag. Add and Delete change only the list view. OK
 * gathers the Server from every remaining item and passes them to UpdateServerList, so additions
 * and deletions are saved only then. The right-click menu actions each connect to the selected
 * server, use its Handle with FaxSettingBC or SolviFenViewHelper, and then disconnect.
 */
using ZALBEREN.Globalization;
using SolviFen.BusinessEntities;
using SolviFen.BusinessLogic;
using SolviFen.Presentation.Helpers;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinToolbars;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace SolviFen.Presentation
{
	public class CommsConfigView : BaseForm
	{
		private IContainer components;

        private UltraListView lvComms;
		private UltraToolbarsManager contextToolbar;
		private UltraToolbarsDockArea _CommsConfigView_Toolbars_Dock_Area_Left;
		private UltraToolbarsDockArea _CommsConfigView_Toolbars_Dock_Area_Right;
		private UltraToolbarsDockArea _CommsConfigView_Toolbars_Dock_Area_Top;
		private UltraToolbarsDockArea _CommsConfigView_Toolbars_Dock_Area_Bottom;
		private UltraPanel ultraPanel1;
		private UltraGridBagLayoutPanel ultraGridBagLayoutPanel1;
		private UltraButton btnOK;
        private UltraButton btnAdd;
        private UltraButton btnDelete;

        /// <summary>
        /// Filled by LoadData and read only by DisplayServerListView; after that, the list view
        /// items hold the working copy of the server list.
        /// </summary>
        private Server [] _servers = null;
        private ServerBC _serverBC = null;
        private FaxSettingBC _faxSettingBC = null;

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
            base.Dispose(disposing);
		}

		/// <summary>
		/// The popup "cmContextAction" holds three button tools whose keys match the cases in
		/// contextToolbar_ToolClick. Its toolbar is hidden, so the menu appears only through
		/// ShowPopup in lvComms_MouseDown.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn ultraListViewSubItemColumn = new Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn("colServerPort");
			Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar = new Infragistics.Win.UltraWinToolbars.UltraToolbar("tbComms");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("cmContextAction");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("cmContextAction");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniEditModem");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniRunDbModem");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniEditSolviFen");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniEditModem");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniRunDbModem");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("mniEditSolviFen");
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CommsConfigView));
			this.lvComms = new Infragistics.Win.UltraWinListView.UltraListView();
			this.contextToolbar = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this._CommsConfigView_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._CommsConfigView_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._CommsConfigView_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._CommsConfigView_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.ultraGridBagLayoutPanel1 = new Infragistics.Win.Misc.UltraGridBagLayoutPanel();
			this.ultraPanel1 = new Infragistics.Win.Misc.UltraPanel();
			this.btnAdd = new Infragistics.Win.Misc.UltraButton();
			this.btnDelete = new Infragistics.Win.Misc.UltraButton();
			this.btnOK = new Infragistics.Win.Misc.UltraButton();
			((System.ComponentModel.ISupportInitialize)(this.lvComms)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.contextToolbar)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ultraGridBagLayoutPanel1)).BeginInit();
			this.ultraPanel1.ClientArea.SuspendLayout();
			this.ultraPanel1.SuspendLayout();
			this.SuspendLayout();
			// lvComms
			// 
			this.lvComms.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.lvComms.ItemSettings.HideSelection = false;
			this.lvComms.ItemSettings.SelectionType = Infragistics.Win.UltraWinListView.SelectionType.Extended;
			this.lvComms.Location = new System.Drawing.Point(2, 2);
			this.lvComms.MainColumn.Key = "colServerName";
			this.lvComms.MainColumn.Text = "Server Name";
			this.lvComms.Margin = new System.Windows.Forms.Padding(15);
			this.lvComms.Name = "lvComms";
			this.lvComms.Size = new System.Drawing.Size(380, 427);
			ultraListViewSubItemColumn.Key = "colServerPort";
			ultraListViewSubItemColumn.Text = "Server Port";
			this.lvComms.SubItemColumns.AddRange(new Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn[] { ultraListViewSubItemColumn});
			this.lvComms.TabIndex = 4;
			this.lvComms.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details;
			this.lvComms.ViewSettingsDetails.AutoFitColumns = Infragistics.Win.UltraWinListView.AutoFitColumns.AllItemsAndHeader;
			this.lvComms.ViewSettingsDetails.FullRowSelect = true;
			this.lvComms.ViewSettingsDetails.ImageSize = new System.Drawing.Size(0, 0);
			this.lvComms.ViewSettingsList.ImageSize = new System.Drawing.Size(0, 0);
			this.lvComms.MouseDown += new System.Windows.Forms.MouseEventHandler(this.lvComms_MouseDown);
			// 
			// contextToolbar
			// 
			this.contextToolbar.DesignerFlags = 1;
			this.contextToolbar.DockWithinContainer = this;
			this.contextToolbar.DockWithinContainerBaseType = typeof(SolviFen.Presentation.BaseForm);
			ultraToolbar.DockedColumn = 0;
			ultraToolbar.DockedRow = 0;
			ultraToolbar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] { popupMenuTool});
			ultraToolbar.Text = "tbComms";
			ultraToolbar.Visible = false;
			this.contextToolbar.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] { ultraToolbar});
			popupMenuTool1.SharedPropsInternal.Caption = "Context menu";
			popupMenuTool1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] { buttonTool, buttonTool1, buttonTool2});
			buttonTool3.SharedPropsInternal.Caption = "Edit Modem.Ini";
			buttonTool4.SharedPropsInternal.Caption = "Run DbModem";
			buttonTool5.SharedPropsInternal.Caption = "Edit SolviFen.Ini";
			this.contextToolbar.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] { popupMenuTool1, buttonTool3, buttonTool4, buttonTool5});
			this.contextToolbar.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.contextToolbar_ToolClick);
			// 
			// _CommsConfigView_Toolbars_Dock_Area_Left
			// 
			this._CommsConfigView_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._CommsConfigView_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
			this._CommsConfigView_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this._CommsConfigView_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
			this._CommsConfigView_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 0);
			this._CommsConfigView_Toolbars_Dock_Area_Left.Name = "_CommsConfigView_Toolbars_Dock_Area_Left";
			this._CommsConfigView_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 464);
			this._CommsConfigView_Toolbars_Dock_Area_Left.ToolbarsManager = this.contextToolbar;
			// 
			// _CommsConfigView_Toolbars_Dock_Area_Right
			// 
			this._CommsConfigView_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._CommsConfigView_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
			this._CommsConfigView_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this._CommsConfigView_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
			this._CommsConfigView_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(384, 0);
			this._CommsConfigView_Toolbars_Dock_Area_Right.Name = "_CommsConfigView_Toolbars_Dock_Area_Right";
			this._CommsConfigView_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 464);
			this._CommsConfigView_Toolbars_Dock_Area_Right.ToolbarsManager = this.contextToolbar;
			// 
			// _CommsConfigView_Toolbars_Dock_Area_Top
			// 
			this._CommsConfigView_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._CommsConfigView_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
			this._CommsConfigView_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this._CommsConfigView_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
			this._CommsConfigView_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
			this._CommsConfigView_Toolbars_Dock_Area_Top.Name = "_CommsConfigView_Toolbars_Dock_Area_Top";
			this._CommsConfigView_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(384, 0);
			this._CommsConfigView_Toolbars_Dock_Area_Top.ToolbarsManager = this.contextToolbar;
			// 
			// _CommsConfigView_Toolbars_Dock_Area_Bottom
			// 
			this._CommsConfigView_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._CommsConfigView_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
			this._CommsConfigView_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this._CommsConfigView_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
			this._CommsConfigView_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 464);
			this._CommsConfigView_Toolbars_Dock_Area_Bottom.Name = "_CommsConfigView_Toolbars_Dock_Area_Bottom";
			this._CommsConfigView_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(384, 0);
			this._CommsConfigView_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.contextToolbar;
			// 
			// ultraGridBagLayoutPanel1
			// 
			this.ultraGridBagLayoutPanel1.Location = new System.Drawing.Point(378, 408);
			this.ultraGridBagLayoutPanel1.Name = "ultraGridBagLayoutPanel1";
			this.ultraGridBagLayoutPanel1.Size = new System.Drawing.Size(200, 100);
			this.ultraGridBagLayoutPanel1.TabIndex = 9;
			// 
			// ultraPanel1
			// 
			this.ultraPanel1.AutoSize = true;
			// 
			// ultraPanel1.ClientArea
			// 
			this.ultraPanel1.ClientArea.Controls.Add(this.btnAdd);
			this.ultraPanel1.ClientArea.Controls.Add(this.btnDelete);
			this.ultraPanel1.ClientArea.Controls.Add(this.btnOK);
			this.ultraPanel1.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.ultraPanel1.Location = new System.Drawing.Point(0, 433);
			this.ultraPanel1.Name = "ultraPanel1";
			this.ultraPanel1.Size = new System.Drawing.Size(384, 31);
			this.ultraPanel1.TabIndex = 9;
			this.ultraPanel1.Text = "ultraPanel1";
			// 
			// btnAdd
			// 
			this.btnAdd.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.btnAdd.Location = new System.Drawing.Point(12, 3);
			this.btnAdd.Name = "btnAdd";
			this.btnAdd.Size = new System.Drawing.Size(75, 23);
			this.btnAdd.TabIndex = 1;
			this.btnAdd.Text = "Add";
			this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
			// 
			// btnDelete
			// 
			this.btnDelete.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
			this.btnDelete.Location = new System.Drawing.Point(93, 3);
			this.btnDelete.Name = "btnDelete";
			this.btnDelete.Size = new System.Drawing.Size(75, 23);
			this.btnDelete.TabIndex = 2;
			this.btnDelete.Text = "Delete";
			this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
			// 
			// btnOK
			// 
			this.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.btnOK.Location = new System.Drawing.Point(297, 3);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(75, 23);
			this.btnOK.TabIndex = 3;
			this.btnOK.Text = "OK";
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// CommsConfigView
			// 
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
			this.ClientSize = new System.Drawing.Size(384, 464);
			this.Controls.Add(this.ultraPanel1);
			this.Controls.Add(this.lvComms);
			this.Controls.Add(this._CommsConfigView_Toolbars_Dock_Area_Left);
			this.Controls.Add(this._CommsConfigView_Toolbars_Dock_Area_Right);
			this.Controls.Add(this._CommsConfigView_Toolbars_Dock_Area_Top);
			this.Controls.Add(this._CommsConfigView_Toolbars_Dock_Area_Bottom);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.KeyPreview = true;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.MinimumSize = new System.Drawing.Size(300, 260);
			this.Name = "CommsConfigView";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Comms Configuration";
			this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.CommsConfigView_KeyUp);
			((System.ComponentModel.ISupportInitialize)(this.lvComms)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.contextToolbar)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ultraGridBagLayoutPanel1)).EndInit();
			this.ultraPanel1.ClientArea.ResumeLayout(false);
			this.ultraPanel1.ResumeLayout(false);
			this.ultraPanel1.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

        public CommsConfigView()
        {
            // The designer sets English column captions, so the translated captions must be
            // assigned after InitializeComponent. SubItemColumns[0] is the single port column
            // added there.
            InitializeComponent();

            // Register the form for translation
            UIFactory.Instance.AddForm(this);

            // Translate the column captions
            this.lvComms.MainColumn.Text = MessageFactory.GetString("ServerName_Caption");
			this.lvComms.SubItemColumns[0].Text = MessageFactory.GetString("ServerPort_Caption");
        }

        /// <summary>
        /// Init intances to be used in persistent process
        /// </summary>
        protected override void InitializeInstance()
        {
            base.InitializeInstance();
            _faxSettingBC = new FaxSettingBC();
            _serverBC = new ServerBC(); 
        }

        protected override void LoadData()
        {
            base.LoadData();
            // Uses the _serverBC created in InitializeInstance. DisplayServerListView enumerates
            // this array and reads Length without a null check, so it must be non-null, though it
            // may be empty.
            _servers = _serverBC.GetAll();
        }

        protected override void PopulateData()
        {
            base.PopulateData();
            // The list must be filled before EnableDeleteButton runs, because that method decides
            // from the item count.
            DisplayServerListView();
            EnableDeleteButton();
        }

        private void DisplayServerListView()
        {
            // Clearing first stops a repeated PopulateData from adding duplicate items.
            lvComms.Items.Clear();
            foreach (Server server in _servers)
            {
                MakeColumns(server);
            }

            // For an empty array nothing is selected, since Items[0] would not exist.
            if (_servers.Length > 0)
                lvComms.SelectedItems.Add(lvComms.Items[0]);   
        }

        private void MakeColumns(Server server)
        {
			UltraListViewItem lviItem;

			// The item text is the server name, with one sub-item value for the single port
			// column.
			lviItem = new UltraListViewItem(server.ServerName, new object[] { server.ServerPort });

			// btnOK_Click casts this Tag back to Server and the menu actions read it, so every
			// item must carry a Server.
			lviItem.Tag = server;
			lvComms.Items.Add(lviItem);
			// Replacing the selection leaves the item just added selected, both during the initial
			// fill and after Add.
			lvComms.SelectedItems.Clear();
			lvComms.SelectedItems.Add(lviItem);
        }

        /// <summary>
        /// Edition of Fax.Ini
        /// </summary>
        private void EditFaxIni()
        {
            if (lvComms.SelectedItems.Count == 0)
                return;

            // Only the first selected item is used, even when extended selection has picked
            // several.
            Server server = lvComms.SelectedItems[0].Tag as Server;
            string file = String.Empty;

            if (server == null)
                return;
               
            // The connection must be open before server.Handle is used; on failure the method
            // returns without calling Disconnect.
            if (!_serverBC.Connect(server)) 
            {
                MessageBoxEx.ShowErrorMessage(String.Format(MessageFactory.GetString("CommsConfigView_Unable_Connection_Comms"), server.ServerName));
                return;
            }
           
            // The file contents come back through the ref argument and are given to the editor
            // dialog. The edited ConfigFileSave text is written back only when the dialog reports
            // IsOKProcess.
            if (_faxSettingBC.DbCSFaxGetIniFile(server.Handle, FaxSetting.FaxIniType, ref file))
            {
                FaxMessageView faxMessage = new FaxMessageView(WindowFaxMessageType.EDITCONFIGURATIONFILE, DisplayMode.DisplayConfirm, file, file);
                faxMessage.ShowDialog();

                if (faxMessage.IsOKProcess)
                    _faxSettingBC.DbCSFaxPutIniFile(server.Handle, FaxSetting.FaxIniType, faxMessage.ConfigFileSave);
            }
            else
            {
                // Cannot access to the configuration file
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("CommsConfigView_Unable_Access_ModemIni"));
            }
    
            // Runs after a successful connect, whether reading the file worked or not.
            _serverBC.Disconnect(server);
        }

        /// <summary>
        /// Edition of Modem.Ini
        /// </summary>
        private void EditModemIni()
        {
            if (lvComms.SelectedItems.Count == 0)
                return;
       
            Server server = lvComms.SelectedItems[0].Tag as Server;
            string file = String.Empty;

            if (server == null)
                return;
    
            if (!_serverBC.Connect(server))
            {
                MessageBoxEx.ShowErrorMessage(String.Format(MessageFactory.GetString("CommsConfigView_Unable_Connection_Comms"), server.ServerName));
                return;
            }
            
            if (_faxSettingBC.DbCSFaxGetIniFile(server.Handle, FaxSetting.ModemIniType, ref file))
            {
                FaxMessageView faxMessage = new FaxMessageView(WindowFaxMessageType.EDITCONFIGURATIONFILE, DisplayMode.DisplayConfirm, file, file);
                faxMessage.ShowDialog();

                if (faxMessage.IsOKProcess)
                {
                    // Save the file
                    if (_faxSettingBC.DbCSFaxPutIniFile(server.Handle, FaxSetting.ModemIniType, faxMessage.ConfigFileSave))
                    {
                        // The offer to run DbModem comes only after the edited Modem.Ini has been
                        // saved successfully.
                        DialogResult result = MessageBoxEx.ShowYesNoConfirmation(MessageFactory.GetString("CommsConfigView_QuestionRunDbModem"), 
                            MessageFactory.GetString("CommsConfigView_Modem_Configuration"));
                        if (result == System.Windows.Forms.DialogResult.Yes)
                        {
                            // Run DbModem
                            SolviFenViewHelper.ConfigureModem(server.Handle, true);
                        }
                    }   
                }
            }
            else
            {
                // Cannot access to the configuration file
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("CommsConfigView_Unable_Access_ModemIni"));
            }

            _serverBC.Disconnect(server);
        }

        /// <summary>
        /// Call function in order to run DbModem
        /// </summary>
        private void RunDbModem()
        {
             if (lvComms.SelectedItems.Count == 0)
                return;

            Server server = lvComms.SelectedItems[0].Tag as Server;

            if (server == null)
                return;

            if (!_serverBC.Connect(server))
            {
                MessageBoxEx.ShowErrorMessage(String.Format(MessageFactory.GetString("CommsConfigView_Unable_Connection_Comms"), server.ServerName));
                return;
            }

            // Run DbModem
            SolviFenViewHelper.ConfigureModem(server.Handle, true);
            // The same connect-then-disconnect pairing as the two editing methods.
            _serverBC.Disconnect(server);
        }

        private void EnableDeleteButton()
        {
            // Called after load, after Add and after Delete, so the button is enabled only while
            // the list has items.
            if (lvComms.Items.Count == 0)
                btnDelete.Enabled = false;
            else
                btnDelete.Enabled = true;
        }

        /// <summary>
        /// Click on button ADD
        /// </summary>
        private void btnAdd_Click(object sender, EventArgs e)
        {
            // New ServerView
            ServerView serverView = new ServerView(new SolviFen.BusinessEntities.Server(), EditMode.AddNew);
            // ServerView reports the new server through this event, and the handler appends it to
            // the list view. Nothing is saved until OK.
            serverView.OnUpdateServerList += new UpdateServerListDelegate(serverView_OnUpdateServerList);
            serverView.ShowDialog();
        }

        /// <summary>
        /// Update Server List 
        /// </summary>
        private void serverView_OnUpdateServerList(Server server)
        {
           // The new item becomes the only selected one, and the Delete button is re-enabled if
           // the list had been empty.
           MakeColumns(server);
           EnableDeleteButton();
        }

        /// <summary>
        /// Click on button DELETE
        /// </summary>
        private void btnDelete_Click(object sender, EventArgs e)
        {
            if (lvComms.SelectedItems.Count > 0)
            {
                // The confirmation wording depends on whether one or several items are selected.
                string messageBoxTitle = (lvComms.SelectedItems.Count > 1) ? MessageFactory.GetString("DeleteOfConfirmation_Message_Multi") : MessageFactory.GetString("DeleteOfConfirmation_Message_One");
                DialogResult result = MessageBoxEx.ShowOKCancelConfirmation(messageBoxTitle);

                if (result == DialogResult.OK)
                {
                    // The selection is copied first because removing items while enumerating
                    // SelectedItems would change the collection being iterated.
                    List<UltraListViewItem> selectedItems = new List<UltraListViewItem>();
                    foreach (UltraListViewItem selectedItem in lvComms.SelectedItems)
                        selectedItems.Add(selectedItem);
                    foreach (UltraListViewItem selectedItem in selectedItems)
                        lvComms.Items.Remove(selectedItem);
                    // Selecting the first remaining item gives the next Delete or menu action a
                    // target.
                    if (lvComms.Items.Count > 0)
                        lvComms.SelectedItems.Add(lvComms.Items[0]);
                }

                // Also runs when the user cancels, which leaves the button state unchanged.
                EnableDeleteButton();
            }
        }

        /// <summary>
        /// Click on button OK
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            // Servers are gathered in display order, so the list passed on includes servers added
            // and leaves out those deleted in this session.
            List<Server> serverList = new List<Server>();
            
            foreach (UltraListViewItem lviItem in lvComms.Items )
            {
                // A direct cast, so an item whose Tag is not a Server would throw here.
                serverList.Add((Server)lviItem.Tag);
            }

            _serverBC.UpdateServerList(serverList);
            this.Close();
        }

        /// <summary>
        /// MouseDown event
        /// </summary>
        private void lvComms_MouseDown(object sender, MouseEventArgs e)
        {
            // Hit-tests the mouse position. A click on empty space or on a header finds no item,
            // and the method returns.
            UIElement uiContext = this.lvComms.UIElement.ElementFromPoint(new Point(e.X, e.Y));

            if (uiContext == null)
                return;

            UltraListViewItem item = uiContext.GetContext(typeof(UltraListViewItem)) as UltraListViewItem;

            if (item == null)
                return;

            if (e.Button == MouseButtons.Right)
            {                
                // A right-click replaces the selection with the clicked item, so the menu actions,
                // which read SelectedItems[0], act on that server.
                this.lvComms.SelectedItems.Clear();
                this.lvComms.SelectedItems.Add(item);
                this.contextToolbar.ShowPopup("cmContextAction");
            }
        }

        /// <summary>
        /// Menu popup event
        /// </summary>
        private void contextToolbar_ToolClick(object sender, ToolClickEventArgs e)
        {
            switch (e.Tool.Key)
            {
                case "mniEditModem":
                    EditModemIni();
                    break;

                // The "Edit SolviFen.Ini" menu entry edits the file of type FaxSetting.FaxIniType.
                case "mniEditSolviFen":
                    EditFaxIni();
                    break;

                case "mniRunDbModem":
                    RunDbModem();
                    break;
            }
        }

        private void CommsConfigView_KeyUp(object sender, KeyEventArgs e)
        {
            string helpKeyword;

            // KeyPreview is set in InitializeComponent, so the form sees F1 or F2 even when a
            // child control has focus. The key name is passed as the help keyword, along with the
            // fixed arguments "14" and an empty string.
            if (e.KeyCode == Keys.F1 || e.KeyCode == Keys.F2)
            {
                helpKeyword = e.KeyCode.ToString();

                SyriRia.HelpFile.GetHelp(this, "14", "", helpKeyword);
                e.Handled = true;
            }
        }
	}
}
