/*
 * Starts the desktop app. It sets up visual styles, records a taskbar group icon under the current
 * user's registry, initializes localization and resources, applies a skin, then runs MainForm. A
 * skin failure only shows a message box, and startup continues.
 */
using System;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using SyriRia;
using Microsoft.Win32;

namespace DbMailAdmin.Forms
{
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            // CreateSubKey opens the key if it already exists, so each launch just overwrites the
            // value.
            RegistryKey Key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@"Software\Classes\Applications\DbMailAdmin.exe\");
            Key.SetValue("TaskbarGroupIcon", @"%Programfiles%\elvira\Version One\DbMailAdmin\DbMailAdmin.exe");
                    
            // SetLocalization runs before both InitializeResource calls.
            UIFactory.SetLocalization();
            UIFactory.Instance.InitializeResource();
            MessageFactory.Instance.InitializeResource();
            //Get the skin and apply to the application.
            try
            {
                string skinEmbeddedResourceName = "DbMailAdmin.Forms.Properties.skin";
                SyriRia.IxtaBex.ApplyStyling(skinEmbeddedResourceName, false);
            }
            catch (Exception)
            {
                MessageBox.Show("An error occur when initialize DbMailAdmin application" + Environment.NewLine + "Please contact administrator");
            }

            Application.Run(new MainForm());
        }
    }
}
