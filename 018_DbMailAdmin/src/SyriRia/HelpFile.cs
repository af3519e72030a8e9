using System;
using System.Windows.Forms;
using System.IO;

namespace SyriRia
{
    public class HelpFile
    {
        /// <summary>
        /// For "F1" and "mniHelp" the key replaces helpname with one shared file; "F2" and any other
        /// key keep the given name. The topic is passed as a topic ID. Always returns true.
        /// </summary>
        public static bool GetHelp(Control ctlparent, string topic, string helpname, string key)
        {
            string commonProg = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles);
            string path = Path.Combine(commonProg, "Contoso Shared\\Help\\");
            string strFilePath = string.Empty;

            switch (key)
            {
                case "F1":
                case "mniHelp":
                    helpname = "elvira";
                    break;
                case "F2":
                    break;
            }

            // The path already ends with a backslash, so helpname "x" gives "...\Help\x.chm".
            strFilePath = path + helpname + ".chm";

            Help.ShowHelp(ctlparent, strFilePath, HelpNavigator.TopicId, topic);
            return true;
        }
    }
}
