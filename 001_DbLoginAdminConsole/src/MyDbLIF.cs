using System.Drawing;
using Infragistics.Win.UltraWinToolbars;

namespace DbLogin.AdminConsole
{
    /// <summary>
    /// The console's side of the plug-in contract: plug-ins put their buttons on the command
    /// toolbar and read the server list of the current environment.
    /// </summary>
    public class MyDbLIF : DbLIF
    {
        public UltraToolbar tb;
        public UltraToolbar menu;
        public string serverListXML;

        public ButtonTool AddButton(string key, string caption, string toolTip, Image image)
        {
            ButtonTool button = new ButtonTool(key);
            button.SharedProps.Caption = caption;
            button.SharedProps.ToolTipText = toolTip;
            button.SharedProps.AppearancesSmall.Appearance.Image = image;
            button.SharedProps.AppearancesLarge.Appearance.Image = image;
            tb.ToolbarsManager.Tools.Add(button);
            tb.Tools.AddTool(key);
            return button;
        }

        public string GetServerListXML()
        {
            return serverListXML;
        }
    }
}
