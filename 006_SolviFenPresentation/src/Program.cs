/*
 * Starts the application on an STA thread. It sets localization, configures visual styles and text
 * rendering, and applies a skin resource. It then initializes UI and message resources and hands
 * the command-line arguments to SolviFenViewHelper.Main.
 */
using System;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using SyriRia;
using SolviFen.Presentation.Helpers;

namespace SolviFen.Presentation
{
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            UIFactory.SetLocalization();
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            IxtaBex.ApplyStyling("SolviFen.Presentation.Properties.skin", true);
            UIFactory.Instance.InitializeResource();
            MessageFactory.Instance.InitializeResource();

            // All setup above must finish first, because this call receives control of the rest of
            // the run.
            SolviFenViewHelper.Main(args);
        }
    }
}
