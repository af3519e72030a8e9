using System;
using System.IO;

namespace DbDeposit
{
    public static class Globals
    {
        /// <summary>Makes the staging folder in the temp folder where printer output and tag files are put.</summary>
        public static void PrinterDriverEnvConfigure()
        {
            Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "DbDeposit"));
        }

        /// <summary>Whether the server keeps a definition (lookups and validation) for the document type.</summary>
        public static bool DefFileUsedWithDocType(string[] args, DbArchiveLib.DbDeposit dbdeposit, string doctypename)
        {
            return dbdeposit.RemoteHasServerDefFile(doctypename) > 0;
        }
    }
}
