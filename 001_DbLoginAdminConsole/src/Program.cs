using System;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common.Exceptions;
using DbLogin.AdminConsole.ViewUtils;

namespace DbLogin.AdminConsole
{
    static class Program
    {
        /// <summary>
        /// Styles the application when a style is configured, then runs the main form, which
        /// connects and logs in when shown.
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            UIFactory.SetLocalization();
            try
            {
                StyleManager.InitilizeStyleConfig();
                StyleManager.InitializeIconPath();
                StyleManager.ApplyStyling("DbLogin.AdminConsole");
            }
            catch (Exception ex)
            {
                // No style configured, or it cannot be applied: the console runs unstyled.
                ExceptionHelper.ProcessException(ex, "Presentation");
            }
            Application.Run(new MainForm());
        }
    }
}
