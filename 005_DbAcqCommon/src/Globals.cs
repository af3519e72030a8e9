/*
 * Provides file, folder and logging helpers for the acquisition code. The copy and delete helpers
 * report failures by logging and returning false or nothing rather than throwing, and CopyFolder
 * rolls back a failed copy with PurgeFolder and DeleteFile. LogEventMessage and LogErrorMessage
 * check a registry switch, build a fixed log path with GetTempFileName and append a timestamped
 * line through LogMessage. A per-thread flag in GetTempFileName stops its own error logging from
 * recursing when the temp folder cannot be created.
 */
using System;
using ZALBEREN.Globalization;
using System.IO;

//=================================================================================
//
// Class      : Globals 
// 
// Descriptoin: OCR Prep misc. functions
//
//=================================================================================

namespace DbAcqCommon
{
    public class Globals
    {
        /// <summary>
        /// Text names for the acquisition sources; they are strings and share no values with
        /// Types.AcquisitionType.
        /// </summary>
        public const string ACQUIRE_DBFILEIMPORT = "DbFileImport";
        public const string ACQUIRE_KOFAX = "Kofax";
        public const string ACQUIRE_DBTWAIN = "DbTWAIN";

        /***********************************/
        public static void PurgeFolder(string strfolder)
        {
            // A missing folder is not an error, and nothing is logged.
            if (!Directory.Exists(strfolder))
                return;

            // Only files directly in the folder are deleted, and subfolders are not entered; a
            // file that cannot be deleted is logged and skipped.
            string[] strfiles = System.IO.Directory.GetFiles(strfolder, "*.*");
            foreach (string strfile in strfiles)
                DeleteFile(strfile);

            try
            {
                // This delete is not recursive, so it fails if a file or subfolder remains; that
                // failure is logged, not thrown.
                System.IO.Directory.Delete(strfolder);
            }
            catch (System.Exception ex)
            {
                Globals.LogErrorMessage(ex.ToString());
            }
        }

        /***********************************/
        public static bool DeleteFile(string name) 
        {
            // A file that is already gone counts as deleted, so the result is true unless
            // File.Delete itself throws.
            if (!System.IO.File.Exists(name))
                return true;

            try
            {
                System.IO.File.Delete(name);
                return true;
            }
            catch (System.Exception ex)
            {
                Globals.LogErrorMessage(ex.ToString());
                return false;
            }
        }

        /***********************************/
        public static bool CopyFolder(string dirfrom, string dirto)
        {
            System.Exception exc;
            
            // dirto gets a trailing backslash so a file name can be appended to it directly below;
            // for example, "D:\out" becomes "D:\out\".
            Globals.AppendTrailingDirSeparators(ref dirto);
            // Recorded before CreateDirectory, so the failure path knows whether to remove the
            // whole target folder or only the files this call copied.
            bool existed = System.IO.Directory.Exists(dirto);

            try
            {
                // CreateDirectory also succeeds when the folder already exists.
                System.IO.Directory.CreateDirectory(dirto);
            }
            catch (System.Exception exs)
            {
                exc = exs;
                Globals.LogErrorMessage(exc.ToString());
                return false;
            }

            string[] filenames = null;

            try
            {
                // Only top-level files are listed; if listing fails, dirto is purged and the
                // method returns false.
                filenames = System.IO.Directory.GetFiles(dirfrom, "*.*");
            }
            catch (System.Exception exs)
            {
                exc = exs;
                Globals.LogErrorMessage(exc.ToString());
                PurgeFolder(dirto);
                return false; 
            }

            int itemp;
            string strtemp;
            // Holds the targets copied so far, so a failure into an existing folder removes just
            // these files.
            System.Collections.Generic.List<string> copied = new System.Collections.Generic.List<string>();

            foreach (string filename in filenames)
            {
                // The target keeps only the part after the last separator ('\\' or '/'), so
                // "C:\in\p1.tif" becomes dirto + "p1.tif". Subfolders of dirfrom are not copied.
                itemp = filename.LastIndexOfAny(new char[] { '\\', '/' });
                strtemp = "";
                if (itemp > 0 && itemp <= (filename.Length-1))
                    strtemp = dirto + filename.Substring(itemp + 1);
                else
                    strtemp = dirto + filename;

                try
                {
                    // The two-argument File.Copy does not overwrite, so a file already present in
                    // dirto throws and triggers the rollback below.
                    System.IO.File.Copy(filename, strtemp);
                    copied.Add(strtemp);
                }
                catch (System.Exception exs)
                {
                    exc = exs;
                    Globals.LogErrorMessage(exc.ToString());
                    // Suppose the third of three files fails: with a new folder, the folder and
                    // the first two copies are removed; with an existing folder, only the first
                    // two copies are deleted.
                    if (!existed)
                        PurgeFolder(dirto);
                    else
                        foreach (string copiedfile in copied)
                            DeleteFile(copiedfile);
                    return false;
                }
            }

            return true;
        }

