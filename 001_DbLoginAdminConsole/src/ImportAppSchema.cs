/*
 * Imports one or more schema files into the server's pool and keeps a grid of the pooled schemas
 * in step. OnLoad and every successful import fetch the pool list from ServerBC into _schemas,
 * which feeds the grid and is also the reference for duplicate checks. The file box holds paths
 * joined by semicolons. The import button splits them and passes each to ImportFile, which reads
 * the file's application name, version and content, rejects unreadable or already pooled files
 * with a message, and otherwise sends the content to the server.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using DbLogin.BusinessEntities;
using DbLogin.BusinessLogic;
using DbLogin.CommonUtils;
using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common.Exceptions;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;

namespace DbLogin.AdminConsole
{
    /// <summary>
    /// Imports application schema files (Name_Version.xsd) into the server's schema pool, from
    /// which versions are then added to environments.
    /// </summary>
    public partial class ImportAppSchema : FormBase
    {
        private Constants Constants = new Constants();
        private ServerBC _serverBC = new ServerBC();
        /// <summary>
        /// Pool list shown in the grid. ImportFile also appends each newly imported schema, so a
        /// later file in the same batch with the same name and version is refused.
        /// </summary>
        private List<ApplicationInfo> _schemas = new List<ApplicationInfo>();

        public ImportAppSchema()
        {
            InitializeComponent();
        }

        protected override void OnLoad(EventArgs e)
        {
            try
            {
                // If loading fails, _schemas keeps its initial empty list, so the grid stays empty
                // and no duplicates are caught until a later reload succeeds.
                LoadSchemas();
            }
            catch (Exception ex)
            {
                ExceptionHelper.ProcessException(ex, "Presentation");
                MessageBoxEx.ShowErrorMessage(Constants.DATALOADING_ERROR);
            }
            UIFactory.Instance.AddForm(this);
            base.OnLoad(e);
        }

        private void LoadSchemas()
        {
            _schemas = _serverBC.DbCSGetSchemaList();
            gvSchemas.DataSource = _schemas;
            gvSchemas.DataBind();
        }

        /// <summary>
        /// Imports one schema file. Returns false, with the reason shown, when the file is missing,
        /// cannot be read as a schema, names no application or is already in the pool.
        /// </summary>
        private bool ImportFile(string filePath)
        {
            if (!File.Exists(filePath))
            {
                MessageBoxEx.ShowErrorMessage(Constants.FILE_NOT_FOUND + Environment.NewLine + filePath);
                return false;
            }
            ApplicationInfo appInfo;
            string schemaContent;
            try
            {
                appInfo = _serverBC.ReadApplicationElement(filePath, out schemaContent);
            }
            catch (Exception ex)
            {
                // The name has no version part, or the file is no XML schema.
                ExceptionHelper.ProcessException(ex, "Presentation");
                MessageBoxEx.ShowErrorMessage(Constants.SCHEMA_FILE_INVALID + Environment.NewLine + filePath);
                return false;
            }
            if (string.IsNullOrEmpty(appInfo.Name) || string.IsNullOrEmpty(appInfo.Version))
            {
                MessageBoxEx.ShowErrorMessage(Constants.SCHEMA_FORMAT_INVALID + Environment.NewLine + filePath);
                return false;
            }
            // Name is compared ignoring case, and version ignoring case and outer spaces, so a
            // pooled Billing 1.0 also blocks billing " 1.0 ".
            if (_schemas.Exists(s => s.Name.ToLower() == appInfo.Name.ToLower() && s.Version.Trim().ToLower() == appInfo.Version.Trim().ToLower()))
            {
                MessageBoxEx.ShowErrorMessage(string.Format(Constants.ITEM_PARAM0_ALREADY_IMPORTED, appInfo.Name + " " + appInfo.Version));
                return false;
            }
            _serverBC.ImportApplicationSchema(appInfo.Name, appInfo.Version, schemaContent);
            _schemas.Add(appInfo);
            return true;
        }

        private void btnBrowse_Click(object sender, EventArgs e)
        {
            if (dlgOpen.ShowDialog(this) == DialogResult.OK)
            {
                // Several selected files become one semicolon-separated string, which
                // btnImport_Click splits again.
                txtFile.Text = string.Join(";", dlgOpen.FileNames);
            }
        }

        private void btnImport_Click(object sender, EventArgs e)
        {
            error.Clear();
            if (txtFile.Text.Trim() == string.Empty)
            {
                error.SetError(txtFile, Constants.FIELD_REQUIRED);
                return;
            }
            bool imported = false;
            try
            {
                foreach (string file in txtFile.Text.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    // The compound OR still calls ImportFile for every path, so a rejected file
                    // does not stop the rest; imported becomes true once any file succeeds.
                    imported |= ImportFile(file.Trim());
                }
            }
            catch (Exception ex)
            {
                // An exception ends the loop, but files imported before it still set imported, so
                // the list is still reloaded below.
                ExceptionHelper.ProcessException(ex, "Presentation");
                MessageBoxEx.ShowErrorMessage(Constants.IMPORTDATA_ERROR);
            }
            if (imported)
            {
                MessageBoxEx.ShowInformationMessage(Constants.APP_IMPORT_TOPOOL);
                txtFile.Text = string.Empty;
                // Reloading replaces _schemas with the server's list, which drops the entries
                // ImportFile appended.
                LoadSchemas();
            }
        }

        private void gvSchemas_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            // Only the name and version of a pooled schema are shown.
            foreach (UltraGridColumn column in e.Layout.Bands[0].Columns)
            {
                column.Hidden = column.Key != "Name" && column.Key != "Version";
            }
        }

        private void ImportAppSchema_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.F1)
            {
                // F1 opens help topic "18" for this form.
                SyriRia.HelpFile.GetHelp(this, "18", "", e.KeyCode.ToString());
                e.Handled = true;
            }
        }
    }
}
