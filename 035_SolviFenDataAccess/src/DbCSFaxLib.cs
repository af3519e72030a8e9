/*
 * Exposes fax-server client operations as static methods, each passing its arguments unchanged to
 * the same-named method on DbCSFax.DbCSFaxDll and returning that method's int as is. Most calls
 * take an int connection first, while the cover, device and overlay listings come in Open, Next
 * and Close sets whose later two calls take an int handle instead. The class keeps no state and
 * checks nothing, so any call order and the meaning of every returned int rest with the callee and
 * the caller.
 */
namespace SolviFen.DataAccess
{
    using System.Runtime.InteropServices;
    using System.Text;

    public static class DbCSFaxLib                                      
    {

        private const string _dllDbCSFax = "DbCSFax.dll";

        /// <summary>
        /// Takes no connection, so at this layer it can be called before DbCSConnect; the result is
        /// returned without interpretation.
        /// </summary>
        public static int DbCSDLLVersion()
            { return DbCSFax.DbCSFaxDll.DbCSDLLVersion(); }

        public static int DbCSServerVersion(int connection)
            { return DbCSFax.DbCSFaxDll.DbCSServerVersion(connection); }

        /// <summary>
        /// The returned int is not stored here, so callers must keep it themselves to pass as the
        /// connection to later calls and to DbCSDisconnect.
        /// </summary>
        public static int DbCSConnect(string serverName, int serverPort)
            { return DbCSFax.DbCSFaxDll.DbCSConnect(serverName, serverPort); }

        public static int DbCSDisconnect(int connection)
            { return DbCSFax.DbCSFaxDll.DbCSDisconnect(connection); }

        /// <summary>
        /// The caller owns and sizes ipAddress; unlike the Next calls, no length is passed
        /// alongside it, so only the StringBuilder itself goes to the callee.
        /// </summary>
        public static int DbCSIPAddress(int connection, StringBuilder ipAddress)
            { return DbCSFax.DbCSFaxDll.DbCSIPAddress(connection, ipAddress); }


        /// <summary>
        /// Open, FindNext and Close for covers form a set: the later two take an int handle rather
        /// than a connection, so the caller must keep that handle between calls.
        /// </summary>
        public static int DbCSFaxOpenFindCover(int connection)
            { return DbCSFax.DbCSFaxDll.DbCSFaxOpenFindCover(connection); }

        /// <summary>
        /// buuLen is forwarded as a separate int next to buf; nothing here checks it against
        /// buf.Capacity, so the caller must keep the two in agreement.
        /// </summary>
        public static int DbCSFaxFindNextCover(int findhandle, StringBuilder buf, int buuLen)
            { return DbCSFax.DbCSFaxDll.DbCSFaxFindNextCover(findhandle, buf, buuLen); }

        public static int DbCSFaxCloseFindCover(int findhandle)
            { return DbCSFax.DbCSFaxDll.DbCSFaxCloseFindCover(findhandle); }

        public static int DbCSFaxOpenDeviceList(int connection)
            { return DbCSFax.DbCSFaxDll.DbCSFaxOpenDeviceList(connection); }

        public static int DbCSFaxNextDevice(int findhandle, StringBuilder buf, int bufLen)
            { return DbCSFax.DbCSFaxDll.DbCSFaxNextDevice(findhandle, buf, bufLen); }

        public static int DbCSFaxCloseDeviceList(int findhandle)
            { return DbCSFax.DbCSFaxDll.DbCSFaxCloseDeviceList(findhandle); }


        public static int DbCSFaxOpenFindOverlay(int connection)
            { return DbCSFax.DbCSFaxDll.DbCSFaxOpenFindOverlay(connection); }

        public static int DbCSFaxFindNextOverlay(int findhandle, StringBuilder buf, int buuLen)
            { return DbCSFax.DbCSFaxDll.DbCSFaxFindNextOverlay(findhandle, buf, buuLen); }

        public static int DbCSFaxCloseFindOverlay(int findhandle)
            { return DbCSFax.DbCSFaxDll.DbCSFaxCloseFindOverlay(findhandle); }

        /// <summary>
        /// serverName and localName are forwarded in this order; swapping them at a call site still
        /// compiles because both are strings, and it changes which name the callee sees for each
        /// side.
        /// </summary>
        public static int DbCSFaxGetOverlayFile(int connection, string serverName, string localName)
            { return DbCSFax.DbCSFaxDll.DbCSFaxGetOverlayFile(connection, serverName, localName); }

        public static int DbCSFaxPutOverlayFile(int connection, string serverName, string localName)
            { return DbCSFax.DbCSFaxDll.DbCSFaxPutOverlayFile(connection, serverName, localName); }


        public static int DbCSFaxCheckDbModem(int connection, string localFile)
            { return DbCSFax.DbCSFaxDll.DbCSFaxCheckDbModem(connection, localFile); }

        public static int DbCSFaxCompileDbModem(int connection, string localFile)
            { return DbCSFax.DbCSFaxDll.DbCSFaxCompileDbModem(connection, localFile); }


        /// <summary>
        /// iniType and deleteFile are plain ints, not an enum or bool, and are forwarded without
        /// range checks, so the callee decides which values it accepts.
        /// </summary>
        public static int DbCSFaxPutIniFile(int connection, int iniType, int deleteFile, string fileName)
            { return DbCSFax.DbCSFaxDll.DbCSFaxPutIniFile(connection, iniType, deleteFile, fileName); }

        public static int DbCSFaxGetIniFile(int connection, int iniType, string fileName)
            { return DbCSFax.DbCSFaxDll.DbCSFaxGetIniFile(connection, iniType, fileName); }
 

