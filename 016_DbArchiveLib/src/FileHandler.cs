/*
 * Helpers for temporary working files: building a file path inside a named folder under the system
 * temp path, deleting files while treating absent files as deleted, and emptying folders while
 * ignoring errors.
 */
using System;
using ZALBEREN.Globalization;
using System.IO;

namespace DbArchiveLib
{
    public class FileHandler
    {
        /// <summary>
        /// Only the folder is created; the file itself is not. For example, ("lookup", ".tag",
        /// "DbDeposit") gives the temp path followed by DbDeposit\lookup.tag. Returns null if the
        /// folder cannot be created.
        /// </summary>
        public static string GetTempFileName(string strprefix, string extn, string strtitle)
        {
            String strtempfolder = Path.GetTempPath() + strtitle;
            String strtempfile = null;

            strtempfile = strtempfolder + "\\" + strprefix + extn;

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

        /// <summary>
        /// Returns true when the file was absent or has been deleted, and false when the delete
        /// throws.
        /// </summary>
        public static bool DeleteFile(String name)
        {
            if (!File.Exists(name)) return true;
            try
            {
                File.Delete(name);
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Empties and removes each immediate subfolder. Files that sit directly in the folder are
        /// kept, and listing errors are ignored.
        /// </summary>
        public static void PurgeFolders(String folder)
        {
            try
            {
                string[] dirlist = Directory.GetDirectories(folder);
                foreach (string s in dirlist)
                {
                    PurgeFolder(s);
                }
            }
            catch
            {

            }
        }

        public static void PurgeFolder(String strfolder)
        {
            if (!Directory.Exists(strfolder)) return;

            string[] names = Directory.GetFiles(strfolder, "*.*");

            foreach (string name in names)
            {
                FileHandler.DeleteFile(name);
            }

            try
            {
                // This non-recursive delete fails when subfolders remain, and that failure is
                // ignored.
                Directory.Delete(strfolder);
            }
            catch
            {

            }

        }
    
    
    }
}