        /*******************************************/
        public static bool DeleteFileOnThresholdBreach(bool enabled, int thres, string filename)
        {
            bool deleted = false;
            FileInfo fileinfo = null;

            // When disabled, no size check is made and the result is false.
            if (!enabled)
                return false;

            try
            {
                fileinfo = new FileInfo(filename);

                // thres is in bytes and the comparison is strict. With thres 2500, a 2499-byte
                // file is deleted and a 2500-byte file is kept.
                if (fileinfo.Length < thres)
                {
                    deleted = true;
                    System.IO.File.Delete(filename);
                }
            }
            catch (System.Exception exs)
            {
                // A missing file or a failed delete is logged and not thrown.
                Globals.LogErrorMessage(exs.ToString());
            }

            return deleted;
        }

        /*******************************************/
        public static void AppendTrailingDirSeparators(ref string strpath)
        {
            // Null and empty paths are left as they are; only a backslash counts as a trailing
            // separator.
            if (!String.IsNullOrEmpty(strpath))
            {
                if (strpath.Substring(strpath.Length - 1, 1) != "\\")
                    strpath = strpath + "\\";
            }
        }

        /*******************************************/
        public static string PaddedFileIndexTo4(int index)
        {
            return PaddedFileIndex(index, 4);
        }

        /*******************************************/
        public static string PaddedFileIndex(int index, int paddedlength)
        {
            // Left-pads with zeros up to paddedlength, and longer numbers are not cut. For
            // example, (7, 4) gives "0007" and (12345, 4) gives "12345".
            string digit = Convert.ToString(index);

            int length = digit.Length;
            for (int i = length; i < paddedlength; i++)
                digit = "0" + digit;

            return digit;
        }

        /// <summary>
        /// Per-thread, so one thread's logging does not suppress another's; it is set only while
        /// GetTempFileName logs its own failure.
        /// </summary>
        [ThreadStatic]
        private static bool inTempFileLog;

        /**********************************/
        public static string GetTempFileName(string strprefix, string extn, string strtitle)
        {
            // The name is fixed, not unique: ("Error", ".log", "DbAcquire") always gives the temp
            // path plus "DbAcquire\Error.log", so every call appends to one file.
            string strdir = System.IO.Path.GetTempPath() + strtitle;
            string strfile = null;

            strfile = strdir + "\\" + strprefix + extn;
            try
            {
                if (!Directory.Exists(strdir))
                    Directory.CreateDirectory(strdir);
                return strfile;
            }
            catch(System.Exception exc)
            {
                // LogErrorMessage calls back into GetTempFileName. If the folder still cannot be
                // created, the flag makes that inner call return null without logging again, so it
                // does not recurse without end.
                if (!inTempFileLog)
                {
                    inTempFileLog = true;
                    try
                    {
                        Globals.LogErrorMessage(exc.ToString());
                    }
                    finally
                    {
                        inTempFileLog = false;
                    }
                }
                return null;
            }
        }

        /****************************/
        public static void LogEventMessage(String message)
        {
            // Event logging runs only when AccessLogEnabled reads nonzero; this call passes 0
            // where LogErrorMessage passes 1.
            int bqaccesslog = RegEdit.GetSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbAcquire\Settings", @"AccessLogEnabled", 0);

            if (bqaccesslog == 0)
                return;

            string filename = GetTempFileName("Event", ".log", "DbAcquire");

            LogMessage(filename, message);
        }

        /****************************/
        public static void LogErrorMessage(String message)
        {
            int bqaccesslog = RegEdit.GetSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbAcquire\Settings", @"ErrorLogEnabled", 1);

            if (bqaccesslog == 0)
                return;

            string filename = GetTempFileName("Error", ".log", "DbAcquire");

            LogMessage(filename, message);
        }

        /****************************/
        private static void LogMessage(String filename, String message)
        {
            DateTime d = DateTime.Now;
            System.Globalization.CultureInfo cInfo = null;

            try
            {
                // A fixed culture keeps the "/" and ":" separators in the custom format below from
                // changing with the user's locale.
                cInfo = System.Globalization.CultureInfo.CreateSpecificCulture("en-GB");
            }
            catch
            {
                cInfo = System.Globalization.CultureInfo.CreateSpecificCulture("");
            }

            // Each line is this stamp, a space, the message and CRLF; hh gives a 12-hour clock
            // hour.
            String s = d.ToString("dd/MM/yyyy hh:mm:ss", cInfo);

            try
            {
                // Write failures, including a null filename from GetTempFileName, are swallowed,
                // so a failed write does not reach the caller.
                System.IO.File.AppendAllText(filename, s + " " + message + "\r\n");
            }
            catch (System.Exception)
            {
            }
        }

    }
}
