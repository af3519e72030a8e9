/*
 * Gathers image conversion calls behind one static class: three forward to GfxConv.Converter or
 * GfxConv.FaxToTiff, and one binds directly to an export of GfxConv.dll.
 */
namespace SolviFen.DataAccess
{
    using System.Runtime.InteropServices;

    public static class DbCSImageLib
    {
        private const string _dllGfxConv = "GfxConv.dll";


        public static int get_file_type(string name)
        { return GfxConv.Converter.get_file_type(name); }

        public static int convert_to_BMP(string src, string dest, string logName)
        { return GfxConv.Converter.convert_to_BMP(src, dest, logName); }

        /// <summary>
        /// Uses the DllImport defaults for character set and calling convention, so the string
        /// arguments are marshaled by those defaults.
        /// </summary>
        [DllImport(_dllGfxConv, EntryPoint = "convert_TIF_to_multiple_BMP")]
        public static extern int convert_TIF_to_multiple_BMP(string src, string dest, string logName);


        public static int Fax2Tif(string faxName, string tifName)
        { return GfxConv.FaxToTiff.Fax2Tif(faxName, tifName); }

    }
    

}
