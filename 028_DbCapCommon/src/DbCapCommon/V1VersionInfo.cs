/*
 * Returns one fixed version string, the same on every call.
 */
namespace DbCapCommon
{
    public static class V1VersionInfo
    {
        public static string getVersionNumber()
        {
            return "2.2.5.6";
        } // getVersionNumber
    } // V1VersionInfo

} // DBCapCommon
