using System;
using System.Collections;
using System.Globalization;
using DbScanner.BusinessEntities;

namespace DbScanner.Helpers
{
    /// <summary>
    /// Small shared helpers of the forms: dates in the batch files and the callbacks with which
    /// the dialogs update the main form's scan wizard.
    /// </summary>
    public static class Ultils
    {
        public delegate void SetScanWizardToolbarStatus(Hashtable hasParam);
        public delegate void UpdateScanProfileValue(ScanProfile scanProfile);

        public static string ConvertToUKDateString(DateTime date)
        {
            return date.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture);
        }

        /// <summary>Quotes in a list file are not part of the file names.</summary>
        public static string[] ReplaceSingleQuote(string[] lines)
        {
            for (int i = 0; i < lines.Length; i++)
                lines[i] = lines[i].Replace("'", "");
            return lines;
        }
    }
}
