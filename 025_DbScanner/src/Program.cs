/*
 * Starts the program in one of two modes. With command-line arguments it signs in and connects
 * without a window, reads the stored batches, exports each validated batch into the silent-mode
 * export folder, sends the exported ones to the server, and exits. Without arguments it sets the
 * translation, loads an optional skin chosen in the current user's registry, and loads UI and
 * message resources. It then lets one running instance at a time go on into
 * CheckInitializeParameters, guarded by a named mutex.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Resources;
using System.Reflection;
using SkinSoft.VisualStyler;
using SkinSoft.VisualStyler.Domain;
using Infragistics.Win.UltraWinToolbars;
using SkinSoft.VisualStyler.Licensing;
using System.Threading;
using System.ComponentModel;
using System.IO;
using ZALBEREN.Globalization;
using Microsoft.Win32;
using System.Configuration;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;

namespace DbScanner
{
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            #region handle command line
            // Any argument at all switches to silent export: this block always returns, so no
            // window, skin or single-instance check runs in that mode; the translation is set as
            // for the window.
            if (args.Length > 0)
            {
                UIFactory.SetLocalization();
                string server = "";
                string office = "";
                string username = "";
                string password = "";
                string batchsdir = "";
                // Each argument is matched by its two-character prefix and the rest is taken as
                // the value, so "-sHOST" gives server "HOST". Unknown arguments are ignored, a
                // repeated prefix keeps the last value, and a missing one stays empty.
                for (int i = 0; i < args.Length; i++)
                {
                    if (args[i].StartsWith("-s"))
                    {
                        server = args[i].Substring(2);
                    }
                    else if (args[i].StartsWith("-o"))
                    {
                        office = args[i].Substring(2);
                    }
                    else if (args[i].StartsWith("-u"))
                    {
                        username = args[i].Substring(2);
                    }
                    else if (args[i].StartsWith("-p"))
                    {
                        password = args[i].Substring(2);
                    }
                    else if (args[i].StartsWith("-b"))
                    {
                        batchsdir = args[i].Substring(2);
                    }
                }
                DbLoginLib.Session tsession = new DbLoginLib.Session();
                // Registry settings are loaded before authentication; a failed sign-in or
                // connection ends the run with no export.
                DbScannerHelper.LoadCurUserRegistrySettings();
                if (!DbScannerHelper.DbLIAuthenticationProcess(server, office, username, password))
                {
                    return;
                }
                // Each server connection is attempted only when its authentication check returns
                // true; a failed connect is logged through AppendErrorText before returning.
                if (DbScannerHelper.CheckDbArchiveAuthentication())
                {
                    if (!DbScannerHelper.ConnectDbArchiveServer())
                    {
                        DbScannerHelper.AppendErrorText("ConnectDbArchiveServer(): connect failed.");
                        return;
                    }
                }
                if (DbScannerHelper.CheckDbCaptureAuthentication())
                {
                    if (!DbScannerHelper.ConnectDbCaptureServer())
                    {
                        DbScannerHelper.AppendErrorText("ConnectDbCaptureServer(): connect failed.");
                        return;
                    }
                }
                // The silent-mode flag and batch folder are set before ReadBatches, SetEventID and
                // the exports are called.
                DbScannerHelper.isSilentMode = true;//silent mode true
                DbScannerHelper.silentModeBatchDir = batchsdir;
                DbScannerHelper.ReadBatches(false, false);//load all batches into list
                DbScannerHelper.SetEventID();
                //check and export
                List<Batch> expBatches = new List<Batch>();
                DirectoryInfo tdi = new DirectoryInfo(DbScannerHelper.SilentModeExportDir);
                // Deletes the export folder and all its contents before any batch of this run is
                // exported into it.
                if (tdi.Exists) tdi.Delete(true);
                foreach (Batch batch in DbScannerHelper.Batches)
                {
                    // Only batches in the Validated state are exported, and only those for which
                    // ExportBatches returns true are passed on to the server step.
                    if (batch.State == DbScanner.Helpers.BatchState.Validated)
                    {
                        if (DbScannerHelper.ExportBatches(batch))
                        {
                            expBatches.Add(batch);
                        }
                    }
                }
                string DestinationDir = DbScannerHelper.SilentModeExportDir;
                // ExportToServer is called only when at least one batch was exported.
                if (expBatches.Count > 0)
                {
                    DbScannerHelper.ExportToServer(expBatches, DestinationDir);
                }
                return;
            }
            #endregion
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            #region set translation
            UIFactory.SetLocalization();
            #endregion
            #region skin styler & office style
            // CreateSubKey opens the key or creates it if absent. GetValue returns null for a
            // missing value, so a freshly created key skips skinning.
            RegistryKey key = Registry.CurrentUser.CreateSubKey(ConfigurationManager.AppSettings["StyleRegistryPath"]);
            String skinpath = (string)key.GetValue(@"StylePath");
            String style = (string)key.GetValue(@"Style");
            
            if (!string.IsNullOrEmpty(skinpath) && !string.IsNullOrEmpty(style))
            {
                // Style files come from a folder named after the style under the skin path. For
                // example, "Skins" and "Blue" give "Skins\Blue\Controls.isl" and
                // "Skins\Blue\Forms.vssf", and each file is applied only if it exists.
                skinpath = Path.Combine(skinpath, style);
                string controlsstyle = Path.Combine(skinpath, "Controls.isl");
                string formstyle = Path.Combine(skinpath, "Forms.vssf");

                if (File.Exists(controlsstyle))
                {
                    Infragistics.Win.AppStyling.StyleManager.Load(controlsstyle);
                }

                if (File.Exists(formstyle))
                {
                    VisualStyler visualStyler1 = new VisualStyler();
                    ComponentResourceManager resources = new ComponentResourceManager();
                    ResourceManager lm = new ResourceManager("DbScanner.Properties.skin", System.Reflection.Assembly.GetExecutingAssembly());
                    VisualStylerLicense license = null;
                    if (lm != null)
                    {
                        license = (lm.GetObject("visualStyler1.License") as VisualStylerLicense);
                    }
                    // Form styling is loaded only when the license object is found in the embedded
                    // skin resource.
                    if (license != null)
                    {
                        visualStyler1.License = license;
                        visualStyler1.TargetControls = TargetControls.All;
                        visualStyler1.LoadVisualStyle(formstyle);
                    }
                }
                try
                {
                ConfigurationManager.AppSettings.Set("ApplicationIcon", Path.Combine(skinpath, "favicon.ico"));
                ConfigurationManager.AppSettings.Set("BranchLogo", Path.Combine(skinpath, "masterlogo.jpg"));
                }
                catch (NotSupportedException)
                {
                    // AppSettings is read-only: the app.config values stand.
                }
            }
            #endregion
            UIFactory.Instance.InitializeResource();
            MessageFactory.Instance.InitializeResource();
            bool fg = false;
            // The mutex is named after the product and requested as owned. fg is true only when
            // this call created it, so a second instance shows the error instead of starting.
            Mutex mtx = new Mutex(true, Application.ProductName, out fg);
            if (fg)
            {
                // Main ends after this call, so the normal session runs inside it while the mutex
                // is held, and the mutex is released only once it returns.
                DbScannerHelper.CheckInitializeParameters(args);
                mtx.ReleaseMutex();
            }
            else
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("ERR_ALREADY_RUNNING", "Software is already running"), "DbArchive Scanning Activation");
            }
        }
    }
}
