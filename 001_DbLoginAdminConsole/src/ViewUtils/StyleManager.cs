using System;
using System.Configuration;
using System.ComponentModel;
using System.IO;
using Infragistics.Win.AppStyling;
using Microsoft.Win32;
using SkinSoft.VisualStyler;
using SkinSoft.VisualStyler.Licensing;
using System.Resources;
using System.Reflection;

namespace DbLogin.AdminConsole.ViewUtils
{
    /// <summary>
    /// This class applies the style configuration
    /// </summary>
    public class StyleManager
    {
        private static string _stylePath = string.Empty;
        private static string _styleName = string.Empty;
        public static string IconFullPath { get; set; }


        /// <summary>
        /// Initilize stle cofniguration
        /// </summary>
        public static void InitilizeStyleConfig()
        {
            string regPath=ConfigurationManager.AppSettings["StyleRegistryPath"];

            //Get Register setting to apply styles
            RegistryKey registryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(regPath,
                RegistryKeyPermissionCheck.ReadWriteSubTree);

            // CreateSubKey creates an empty key when it is absent, so both values can be missing
            // and then read as empty.
            _stylePath = (string)registryKey.GetValue("StylePath", string.Empty);
            _styleName = (string)registryKey.GetValue("Style", string.Empty);

            // The theme folder becomes the base folder joined with the theme name. For example,
            // "C:\Themes" and "Blue" give "C:\Themes\Blue". When both registry values are missing,
            // the path stays empty.
            _stylePath=Path.Combine(_stylePath,_styleName);
        }

        public static void InitializeIconPath()
        {
            string appIcon = ConfigurationManager.AppSettings["ApplicationIcon"];
            // InitilizeStyleConfig must run first; otherwise the icon path is only the bare file
            // name.
            IconFullPath = Path.Combine(_stylePath, appIcon);
        }

        /// <summary>
        /// Apply style to controls, mdichlid and form
        /// </summary>
        /// <param name="resourceNamespace"></param>
        public static void ApplyStyling(string resourceNamespace)
        {
            // An empty theme path skips all styling without error.
            if (!string.IsNullOrEmpty(_stylePath))
            {
                string contorl = Path.Combine(_stylePath, "Controls.isl");
                string form = Path.Combine(_stylePath, "Forms.vssf");
                if (File.Exists(contorl))
                {
                    Infragistics.Win.AppStyling.StyleManager.Load(contorl);
                }
                else
                {
                    throw new Exception("Can not find controls styling path");
                }
                // A missing Forms.vssf is skipped silently, unlike the controls file, which is
                // required.
                if (File.Exists(form))
                {
                    // Instantiate a visualStyler1.
                    SkinSoft.VisualStyler.VisualStyler visualStyler1 = new VisualStyler();
                    ComponentResourceManager resources = new ComponentResourceManager();
                    // Looks for "<resourceNamespace>.skin" in the assembly holding this class, not
                    // the caller's.
                    ResourceManager manager = new ResourceManager(string.Format(@"{0}.skin", resourceNamespace),
                        Assembly.GetExecutingAssembly());

                    VisualStylerLicense license = null;
                    if (manager != null)
                    {
                        license = manager.GetObject(@"visualStyler1.License") as VisualStylerLicense;
                    }

                    // The skin is applied only with a license; without one, styling fails here.
                    if (license != null)
                    {
                        visualStyler1.License = license;

                        // Set the Visual Styler component properties.
                        visualStyler1.HookSystemColors = true;
                        visualStyler1.CustomBackgroundPaint = true;
                        visualStyler1.HookSystemDrawing = true;
                        visualStyler1.HookVisualStyles = true;
                        visualStyler1.SkinCommonDialogs = true;
                        visualStyler1.TargetControls = (SkinSoft.VisualStyler.TargetControls)3;
                        visualStyler1.SkinMode = SkinSoft.VisualStyler.SkinMode.Macro;
                        visualStyler1.UseSystemFonts = true;

                        // Load a visual style.
                        visualStyler1.LoadVisualStyle(form);
                    }
                    else
                    {
                        throw new Exception("Cannot load SkinSoft");
                    }
                }
            }


        }


    }
}
