namespace SolviFen.DataAccess
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// Entry point names match the native exports exactly, and default marshalling sends paths as
    /// ANSI strings.
    /// </summary>
    public static class DbCSImageLib
    {
        private const string _dllGfxConv = "GfxConv.dll";


        [DllImport(_dllGfxConv, EntryPoint = "get_file_type")]
        public static extern int get_file_type(string name);

        [DllImport(_dllGfxConv, EntryPoint = "convert_to_BMP")]
        public static extern int convert_to_BMP(string src, string dest, string logName);

        [DllImport(_dllGfxConv, EntryPoint = "convert_TIF_to_multiple_BMP")]
        public static extern int convert_TIF_to_multiple_BMP(string src, string dest, string logName);


        /// <summary>
        /// This entry point loads from a different DLL than the other three.
        /// </summary>
        [DllImport("fax2tif.dll", EntryPoint = "Fax2Tif")]
        public static extern int Fax2Tif(string faxName, string tifName);

    }
    

}
