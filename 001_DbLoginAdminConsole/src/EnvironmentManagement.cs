/*
 * Lets an administrator view, add, update, copy and delete environments, showing them both in a
 * grid and in a tree where each environment node holds its applications as children. Loading
 * fetches the environment list from ServerBC, binds it to the grid and rebuilds the tree, and
 * every successful add, edit, copy or delete repeats that load and then reselects a node by its
 * key. The grid and tree stay in step through their selection handlers, which share the
 * _selectedEnv field. The edit, copy and delete actions read _selectedEnv or the tree selection,
 * so one of the views must have a selection before a button or context-menu item does anything
 * useful.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinTree;
using DbLogin.CommonUtils;
using Infragistics.Win.UltraWinToolTip;

using DbLogin.BusinessEntities;
using DbLogin.BusinessLogic;

using SyriRia;

using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common.Exceptions;
using MessageBoxEx = ZALBEREN.Infrastructure.Common.MessageBoxEx.MessageBoxEx;


namespace DbLogin.AdminConsole
{
    public partial class EnvironmentManagement : FormBase
    {
        #region Fields

        /// <summary>
        /// Shared by loading, the in-use check and the version lookups; deletion and the
        /// environment-description tooltip each create their own ServerBC instead.
        /// </summary>
        ServerBC _serverBC = new ServerBC();

        /// <summary>
        /// The environment that Update, Copy and Delete act on. It is written by both the grid and
        /// the tree selection handlers, so it follows whichever view changed last.
        /// </summary>
        private EnvironmentInfo _selectedEnv;

        /// <summary>
        /// Each load replaces this list as a whole. It is bound to the grid, iterated to build the
        /// tree, and passed to the copy dialog.
        /// </summary>
        private List<EnvironmentInfo> _environments;

        /// <summary>
        /// An instance field whose name matches its type, so every Constants.X in this class reads
        /// a value from this instance.
        /// </summary>
        private Constants Constants = new Constants();

        /// <summary>
        /// Holds the tree node last under the mouse when a button was pressed, or null if the press
        /// was on empty space.
        /// </summary>
        private UltraTreeNode _selectedNode;

        #endregion

        #region Constructor

        public EnvironmentManagement() : base()
        {
            InitializeComponent();
        }


        #endregion

        #region Event Handlers

        /// <summary>
        /// A load failure is logged and reported, but the form still opens, possibly with empty
        /// views, because base.OnLoad runs after the try/catch either way.
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            Constants constants = new Constants();
            try
            {
                this.LoadInitializeData();
                // Runs only when loading succeeded, so a form whose data failed to load is not
                // added.
                UIFactory.Instance.AddForm(this);
            }
            catch (Exception ex)
            {
                ExceptionHelper.ProcessException(ex, "Presentation");
                MessageBoxEx.ShowErrorMessage(constants.DATALOADING_ERROR);
            }
            base.OnLoad(e);
        }

        #endregion

        #region Methods

        /// <summary>
        /// The grid is bound before the tree is rebuilt, and both come from the same freshly
        /// fetched list.
        /// </summary>
        private void LoadInitializeData()
        {  
            _environments = _serverBC.GetEnvironmentInfoList();
            LoadEnvironmentsName();
            BuildEnvironmentTree();           
        }

        /// <summary>
        /// Clearing first means repeated loads replace the nodes rather than add to them. Node
        /// objects from before a rebuild are no longer in the tree, which is why callers look nodes
        /// up again by key.
        /// </summary>
        private void BuildEnvironmentTree()
        {
            utEnvironments.Nodes.Clear();

            UltraTreeNode parentNode, childNode;
            foreach (EnvironmentInfo env in _environments)
            {
                // A root node is keyed by the environment name, the key that every GetNodeByKey
                // call in this class uses.
                parentNode = this.utEnvironments.Nodes.Add(env.Name);
                parentNode.Tag = env;

                foreach (ApplicationInfo app in env.Applications)
                {
                    // The child key joins the environment and application names, so environment
                    // "Test" with application "Sales" gets key "Test_Sales" and the text "Sales".
                    childNode = parentNode.Nodes.Add(string.Format("{0}_{1}", env.Name, app.Name), app.Name);
                    childNode.Tag = app;
                }
            }
        }

        private void LoadEnvironmentsName()
        {
            // With an empty list the grid is not rebound and keeps whatever data source it had
            // before.
            if (_environments.Count == 0)
            {
                return;
            }
            ugEnvironments.DataSource = _environments;   
        }

        private void AddEnvironment()
        {
            // Create mode with no environment supplied. After OK the new environment's node is
            // found by the name the dialog returns, then expanded and selected.
            UpdateEnvironment formEdit = new UpdateEnvironment();
            formEdit.Mode = ActionMode.Create;   

            if (DialogResult.OK == formEdit.ShowDialog())
            {
                MessageBoxEx.ShowInformationMessage(Constants.ENV_CREATED);
                LoadInitializeData();
                if(!string.IsNullOrEmpty(formEdit.UpdatedEnvironmentName))
                {
                    UltraTreeNode node = this.utEnvironments.GetNodeByKey(formEdit.UpdatedEnvironmentName);
                    if(node != null)
                    {
                        node.Expanded = true;
                        node.Selected = true;
                    }
                }
            }
        }

        private void ubAdd_Click(object sender, EventArgs e)
        {
            AddEnvironment();
        }      

        private void ubDelete_Click(object sender, EventArgs e)
        {
            DeleteEnvironmentData();
        }

        private void DeleteEnvironmentData()
        {
            ServerBC bc = new ServerBC();
            try
            {
                // The checks run in this order: refuse if the grid has one row, refuse "live" in
                // any letter case, report an environment still in use, and finally ask for
                // confirmation.
                if (this.ugEnvironments.Rows.Count == 1)
                {
                    MessageBoxEx.ShowErrorMessage(Constants.NOT_DELETE_LAST_ENV);
                    return;
                }

                // ToLower makes the comparison case-insensitive, so "Live" and "LIVE" are refused
                // as well.
                if ("live".Equals(_selectedEnv.Name.ToLower()))
                {
                    MessageBoxEx.ShowErrorMessage(Constants.NOT_DELETE_ENV_LIVE);
                    return;
                }

                if (_serverBC.CheckEnvironmentInUsed(_selectedEnv.Name))
                {
                    MessageBoxEx.ShowInformationMessage(string.Format(Constants.ENV_PARAM0_INUSE, _selectedEnv.Name));
                    return;
                }

                DialogResult confirm = MessageBox.Show(Constants.DELETE_CONFIRM, Constants.DBLOGIN_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                if (DialogResult.No == confirm || DialogResult.Cancel == confirm)
                {
                    return;
                }
                // The next sibling is captured before the delete because ReLoadData rebuilds the
                // tree. Only its key survives the rebuild, so that node is looked up again
                // afterwards.
                UltraTreeNode selectedNode = this.utEnvironments.GetNodeByKey(_selectedEnv.Name);
                UltraTreeNode nextSelectedNode = null;
                if (selectedNode != null)
                {
                    nextSelectedNode = selectedNode.GetSibling(NodePosition.Next);
                }

                // The reload and reselection happen only when the delete reports success. A false
                // result leaves both views unchanged without any message.
                if (bc.DeleteEnvironment(_selectedEnv.Name))
                {
                    MessageBoxEx.ShowInformationMessage(Constants.ENV_DELETED);
                    ReLoadData();

                    if (nextSelectedNode != null)
                    {
                        if (this.utEnvironments.GetNodeByKey(nextSelectedNode.Key) != null)
                        {
                            this.utEnvironments.GetNodeByKey(nextSelectedNode.Key).Expanded = true;
                            this.utEnvironments.GetNodeByKey(nextSelectedNode.Key).Selected = true;
                        }
                    }
                    else
                    {
                        // With no next sibling, for example when the last root was deleted,
                        // selection moves to the first root. A successful delete of a non-last
                        // environment leaves at least one root.
                        this.utEnvironments.Nodes[0].Expanded = true;
                        this.utEnvironments.Nodes[0].Selected = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception in the checks, the dialog, the delete or the reload ends up here
                // and is shown as the delete error.
                ExceptionHelper.ProcessException(ex, "Presentation");
                MessageBoxEx.ShowErrorMessage(Constants.DELETDATA_ERROR);
            }
        }

        /// <summary>
        /// Performs the same steps as LoadInitializeData.
        /// </summary>
        private void ReLoadData()
        {
            _environments = _serverBC.GetEnvironmentInfoList();
            LoadEnvironmentsName();
            BuildEnvironmentTree();
        }

        /// <summary>
        /// Delete selected environment from DataView (do not delete in db)
        /// </summary>
        private void DeleteSelectedEnvironmentFromView()
        {
            // The tree node is removed directly by key. DeleteSelectedRows(false) then removes the
            // grid's selected rows without the grid's own confirmation prompt.
            UltraTreeNode node = this.utEnvironments.GetNodeByKey(this._selectedEnv.Name);

            if (node != null)
            {
                utEnvironments.Nodes.Remove(node);
            }

            this.ugEnvironments.DeleteSelectedRows(false);
            if (this.utEnvironments.Nodes.Count > 0)
            {
                // Whatever remains, the first root is expanded and selected, which in turn fires
                // the tree's AfterSelect handler.
                this.utEnvironments.Nodes[0].ExpandAll();
                this.utEnvironments.Nodes[0].Selected = true;
            }
        }

        #endregion

        #region Environment List

        
        private void utEnvironments_AfterSelect(object sender, SelectEventArgs e)
        {
            if (e.NewSelections.Count == 0)
            {
                return;
            }

            UltraTreeNode firstSelectedNode = e.NewSelections[0];

            // A click on an application node is treated as a click on its environment.
            if (firstSelectedNode.Level == 1)
            {
                firstSelectedNode = firstSelectedNode.Parent;
            }

            // Assumes grid rows follow the same order as the tree roots, shifted by one visible
            // position. For example, the third root (Index 2) maps to visible index 3.
            UltraGridRow selectedRow = this.ugEnvironments.Rows.GetRowAtVisibleIndex(firstSelectedNode.Index + 1);
            if (selectedRow != null)
            {
                this.ugEnvironments.Selected.Rows.Clear();
                selectedRow.Selected = true;                
                 selectedRow.Activate();
                 // _selectedEnv changes only when a matching grid row was found.
                 _selectedEnv = firstSelectedNode.Tag as EnvironmentInfo;
            }
        }

        private void ugEnvironments_AfterSelectChange(object sender, AfterSelectChangeEventArgs e)
        {          
            // The three action buttons are enabled exactly when the grid has a selected row.
            ubDelete.Enabled = (this.ugEnvironments.Selected.Rows.Count > 0);
            ubCopy.Enabled = (this.ugEnvironments.Selected.Rows.Count > 0);
            btnEdit.Enabled = (this.ugEnvironments.Selected.Rows.Count > 0);

            if (this.ugEnvironments.Selected.Rows.Count == 0)
            {
                return;
            }

            UltraGridRow selectedRow = ugEnvironments.Selected.Rows[0];
            if (selectedRow != null)
            {
                _selectedEnv = selectedRow.ListObject as EnvironmentInfo;
            }

            // The tree node is found by the row's environment name, which is also the root's key.
            UltraTreeNode selectedNode = this.utEnvironments.GetNodeByKey(_selectedEnv.Name);
            if (selectedNode != null)
            {
                selectedNode.Selected = true;
                // Only the first selected node is checked here, so a selected application node is
                // swapped for its parent before its children are read.
                if (this.utEnvironments.SelectedNodes[0].Level == 1)
                {
                    selectedNode = this.utEnvironments.SelectedNodes[0].Parent;
                }

                //Update _selectedEnv with data from tree node 
                this._selectedEnv.Applications.Clear();
                // Rebuilds the environment's Applications from the tree's child node Tags, so the
                // object passed to the edit and copy dialogs lists the applications the tree
                // shows.
                foreach (UltraTreeNode node in selectedNode.Nodes)
                {
                    this._selectedEnv.Applications.Add(node.Tag as ApplicationInfo);
                }
            }
        }  

        private void ubCopy_Click(object sender, EventArgs e)
        {
            CopyEnvironmentData();
        }

        private void CopyEnvironmentData()
        {
            // Copy reads the tree selection rather than the grid, and does nothing if no tree node
            // is selected.
            if (this.utEnvironments.SelectedNodes.Count == 0)
            {
                return;
            }
            this._selectedEnv = this.utEnvironments.SelectedNodes[0].Tag as EnvironmentInfo;

            CopyEnvironment frmCopyEnv = new CopyEnvironment();
            frmCopyEnv.SelectedEnvironment = this._selectedEnv;     //provide information to Copy form
            // The copy dialog receives the whole loaded list along with the source environment.
            frmCopyEnv.Environments = _environments;

            if (DialogResult.OK == frmCopyEnv.ShowDialog())
            {
                MessageBoxEx.ShowInformationMessage(Constants.ENV_COPIED);
                LoadInitializeData();
                if (!string.IsNullOrEmpty(frmCopyEnv.CopiedEnvironmentName))
                {
                    UltraTreeNode node = this.utEnvironments.GetNodeByKey(frmCopyEnv.CopiedEnvironmentName);
                    if (node != null)
                    {
                        node.Expanded = true;
                        node.Selected = true;
                    }
                }
                // Processes pending window messages after the reload and reselection.
                Application.DoEvents();
            }
        }

        #endregion

        #region Environment Action

        private void btnClose_Click(object sender, EventArgs e)
        {
            // DialogResult is set to OK here and again in FormClosed, so the form reports OK even
            // though the designer gives this button Cancel.
            DialogResult = DialogResult.OK;
            this.Close();
        }

        private void btnEdit_Click(object sender, EventArgs e)
        {
            EditEnvironmentData();
        }

    
        private void EditEnvironmentData()
        {
            // Edit does nothing until some selection has set _selectedEnv.
            if (_selectedEnv == null)
            {
                return;
            }

            UpdateEnvironment formEdit = new UpdateEnvironment();
            // Modify mode passes the current environment object itself. The reload afterwards
            // replaces the whole list from ServerBC.
            formEdit.Mode = ActionMode.Modify;
            formEdit.SelectedEnvironment = this._selectedEnv;

            if (DialogResult.OK == formEdit.ShowDialog())
            {
                MessageBoxEx.ShowInformationMessage(Constants.ENV_EDITED);
                LoadInitializeData();
                if (!string.IsNullOrEmpty(formEdit.UpdatedEnvironmentName))
                {
                    UltraTreeNode node = this.utEnvironments.GetNodeByKey(formEdit.UpdatedEnvironmentName);
                    if (node != null)
                    {
                        node.Expanded = true;
                        node.Selected = true;
                    }
                }
            }
        }

        private void ugEnvironments_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
        {
            // Concatenating with an empty string turns a null Description into "" before the
            // cell's tooltip gets the full text.
            string description = string.Concat(e.Row.Cells["Description"].Value, string.Empty);
            e.Row.Cells["Description"].ToolTipText = description;

            //Replace return key with empty string, just show for one line in grid
            description = description.Replace("\n", string.Empty);
            // Only "\n" is removed, so "a\nb" becomes "ab" while any "\r" stays. The shortened
            // text is written back into the cell value.
            e.Row.Cells["Description"].Value = description;
        }

      
        private void utEnvironments_MouseDown(object sender, MouseEventArgs e)
        {
            _selectedNode = this.utEnvironments.GetNodeFromPoint(new Point(e.X, e.Y));
            if (_selectedNode == null)
            {
                return;
            }
            // Only environment roots (level 0) get the context menu; presses on application nodes
            // and on empty space are ignored.
            if (_selectedNode.Level > 0)
            {
                return;
            }
            if (e.Button == MouseButtons.Right)
            {
                _selectedNode.Selected = true;
                this.tmMain.ShowPopup("pmEnvironments");
                // The Add entry is hidden each time the popup is shown; its tool is also set
                // invisible in the designer.
                this.tmMain.Tools["mniAddEnvironment"].SharedProps.Visible = false;
            }
        }

        private void tmMain_ToolClick(object sender, ToolClickEventArgs e)
        {
            string toolKey = e.Tool.Key;
            // The menu keys lead to the same methods as the buttons; any other key is ignored.
            switch (toolKey)
            {
                case "mniAddEnvironment":
                    AddEnvironment();
                    break;

                case "mniUpdate":
                    EditEnvironmentData();
                    break;

                case "mniCopy":
                    CopyEnvironmentData();
                    break;

                case "mniDelete":
                    this.DeleteEnvironmentData();
                    break;

                default:
                    break;
            }
        }

        private void utEnvironments_MouseEnterElement(object sender, UIElementEventArgs e)
        {
            if (e.Element is NodeTextUIElement)
            {
                Rectangle rect = e.Element.Rect;
                // The node is resolved from the top-left corner of the text element under the
                // mouse.
                Point point = new Point(rect.X, e.Element.Rect.Y);
                UltraTreeNode selectedNode = this.utEnvironments.GetNodeFromPoint(point);
                if (selectedNode != null)
                {
                    string version = string.Empty;
                    if (selectedNode.Level == 0)
                    {
                        EnvironmentInfo environmentInfoObj = selectedNode.Tag as EnvironmentInfo;
                        // Each hover over an environment node makes a server call through a fresh
                        // ServerBC, and the returned description is used as the tooltip text.
                        version = new ServerBC().GetEnvironmentDescription(environmentInfoObj.Name);
                    }
                    else if (selectedNode.Level == 1)
                    {
                        //get application version
                        ApplicationInfo applicationInfoObj = selectedNode.Tag as ApplicationInfo;
                        string nodeTextList = selectedNode.Parent.Text;
                        // The parent's text serves as the environment name. The fetched version is
                        // stored on the node's ApplicationInfo before being shown.
                        applicationInfoObj.Version = _serverBC.GetApplicationVersion(nodeTextList, applicationInfoObj.Name);
                        version = applicationInfoObj.Version;
                    }

                    // An empty result hides and detaches the tooltip, just as moving off node text
                    // does.
                    if (version != string.Empty)
                    {
                        UltraToolTipInfo info = new UltraToolTipInfo(version, ToolTipImage.Default, "", DefaultableBoolean.True);
                        this.ttManager.SetUltraToolTip(utEnvironments, info);
                        this.ttManager.ShowToolTip(utEnvironments);
                        UltraToolTipInfo getToolTipInfo = this.ttManager.GetUltraToolTip(utEnvironments);
                    }
                    else
                    {
                        this.ttManager.HideToolTip();
                        this.ttManager.SetUltraToolTip(utEnvironments, null);
                    }
                }
            }
            else
            {
                this.ttManager.HideToolTip();
                this.ttManager.SetUltraToolTip(utEnvironments, null);
            }
        }

        private void EnvironmentManagement_FormClosed(object sender, FormClosedEventArgs e)
        {
            this.DialogResult = DialogResult.OK;
        }

        #endregion

        private void ugEnvironments_AfterRowActivate(object sender, EventArgs e)
        {
            // When nothing is selected, the active row is added to the selection, keeping
            // activation and selection in step.
            if (this.ugEnvironments.Selected.Rows.Count == 0)
            {
                this.ugEnvironments.Selected.Rows.Add(this.ugEnvironments.ActiveRow);
            }
        }     

        private void EnvironmentManagement_KeyUp(object sender, KeyEventArgs e)
        {
            // KeyPreview is enabled in the designer, so F1 reaches this handler even when a child
            // control has focus.
            if (e.KeyCode == Keys.F1)
            {
                //HELPTEST - call help
                string keyCode = e.KeyCode.ToString();
                // The key name passed here is "F1", because this branch runs only for that key.
                HelpFile.GetHelp(this, "18", "", keyCode);
                e.Handled = true;
            }          
        }      
    }
}
