/*
 * Lets the user pick an environment and add application schemas to it. On load the environment
 * combo is filled and a selection made, then the grid is bound to the schema list minus the name
 * and version pairs that environment already has; changing the environment rebinds the grid. On OK
 * the rows whose IsDirty flag is set are taken as the choice, checked for one version per name,
 * split into names new to the environment and names it already has, and each is registered through
 * DbLoginIf.SetApplicationSchema, with a Yes/No prompt before replacing existing ones.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;
using DbLogin.BusinessEntities;
using DbLogin.CommonUtils;
using DbLogin.BusinessLogic;
using SyriRia;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using DbLogin.BusinessEntities;
using System.Data;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using ZALBEREN.Infrastructure.Common.Exceptions;
using ZALBEREN.Globalization;


namespace DbLogin.AdminConsole
{
    public partial class AddApplicationFromSchema : FormBase
    {
        #region Properties
        /// <summary>
        /// Supplies the message texts used below; the field name hides the type name inside this
        /// class.
        /// </summary>
        private Constants Constants = new Constants();
        /// <summary>
        /// Set by the caller before showing the form to preselect that environment by name; when
        /// null the first environment in the list is chosen instead.
        /// </summary>
        public EnvironmentInfo SelectedEnvironment { get; set; }
        /// <summary>
        /// Filled with every checked application once OK passes validation, before anything is
        /// saved, so it is set even when replacement is declined or the save fails.
        /// </summary>
        public ApplicationInfoList SelectedAppList { get; set; }
        #endregion

        #region Public Method
        public AddApplicationFromSchema ()
        {
            InitializeComponent();
        }
        #endregion

        #region Event Handlers
        protected override void OnLoad(EventArgs e)
        {
            // The combo must be filled and a selection made first, because the grid filter below
            // reads the selected environment.
            LoadSourceEnvironment();
            LoadExistingApplicationSchema();
            UIFactory.Instance.AddForm(this);
            base.OnLoad(e);
        }
        #endregion

        #region Private Method
        private void LoadExistingApplicationSchema()
        {
            if (this.uceEnvironments.SelectedItem == null) return;
            // ListObject is the bound EnvironmentInfo; if the cast yields null, the unfiltered
            // schema list is bound instead.
            var selectedEnv = this.uceEnvironments.SelectedItem.ListObject as EnvironmentInfo;
            new ServerBC().RefreshApplicationVersion(selectedEnv);
            var schemaList = new ServerBC().DbCSGetSchemaList();
            if (selectedEnv == null)
            {
                gvApplicationSchema.DataSource = schemaList;
                gvApplicationSchema.DataBind();
                return;
            }
            List<ApplicationInfo> filteredSchemaList = new List<ApplicationInfo>();
            foreach (var appInfo in schemaList)
            {
                var appList = selectedEnv.Applications;

                // A schema is hidden only when both name and version match, ignoring case and
                // trimming the version: with "Billing"/"2.0 " in the environment, "billing"/"2.0"
                // is dropped but "billing"/"2.1" stays listed.
                if (!appList.Exists(app => app.Name.ToLower() == appInfo.Name.ToLower() && app.Version.ToLower().Trim() == appInfo.Version.ToLower().Trim()))
                {
                    filteredSchemaList.Add(appInfo);
                }               
            }
            gvApplicationSchema.DataSource = filteredSchemaList;
            gvApplicationSchema.DataBind();
        }

        private void LoadSourceEnvironment()
        {
            var envList = new ServerBC().GetEnvironmentInfoList();
            this.uceEnvironments.DataSource = envList;
            // Both members are Name, so the DisplayText read on OK is the environment name passed
            // to GetEnvironment.
            this.uceEnvironments.ValueMember = "Name";
            this.uceEnvironments.DisplayMember = "Name";
            
            if (SelectedEnvironment == null)
            {
                if (this.uceEnvironments.Items.Count > 0)
                    this.uceEnvironments.SelectedIndex = 0;
            }
            else
                CommonViewHelper.SetComboSelectedByText(this.uceEnvironments, SelectedEnvironment.Name);
            
            
        }

        private bool ValidateInput()
        {
            bool result = true;
            error.Clear();

            // A selection whose display text is empty counts as no selection.
            if (this.uceEnvironments.SelectedItem == null || this.uceEnvironments.SelectedItem.DisplayText == string.Empty)
            {
                error.SetError(this.uceEnvironments, Constants.FIELD_REQUIRED);
                result = false;
            }

            return result;
        }
        #endregion

        #region Private Method
        private void btnOK_Click(object sender, EventArgs e)
        {
            bool bAdded = false;
            try
            {
                if (!ValidateInput())
                    return;
                if (CheckDuplicateSelected())
                    return;
                String ApplicationName=string.Empty;

                // The environment is reloaded by name, so the duplicate check below uses the
                // server's current application list rather than the combo's bound object.
                string envName = this.uceEnvironments.SelectedItem.DisplayText;
                EnvironmentInfo envInfo = new ServerBC().GetEnvironment(envName);
                ApplicationInfoList appInfos = new ApplicationInfoList();
                // Rows count as chosen when their IsDirty cell is set; that column is the only
                // visible flag, shown first with a blank header, so highlighted rows alone do not
                // count.
                foreach (UltraGridRow gParent in this.gvApplicationSchema.Rows)
                {
                    ApplicationInfo appInfo = gParent.ListObject as ApplicationInfo;
                    if (appInfo.IsDirty)
                    {
                        appInfos.Add(appInfo);                    
                    }                                  
                }

                if (appInfos.Count == 0)
                {
                    MessageBoxEx.ShowInformationMessage(Constants.NO_ITEM_SELECTED);
                    return;
                }
                SelectedAppList = appInfos;
                DialogResult result = DialogResult.None;
                ApplicationInfoList filteredAppInfos = new ApplicationInfoList();
                ApplicationInfoList existedAppInfos = new ApplicationInfoList();
                foreach (ApplicationInfo appInfo in appInfos)
                {
                    var appList = envInfo.Applications;

                    // Matching here is by name only, ignoring case, unlike the grid filter:
                    // choosing "Billing" 2.1 when the environment holds "Billing" 2.0 puts it in
                    // the replace group.
                    if (appList.Exists(app => app.Name.ToLower() == appInfo.Name.ToLower()))
                    {
                        existedAppInfos.Add(appInfo);
                    }
                    else
                    {
                        filteredAppInfos.Add(appInfo);
                    }
                }
                if (existedAppInfos.Count > 0)
                {
                    // When no chosen name exists yet, result stays None and the replace block is
                    // skipped.
                    result = MessageBoxEx.ShowYesNoConfirmation(MessageFactory.GetString("REPLACE_VERSION_QUESTION"));
                }
                // Answering No skips only the existing names; the new names below are still
                // registered and the dialog still closes with OK.
                if (result == DialogResult.Yes)
                {
                    bAdded = true;
                    foreach (ApplicationInfo appInfo in existedAppInfos)
                    {
                        // The name stored for the environment is resolved from the schema name and
                        // version rather than taken from the row as is.
                        ApplicationName = new ServerBC().GetApplicationNameFromSchema(appInfo.Name, appInfo.Version);
                        DbLoginIf.SetApplicationSchema(envName, ApplicationName, appInfo.Version);
                  
                    }

                }
                foreach (ApplicationInfo appInfo in filteredAppInfos)
                {
                    ApplicationName = new ServerBC().GetApplicationNameFromSchema(appInfo.Name, appInfo.Version); 
                    DbLoginIf.SetApplicationSchema(envName, ApplicationName, appInfo.Version);
                    bAdded = true;
                }
                if(bAdded)
                    MessageBoxEx.ShowInformationMessage(Constants.APP_ADDED_TO_ENV);
                // OK is returned even when nothing was added, for example when every choice needed
                // replacing and the user declined.
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
            catch (Exception ex)
            {
                // Registrations done before the failure stay in place; the form remains open so
                // the user can retry.
                ExceptionHelper.ProcessException(ex, "Presentation");
                MessageBoxEx.ShowErrorMessage(Constants.SAVEDATA_ERROR);
                
            }
        }

        private bool CheckDuplicateSelected()
        {
            bool result = false;
            // Counts checked rows per name; keys are compared exactly, so names differing only in
            // case are counted apart.
            Dictionary<string, int> appSelected = new Dictionary<string, int>();
            foreach (UltraGridRow gRow in this.gvApplicationSchema.Rows)
            {
                ApplicationInfo appInfo = gRow.ListObject as ApplicationInfo;
                if (appInfo.IsDirty)
                {
                    if (!appSelected.ContainsKey(appInfo.Name))
                    {
                        appSelected[appInfo.Name] = 1;
                    }
                    else
                    {
                        appSelected[appInfo.Name]++;
                    }
                }
            }
            // With one distinct name the message can name it and the environment, e.g. "Billing"
            // checked at 2.0 and 2.1; with "Billing" twice plus "Crm" once the count is 2 and the
            // generic message is shown.
            if (appSelected.Count == 1)
            {
                string appName = string.Empty;
                foreach (string key in appSelected.Keys)
                {
                    appName = key;
                    if (!string.IsNullOrEmpty(appName))
                    {
                        if (appSelected[key] > 1)
                        {
                            MessageBoxEx.ShowErrorMessage(string.Format(Constants.SELECT_ONE_VERSION_P0_P1, appName, uceEnvironments.SelectedItem.DisplayText));
                            result = true;
                            break;
                        }
                    }
                }
            }
            else
            {
                foreach (string key in appSelected.Keys)
                {
                    if (appSelected[key] > 1)
                    {
                        MessageBoxEx.ShowErrorMessage(Constants.SELECT_ONE_VERSION);
                        result = true;
                        break;
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Uses the grid's highlighted rows rather than the IsDirty flag; returns an empty list
        /// when none are highlighted.
        /// </summary>
        private List<ApplicationInfo> GetSelectedApplicaitons()
        {
            List<ApplicationInfo> applist = new List<ApplicationInfo>();
            if (gvApplicationSchema.Selected.Rows.Count > 0)
            {
                ApplicationInfo appInfo;
                foreach (UltraGridRow gParent in this.gvApplicationSchema.Selected.Rows)
                {
                    appInfo = gParent.ListObject as ApplicationInfo;
                    applist.Add(appInfo);                   
                }                
            }
            return applist;
        }
        private void btnCancel_Click(object sender, EventArgs e)
        {
            // The designer gives this button DialogResult.Cancel, so a modal caller sees Cancel.
            Close();
        }

        private void uceEnvironments_SelectionChanged(object sender, EventArgs e)
        {
            LoadExistingApplicationSchema();

        }
        #endregion

        private void AddApplicationFromSchema_KeyUp(object sender, KeyEventArgs e)
        {
            // The designer sets KeyPreview, so F1 reaches the form even while a child control has
            // focus; the screen text passed on is the key name "F1".
            if (e.KeyCode == Keys.F1)
            {
                string currentScreen = e.KeyCode.ToString();
                HelpFile.GetHelp(this, "18", "", currentScreen);
                e.Handled = true;
            }
        }
    }
}
