using System.Drawing;
using Infragistics.Win.UltraWinToolbars;

/// <summary>
/// What the DbLogin admin console offers a plug-in: a button of its own on the console's
/// toolbar, and the list of servers of the current environment.
/// </summary>
public interface DbLIF
{
    ButtonTool AddButton(string key, string caption, string toolTip, Image image);

    string GetServerListXML();
}
