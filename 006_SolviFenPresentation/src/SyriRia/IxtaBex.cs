/*
 * Applies a visual theme at start-up. It picks a style folder and theme name from the registry,
 * loads whichever control and form style files exist there, and records icon and logo paths in the
 * application settings. The result is false in every case.
 */
using System;
using Microsoft.Win32;
using System.Reflection;
using System.Windows.Forms;
using Infragistics.Win.AppStyling;
using System.IO;
using System.Configuration;
using System.Resources;



namespace SyriRia
{
    public class IxtaBex
    {

        public static bool ApplyStyling(string resourceName, bool loadFavIcon)
        {
            RegistryKey Reg = Registry.CurrentUser.CreateSubKey("Styles");
            string FilesFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles);
            string StyleFilesFolder = Path.Combine(FilesFolder, @"Version One Shared\Styles");
            // The defaults are the shared styles folder under Common Program Files and the theme
            // "Current". Machine-wide registry values replace them, then per-user values replace
            // those, and a missing value keeps the earlier one.
            string StyleTheme = "Current";

            //Read From HKEY_LOCAL_MACHINE 
            Reg = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Version One\Style");
            if (Reg != null)
            {
                StyleFilesFolder = (string)Reg.GetValue("StylePath", StyleFilesFolder);
                StyleTheme = (string)Reg.GetValue("Style", StyleTheme);
                Reg.Close();
            }

            //Read From HKEY_CURRENT_USER -- This will overwrite the Styles from HKLM
            Reg = Registry.CurrentUser.OpenSubKey(@"SOFTWARE\Version One\Style");
            if (Reg != null)
            {
                StyleFilesFolder = (string)Reg.GetValue("StylePath", StyleFilesFolder);
                StyleTheme = (string)Reg.GetValue("Style", StyleTheme);
                Reg.Close();
            }

            // An empty folder or theme skips all styling. Example: folder D:\Styles with theme
            // Blue loads D:\Styles\Blue\Controls.isl and D:\Styles\Blue\Forms.vssf when present.
            if (!String.IsNullOrEmpty(StyleFilesFolder) && !String.IsNullOrEmpty(StyleTheme))
            {
                StyleFilesFolder = Path.Combine(StyleFilesFolder, StyleTheme);

                //Construct Style File Names
                string StyleManagerFile = Path.Combine(StyleFilesFolder, @"Controls.isl");
                string VisualStylerFile = Path.Combine(StyleFilesFolder, @"Forms.vssf");

                //Load Style file files if exists
                if (File.Exists(StyleManagerFile))
                {
                    StyleManager.Load(StyleManagerFile);
                }

                //Load Style file files if exists
                if (File.Exists(VisualStylerFile))
                {
                    SkinSoft.VisualStyler.VisualStyler vs = new SkinSoft.VisualStyler.VisualStyler();

                    // The form style is applied only when a license object is found under the
                    // given resource name in this assembly; otherwise the form style file is
                    // ignored.
                    ResourceManager rs = new ResourceManager(resourceName, Assembly.GetExecutingAssembly());

                    if (vs != null && rs != null)
                    {
                        vs.License = (SkinSoft.VisualStyler.Licensing.VisualStylerLicense)rs.GetObject("visualStyler1.License");

                        if (vs.License != null)
                        {
                            vs.TargetControls = SkinSoft.VisualStyler.TargetControls.Bars
                                    | SkinSoft.VisualStyler.TargetControls.ContainerControls;
                            vs.LoadVisualStyle(VisualStylerFile);
                        }
                    }
                }

                try
                {
                // The icon and logo paths are set without checking that the files exist, and only
                // the in-memory settings change.
                if (loadFavIcon)
                {
                    System.Configuration.ConfigurationManager.AppSettings.Set("ApplicationIcon", Path.Combine(StyleFilesFolder, @"favicon.ico"));
                }

                System.Configuration.ConfigurationManager.AppSettings.Set("BranchLogo", Path.Combine(StyleFilesFolder, @"masterlogo.jpg"));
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
