using System;
using System.Text;
using System.Runtime.InteropServices;
using System.Reflection;
using SolviFen.Presentation.Helpers;
using SolviFen.BusinessEntities;
using ZALBEREN.Globalization;


namespace SolviFen.Presentation.Helpers
{
    /// <summary>
    /// Reads the licence file beside the executable through winkey.dll. It sets the demonstration
    /// flag, company name, licence number and the fax and archive features.
    /// </summary>
    public static class LicenseHelper
    {
        #region Licence constant

        public const string LICENSE_NAME = "solvifen.key"; //Library file name
        public const string COMPANY_NAME = "Company Name";    // License company name
        public const string LICENSE_NUMBER = "License number"; // License number
        public const string FAX_ENABLED = "Fax Enabled";
        public const string ARCHIVE_ENABLED = "Archive Enabled";
      
        public const string TRUE_VALUE = "TRUE";
        public const string FALSE_VALUE = "FALSE";
        public const string YES_VALUE = "YES";
        public const string NO_VALUE = "NO";

        private const string _dllWinkey = "winkey.dll";

        /// <summary>
        /// Results returned by CheckActivation.
        /// </summary>
        public const int DBK_LICENSED = 0;    // License type is full
        public const int DBK_UNLICENSED = 1;  // License type is demonstration
        public const int DBK_INVALID_LICENSE = 2;  // Invalid license file
        public const int DBK_INVALID_CHECKSUM = 3;  // Corrupted license file
        public const int DBK_MAX_KEYS = 16;    // Number of license record
        public const int DBK_MAX_KEY_LENGTH = 21;    // Maximum key length
        public const int DBK_MAX_VALUE_LENGTH = 101;   // Maximum value length
       
        #endregion

        #region Encapsulate assembly functions

        [DllImport(_dllWinkey)]
        public static extern int CreateLicense(string licenseNo);  // Create license
        public static int OpenLicense(string name) { return WinKey.LicenseFile.OpenLicense(name); } // Open license
        public static int CloseLicense(int handle, string name) { return WinKey.LicenseFile.CloseLicense(handle, name); } // Close license
        public static int CheckActivation(int handle) { return WinKey.LicenseFile.CheckActivation(handle); } // Check the license file is valid
        public static int ReadLicenseKey(int handle, string name, StringBuilder buffer, int bufferLen) { return WinKey.LicenseFile.ReadLicenseKey(handle, name, buffer, bufferLen); } // Read license record
        [DllImport(_dllWinkey)]
        public static extern int WriteLicenseKey(int handle, string keyName, string keyValue); //Write license record
        [DllImport(_dllWinkey)]
        public static extern int ComputeChecksum(int handle, StringBuilder buffer, string bufferLen); //Determine the checksum
        [DllImport(_dllWinkey)]
        public static extern int SetActivationKey(int handle, string keyValue); //Setup the key
        [DllImport(_dllWinkey)]
        public static extern int GetNthKey(int handle, int n, StringBuilder buffer, int bufferLen); //Get nth Key.
        [DllImport(_dllWinkey)]
        public static extern int GetNthValue(int handle, int n, StringBuilder buffer, int bufferLen); //Get license vale at the nthValue
        [DllImport(_dllWinkey)]
        public static extern int ValidHex(string s);//Determine if the string is a valid hex or not
        [DllImport(_dllWinkey)]
        public static extern int NumKeys(int handle);//determine the number of keys in the license file
        [DllImport(_dllWinkey)]
        public static extern int DecryptBuffer(string src, string dest, int length, int seed);
        [DllImport(_dllWinkey)]
        public static extern int EncryptBuffer(string src, int dest, int length, int seed);
        [DllImport(_dllWinkey)]
        public static extern int EncryptFile(string srcFile, string destFile, int seed);
        [DllImport(_dllWinkey)]
        public static extern int DecryptFile(string srcFile, string destFile, int seed); //Decrypt file



        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets a value indicating whether [demonstration mode]. The current mode of the license.
        /// </summary>
        /// <value>
        /// 	<c>true</c> if [demonstration mode]; otherwise, <c>false</c>.
        /// </value>
        public static bool DemonstrationMode { get; set; }

        /// <summary>
        /// Gets or sets the name of the company.
        /// </summary>
        /// <value>The name of the company.</value>
        public static string CompanyName { get; set; }