        public static int DbCSFaxQueue(int connection, string filter, string fileName)
            { return DbCSFax.DbCSFaxDll.DbCSFaxQueue(connection, filter, fileName); }


        public static int DbCSFaxGetCoverFile(int connection, string serverName, string localFile)
            { return DbCSFax.DbCSFaxDll.DbCSFaxGetCoverFile(connection, serverName, localFile); }

        public static int DbCSFaxPutCoverFile(int connection, string serverName, string localFile)
            { return DbCSFax.DbCSFaxDll.DbCSFaxPutCoverFile(connection, serverName, localFile); }


        /// <summary>
        /// minFileNo and maxFileNo are forwarded by ref, so whatever the callee assigns reaches the
        /// caller's variables directly, and their values on entry are visible to the callee.
        /// </summary>
        public static int DbCSFaxGetImageList(int connection, int requestId, ref int minFileNo, ref int maxFileNo)
            { return DbCSFax.DbCSFaxDll.DbCSFaxGetImageList(connection, requestId, ref minFileNo, ref maxFileNo); }

        public static int DbCSFaxGetImageFile(int connection, int requestId, int fileNo, string fileName)
            { return DbCSFax.DbCSFaxDll.DbCSFaxGetImageFile(connection, requestId, fileNo, fileName); }


        public static int DbCSFaxGetLogFile(int connection, int requestId, string faxLogFile)
            { return DbCSFax.DbCSFaxDll.DbCSFaxGetLogFile(connection, requestId, faxLogFile); }


        public static int DbCSFaxStatus(int connection, string fileName)
            { return DbCSFax.DbCSFaxDll.DbCSFaxStatus(connection, fileName); }

        public static int DbCSFaxStart(int connection)
            { return DbCSFax.DbCSFaxDll.DbCSFaxStart(connection); }

        public static int DbCSFaxStop(int connection, int removeLocks)
            { return DbCSFax.DbCSFaxDll.DbCSFaxStop(connection, removeLocks); }

        public static int DbCSFaxCancel(int connection, int requestId)
            { return DbCSFax.DbCSFaxDll.DbCSFaxCancel(connection, requestId); }

        public static int DbCSFaxAgain(int connection, int requestId)
            { return DbCSFax.DbCSFaxDll.DbCSFaxAgain(connection, requestId); }


        public static int DbCSFaxGetPhoneGroup(int connection, string groupName, string localFile)
            { return DbCSFax.DbCSFaxDll.DbCSFaxGetPhoneGroup(connection, groupName, localFile); }

        public static int DbCSFaxGetPhonebook(int connection, string nickName, string localFile)
            { return DbCSFax.DbCSFaxDll.DbCSFaxGetPhonebook(connection, nickName, localFile); }

        /// <summary>
        /// Add and Set take the same five arguments in the same order; mixing up fullName, company
        /// and faxNo still compiles because all are strings.
        /// </summary>
        public static int DbCSFaxAddPhonebook(int connection, string nickName, string fullName, string company, string faxNo)
            { return DbCSFax.DbCSFaxDll.DbCSFaxAddPhonebook(connection, nickName, fullName, company, faxNo); }

        public static int DbCSFaxSetPhonebook(int connection, string nickName, string fullName, string company, string faxNo)
            { return DbCSFax.DbCSFaxDll.DbCSFaxSetPhonebook(connection, nickName, fullName, company, faxNo); }

        public static int DbCSFaxDelPhonebook(int connection, string nickName)
            { return DbCSFax.DbCSFaxDll.DbCSFaxDelPhonebook(connection, nickName); }


        /// <summary>
        /// failReason is forwarded by ref, so any value the callee writes is visible to the caller
        /// after return; the wrapper never reads it, and password passes through as a plain string.
        /// </summary>
        public static int DbCSLogon(int connection, string userName, string password, ref int failReason)
            { return DbCSFax.DbCSFaxDll.DbCSLogon(connection, userName, password, ref failReason); }

        public static int DbCSLogoff(int connection)
            { return DbCSFax.DbCSFaxDll.DbCSLogoff(connection); }

        public static int DbCSFaxGetUserPermissions(int connection, int nodeNum)
            { return DbCSFax.DbCSFaxDll.DbCSFaxGetUserPermissions(connection, nodeNum); }


        public static int DbCSFaxAssignNodeNumber(int connection, string userName)
            { return DbCSFax.DbCSFaxDll.DbCSFaxAssignNodeNumber(connection, userName); }


        /// <summary>
        /// requestId is a string here, while the cancel, resend, image and log calls take an int
        /// requestId; the wrapper converts neither.
        /// </summary>
        public static int DbCSFaxSendRequest(int connection, string workDir, string requestId)
            { return DbCSFax.DbCSFaxDll.DbCSFaxSendRequest(connection, workDir, requestId); }


        public static int DbCSFaxGetDbAuditReport(int connection, string fileName)
            { return DbCSFax.DbCSFaxDll.DbCSFaxGetDbAuditReport(connection, fileName); }

        public static int DbCSFaxRunDbAudit(int connection, string fileName)
            { return DbCSFax.DbCSFaxDll.DbCSFaxRunDbAudit(connection, fileName); }

        /// <summary>
        /// Exceptions thrown by the callee are not caught anywhere in this class and propagate
        /// straight to the caller.
        /// </summary>
        public static int DbCSFaxPrintDbAuditReport(int connection, string fileName)
            { return DbCSFax.DbCSFaxDll.DbCSFaxPrintDbAuditReport(connection, fileName); }

    }

}
