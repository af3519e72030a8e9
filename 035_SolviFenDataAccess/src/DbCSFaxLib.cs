namespace SolviFen.DataAccess
{
    using System.Runtime.InteropServices;
    using System.Text;

    /// <summary>
    /// Thin P/Invoke wrappers that return the native int unchanged, so callers must interpret every
    /// result themselves. No CharSet, CallingConvention or SetLastError is given. Strings therefore
    /// marshal as ANSI and calls use Winapi. Marshal.GetLastWin32Error is not meaningful after
    /// these calls.
    /// </summary>
    public static class DbCSFaxLib                                      
    {

        /// <summary>
        /// This is a bare file name, so Windows resolves it through the DLL search order on the
        /// first call. A missing DLL surfaces then as DllNotFoundException, not at startup.
        /// </summary>
        private const string _dllDbCSFax = "DbCSFax.dll";

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSDLLVersion")]
        public static extern int DbCSDLLVersion();

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSServerVersion")]
        public static extern int DbCSServerVersion(int connection);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSConnect")]
        public static extern int DbCSConnect(string serverName, int serverPort);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSDisconnect")]
        public static extern int DbCSDisconnect(int connection);

        /// <summary>
        /// The native side writes into ipAddress with no length argument, so give it enough
        /// Capacity before calling.
        /// </summary>
        [DllImport(_dllDbCSFax, EntryPoint = "DbCSIPAddress")]
        public static extern int DbCSIPAddress(int connection, StringBuilder ipAddress);


        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxOpenFindCover")]
        public static extern int DbCSFaxOpenFindCover(int connection);

        /// <summary>
        /// Pass buf.Capacity as buuLen; a larger value would let the native side write past the
        /// managed buffer.
        /// </summary>
        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxFindNextCover")]
        public static extern int DbCSFaxFindNextCover(int findhandle, StringBuilder buf, int buuLen);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxCloseFindCover")]
        public static extern int DbCSFaxCloseFindCover(int findhandle);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxOpenDeviceList")]
        public static extern int DbCSFaxOpenDeviceList(int connection);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxNextDevice")]
        public static extern int DbCSFaxNextDevice(int findhandle, StringBuilder buf, int bufLen);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxCloseDeviceList")]
        public static extern int DbCSFaxCloseDeviceList(int findhandle);


        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxOpenFindOverlay")]
        public static extern int DbCSFaxOpenFindOverlay(int connection);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxFindNextOverlay")]
        public static extern int DbCSFaxFindNextOverlay(int findhandle, StringBuilder buf, int buuLen);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxCloseFindOverlay")]
        public static extern int DbCSFaxCloseFindOverlay(int findhandle);

        /// <summary>
        /// Both names are ANSI path strings of the same type, so swapping them still compiles.
        /// </summary>
        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxGetOverlayFile")]
        public static extern int DbCSFaxGetOverlayFile(int connection, string serverName, string localName);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxPutOverlayFile")]
        public static extern int DbCSFaxPutOverlayFile(int connection, string serverName, string localName);


        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxCheckDbModem")]
        public static extern int DbCSFaxCheckDbModem(int connection, string localFile);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxCompileDbModem")]
        public static extern int DbCSFaxCompileDbModem(int connection, string localFile);


        /// <summary>
        /// deleteFile is a plain int, not bool, so the value crosses unchanged as 32 bits.
        /// </summary>
        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxPutIniFile")]
        public static extern int DbCSFaxPutIniFile(int connection, int iniType, int deleteFile, string fileName);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxGetIniFile")]                           
        public static extern int DbCSFaxGetIniFile(int connection, int iniType, string fileName);
 

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxQueue")]
        public static extern int DbCSFaxQueue(int connection, string filter, string fileName);


        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxGetCoverFile")]                           
        public static extern int DbCSFaxGetCoverFile(int connection, string serverName, string localFile);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxPutCoverFile")]                           
        public static extern int DbCSFaxPutCoverFile(int connection, string serverName, string localFile);


        /// <summary>
        /// Both file numbers are passed by pointer, so read them after the call; ref requires them
        /// to be assigned first.
        /// </summary>
        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxGetImageList")]                           
        public static extern int DbCSFaxGetImageList(int connection, int requestId, ref int minFileNo, ref int maxFileNo);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxGetImageFile")]                           
        public static extern int DbCSFaxGetImageFile(int connection, int requestId, int fileNo, string fileName);


        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxGetLogFile")]                           
        public static extern int DbCSFaxGetLogFile(int connection, int requestId, string faxLogFile);


        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxStatus")]                           
        public static extern int DbCSFaxStatus(int connection, string fileName);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxStart")]                           
        public static extern int DbCSFaxStart(int connection);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxStop")]                           
        public static extern int DbCSFaxStop(int connection, int removeLocks);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxCancel")]                           
        public static extern int DbCSFaxCancel(int connection, int requestId);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxAgain")]                           
        public static extern int DbCSFaxAgain(int connection, int requestId);


        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxGetPhoneGroup")]                           
        public static extern int DbCSFaxGetPhoneGroup(int connection, string groupName, string localFile);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxGetPhonebook")]                           
        public static extern int DbCSFaxGetPhonebook(int connection, string nickName, string localFile);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxAddPhonebook")]                           
        public static extern int DbCSFaxAddPhonebook(int connection, string nickName, string fullName, string company, string faxNo);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxSetPhonebook")]                           
        public static extern int DbCSFaxSetPhonebook(int connection, string nickName, string fullName, string company, string faxNo);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxDelPhonebook")]                           
        public static extern int DbCSFaxDelPhonebook(int connection, string nickName);


        /// <summary>
        /// failReason is passed by pointer for the native side to fill. The user name and password
        /// go as ANSI strings, so characters outside the system code page are replaced.
        /// </summary>
        [DllImport(_dllDbCSFax, EntryPoint = "DbCSLogon")]                           
        public static extern int DbCSLogon(int connection, string userName, string password, ref int failReason);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSLogoff")]                           
        public static extern int DbCSLogoff(int connection);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxGetUserPermissions")]                           
        public static extern int DbCSFaxGetUserPermissions(int connection, int nodeNum);


        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxAssignNodeNumber")]                           
        public static extern int DbCSFaxAssignNodeNumber(int connection, string userName);


        /// <summary>
        /// Here requestId is a string marshalled as ANSI, unlike the int requestId taken by the
        /// cancel, resend, image and log calls.
        /// </summary>
        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxSendRequest")]                           
        public static extern int DbCSFaxSendRequest(int connection, string workDir, string requestId);


        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxGetDbAuditReport")]                           
        public static extern int DbCSFaxGetDbAuditReport(int connection, string fileName);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxRunDbAudit")]                           
        public static extern int DbCSFaxRunDbAudit(int connection, string fileName);

        [DllImport(_dllDbCSFax, EntryPoint = "DbCSFaxPrintDbAuditReport")]                           
        public static extern int DbCSFaxPrintDbAuditReport(int connection, string fileName);

    }

}