        /// <summary>
        /// Gets or sets the licence number.
        /// </summary>
        /// <value>The licence number.</value>
        public static string LicenceNumber { get; set; }
        #endregion

        #region License Validation
        /// <summary>
        /// License Validation
        /// </summary>
        /// <returns></returns>
        public static bool LicenseValidation()
        {
            string appPath = Assembly.GetExecutingAssembly().Location;
            // The folder is found by removing "SolviFen.exe" from the path, case-sensitively. Under
            // any other file name the key name is appended to the full executable path.
            appPath = appPath.Replace("SolviFen.exe", "");
            string licenseFile = appPath + LICENSE_NAME;

            int licenseType = -1;
            int handle = OpenLicense(licenseFile);
            // Zero means the file could not be opened. The user is told, the run continues in
            // demonstration mode and the key reads below are skipped, so the method still returns
            // true.
            if (handle == 0)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("License_FileNotFound"));
                licenseType = DBK_UNLICENSED;
            }
            else
            {
                licenseType = CheckActivation(handle);
            }

            // Any result other than these four codes leaves DemonstrationMode unchanged and goes
            // on to the key reads.
            switch (licenseType)
            {
                case DBK_UNLICENSED:
                    DemonstrationMode = true;
                    break;
                case DBK_LICENSED:
                    DemonstrationMode = false;
                    break;
                case DBK_INVALID_LICENSE:
                    MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("License_FileIsCorrupt"));
                    // Every early return closes the handle first.
                    CloseLicense(handle, "");
                    return false;
                case DBK_INVALID_CHECKSUM:
                    MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("License_FileIsCorrupt"));
                    CloseLicense(handle, "");
                    return false;
            }


            if (handle != 0)
            {
                // One 100-character buffer is reused for every key. Each read result must be above
                // zero before its text is used.
                StringBuilder stringBiulder = new StringBuilder(100);
                //Company name

                int returnlicense = ReadLicenseKey(handle, COMPANY_NAME, stringBiulder, 100);
                // Company name and licence number are both required; a failed read of either fails
                // validation.
                if (returnlicense <= 0)
                {
                    MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("License_MissingSetupCompanyName"));
                    CloseLicense(handle, "");
                    return false;
                }
                else
                {
                    CompanyName = stringBiulder.ToString();
                }

                //License number
                returnlicense = ReadLicenseKey(handle, LICENSE_NUMBER, stringBiulder, 100);
                if (returnlicense <= 0)
                {
                    MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("License_MissingSetupLicenseNumber"));
                    CloseLicense(handle, "");
                    return false;
                }
                else
                {
                    LicenceNumber = stringBiulder.ToString();
                }


                // Fax stays enabled unless the key holds an integer equal to 0 (for example "0",
                // "00" or "-0") or FALSE or NO in any case. A missing or unreadable key keeps it
                // on.
                SolviFenConstants.GlobalFaxImage = true;
                returnlicense = ReadLicenseKey(handle, FAX_ENABLED, stringBiulder, 100);
                if (returnlicense > 0)
                {
                    string enabled = stringBiulder.ToString();
                    int number = 0;
                    if (int.TryParse(enabled, out number) && number == 0)
                    {
                        SolviFenConstants.GlobalFaxImage = false;
                    }
                    else if (enabled.ToUpper().Equals(FALSE_VALUE) || enabled.ToUpper().Equals(NO_VALUE))
                    {
                        SolviFenConstants.GlobalFaxImage = false;
                    }
                }

                // Archive stays off unless the key holds an integer equal to 1 (for example "1" or
                // " 01") or TRUE or YES in any case. A failed parse sets number to 0, so text
                // values fall through to the string test.
                SolviFenConstants.GlobalArchiveImage = false;
              
                returnlicense = ReadLicenseKey(handle, ARCHIVE_ENABLED, stringBiulder, 100);
                if (returnlicense > 0)
                {
                    string enabled = stringBiulder.ToString();
                    int number;
                    int.TryParse(enabled, out number);
                    if (number == 1)
                    {
                        SolviFenConstants.GlobalArchiveImage = true;
                    }
                    else if (enabled.ToUpper().Equals(TRUE_VALUE) || enabled.ToUpper().Equals(YES_VALUE))
                    {
                        SolviFenConstants.GlobalArchiveImage = true;
                    }
                }


                CloseLicense(handle, "");
            }
            // Also reached in demonstration mode, including when the licence file could not be
            // opened.
            return true;
        }

        #endregion
    }
}
