using System;
using System.Windows.Forms;
using System.IO;

namespace SyriRia
{   // App agnostic wrapper for ShowHelp
    /// <summary>
    /// Opens a topic in a .chm file kept in a shared Help folder under the common program files
    /// directory.
    /// </summary>
    public class HelpFile  
    {

        // ctlparent is the control that invokes the dialog
        // topic specifies the individual help page to display
        // helpname specifies the .chm file to use
        // key "F1" or "mniHelp" selects the general help file, "F2" the app helpfile
         
        public static bool GetHelp(Control ctlparent, string topic, string helpname, string key)
        {
            //Setup variable for access to our Target .chm
            string folder = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles);
            string fullpath = Path.Combine(folder, @"ElviRa Shared\Help\");
            string fullfilename = string.Empty;

            // Behavior overrides determined by the calling key, if any

            switch (key)
            {
                // F1 and mniHelp replace the helpname argument. Any other key, including null, keeps
                // helpname as passed.
                case "F1":
                case "mniHelp":  // general help
                    helpname = "elvira";
                    break;
                case "F2": // applications overall help, given by helpname as passed
                    break;
            } // end switch

            // determine the full help file name
            fullfilename = fullpath + helpname + ".chm";

            // Open our Help File, and we want to start at our Topic             
            Help.ShowHelp(ctlparent, fullfilename, HelpNavigator.TopicId, topic);
            // Always returns true, so callers cannot use the result to tell whether the help file
            // opened.
            return true;
        }
    }
}
