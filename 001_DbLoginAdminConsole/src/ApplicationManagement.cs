/*
 * Shows environments and their applications as a two-level tree beside a grid of application
 * summaries, and lets the user add, update, delete and import applications through dialogs and
 * server calls. LoadApplications fills _appNames and _envInfos from ServerBC, and LoadData binds
 * the grid and rebuilds the tree from them. Tree selection sets _selectedNode and _selectedApp,
 * which the command status, the detail text boxes and the grid focus all read. Grid selection
 * drives the tree the other way, with tree events switched off so the two handlers do not call
 * each other. After a successful change the data is reloaded and the selection is found again by
 * node key or name, because the rebuild replaces every node.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Xml.Serialization;

using Infragistics.Win.AppStyling.Runtime;
using Infragistics.Win.AppStyling;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.UltraWinToolTip;

using System.Windows.Forms;
using SyriRia;
using DbLogin.BusinessEntities;
using DbLogin.BusinessLogic;
using DbLogin.CommonUtils;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using DbLogin.AdminConsole.Properties;
using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common.Exceptions;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;
using System.ComponentModel;
namespace DbLogin.AdminConsole
{
    public partial class ApplicationManagement : FormBase
    {
        /// <summary>
        /// All server reads and changes on this form go through this one instance.
        /// </summary>
        private ServerBC _serverBC = new ServerBC();
        /// <summary>
        /// Application summaries bound to the grid. LoadData stops early when this list is empty,
        /// so in that case the grid and tree are not refreshed.
        /// </summary>
        private List<ApplicationSummary> _appNames;
        /// <summary>
        /// Environments, each carrying its Applications list; BuildTreeView turns them into the
        /// tree's two levels.
        /// </summary>
        private List<EnvironmentInfo> _envInfos;
        /// <summary>
        /// Tree node the commands act on: level 0 is an environment, level 1 is an application.
        /// MouseDown, BeforeToolDropdown and AfterSelect set it, and a grid selection change clears
        /// it.
        /// </summary>
        private UltraTreeNode _selectedNode;
        /// <summary>
        /// ApplicationInfo from the Tag of the selected application node, or null when an
        /// environment node is selected. UpdateApplicationSchema refuses to run while it is null.
        /// </summary>
        private ApplicationInfo _selectedApp;
        /// <summary>
        /// Source of the message texts and titles shown by this form.
        /// </summary>
        private Constants Constants = new Constants();

        #region prevent designer break
		/// <summary>
		/// Controls created and wired up in InitializeComponent; their fields are declared here
		/// rather than in the designer partial.
		/// </summary>
		private UltraGroupBox ultraGroupBox2;
		private UltraGrid ugApplications;
        private UltraGroupBox gbSummary;
		private UltraTree utApplications;
        private UltraGroupBox gbAppDetails;
		private UltraTextEditor txtApplication;
		private UltraTextEditor txtEnvironment;
		private UltraLabel lblApplication;
		private UltraLabel lblEnvironment;
        private System.Windows.Forms.BindingSource bindingSource;
        private UltraButton btnCancel;
        private UltraButton btnImport;
        private UltraButton btnUpdate;
        private UltraButton btnDelete;
        private UltraButton btnConfigure;
        private UltraToolbarsManager tbmMain;
        private System.Windows.Forms.Panel ApplicationManagement_Fill_Panel;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ApplicationManagement_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ApplicationManagement_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ApplicationManagement_Toolbars_Dock_Area_Top;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ApplicationManagement_Toolbars_Dock_Area_Bottom;
        private UltraButton btnAdd;
        private UltraToolTipManager ttManager;
		#endregion

        public ApplicationManagement()
        {
            InitializeComponent();
        }


        /// <summary>
        /// Loading happens here, before base.OnLoad raises the Load event, so any Load handler sees
        /// the data already in place.
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            try
            {
                LoadData();
                // The tree is still empty at this point when LoadData returned early because there
                // were no applications.
                if (utApplications.Nodes.Count > 0)
                {
                    utApplications.Nodes[0].Expanded = true;
                    // Selecting the first environment raises AfterSelect, which fills the detail
                    // boxes, sets the command states and focuses the grid.
                    utApplications.Nodes[0].Selected = true;
                }
                // Inside the try, so the form is not registered with UIFactory if loading throws.
                UIFactory.Instance.AddForm(this);
            }
            catch (Exception ex)
            {
                // Failures are logged under the "Presentation" category and the raw exception
                // message is shown; base.OnLoad still runs afterwards.
                ExceptionHelper.ProcessException(ex, "Presentation");
                MessageBoxEx.ShowErrorMessage(ex.Message);
            }

            base.OnLoad(e);
        }


        /// <summary>
        /// Load mainform detail
        /// </summary>
        private void LoadData()
        {
            LoadApplications();
            // With no applications the method returns, and the grid and tree keep whatever they
            // showed before.
            if (_appNames.Count == 0)
            {
                return;
            }
            BindingGridView();
            BuildTreeView();
        }

        /// <summary>
        /// Load All Applications
        /// </summary>
        private void LoadApplications()
        {

            // Both lists are replaced on every call, so the Tags of existing tree nodes keep
            // pointing at the earlier objects until BuildTreeView runs.
            _appNames = _serverBC.GetAllExistingApplications();
            _envInfos = _serverBC.GetEnvironmentInfoList();
        }

        /// <summary>
        /// Build TreeView for Environments
        /// </summary>
        private void BuildTreeView()
        {
            // The tree is rebuilt from scratch, so node objects held from before a reload are no
            // longer part of it.
            utApplications.Nodes.Clear();
            // Processes pending window messages after the clear and before the tree is refilled.
            System.Windows.Forms.Application.DoEvents();
            UltraTreeNode folderNode;
            UltraTreeNode appNode;

            foreach (EnvironmentInfo envInfo in _envInfos)
            {
                // Each environment node is added under its name. Later code looks it up by that
                // name as a key and reads its Text as the environment name.
                folderNode = utApplications.Nodes.Add(envInfo.Name);
                folderNode.Tag = envInfo;
                foreach (ApplicationInfo appInfo in envInfo.Applications)
                {
                    // The key combines the environment and application, while the text is just the
                    // application: "Test" and "Sales" give the key "Test_Sales" and the text
                    // "Sales". DeleteApplication and the grid handler both rely on this key
                    // format.
                    appNode = folderNode.Nodes.Add(string.Format("{0}_{1}", envInfo.Name, appInfo.Name), appInfo.Name);
                    appNode.Tag = appInfo;
                }
            }
        }

        /// <summary>
        /// Build ugApplications
        /// </summary>
        private void BindingGridView()
        {
            // Binds the grid straight to the list, replacing the bindingSource the designer
            // assigned.
            ugApplications.DataSource = _appNames;
        }

        /// <summary>
        /// Enable/Disable Button
        /// </summary>
        private void UpdateCommandStatus()
        {
            // Nothing changes when no node is tracked, so the menu keeps its previous item states.
            if (_selectedNode == null)
            {
                return;
            }

            UltraTreeNode currentNode = _selectedNode;
            // Popup items follow the node level: Add appears only for an environment, Update and
            // Delete only for an application, and Configure is always hidden.
            tbmMain.Tools["btAdd"].SharedProps.Visible = currentNode.Level == 0;
            tbmMain.Tools["btUpdate"].SharedProps.Visible = currentNode.Level == 1;
            tbmMain.Tools["btDelete"].SharedProps.Visible = currentNode.Level == 1;
            tbmMain.Tools["btConfigure"].SharedProps.Visible = false;

            // The form's buttons mirror the popup items. A later grid selection change turns
            // Update and Delete off again.
            btnAdd.Enabled = currentNode.Level == 0;
            btnUpdate.Enabled = currentNode.Level == 1;
            btnDelete.Enabled = currentNode.Level == 1;
        }


        /// <summary>
        /// Update Environment/Application Text in text box
        /// </summary>
        private void UpdateAppliationDetailsText()
        {
            // Needs _selectedNode to be set; AfterSelect assigns it before calling here.
            if (_selectedNode.Level == 0)
            {
                txtEnvironment.Text = _selectedNode.Text;
                // For an environment, the application box lists all of its child applications.
                txtApplication.Text = GetChildNodesString();
            }
            else if (_selectedNode.Level == 1)
            {
                txtEnvironment.Text = _selectedNode.Parent.Text;
                txtApplication.Text = _selectedNode.Text;
            }
        }

        /// <summary>
        /// Get Children Nodes String
        /// </summary>
        /// <returns></returns>
        private string GetChildNodesString()
        {
            // Joins the child node texts with commas: children "Sales" and "HR" build "Sales,HR,"
            // and the last comma is then cut, giving "Sales,HR". With no children the result stays
            // empty.
            string appsName = string.Empty;
            foreach (UltraTreeNode appNode in _selectedNode.Nodes)
            {
                appsName += appNode.Text + ",";
            }
            if (!string.IsNullOrEmpty(appsName))
            {
                appsName = appsName.Substring(0, appsName.Length - 1);
            }
            return appsName;
        }


        /// <summary>
        /// Delete the application
        /// </summary>
        private void DeleteApplication()
        {
            if (_selectedNode == null)
            {
                return;
            }

            // For an application node, appName is its text and envName its parent's text. For an
            // environment node, appName takes the environment's text and envName stays empty.
            string appName = string.Empty;
            string envName = string.Empty;
            appName = _selectedNode.Text;

            if (_selectedNode.Level == 1)
            {
                envName = _selectedNode.Parent.Text;
            }

            // The checks run in order: "dblogin" in any letter case is refused, then an
            // application the server reports as in use is refused, then the user must confirm.
            // Only after all three is the delete sent.
            try
            {
                //Check exist
                if (appName.ToLower() == "dblogin")
                {
                    MessageBoxEx.ShowErrorMessage(Constants.DBLOGIN_NOT_DELETED);
                    return;
                }
               
                if (_serverBC.CheckApplicationInUsed(envName, appName))
                {
                    MessageBoxEx.ShowInformationMessage(string.Format(Constants.APP_PARAM0_IN_USE, appName));
                    return;
                }

                // Any answer other than Yes stops the delete.
                DialogResult result =
                MessageBox.Show(Constants.DELETE_CONFIRM,
                Constants.DBLOGIN_TITLE,
                MessageBoxButtons.YesNo, MessageBoxIcon.Question);


                if (DialogResult.No == result || DialogResult.Cancel == result)
                {
                    return;
                }

               // Restore focused node

                UltraTreeNode focusNode = utApplications.GetNodeByKey(envName + "_" + appName);

                // The next sibling is captured before the delete, because the reload rebuilds the
                // tree. Its key is then used to find the matching new node. When the deleted node
                // was last in its environment there is no sibling, and the first environment is
                // selected instead.
                UltraTreeNode siblingNode = null;
                if (focusNode != null)
                {
                    siblingNode = focusNode.GetSibling(NodePosition.Next);
                    
                }


                // The server call returns a bool; on false nothing is shown and the tree is not
                // reloaded.
                if (_serverBC.DeleteApplication(envName, appName))
                {
                    MessageBoxEx.ShowInformationMessage(Constants.APP_DELETED);
                    LoadData();

                    if (siblingNode != null)
                    {

                        // The sibling is looked up again by key in the rebuilt tree. Its parent is
                        // expanded and the node selected, which raises AfterSelect.
                        if (utApplications.GetNodeByKey(siblingNode.Key) != null && utApplications.GetNodeByKey(siblingNode.Key).Parent != null)
                        {
                            utApplications.GetNodeByKey(siblingNode.Key).Parent.Expanded = true;
                            utApplications.GetNodeByKey(siblingNode.Key).Selected = true;
                        }
                    }
                    else
                    {
                        // Fallback when there was no next sibling.
                        utApplications.Nodes[0].Selected = true;
                        utApplications.Nodes[0].Expanded = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // The error is logged and a generic delete message is shown instead of the
                // exception text.
                ExceptionHelper.ProcessException(ex, "Presentation");
                MessageBoxEx.ShowErrorMessage(Constants.DELETDATA_ERROR);
            }
        }


        private void AddApplicationSchema()
        {
            // Works out which environment to preselect in the dialog: the selected tree node, or
            // its parent when _selectedNode is an application. With nothing selected, selectedEnv
            // stays null.
            UltraTreeNode currentNode = null;
            EnvironmentInfo selectedEnv = null;
            try
            {
                if (utApplications.SelectedNodes.Count > 0)
                {
                    currentNode = utApplications.SelectedNodes[0];
                    if (_selectedNode != null && _selectedNode.Level == 1)
                    {
                        currentNode = utApplications.SelectedNodes[0].Parent;
                    }

                    selectedEnv = currentNode.Tag as EnvironmentInfo;

                    // Adds every application under the environment node to that environment's
                    // Applications list, skipping any the list already contains by ApplicationInfo
                    // equality.
                    foreach (UltraTreeNode child in currentNode.Nodes)
                    {
                        if (!selectedEnv.Applications.Contains(child.Tag as ApplicationInfo))
                        {
                            selectedEnv.Applications.Add(child.Tag as ApplicationInfo);
                        }
                    }
                }

                // The dialog receives the chosen environment, which may be null.
                AddApplicationFromSchema importSchema = new AddApplicationFromSchema();

                importSchema.SelectedEnvironment = selectedEnv;
                // Only an OK result reloads the data and restores the selection.
                if (DialogResult.OK == importSchema.ShowDialog())
                {
                    LoadData();
                    if (selectedEnv != null)
                    {

                        // After the reload the environment node is found again through its name
                        // key and expanded.
                        if (utApplications.Nodes[selectedEnv.Name] != null)
                        {
                            utApplications.Nodes[selectedEnv.Name].Expanded = true;
                        }

                        // Selects the node whose text matches the first entry of the dialog's
                        // SelectedAppList, ignoring case, so an entry "sales" selects the node
                        // "Sales".
                        if (utApplications.Nodes[selectedEnv.Name].Level == 0 && importSchema.SelectedAppList.Count > 0)
                        {
                            foreach (UltraTreeNode appNode in utApplications.Nodes[selectedEnv.Name].Nodes)
                            {
                                if (appNode.Text.ToLower() == importSchema.SelectedAppList[0].Name.ToLower())
                                {
                                    appNode.Selected = true;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The error is logged and a generic import message is shown.
                ExceptionHelper.ProcessException(ex, "Presentation");
                MessageBoxEx.ShowErrorMessage(Constants.IMPORTDATA_ERROR);
            }
        }
        #region Event Handle

        /// <summary>
        /// User pressed <Cancel> button, close the form
        /// </summary>
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            // Sets OK even though this is the Close button. This replaces the Cancel result the
            // designer gives the button, and FormClosed sets OK again.
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        /// <summary>
        /// Show Context menu 
        /// </summary>
        private void utApplications_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {

            // Runs for every mouse button before any selection change, so _selectedNode already
            // points at the clicked node. A click on empty space sets it to null.
            _selectedNode = utApplications.GetNodeFromPoint(new Point(e.X, e.Y));
            if (_selectedNode == null)
            {
                return;
            }

            if (e.Button == MouseButtons.Right)
            {
                // A right click selects the node, which raises AfterSelect, and then opens
                // "pmMenu", which raises BeforeToolDropdown.
                _selectedNode.Selected = true;
                tbmMain.ShowPopup("pmMenu");
            }
        }

        /// <summary>
        /// Trigger when click toolbar menu tool or button tool
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void tbmMain_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            // Keys starting with "bt" are popup menu items and keys starting with "btc" are
            // command toolbar tools; each pair shares one action. The Configure keys do nothing.
            switch (e.Tool.Key)
            {
                case "btAdd":
                    AddApplicationSchema();
                    break;
                case "btcImport":
                    ImportApplicationPool();
                    break;
                case "btcUpdate":
                case "btUpdate":
                    UpdateApplicationSchema();
                    break;
                case "btcDelete":
                case "btDelete":
                    //Check exist
                    DeleteApplication();
                    break;
                case "btConfigure":
                case "btcConfigure":
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// BeforeToolDropdown
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void tbmMain_BeforeToolDropdown(object sender, BeforeToolDropdownEventArgs e)
        {
            // With no tree selection the menu opens using the item states already set.
            if (utApplications.SelectedNodes.Count == 0)
            {
                return;
            }

            // Refreshes _selectedNode from the tree just before the popup opens, so
            // UpdateCommandStatus uses the current selection.
            _selectedNode = utApplications.SelectedNodes[0];

            switch (e.Tool.Key)
            {
                case "pmMenu":
                    UpdateCommandStatus();
                    break;
                default:
                    break;
            }
        }


        /// <summary>
        /// AfterSelect
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void utApplications_AfterSelect(object sender, SelectEventArgs e)
        {
            if (utApplications.SelectedNodes.Count == 0)
            {
                return;
            }

            // The boxes are cleared first; UpdateAppliationDetailsText then fills them only for
            // level 0 or level 1 nodes.
            txtApplication.Text = string.Empty;
            txtEnvironment.Text = string.Empty;

            // _selectedNode must be set before the three update calls below, since each of them
            // reads it.
            _selectedNode = utApplications.SelectedNodes[0];

            // _selectedApp is cleared when an environment node is selected.
            if (_selectedNode.Level == 1)
            {
                _selectedApp = _selectedNode.Tag as ApplicationInfo;

            }
            else
            {
                _selectedApp = null;
            }
            UpdateCommandStatus();
            UpdateAppliationDetailsText();

            UpdateGridFocus();
        }

        /// <summary>
        /// fixbug should scroll to focus grid application
        /// </summary>
        private void UpdateGridFocus()
        {
            string envName = string.Empty;
            string appName = string.Empty;

            //Init value
            if (_selectedNode != null)
            {
                // For an environment, the grid is focused on its first application; an environment
                // with no applications leaves appName empty.
                if (_selectedNode.Level == 0) //Envrionment is selected
                {
                    envName = _selectedNode.Text;
                    if (_selectedNode.Nodes.Count > 0)
                    {
                        appName = _selectedNode.Nodes[0].Text;
                    }
                }
                else if (_selectedNode.Level == 1)//Applcation name is selected
                {
                    appName = _selectedNode.Text;
                    envName = _selectedNode.Parent.Text;
                }
            }

            // Grid events are switched off so that selecting a row here does not raise
            // AfterSelectChange, which would rewrite the tree selection. They are switched back on
            // after the loop.
            ugApplications.EventManager.AllEventsEnabled = false;
            foreach (UltraGridRow gridRow in ugApplications.Rows)
            {
                ApplicationSummary app = gridRow.ListObject as ApplicationSummary;

                // A row matches when its application name equals appName, ignoring case, and it
                // lists at least one environment. The first match is selected and activated, and
                // the loop stops.
                if (app.ApplicationName.ToLower() == appName.ToLower() && app.EnvironmentNames.Count > 0 && app.ApplicationName.ToLower() == appName.ToLower())
                {
                    gridRow.Selected = true;
                    gridRow.Activate();
                    break;
                }

            }
            ugApplications.EventManager.AllEventsEnabled = true;
        }


        /// <summary>
        /// btImport Event handle
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnImport_Click(object sender, System.EventArgs e)
        {
            ImportApplicationPool();
        }

        void ImportApplicationPool() {
            // Shows the import dialog modally and ignores its result; the tree and grid are not
            // reloaded afterwards.
            ImportAppSchema importSchema = new ImportAppSchema();

            importSchema.ShowDialog();
            // Disposed explicitly, since a form shown with ShowDialog is hidden rather than
            // disposed when it closes.
            importSchema.Dispose();
        }


     
 
        /// <summary>
        /// Delete Items
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnDelete_Click(object sender, System.EventArgs e)
        {
            DeleteApplication();
        }

        /// <summary>
        /// Update Application
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnUpdate_Click(object sender, System.EventArgs e)
        {
            UpdateApplicationSchema();
        }

        private void UpdateApplicationSchema()
        {
            // An application node must be selected in the tree.
            if (_selectedApp == null)
            {
                MessageBoxEx.ShowErrorMessage(Constants.NO_ITEM_SELECTED);
                return;
            }

            string envName = string.Empty;
            // The environment is taken from the parent of the selected application node.
            if (_selectedNode != null && _selectedNode.Level == 1)
            {
                envName = _selectedNode.Parent.Text;
            }
            UpdateApplicationFromSchema updateAppSchema = new UpdateApplicationFromSchema();
            updateAppSchema.CurrentEnvironment = envName;
            updateAppSchema.SelectedApplication = _selectedApp;

            if (DialogResult.OK == updateAppSchema.ShowDialog())
            {
                MessageBoxEx.ShowInformationMessage(Constants.APP_UPDATED);
                LoadData();
                // _selectedApp still refers to the object from before the reload; only its Name is
                // used to find the new node.
                RestoreFocusedNode(envName, _selectedApp.Name);

            }

        }

        /// <summary>
        /// Restore focus node after the update
        /// </summary>
        /// <param name="envName"></param>
        /// <param name="appName"></param>
        private void RestoreFocusedNode(string envName, string appName)
        {
            // Names are compared ignoring case: "test" and "sales" match environment "Test" and
            // its application "Sales". The matching environment is expanded, and an empty appName
            // selects the environment itself. Each selection raises AfterSelect.
            foreach (UltraTreeNode envNode in utApplications.Nodes)
            {
                if (envNode.Text.ToLower() == envName.ToLower())
                {
                    envNode.Expanded = true;
                    // aplication node
                    if (string.Empty.Equals(appName))
                    {
                        envNode.Selected = true;
                    }
                    else
                    {
                        foreach (UltraTreeNode appNode in envNode.Nodes)
                        {
                            if (appName.ToLower() == appNode.Text.ToLower())
                            {
                                appNode.Selected = true;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Add Application event handle
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnAdd_Click(object sender, EventArgs e)
        {
            AddApplicationSchema();
        }


        /// <summary>
        /// Replace tooltip of treeview
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void utApplications_MouseEnterElement(object sender, Infragistics.Win.UIElementEventArgs e)
        {
            // Tooltips are only shown while the pointer is over a node's text; any other element
            // hides them and clears them.
            if (e.Element is NodeTextUIElement)
            {
                // The top-left corner of the text element is used to find which node it belongs
                // to.
                Point point = new Point(e.Element.Rect.X, e.Element.Rect.Y);

                UltraTreeNode currentNode = utApplications.GetNodeFromPoint(point);

                if (currentNode != null)
                {
                    string toolTipString = string.Empty;

                    //Envirnmente layer
                    if (currentNode.Level == 0)
                    {
                        EnvironmentInfo envinfo = currentNode.Tag as EnvironmentInfo;
                        // An environment node shows its Description.
                        toolTipString = envinfo.Description;
                    }
                    else if (currentNode.Level == 1)//Application layer
                    {
                        ApplicationInfo appInfo = currentNode.Tag as ApplicationInfo;
                        string envrionmentName = currentNode.Parent.Text;

                        // An application node asks the server for its version on every hover and
                        // stores the result on the node's ApplicationInfo.
                        appInfo.Version = _serverBC.GetApplicationVersion(envrionmentName, appInfo.Name);
                        toolTipString = appInfo.Version;
                    }

                    // An empty tooltip text hides the tooltip and removes it from the tree.
                    if (toolTipString != string.Empty)
                    {
                        UltraToolTipInfo ultraTTInfo = new UltraToolTipInfo(toolTipString, Infragistics.Win.ToolTipImage.Default, string.Empty, Infragistics.Win.DefaultableBoolean.True);
                        // Set info for treeview control
                        ttManager.SetUltraToolTip(utApplications, ultraTTInfo);
                        ttManager.ShowToolTip(utApplications);
                        ttManager.GetUltraToolTip(utApplications);
                    }
                    else
                    {
                        ttManager.HideToolTip();
                        ttManager.SetUltraToolTip(utApplications, null);
                    }
                }

            }
            else
            {
                ttManager.HideToolTip();
                ttManager.SetUltraToolTip(utApplications, null);
            }
        }

        /// <summary>
        /// AfterSelectChange
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ugApplications_AfterSelectChange(object sender, Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs e)
        {
            // appCount is not changed in this method, so Update and Delete end up disabled after
            // any grid selection change. A later tree selection enables them again through
            // UpdateCommandStatus.
            int appCount = 0;
            if (ugApplications.Selected.Rows.Count > 0)
            {
                ApplicationSummary appSummary = ugApplications.Selected.Rows[0].ListObject as ApplicationSummary;

                //Clear Selected nodes
                utApplications.CollapseAll();
                // The tree selection and all tracked selection state are cleared before the
                // matching environments are marked.
                utApplications.SelectedNodes.Clear();
                _selectedApp = null;
                _selectedNode = null;
                txtApplication.Text = string.Empty;
                txtEnvironment.Text = string.Empty;

                // Tree events are switched off so that selecting nodes here does not raise
                // AfterSelect, which would move the grid focus back.
                utApplications.EventManager.AllEventsEnabled = false;
                foreach (UltraTreeNode envirNode in utApplications.Nodes)
                {
                    // Every environment with a child keyed "<environment>_<application>" is
                    // expanded and selected. For example, "Sales" under both Test and Prod marks
                    // both environment nodes.
                    if (envirNode.Nodes.Count > 0 && envirNode.Nodes.Exists(envirNode.Text + "_" + appSummary.ApplicationName))
                    {
                        envirNode.Expanded = true;
                        envirNode.Selected = true;
                    }
                }
                utApplications.EventManager.AllEventsEnabled = true;


            }

            btnUpdate.Enabled = appCount == 1;
            btnDelete.Enabled = appCount == 1;
        }


        private void ugApplications_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            // Adding string.Empty turns the cell value into a string, with null becoming "".
            e.Row.Cells["EnvironmentValue"].ToolTipText = e.Row.Cells["EnvironmentValue"].Value + string.Empty;
        }

        private void ApplicationManagement_FormClosed(object sender, FormClosedEventArgs e)
        {
            this.DialogResult = DialogResult.OK;
        }

        private void ApplicationManagement_KeyUp(object sender, KeyEventArgs e)
        {
            // KeyPreview is on, so F1 reaches this handler from any control on the form. The key's
            // name, "F1", is passed as the form code together with fixed help arguments.
            if (e.KeyCode == Keys.F1)
            {
                string formCode = ((Enum)e.KeyCode).ToString();
                HelpFile.GetHelp(this, "18", "", formCode);
                e.Handled = true;
            }
        }
        #endregion

        /// <summary>
        /// Left empty; the form's data is loaded in the OnLoad override.
        /// </summary>
        private void ApplicationManagement_Load(object sender, EventArgs e)
        {

        }


    }
}
