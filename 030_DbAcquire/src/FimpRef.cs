/*
 * Links an imported page to its source file and page numbers.
 */
namespace DbAcquire
{
    internal class FimpRef
    {
        internal int FileIndex = 0;
        internal string FileName = null;
        internal int PageIndex = 0;
    }
}
