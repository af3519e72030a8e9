using System.Collections.Generic;

namespace DbScanner.Helpers
{
    public static partial class DbScannerHelper
    {
        /// <summary>A deep copy of a list, typed as the list.</summary>
        public static List<T> CopyList<T>(List<T> source)
        {
            return (List<T>)CopyList((object)source);
        }
    }
}
