/*
 * Starts the Windows Forms configuration app after skinning it. ApplyStyling takes a default style
 * folder under Common Program Files and lets a machine-wide registry key, then a per-user one,
 * override the folder and style name. It then loads that style's Forms.vssf through VisualStyler,
 * using a license read from an embedded resource. Finally it stores logo and icon paths from the
 * same folder in AppSettings.
 */
using System;
using System.IO;
using System.Windows.Forms;

using Microsoft.Win32;

using SkinSoft.VisualStyler;
using System.Reflection;
using System.Resources;
using System.Configuration;

namespace DbCapCommsConfig
{
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main()
        {
            // Both calls must run before any control is created, since
            // SetCompatibleTextRenderingDefault throws once a window exists.
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            // Styling runs before Application.Run so the main form opens already skinned.
            ApplyStyling("DbCapCommsConfig.Properties.skin", false);
            Application.Run(new frmServicesManage());
        }

        public static bool ApplyStyling(string resourceName, bool loadFavIcon)
        {
            //
            // Setup the registry folder to allow us to persist
            // some settings.
            //
            RegistryKey key = Registry.CurrentUser.CreateSubKey("Styles");

            //
            // Load up the style path - the registry will override these locations.
            //
            string styleBasePath = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles);
            // This default is kept only when neither registry key supplies StylePath.
            string stylePath = Path.Combine(styleBasePath, @"Fabrikam Shared\Styles");
            string specificStyle = "Current";
            //
            // We don't utilize Registry Redirection
            //
            key = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Fabrikam\Style");
            // The machine key is read first and the user key second, so user values win. GetValue
            // returns the current value when a name is absent.
            if (key != null)
            {
                stylePath = (String)key.GetValue("StylePath", stylePath);
                specificStyle = (String)key.GetValue("Style", specificStyle);
                key.Close();
            }

            key = Registry.CurrentUser.OpenSubKey(@"SOFTWARE\Fabrikam\Style");
            if (key != null)
            {
                stylePath = (String)key.GetValue("StylePath", stylePath);
                specificStyle = (String)key.GetValue("Style", specificStyle);
                key.Close();
            }

            //
            // Always apply the master style.
            //
            if (!String.IsNullOrEmpty(stylePath) && !String.IsNullOrEmpty(specificStyle))
            {
                // For example, folder "S" and style "Current" give "S\Current\Forms.vssf".
                stylePath = Path.Combine(stylePath, specificStyle);
                string controlsStyle = Path.Combine(stylePath, "Controls.isl");
                string formsStyle = Path.Combine(stylePath, "Forms.vssf");
                // Without Forms.vssf no skin is loaded, but the logo and icon paths below are
                // still set.
                if (File.Exists(formsStyle))
                {
                    VisualStyler visualStyler = new VisualStyler();
                    ResourceManager rm = new ResourceManager(resourceName, Assembly.GetExecutingAssembly());
                    if (visualStyler != null && rm != null)
                    {
                        // The style is loaded only if the resource yields a license object.
                        visualStyler.License = (SkinSoft.VisualStyler.Licensing.VisualStylerLicense)rm.GetObject("visualStyler1.License");
                        if (visualStyler.License != null)
                        {
                            // Only forms and message boxes are skinned.
                            visualStyler.TargetControls = (TargetControls.Forms | TargetControls.MessageBox);
                            visualStyler.LoadVisualStyle(formsStyle);
                        }
                    }
                }
                // Set changes the in-memory AppSettings collection; it does not write the config
                // file.
                try
                {
                if (loadFavIcon)
                    ConfigurationManager.AppSettings.Set("ApplicationIcon", Path.Combine(stylePath, "favicon.ico"));
                ConfigurationManager.AppSettings.Set("BranchLogo", Path.Combine(stylePath, "masterlogo.jpg"));
                }
                catch (NotSupportedException)
                {
                    // Mono keeps AppSettings read-only: the app.config values stand.
                }
            }
            return false;
        }
    }
}
