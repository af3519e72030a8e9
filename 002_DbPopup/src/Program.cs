/*
 * Shows queued report messages as message boxes and deletes each entry once its box is closed, so
 * each message is shown only once. Messages come from two sections, ReportOK with an information
 * icon and then ReportFail with an error icon. They are read from dbclient.ini when the first
 * argument is INI, and from the current user's registry otherwise. In both paths the marker "^m^"
 * becomes a line break followed by a space.
 */
using System;
using System.Text;
using System.Windows.Forms;
using Microsoft.Win32;
using System.Runtime.InteropServices;

namespace DbPopup
{
    class Program
    {
        /// <summary>
        /// These three wrappers only forward to Win32.Kernel32, so the INI code below can call the
        /// profile functions by their short names.
        /// </summary>
        static bool WritePrivateProfileString(string strSection, string strKeys, string strToWrite, string filePath) { return Win32.Kernel32.WritePrivateProfileString(strSection, strKeys, strToWrite, filePath); }

        static int GetPrivateProfileString(string strSection, string strKeys, string strDefault, StringBuilder strReturnedValue, int size, string filePath) { return Win32.Kernel32.GetPrivateProfileString(strSection, strKeys, strDefault, strReturnedValue, size, filePath); }

        static int GetPrivateProfileInt(string strSection, string strKeys, int strDefault, string filePath) { return Win32.Kernel32.GetPrivateProfileInt(strSection, strKeys, strDefault, filePath); }


        /// <summary>
        /// Add INI-file-based option.
        /// </summary>
        static void Main(string[] args)
        {
            bool useIni = false;

            if (args != null && args.Length > 0)
            {
                string setting = args[0];

                // The argument must be exactly three characters and equal INI ignoring case: "ini"
                // picks the INI path, while "INIX" or "IN" fall through to the registry path.
                if (!String.IsNullOrEmpty(setting) && setting.Length == 3 && setting.Substring(0, 3).ToUpper() == "INI")
                {
                    useIni = true;
                }
            }

            if (useIni)
            {
                IniFileOperation();
            }
            else
            {
                // Use the original registry-based operation.
                RegistryOperation();
            }
        }

        private static void IniFileOperation()
        {
            StringBuilder strValueNameReturned = new StringBuilder(20);
            StringBuilder strReturnValue = new StringBuilder(512);

            int retLen = 0;
            int retLen1 = 0;

            string strMsg = string.Empty;
            string stringItemNo = string.Empty;

            string section = "ReportOK";
            MessageBoxIcon icon = MessageBoxIcon.Information;

            // Pass 0 drains ReportOK with the information icon, and pass 1 switches to ReportFail
            // with the error icon, so all OK messages appear before any failure message.
            for (int sectionInd = 0; sectionInd <= 1; sectionInd++)
            {
                if (sectionInd == 1)
                {
                    icon = MessageBoxIcon.Error;
                    section = "ReportFail";
                }

                do
                {
                    // Get the first value name (name for the message text in the section )
                    retLen1 = GetPrivateProfileString(section, null, "", strValueNameReturned,
                                                        strValueNameReturned.Capacity, "dbclient.ini");
                    if (retLen1 > 0)
                    {
                        // Takes the first 11 characters of the returned names as the key, so it
                        // relies on key names being exactly that long.
                        stringItemNo = strValueNameReturned.ToString().Substring(0, 11);
                        retLen = GetPrivateProfileString(section, stringItemNo, "", strReturnValue, strReturnValue.Capacity, "dbclient.ini");
                        if (retLen > 0)
                        {
                            strMsg = strReturnValue.ToString().Substring(0, retLen);
                            strMsg = strMsg.Replace("^m^", Environment.NewLine + " ");
                            MessageBox.Show(strMsg, "DbPopup", MessageBoxButtons.OK, icon);
                        }
                        // Writing a null value removes the key, which makes the next pass of the
                        // loop see the following key; the key is removed even when its value was
                        // empty.
                        WritePrivateProfileString(section, stringItemNo, null, "dbclient.ini");
                    }
                }
                while (retLen1 != 0);
            }
        }

        private static void RegistryOperation()
        {
            ProcessReportSettings("ReportOK", MessageBoxIcon.Information);
            ProcessReportSettings("ReportFail", MessageBoxIcon.Error);
        }

        private static void ProcessReportSettings(string section, MessageBoxIcon msgboxIcon)
        {
            // CreateSubKey opens the dbclient key, creating it if absent, so keySoftware is not
            // null here.
            RegistryKey keySoftware
                = Registry.CurrentUser.CreateSubKey(@"SOFTWARE\VB and VBA Program Settings\dbclient\");

            // The subkey is opened writable because DeleteValue below needs write access, and a
            // missing section yields null and shows nothing.
            RegistryKey keyRptSettings = keySoftware.OpenSubKey(section, true);

            if (keyRptSettings != null)
            {
                string[] valueNames = keyRptSettings.GetValueNames();

                string strMsg = String.Empty;

                if (valueNames != null && valueNames.Length > 0)
                {
                    foreach (string valueName in valueNames)
                    {
                        strMsg = (string)keyRptSettings.GetValue(valueName);

                        strMsg = strMsg.Replace("^m^", Environment.NewLine + " ");

                        MessageBox.Show(strMsg, "DbPopup", MessageBoxButtons.OK, msgboxIcon);

                        // Deleting each value right after its box is closed keeps a message from
                        // being shown again on a later run.
                        keyRptSettings.DeleteValue(valueName);
                    }
                }
            }
        }
    }
}
