using System;
using System.Globalization;

namespace DbArchiveLib
{
    public partial class Common
    {
        /// <summary>Raised by a find dialog with the text to look for next.</summary>
        public delegate void FindNext(string findvalue);

        private static readonly CultureInfo gb = CultureInfo.CreateSpecificCulture("en-GB");

        /// <summary>The archive's dd/MM/yyyy date as a local short date; text that is no such date is given back as it is.</summary>
        public static string DateGBToLocale(string strdate)
        {
            DateTime date;
            return DateTime.TryParse(strdate, gb, DateTimeStyles.None, out date) ? date.ToShortDateString() : strdate;
        }

        /// <summary>A local short date as the archive's dd/MM/yyyy date; text that is no date is given back as it is.</summary>
        public static string DateLocaleToGB(string strdate)
        {
            DateTime date;
            return DateTime.TryParse(strdate, out date) ? date.ToString("dd/MM/yyyy", gb) : strdate;
        }

        /// <summary>Seconds since midnight as a local long time; text that is no number is given back as it is.</summary>
        public static string TimeSecsSinceMidnightToLocale(string strsecs)
        {
            int secs;
            return int.TryParse(strsecs, out secs) ? DateTime.Today.AddSeconds(secs).ToLongTimeString() : strsecs;
        }
    }
}
