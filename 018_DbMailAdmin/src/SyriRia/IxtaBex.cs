/*
 * Finds the current style folder in the registry and applies the style files found there to the
 * application. The folder starts as a shared Styles folder under Common Program Files with style
 * "Current". A machine-wide Style key can replace either value, and a per-user key of the same
 * name then takes precedence over both. The chosen folder is the base folder joined with the style
 * name, and ApplyStyling returns false on every path, whatever it loaded.
 */
using System;
using Microsoft.Win32;
using System.IO;
using System.Configuration;
using System.Resources;
using System.Reflection;

namespace SyriRia
{
    public class IxtaBex
    {
        public static bool ApplyStyling(string resourceName, bool loadFavIcon)
        {
            // Creates the Styles key under the current user if it is absent; the reference is then
            // replaced by the next lookup.
            RegistryKey BaseKey = Registry.CurrentUser.CreateSubKey("Styles");
            string commonProg = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles);
            string defaultPath = Path.Combine(commonProg, "Contoso Shared\\Styles");
            string style = "Current";

            BaseKey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Contoso\Style");
            if (BaseKey != null)
            {
                // GetValue returns the passed default when the value is missing; a value of a
                // non-string registry type makes the cast throw.
                defaultPath = (string)BaseKey.GetValue("StylePath", defaultPath);
                style = (string)BaseKey.GetValue("Style", style);
                BaseKey.Close();
            }

            BaseKey = Registry.CurrentUser.OpenSubKey(@"SOFTWARE\Contoso\Style");
            if (BaseKey != null)
            {
                defaultPath = (string)BaseKey.GetValue("StylePath", defaultPath);
                style = (string)BaseKey.GetValue("Style", style);
                BaseKey.Close();
            }

            // Only empty registry values can make either string empty, since the defaults are not.
            if (!string.IsNullOrEmpty(defaultPath) && !string.IsNullOrEmpty(style))
            {
                defaultPath = Path.Combine(defaultPath, style);
                String islFileName = Path.Combine(defaultPath, "Controls.isl");
                String formsFileName = Path.Combine(defaultPath, "Forms.vssf");

                if (File.Exists(islFileName))
                {
                    Infragistics.Win.AppStyling.StyleManager.Load(islFileName);
                }

                if (File.Exists(formsFileName))
                {
                    SkinSoft.VisualStyler.VisualStyler vs = new SkinSoft.VisualStyler.VisualStyler();
                    ResourceManager resource = new ResourceManager(resourceName, Assembly.GetExecutingAssembly());

                    // The license comes from the named resource set in the executing assembly;
                    // when that entry resolves to null, the visual style file is not loaded.
                    if (vs != null && resource != null)
                    {
                        vs.License = (SkinSoft.VisualStyler.Licensing.VisualStylerLicense)resource.GetObject("visualStyler1.License");

                        if (vs.License != null)
                        {
                            vs.TargetControls = SkinSoft.VisualStyler.TargetControls.MainForm | SkinSoft.VisualStyler.TargetControls.Dialogs;
                            vs.LoadVisualStyle(formsFileName);
                        }
                    }
                }
                // Neither file path is checked for existence before being stored in the app
                // settings.
                if (loadFavIcon)
                    ConfigurationManager.AppSettings.Set("ApplicationIcon", Path.Combine(defaultPath, "favicon.ico"));

                ConfigurationManager.AppSettings.Set("BranchLogo", Path.Combine(defaultPath, "masterlogo.jpg"));
            }

            return false;

        }
    }
}
