using System;
using System.IO;

namespace DbCapCommon
{
    public class FileHandler
    {
        /// <summary>
        /// Builds the temp folder + title + "\\" + prefix + extn and creates the folder, as
        /// DbArchiveLib.FileHandler does. Returns null only when the folder cannot be created.
        /// </summary>
        public static string GetTempFileName(string strprefix, string extn, string strtitle)
        {
            String strtempfolder = Path.GetTempPath() + strtitle;
            String strtempfile = strtempfolder + "\\" + strprefix + extn;

            try
            {
                if (!Directory.Exists(strtempfolder))
                    System.IO.Directory.CreateDirectory(strtempfolder);

                return strtempfile;
            }
            catch (Exception)
            {
                return null;
            }
        }
    }
}
