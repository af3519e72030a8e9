/*
 * Runs a command-line client that performs one DEPOSIT, ACCEPT, VALIDATE, DELETE or QUERY
 * operation against a capture server and then exits. Main finds the command word, reads and checks
 * that command's switches into static fields, logs on through DbLoginCmdClient and, when -tag is
 * given, asks DbLoginIf for the server name and port. DbCaptureProcess then opens the WCF
 * connection, initialises the engine, checks the licence, sets the logon token, selects the -dbcp
 * profile, runs the one command and closes the session. The steps share state only through the
 * static m_ fields, so GetCommand must run before GetSwitches, and GetServerConnection before any
 * document or queue call, because it fills m_version, m_usedbase and m_accesslevel, which later
 * branches read.
 */
using System;
using QuaneRo;
using System.IO;
using DbLoginInterface;
using V1DocumentList;
using System.Reflection;
using DbCapCommon;
using System.Text;
using System.Runtime.InteropServices.ComTypes;
using Microsoft.Win32;
using System.ServiceModel;
using System.Security.Cryptography;

namespace DbCapUtil
{
    class Program
    {
        #region ...variables...
        /// <summary>
        /// Licence number, filled by LicenceValidation during GetServerConnection.
        /// </summary>
        private static string m_licensenumber = "";
        private static string m_companyname = "";
        /// <summary>
        /// Filled by the licence check along with the company name and the deposit-support flag.
        /// </summary>
        private static bool m_linelevelenabled = false;

        /// <summary>
        /// Set from the licence check's pdfsupport output. When it is false, DbCaptureProcess
        /// refuses DEPOSIT before any file work is done.
        /// </summary>
        private static bool m_autodepositsupport= false;
        /// <summary>
        /// Server version reported by ConnectWcf. Stays 0 until a connection is made. EngineInit
        /// compares it with 104, and AcceptDocument, DeleteDocument and SetLogonToken compare it
        /// with 107, to pick the call forms the server supports.
        /// </summary>
        private static int m_version = 0;
        /// <summary>
        /// Set by TryEngineInitEx, which runs only on servers of version 104 or later. QueryQueue
        /// reads it to choose between the SQL query path and the plain GetData path.
        /// </summary>
        private static bool m_usedbase = false;
        /// <summary>
        /// Created on first use in DbCaptureProcess and loaded from the selected profile's data.
        /// QueryQueue passes it on for SQL queries.
        /// </summary>
        private static admProfile m_profile = null;
        private static string m_profilename = "";
        /// <summary>
        /// Read from the registry when the type is initialised, with "localhost" and "32000" as
        /// defaults. Main uses it to connect to the login service, and SetLogonToken passes it on
        /// to the capture server.
        /// </summary>
        private static string m_dbliserver = QuaneRo.RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerName", "localhost");
        private static string m_dbliport = QuaneRo.RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerPort", "32000");
        /// <summary>
        /// Passed unchanged to DbLoginCmdClient.Connect together with m_key.
        /// </summary>
        private static uint m_cal = 0x010200;
        private static uint m_key = 0x008100;
        /// <summary>
        /// The -tag switch. When it is set, Main replaces m_servername and the port with the values
        /// FindServer returns, so -s and -o are ignored.
        /// </summary>
        private static string m_dblitag = null;
        private static string m_servername = null;
        private static string m_serverport = null;
        /// <summary>
        /// Numeric port used for the WCF connection. It comes from ValidateSessionParameters, or
        /// from FindServer when a tag is used. It stays 0 when a tag is given until Main fills it.
        /// </summary>
        private static int m_nserverport = 0;
        private static string m_username = null;
        private static string m_password = null;
        private static string m_environment = null;
        /// <summary>
        /// The -sid switch. When it is non-null, ValidateSessionParameters stops requiring a user
        /// name and password.
        /// </summary>
        private static string m_sid = null;
        private static string m_dbcpname = null;
        private static string m_dbcsname = null;
        private static string m_docid = null;
        /// <summary>
        /// Document id parsed from -d by the accept, validate and delete validators. It is -1 when
        /// parsing fails.
        /// </summary>
        private static int m_ndocid = 0;
        private static string m_type = null;
        private static string m_depositname = null;
        private static string m_tagsname = null;
        /// <summary>
        /// Reason text from -message. Only DeleteDocument sends it to the server, although VALIDATE
        /// also reads it.
        /// </summary>
        private static string m_message = null;
        /// <summary>
        /// The -password switch, sent with the queue entry so the server can open a protected
        /// document.
        /// </summary>
        private static string m_filepassword = null;
        private static string m_applylocale = null;
        /// <summary>
        /// True only when -applylocale is "1" or "true" in any letter case. For example "True"
        /// gives true and "yes" gives false.
        /// </summary>
        private static bool m_bapplylocale = false;
        /// <summary>
        /// Query output mode. It stays "STATE" unless -qryout supplies a non-empty value.
        /// </summary>
        private static string m_qryouttype = "STATE";
        /// <summary>
        /// Permissions checked before accept and delete. SetLogonToken fills it from the server on
        /// version 107 or later, and grants full control on older servers.
        /// </summary>
        private static AccessLevel m_accesslevel = new AccessLevel();

        /// <summary>
        /// Command picked by GetCommand. CMD_UNKNOWN means no recognised command word was found,
        /// and Main then prints help.
        /// </summary>
        private enum DbCapUtilCommand
        {
            CMD_UNKNOWN = 0,
            CMD_DEPOSIT = 1,
            CMD_ACCEPT = 2,
            CMD_DELETE = 3,
            CMD_QUERY = 4,
            CMD_VALIDATE = 5
        }

        /// <summary>
        /// Document format given by -y. The numeric value is sent to TryAddQueueEntryEx as the
        /// document type, so the numbers must not change.
        /// </summary>
        private enum DepositTypes
        {
            DT_UNKNOWN= 0,
            DT_DL = 1,
            DT_PDF = 2,
            DT_TIF = 3,
            DT_JPG = 4
        }
        #endregion
        /// <summary>
        /// Stops after help, after an unknown command or after bad switches without any network
        /// activity. After a successful GrantSession, each exit path disconnects from the login
        /// service.
        /// </summary>
        static void Main(string[] args)
        {
            string strerrmsg = "";

            // Help is checked first, so a help request wins over any command word or switches.
            if (CommandLine.HelpNeeded(args))
            {
                Help();
                return;
            }
            // GetCommand blanks the command word inside args, so it must run before GetSwitches
            // reads the same array.
            DbCapUtilCommand cmd = GetCommand(args);
            if (cmd == DbCapUtilCommand.CMD_UNKNOWN)
            {
                Console.WriteLine("Command has either not been stated or is unrecognized");
                Console.WriteLine("");
                Help();
                return;
            }
            if (!GetSwitches(cmd, args))
            {
                Console.WriteLine("");
                Help();
                return;
            }
            // if it is a group login then sid will be provided and username and password will be null
            bool groupLogin = ((String.IsNullOrEmpty(m_username) || String.IsNullOrEmpty(m_password)) && !String.IsNullOrEmpty(m_sid)) ;
            // Connects to the login service at the registry-configured address. This happens even
            // when the capture server is given directly with -s and -o.
            if (!DbLoginInterface.DbLoginCmdClient.Connect(m_dbliserver, m_dbliport, m_cal, m_key, ref strerrmsg))
            {
                Console.WriteLine(strerrmsg);
                return;
            }
            // A null user name and password with a sid still reach GrantSession, which then works
            // from the sid.
            if (!DbLoginInterface.DbLoginCmdClient.GrantSession(m_username, m_password, m_sid, ref strerrmsg))
            {
                Console.WriteLine(strerrmsg);
                DbLoginInterface.DbLoginCmdClient.Disconnect(ref strerrmsg);
                return;
            }
            if (!String.IsNullOrEmpty(m_dblitag))
            {
                string strportfromdblogin = "";
                int nport = 0;
                // With no -env switch, the server lookup uses the "Live" environment. The value is
                // also stored, so EngineInit later receives "Live".
                if (String.IsNullOrEmpty(m_environment))
                {
                    m_environment = "Live";
                }
                // Returns the host name and fills nport through the ref. An empty result means no
                // server could be allocated for this tag.
                strportfromdblogin = DbLoginInterface.DbLoginIf.FindServer(m_environment, "DbCapture", m_dblitag, ref nport);
                if (String.IsNullOrEmpty(strportfromdblogin))
                {
                    Console.WriteLine("DbLogin was unable to allocate server name:port for dblogin tag " + m_dblitag);
                    DbLoginInterface.DbLoginCmdClient.Disconnect(ref strerrmsg);
                    return;
                }
                // Overwrites any -s and -o values, because a tag takes priority over direct server
                // switches.
                m_servername = strportfromdblogin;
                m_nserverport = nport;
                m_serverport = nport.ToString();
            }            
            // Runs the whole capture-server session. Logoff and disconnect from the login service
            // follow whatever the command's outcome.
            DbCaptureProcess(cmd);
            DbLoginInterface.DbLoginCmdClient.LogOff();
            DbLoginInterface.DbLoginCmdClient.Disconnect(ref strerrmsg);
       }
        /// <summary>
        /// Reads -dbcp and removes a trailing ".dbcp" in any letter case. For example
        /// "Invoices.DBCP" becomes "Invoices". The cut happens at the last ".DBCP" wherever it
        /// lies, and pos &gt; 0 keeps a bare ".dbcp" unchanged. A missing switch leaves the field
        /// null or empty, and the validators then reject it.
        /// </summary>
        private static void GetDbcpName(string[] args)
        {
            m_dbcpname = CommandLine.GetSwitch("-dbcp", args, false);
            if (!String.IsNullOrEmpty(m_dbcpname))
            {
                if (m_dbcpname.Length > 5)
                {
                    int pos = m_dbcpname.ToUpper().LastIndexOf(".DBCP");
                    if (pos > 0)
                    {
                        m_dbcpname = m_dbcpname.Substring(0, pos);
                    }
                }
            }
        }
        /// <summary>
        /// Same trimming as GetDbcpName, for -dbcs and ".dbcs". A missing scanner profile becomes
        /// "" rather than null, because it is optional and is passed straight to
        /// TryAddQueueEntryEx.
        /// </summary>
        private static void GetDbcsName(string[] args)
        {
            m_dbcsname = CommandLine.GetSwitch("-dbcs", args, false);
            if (String.IsNullOrEmpty(m_dbcsname))
            {
                m_dbcsname = "";
            }
            else
            {
                if (m_dbcsname.Length > 5)
                {
                    int pos = m_dbcsname.ToUpper().LastIndexOf(".DBCS");
                    if (pos > 0)
                    {
                        m_dbcsname = m_dbcsname.Substring(0, pos);
                    }
                }
            }
        }
        #region ...get/validate commandline switches...
        /// <summary>
        /// Each command reads only the switches it uses into the static fields, then runs the
        /// session check followed by the command-specific check. Any failure, or a command with no
        /// branch, returns false, and Main then prints help. The validators print their own message
        /// first.
        /// </summary>
        static private bool GetSwitches(DbCapUtilCommand cmd, string[] args)
        {
            if (cmd == DbCapUtilCommand.CMD_DEPOSIT)
            {
                m_filepassword = CommandLine.GetSwitch("-password", args, false);
                m_depositname = CommandLine.GetSwitch("-doc", args, false);
                GetDbcpName(args);
                GetDbcsName(args);
                m_sid = CommandLine.GetSwitch("-sid", args, true);
                m_dblitag = CommandLine.GetSwitch("-tag", args, true);
                m_servername = CommandLine.GetSwitch("-s", args, true);
                m_serverport = CommandLine.GetSwitch("-o", args, true);
                m_username = CommandLine.GetSwitch("-u", args, true);
                m_password = CommandLine.GetSwitch("-p", args, true);
                m_environment = CommandLine.GetSwitch("-env", args, true);
                m_type = CommandLine.GetSwitch("-y", args, true);
                m_tagsname = CommandLine.GetSwitch("-t", args, true);
                // Fills m_nserverport from -o. When a tag is used it stays 0, and Main later takes
                // the port from FindServer.
                if (ValidateSessionParameters(m_servername, m_serverport, m_dblitag, m_username, m_password, m_sid, out m_nserverport))
                {
                    if (ValidateDepositParameters(m_depositname, m_type, m_dbcpname, m_dbcsname))
                    {
                        return true;
                    }
                }
            }
            if (cmd == DbCapUtilCommand.CMD_ACCEPT)
            {
                GetDbcpName(args);
                m_sid = CommandLine.GetSwitch("-sid", args, true);
                m_dblitag = CommandLine.GetSwitch("-tag", args, true);
                m_servername = CommandLine.GetSwitch("-s", args, true);
                m_serverport = CommandLine.GetSwitch("-o", args, true);
                m_username = CommandLine.GetSwitch("-u", args, true);
                m_password = CommandLine.GetSwitch("-p", args, true);
                m_environment = CommandLine.GetSwitch("-env", args, true);
                m_docid = CommandLine.GetSwitch("-d", args, true);
                if (ValidateSessionParameters(m_servername, m_serverport, m_dblitag, m_username, m_password, m_sid, out m_nserverport))
                {
                    if (ValidateAcceptParameters(m_docid, m_dbcpname, out m_ndocid))
                    {
                        return true;
                    }
                }
            }
            if (cmd == DbCapUtilCommand.CMD_VALIDATE)
            {
                Program.m_message = CommandLine.GetSwitch("-message", args, false);
                GetDbcpName(args);
                m_sid = CommandLine.GetSwitch("-sid", args, true);
                m_dblitag = CommandLine.GetSwitch("-tag", args, true);
                m_servername = CommandLine.GetSwitch("-s", args, true);
                m_serverport = CommandLine.GetSwitch("-o", args, true);
                m_username = CommandLine.GetSwitch("-u", args, true);
                m_password = CommandLine.GetSwitch("-p", args, true);
                m_environment = CommandLine.GetSwitch("-env", args, true);
                m_docid = CommandLine.GetSwitch("-d", args, true);
                if (ValidateSessionParameters(m_servername, m_serverport, m_dblitag, m_username, m_password, m_sid, out m_nserverport))
                {
                    if (ValidateValidateParameters(m_docid, m_dbcpname, out m_ndocid))
                    {
                        return true;
                    }
                }
            }
            if (cmd == DbCapUtilCommand.CMD_DELETE)
            {
                Program.m_message = CommandLine.GetSwitch("-message", args, false);
                GetDbcpName(args);
                m_sid = CommandLine.GetSwitch("-sid", args, true);
                m_dblitag = CommandLine.GetSwitch("-tag", args, true);
                m_servername = CommandLine.GetSwitch("-s", args, true);
                m_serverport = CommandLine.GetSwitch("-o", args, true);
                m_username = CommandLine.GetSwitch("-u", args, true);
                m_password = CommandLine.GetSwitch("-p", args, true);
                m_environment = CommandLine.GetSwitch("-env", args, true);
                m_docid = CommandLine.GetSwitch("-d", args, true);
                if (ValidateSessionParameters(m_servername, m_serverport, m_dblitag, m_username, m_password, m_sid, out m_nserverport))
                {
                    if (ValidateDeleteParameters(m_docid, m_dbcpname, out m_ndocid))
                    {
                        return true;
                    }
                }
            }
            if (cmd == DbCapUtilCommand.CMD_QUERY)
            {
                string qryouttype = "";
                // Both the raw -applylocale text and -qryout are read before the common session
                // switches. Only a non-empty -qryout replaces the "STATE" default.
                m_applylocale = CommandLine.GetSwitch("-applylocale", args, false);
                qryouttype = CommandLine.GetSwitch("-qryout", args, false);
                GetDbcpName(args);
                m_sid = CommandLine.GetSwitch("-sid", args, true);
                m_dblitag = CommandLine.GetSwitch("-tag", args, true);
                m_servername = CommandLine.GetSwitch("-s", args, true);
                m_serverport = CommandLine.GetSwitch("-o", args, true);
                m_username = CommandLine.GetSwitch("-u", args, true);
                m_password = CommandLine.GetSwitch("-p", args, true);
                m_environment = CommandLine.GetSwitch("-env", args, true);
                // For example, -applylocale 1 or -applylocale TRUE sets the flag, while
                // -applylocale 0 or no switch leaves it false.
                m_bapplylocale = (!string.IsNullOrEmpty(m_applylocale) && (m_applylocale == "1" || (m_applylocale.ToUpper() == "TRUE")));
                if (!string.IsNullOrEmpty(qryouttype))
                {
                    m_qryouttype = qryouttype;
                }
                if (ValidateSessionParameters(m_servername, m_serverport, m_dblitag, m_username, m_password, m_sid, out m_nserverport))
                {
                    if (ValidateQueryParameters(m_dbcpname))
                    {
                        return true;
                    }
 
                }
            }
            return false;
        }
        /// <summary>
        /// Requires a profile name in m_dbcpname and a -d value that Int32.TryParse accepts. For
        /// example "-d 1001" yields 1001, "-d 10a" prints "Invalid document ID", and a missing -d
        /// prints "Missing document ID". ndocid is -1 on the early exits.
        /// </summary>
        private static bool ValidateDeleteParameters(string strdocid, string strdbcpname, out int ndocid)
        {
            ndocid = -1;
            if (String.IsNullOrEmpty(m_dbcpname))
            {
                Console.WriteLine("Missing profile (dbcp)");
                return false;
            }
            if (String.IsNullOrEmpty(strdocid))
            {
                Console.WriteLine("Missing document ID");
                return false;
            }
            if (!Int32.TryParse(strdocid, out ndocid))
            {
                Console.WriteLine("Invalid document ID");
                return false;
            }
            return true;
        }
        /// <summary>
        /// Same checks as the delete validator: m_dbcpname must be non-empty and the document id
        /// must parse as an Int32 into ndocid.
        /// </summary>
        private static bool ValidateValidateParameters(string strdocid, string strdbcpname, out int ndocid)
        {
            ndocid = -1;
            if (String.IsNullOrEmpty(m_dbcpname))
            {
                Console.WriteLine("Missing profile (dbcp)");
                return false;
            }
            if (String.IsNullOrEmpty(strdocid))
            {
                Console.WriteLine("Missing document ID");
                return false;
            }
            if (!Int32.TryParse(strdocid, out ndocid))
            {
                Console.WriteLine("Invalid document ID");
                return false;
            }
            return true;
        }
        /// <summary>
        /// Same checks as the delete and validate validators. A parsed id such as 1000 is written
        /// to m_ndocid through the out parameter.
        /// </summary>
        private static bool ValidateAcceptParameters(string strdocid, string strdbcpname, out int ndocid)
        {
            ndocid = -1;
            if (String.IsNullOrEmpty(m_dbcpname))
            {
                Console.WriteLine("Missing profile (dbcp)");
                return false;
            }
            if (String.IsNullOrEmpty(strdocid))
            {
                Console.WriteLine("Missing document ID");
                return false;
            }
            if (!Int32.TryParse(strdocid, out ndocid))
            {
                Console.WriteLine("Invalid document ID");
                return false;
            }
            return true;
        }
        /// <summary>
        /// A query needs only a profile name, because the queue listing is read after that profile
        /// is selected.
        /// </summary>
        private static bool ValidateQueryParameters(string dbcpname)
        {
            if (String.IsNullOrEmpty(dbcpname))
            {
                Console.WriteLine("Missing profile (dbcp)");
                return false;
            }
            return true;
        }
        /// <summary>
        /// Checks run in order, so only the first problem is reported. The type is checked against
        /// the known formats last, case-insensitively, so "tif" passes and "png" fails with
        /// "Unknown deposit type specified". The -dbcs and -t switches may be empty.
        /// </summary>
        private static bool ValidateDepositParameters(string strdepositname, string strdeposittype, string dbcpprofile, string dbcsprofile)
        {
            if (String.IsNullOrEmpty(strdepositname))
            {
                Console.WriteLine("Missing document deposit file");
                return false;
            }
            if (String.IsNullOrEmpty(strdeposittype))
            {
                Console.WriteLine("Missing document type");
                return false;
            }
            if (String.IsNullOrEmpty(dbcpprofile))
            {
                Console.WriteLine("Missing profile (dbcp)");
                return false;
            }
            if (GetDepositType(strdeposittype) == DepositTypes.DT_UNKNOWN)
            {
                Console.WriteLine("Unknown deposit type specified");
                return false;
            }
            return true;
        }
        /// <summary>
        /// Case-insensitive match on the exact format words. "Pdf" gives DT_PDF, while "TIFF" or
        /// null gives DT_UNKNOWN.
        /// </summary>
        static private DepositTypes GetDepositType(string strtype)
        {
            if (String.IsNullOrEmpty(strtype)) return DepositTypes.DT_UNKNOWN;
            if (strtype.ToUpper() == "PDF") return DepositTypes.DT_PDF;
            if (strtype.ToUpper() == "DL") return DepositTypes.DT_DL;
            if (strtype.ToUpper() == "TIF") return DepositTypes.DT_TIF;
            if (strtype.ToUpper() == "JPG") return DepositTypes.DT_JPG;
            return DepositTypes.DT_UNKNOWN;
        }
        /// <summary>
        /// Server name and port are required, and the port must parse as an Int32, only when no tag
        /// is given, because a tag lets DbLogin supply them. User name and password are required
        /// only when sid is null. A sid given as an empty string still skips that check.
        /// </summary>
        static private bool ValidateSessionParameters(string servername, string serverport, string dblitag, string username, string password, string sid, out int nserverport)
        {
            nserverport = 0;
            if (String.IsNullOrEmpty(dblitag))
            {
                if (String.IsNullOrEmpty(servername))
                {
                    Console.WriteLine("Missing server name");
                    return false;
                }
                if (String.IsNullOrEmpty(serverport))
                {
                    Console.WriteLine("Missing server port");
                    return false;
                }
                if (!Int32.TryParse(serverport, out nserverport))
                {
                    Console.WriteLine("Illegal port specification.");
                    return false;
                }
            }

            if (sid is null)
            {
                if (String.IsNullOrEmpty(username))
                {
                    Console.WriteLine("Missing user name");
                    return false;
                }
                if (String.IsNullOrEmpty(password))
                {
                    Console.WriteLine("Missing password");
                    return false;
                }
            }
            return true;
        }
        #endregion
        /// <summary>
        /// Accept needs write access and the accept right. A read-only level blocks it whatever its
        /// other flags are.
        /// </summary>
        private static bool AcceptAllowedInAccessLevel()
        {
            if (m_accesslevel.ReadOnlyAccess)
            {
                return false;
            }
            if (!m_accesslevel.AcceptDocument)
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// Delete needs write access and the delete right, checked the same way as accept.
        /// </summary>
        private static bool DeleteAllowedInAccessLevel()
        {
            if (m_accesslevel.ReadOnlyAccess)
            {
                return false;
            }
            if (!m_accesslevel.DeleteDocument)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Passes 0 as the third argument. Success depends only on the server's result, and any
        /// server message is returned through strerrmsg.
        /// </summary>
        private static bool ValidateDocument(object session, int docid, ref string strerrmsg)
        {
            bool bresult = false;
            bresult = ClientIf.TryValidateDocument(session, docid, 0, ref strerrmsg);
            if (!bresult)
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// Checks permissions locally before calling the server. A true result from the export call
        /// is not enough: the server must also report the correct accept type. Warning or error
        /// status only changes the message text, and DbCaptureProcess prints that text only on
        /// failure.
        /// </summary>
        static private bool AcceptDocument(object session, int docid, ref string strerrmsg)
        {
            int ndocstatus = 0;
            string strdocstatus = "";
            bool bresult = false;
            int naccepttype = 0;        
         
            if (!AcceptAllowedInAccessLevel())
            {
                strerrmsg = "You do not have the required permissions.";
                return false;
            }
            if (m_version >= 107) //Servers with ver>=107 are the one with UpdateLockedDocumentsFlags, to handle accept use case for Locked documents
            {
                string strLockedOutMessage = "";
                System.Array arrlockoutsections = null;
                // The 107-or-later form also returns the locked-out sections and a lockout
                // message. On failure, the error text is built from them rather than taken
                // straight from the server.
                bresult = ClientIf.TryExportDocumentPost(session, docid, ref naccepttype, ref ndocstatus, ref strdocstatus, ref arrlockoutsections, ref strLockedOutMessage);
                if(!bresult)
                    strerrmsg= DbCapCommon.Globals.LockedOutMessage(docid, (string[])arrlockoutsections, strLockedOutMessage);
            }
            else
                bresult = ClientIf.TryExportDocumentPost(session, docid, ref naccepttype, ref ndocstatus, ref strdocstatus, ref strerrmsg);

            if (!bresult)
            {
                return false;
            }
            // A status of warning or error on a document that was still accepted correctly leaves
            // the result true. The message then goes unprinted.
            if (ndocstatus == (int)eDocumentStatusType.DOCUMENT_STATUS_WARNING) strerrmsg = "Document validation flagged warning status.";
            if (ndocstatus == (int)eDocumentStatusType.DOCUMENT_STATUS_ERROR) strerrmsg = "Document validation flagged error status.";
            // When the accept type is not correct, the server's status text, or a default sentence
            // if it sent none, is appended on a new line after any warning or error line.
            if (naccepttype != (int)eDocumentAcceptType.DOCUMENT_ACCEPT_TYPE_CORRECT)
            {
                if (!String.IsNullOrEmpty(strdocstatus)) strerrmsg = strerrmsg + "\n" + strdocstatus;
                else strerrmsg = strerrmsg + "\nDocument has not been accepted.";
                return false;
            }
            return true;    
        }
        /// <summary>
        /// Checks the delete permission locally, then asks the server to delete the document with
        /// the given reason. Even when the call returns true, only a delete type of -1 counts as a
        /// successful deletion.
        /// </summary>
        private static bool DeleteDocument(object session, int docid, string message, ref string strerrmsg)
        {
            int ndocstatus = 0;
            string strdocstatus = "";
            bool bresult = false;
            int ndeletetype = 0;

            if (!DeleteAllowedInAccessLevel())
            {
                strerrmsg = "You do not have the required permissions.";
                return false;
            }
            if (m_version >= 107) //Servers with ver>=107 are the one with UpdateLockedDocumentsFlags for LockedOut by Highlights handle
            {
                string strLockedOutMessage = "";
                System.Array arrlockoutsections = null;
                bresult = ClientIf.TryDeleteDocument(session, docid, message, ref arrlockoutsections, ref ndocstatus, ref strdocstatus, ref ndeletetype, ref strerrmsg);
                if (!bresult)
                    strerrmsg = DbCapCommon.Globals.LockedOutMessage(docid, (string[])arrlockoutsections, strLockedOutMessage);
            }
            else
                bresult = ClientIf.TryDeleteDocument(session, docid, message, ref ndocstatus, ref strdocstatus, ref ndeletetype, ref strerrmsg);

            if (!bresult)
            {
                return false;
            }
            // Any other delete type is a refusal. The server's status text, or a default sentence,
            // replaces the error message.
            if (ndeletetype != -1)
            {
                if (!String.IsNullOrEmpty(strdocstatus)) strerrmsg = strdocstatus;
                else strerrmsg = "Unable to delete document.";
                return false;
            }
            return true;
        }
        #region ...dbcapture processing...
        /// <summary>
        /// Opens the server session, then selects the profile before any command runs, because
        /// profile selection and the later calls use the same session. Each command prints its own
        /// success or failure line. All paths after a successful connection end in Disconnect.
        /// </summary>
        private static void DbCaptureProcess(DbCapUtilCommand cmd)
        {
            wcfClientService objwcfconnection = null;
            object session = null;
            object filetransfer = null;
            string strerrmsg = "";
            // Fills m_version, the licence fields and m_autodepositsupport through refs. On
            // failure, GetServerConnection has already closed whatever it opened.
            if (!GetServerConnection(m_servername, m_nserverport, m_environment, ref objwcfconnection, ref session, ref filetransfer, ref m_version, ref m_licensenumber, ref m_companyname, ref m_linelevelenabled, ref m_autodepositsupport, ref strerrmsg))
            {
                Console.WriteLine(strerrmsg);
                return;
            }
            string[] arrstrprofiledata = null;
            // Profile selection by name. Failure here ends the run before any command, with the
            // session closed.
            if (!SelectProfile(session, m_dbcpname, ref arrstrprofiledata, ref strerrmsg))
            {
                Console.WriteLine(strerrmsg);
                Disconnect(objwcfconnection, session);
                return;
            }
            if (m_profile is null) m_profile = new admProfile();
            // The server version is passed so SetData can read profile data laid out for that
            // server. m_profilename then takes the name the profile reports.
            m_profile.SetData(m_version, arrstrprofiledata);
            m_profilename = m_profile.Name;
            if (cmd == DbCapUtilCommand.CMD_DEPOSIT)
            {
                // Deposit also depends on the licence flag, not only on the switches. Without it,
                // the message is printed and no file is read or sent.
                if(!m_autodepositsupport)
                {
                    Console.WriteLine("You do not have the required license to perform deposit operation");
                }
                else if (!DepositDocument(session, filetransfer, m_depositname, m_type, m_dbcpname, m_dbcsname, m_tagsname, m_filepassword, ref strerrmsg))
                {
                    Console.WriteLine("Unable to deposit document");
                    Console.WriteLine(strerrmsg);
                }
                else
                {
                    Console.WriteLine("Document has been successfully deposited");
                }
            }
            if (cmd == DbCapUtilCommand.CMD_ACCEPT)
            {
                if (!AcceptDocument(session, m_ndocid, ref strerrmsg))
                {
                    Console.WriteLine("Unable to accept document");
                    Console.WriteLine(strerrmsg);
                }
                else
                {
                    Console.WriteLine("Document has been accepted");
                }
            }
            if (cmd == DbCapUtilCommand.CMD_VALIDATE)
            {
                if (!ValidateDocument(session, m_ndocid, ref strerrmsg))
                {
                    Console.WriteLine("Unable to validate document");
                    Console.WriteLine(strerrmsg);
                }
                else
                {
                    Console.WriteLine("Document has been validated");
                }
            }
            if (cmd == DbCapUtilCommand.CMD_DELETE)
            {
                if (!DeleteDocument(session, m_ndocid, m_message, ref strerrmsg))
                {
                    Console.WriteLine("Unable to delete document");
                    Console.WriteLine(strerrmsg);
                }
                else
                {
                    Console.WriteLine("Document has been successfully deleted");
                }
            }
            if (cmd == DbCapUtilCommand.CMD_QUERY)
            {
                // Only failures print a line here, because a successful query prints its own
                // output.
                if (!QueryQueue(session, m_qryouttype, m_bapplylocale, ref strerrmsg))
                {
                    Console.WriteLine("Query queue operation failed");
                    Console.WriteLine(strerrmsg);
                }
            }
            Disconnect(objwcfconnection, session);
        }
        #endregion
        /// <summary>
        /// Loads the queue either through the SQL path, where a negative return means failure, or
        /// through GetData, according to m_usedbase from EngineInit. "ALL" in any letter case
        /// prints full entries, and every other value, including an unknown one, prints the short
        /// state lines.
        /// </summary>
        static private bool QueryQueue(object session, string qryouttype, bool bapplylocale, ref string strerrmsg)
        {
            admQueue objqueue = new admQueue(m_version);

            if (m_usedbase)
            {
                if (objqueue.GetSQLServerData(session, m_profile, bapplylocale, ref strerrmsg) < 0)
                {
                    return false;
                }
            }
            else
            {
                if (!objqueue.GetData(session, bapplylocale, ref strerrmsg))
                {
                    return false;
                }
            }
            if (qryouttype.ToUpper() == "ALL")
            {
                OutputAll(objqueue);
            }
            else if (qryouttype.ToUpper() == "STATE")
            {
                OutputStates(objqueue);
            }
            else
            {
                OutputStates(objqueue);
            }
            return true;
        }
        /// <summary>
        /// Prints a version line and a count line, then one line per entry. For example
        /// "1000,&lt;scanned time&gt;,&lt;state&gt;,&lt;hold flag&gt;", matching the format the
        /// help text gives.
        /// </summary>
        static private void OutputStates(admQueue objqueue)
        {
            Console.WriteLine("DbCapUtil version " + GetVersion());
            Console.WriteLine("Documents:" + objqueue.Count);
            foreach (admQueueEntry objentry in objqueue)
            {
                Console.WriteLine(objentry.DocId + "," + objentry.DateScanned + "," + objentry.DBCState + "," + objentry.Reject);
            }
        }
        /// <summary>
        /// Switches the console to Encoding.Default so tag values print in the system code page,
        /// then puts back the earlier encoding. Each line holds the state fields, then the tag
        /// count, then quoted display-name and value pairs only for profile fields that have a tag
        /// in the document. Fields without a tag are skipped, so the pair count can be less than
        /// the tag count.
        /// </summary>
        static private void OutputAll(admQueue objqueue)
        {
            var encoding = Console.OutputEncoding;
            Console.OutputEncoding = Encoding.Default;
            Console.WriteLine("DbCapUtil version " + GetVersion());
            Console.WriteLine("Documents:" + objqueue.Count);
            foreach (admQueueEntry objentry in objqueue)
            {
                Console.Write(objentry.DocId + "," + objentry.DateScanned + "," + objentry.DBCState + "," + objentry.Reject);
                Console.Write("," + objentry.Document.Tags.Count);
                for (int j=0; j < objentry.Profile.Fields.Count; j++)
                {
                    admField objfield = objentry.Profile.Fields[j];
                    var objtag = objentry.Document.FindTag(objfield.Name);
                    if (objtag!=null)
                    {
                        Console.Write(",\"" + objfield.DisplayName + "\",\"" + objtag.Value + "\"");
                    }
                }
                Console.WriteLine();
            }
            Console.OutputEncoding = encoding;
        }
        /// <summary>
        /// Writes each UTF-8 byte of msg in brackets, then the text decoded back from those bytes.
        /// For example "é" prints "[195][169]é".
        /// </summary>
        static private void ConsoleWrite(string msg)
        {
            Encoding enc = Encoding.UTF8;
            byte[] bytes = enc.GetBytes(msg);
            foreach (byte b in bytes)
            {
                Console.Write("[{0}]", b);
            }
            string msg2 = enc.GetString(bytes);
            Console.WriteLine(msg2);
        }

        #region ...get version, help text...
        static private string GetVersion()
        {
            Assembly assembly = Assembly.GetExecutingAssembly();
            return assembly.GetName().Version.ToString();
        }
        /// <summary>
        /// Usage text only. VALIDATE is accepted by GetCommand even though it is not listed here.
        /// </summary>
        private static void Help()
        {
            Console.WriteLine("DbCapUtil version " + GetVersion());
            Console.WriteLine("DbCapUtil Usage:");
            Console.WriteLine("    -s DbCapture server name");
            Console.WriteLine("    -o DbCapture server port");
            Console.WriteLine("    -tag DbLogin tag for server name and port allocation");
            Console.WriteLine("    -u DbLogin user name");
            Console.WriteLine("    -p DbLogin user password");
            Console.WriteLine("    -dbcp DbCapture profile");
            Console.WriteLine("    ACCEPT|DELETE|DEPOSIT|QUERY");
            Console.WriteLine("    [-dbcs DbCapture scanner profile]");
            Console.WriteLine("    [-y Document type (PDF, TIF, JPG OR DL)]");
            Console.WriteLine("    [-doc document to deposit file name]");
            Console.WriteLine("    [-t tag data file name]");
            Console.WriteLine("    [-password document unlocking password (eg pdf password protection)]");
            Console.WriteLine("    [-d DbCapture system document ID]");
            Console.WriteLine("    [-message reason for operation, currently only applies to deletion]");
            Console.WriteLine("");
            Console.WriteLine("Deposit Example");
            Console.WriteLine("    DbCapUtil.exe DEPOSIT -s dbcap_svr -o 31450 -u user1 -p pw123 -y PDF -doc .\\inv2.pdf -t .\\inv2.tag -dbcp DbCapture -dbcs dbcapture1");
            Console.WriteLine("Accept Example");
            Console.WriteLine("    DbCapUtil.exe ACCEPT -s dbcap_svr -o 31450 -u user1 -p pw123 -d 1000 -dbcp DbCapture");
            Console.WriteLine("Delete Example");
            Console.WriteLine("    DbCapUtil.exe DELETE -s dbcap_svr -o 31450 -u user1 -p pw123 -d 1001 -dbcp DbCapture -message \"Invalid document\"");
            Console.WriteLine("Query Example");
            Console.WriteLine("    DbCapUtil.exe QUERY -s dbcap_svr -o 31450 -u user1 -p pw123 -dbcp DbCapture");
            Console.WriteLine("        Output format <docid>,<scanned time>,<dbcs state>,<on hold flag>");
            Console.WriteLine("    DbCapUtil.exe QUERY -s dbcap_svr -o 31450 -u user1 -p pw123 -dbcp DbCapture -qryout ALL");
            Console.WriteLine("        outputs <docid>,<scanned time>,<dbcs state>,<on hold flag> and tag name/tag value pairs");
        }
        #endregion
        #region ...command line command and switch, analysis...
        /// <summary>
        /// Takes the first argument that matches a command word in any letter case. It stops there,
        /// so a later command word is ignored. The matched entry is set to "" in the caller's array
        /// so switch parsing does not see it. If no argument matches, CMD_UNKNOWN is returned.
        /// </summary>
        static private DbCapUtilCommand GetCommand(string[] args)
        {
            DbCapUtilCommand ncmd = DbCapUtilCommand.CMD_UNKNOWN;
            for (int j = 0; j < args.Length; j++)
            {
                if (string.IsNullOrEmpty(args[j])) continue;
                string strarg = args[j].ToUpper();
                if (strarg == "DEPOSIT" || strarg == "QUERY" || strarg == "ACCEPT" || strarg == "VALIDATE" || strarg == "DELETE")
                {
                    if (strarg == "DEPOSIT") ncmd = DbCapUtilCommand.CMD_DEPOSIT;
                    else if (strarg == "QUERY") ncmd = DbCapUtilCommand.CMD_QUERY;
                    else if (strarg == "ACCEPT") ncmd = DbCapUtilCommand.CMD_ACCEPT;
                    else if (strarg == "VALIDATE") ncmd = DbCapUtilCommand.CMD_VALIDATE;
                    else if (strarg == "DELETE") ncmd = DbCapUtilCommand.CMD_DELETE;
                    args[j] = "";
                    break;
                }
            }
            return ncmd;
        }
        #endregion

        /// <summary>
        /// Opens the source file before allocating a queue id, so a file that cannot be opened does
        /// not use up an id. Returns the new id, or 0 on any failure. The remote file name is the
        /// id plus the extension, for example "1000.pdf". Any exception, including one from the
        /// open, prints a single generic message. The stream is closed in finally only if it was
        /// opened.
        /// </summary>
        private static int SingleFileAllocateAndUpload(object session, object filetransfer, string sourcefileref, string extn)
        {
            string strerrmsg = "";
            int ndocid = 0;
            bool bfilleopened = false;
            System.IO.FileStream objstream = null;
            try
            {
                objstream = System.IO.File.Open(sourcefileref, FileMode.Open, FileAccess.Read);
                bfilleopened = true;
                if (!ClientIf.TryAllocateQueueID(session, ref ndocid, ref strerrmsg))
                {
                    Console.WriteLine(strerrmsg);
                    return 0;
                }
                if (!FileTransfer.UploadFile(filetransfer, ndocid, objstream, ndocid + extn, ref strerrmsg))
                {
                    Console.WriteLine(strerrmsg);
                    return 0;
                }
                return ndocid;
            }
            catch
            {
                Console.WriteLine("Unable to upload file, either insufficient permissions or the file is already open.");
                return 0;
            }
            finally
            {
                if (bfilleopened) objstream.Close();
            }

        }
        /// <summary>
        /// Gets the server's queue folder, resolves the deposit file, and for each format gets a
        /// queue id and places the files either by upload or by a direct copy into the folder. It
        /// then registers the queue entry with the profiles, side count, tags and format number. A
        /// failure at any step returns false with strerrmsg set, except inside
        /// SingleFileAllocateAndUpload, which prints its own message.
        /// </summary>
        private static bool DepositDocument(object session, object filetransfer, string depositname, string type, string dbcpname, string dbcsname, string tagsname, string filepassword, ref string strerrmsg)
        {
            string dbcqueuedocfolder = "";
            int ndocid = 0;
            int nsides = 0;
            strerrmsg = "";

            // A null path means the server call failed. The trailing separator is added so the id
            // can be appended directly below.
            dbcqueuedocfolder = GetRemotePath(session, ref strerrmsg);
            if (dbcqueuedocfolder is null) return false;
            Globals.AppendTrailingDirSeparators(ref dbcqueuedocfolder);

            if (String.IsNullOrEmpty(depositname))
            {
                strerrmsg = "Deposit file name is empty";
                return false;
            }
            // A leading "@" is stripped, so "@inv2.pdf" and "inv2.pdf" name the same file. A lone
            // "@" is rejected.
            if (depositname.Substring(0, 1) == "@")
            {
                if (depositname.Length == 1)
                {
                    strerrmsg = "Invalid deposit file name";
                    return false;
                }
                depositname = depositname.Substring(1);
            }
            if (!File.Exists(depositname))
            {
                strerrmsg = "Unable to find deposit file";
                return false;
            }
            // The format is matched again here. An unknown type, which GetSwitches normally
            // rejects earlier, reports "Unknown deposit type".
            if (type.ToUpper() == "DL" || type.ToUpper() == "PDF" || type.ToUpper() == "TIF" || type.ToUpper() == "JPG")
            {
                string dbcqueuedocfilename;
                DListBase objpages = null;
                if (type.ToUpper() == "PDF")
                {
                    // With upload, allocation and transfer happen together. With a direct copy,
                    // the id is allocated first and the file goes into a folder named after it.
                    // For example, queue folder "\\srv\queue\" and id 1000 give
                    // "\\srv\queue\1000\1000.pdf". Single-file formats always count one side.
                    if (UseUpload(dbcqueuedocfolder))
                    {
                        ndocid = SingleFileAllocateAndUpload(session, filetransfer, depositname, ".pdf");
                        if (ndocid <= 0) return false;
                    }
                    else
                    {
                        if (!ClientIf.TryAllocateQueueID(session, ref ndocid, ref strerrmsg)) return false;
                        dbcqueuedocfilename = dbcqueuedocfolder + ndocid.ToString();
                        if (!CopyFile(ndocid, depositname, dbcqueuedocfilename, ".pdf", ref strerrmsg)) return false;
                    }
                    nsides = 1;
                }
                else if (type.ToUpper() == "TIF")
                {
                    if (UseUpload(dbcqueuedocfolder))
                    {
                        ndocid = SingleFileAllocateAndUpload(session, filetransfer, depositname, ".tif");
                        if (ndocid <= 0) return false;
                    }
                    else
                    {
                        if (!ClientIf.TryAllocateQueueID(session, ref ndocid, ref strerrmsg)) return false;
                        dbcqueuedocfilename = dbcqueuedocfolder + ndocid.ToString();
                        if (!CopyFile(ndocid, depositname, dbcqueuedocfilename, ".tif", ref strerrmsg)) return false;
                    }
                    nsides = 1;
                }
                else if (type.ToUpper() == "JPG")
                {
                    if (UseUpload(dbcqueuedocfolder))
                    {
                        ndocid = SingleFileAllocateAndUpload(session, filetransfer, depositname, ".jpg");
                        if (ndocid <= 0) return false;
                    }
                    else
                    {
                        if (!ClientIf.TryAllocateQueueID(session, ref ndocid, ref strerrmsg)) return false;
                        dbcqueuedocfilename = dbcqueuedocfolder + ndocid.ToString();
                        if (!CopyFile(ndocid, depositname, dbcqueuedocfilename, ".jpg", ref strerrmsg)) return false;
                    }
                    nsides = 1;
                }
                else if (type.ToUpper() == "DL")
                {
                    // The page list is loaded before an id is allocated, so an unreadable list
                    // uses no id. The side count comes from the list, not from a fixed value.
                    objpages = new DListBase();
                    if (!objpages.LoadPages(depositname, ref strerrmsg)) return false;
                    nsides = objpages.GetSidesCount();
                    if (!ClientIf.TryAllocateQueueID(session, ref ndocid, ref strerrmsg)) return false;
                    if (UseUpload(dbcqueuedocfolder))
                    {
                        if (!UploadPageList(filetransfer, depositname, dbcqueuedocfolder, ndocid, objpages, ref strerrmsg)) return false;
                    }
                    else
                    {
                        dbcqueuedocfilename = dbcqueuedocfolder + ndocid.ToString();
                        if (!CopyPageList(depositname, ndocid, objpages, dbcqueuedocfilename, ref strerrmsg)) return false;
                    }
                }
                // The tag file is optional. If it is missing or cannot be read, an empty tag
                // string is sent. A read failure still leaves its text in strerrmsg, which a later
                // success hides because the caller prints it only on failure.
                string tags = "";
                if (System.IO.File.Exists(tagsname))
                {
                    TagContainer tc = new TagContainer();
                    if (tc.Read(tagsname, ref strerrmsg)) tags = tc.TagsToString(tc);
                }
                // The DepositTypes number, for example 2 for PDF, tells the server the document's
                // format.
                int ntype = (int)GetDepositType(type);
                if (!ClientIf.TryAddQueueEntryEx(session, ndocid, dbcsname, dbcpname, nsides, tags, -1, ntype, filepassword, ref strerrmsg))
                {
                    return false;
                }
            } else
            {
                strerrmsg = "Unknown deposit type";
                return false;
            }
            return true;
        }
        /// <summary>
        /// Uploads the list file as "&lt;docid&gt;.dl", then each page's front and back image. Null
        /// names are skipped. Each image is read from the list's Folder when one is set, and is
        /// stored under its bare page name. The first failed upload stops the loop.
        /// </summary>
        private static bool UploadPageList(object filetransfer, string depositname, string dbcqueuefolder, int docid, DListBase objpages, ref string strerrmsg)
        {
            string sourcefileref;
            if (!FileTransfer.UploadFile(filetransfer, docid, depositname, docid + ".dl", ref strerrmsg))
            {
                return false;
            }

            foreach (Page objpage in objpages.Pages)
            {
                if (objpage.FrontName != null)
                {
                    sourcefileref = "";
                    sourcefileref = objpage.FrontName;
                    if (!String.IsNullOrEmpty(objpages.Folder)) sourcefileref = objpages.Folder + "\\" + sourcefileref;
                    if (!FileTransfer.UploadFile(filetransfer, docid, sourcefileref, objpage.FrontName, ref strerrmsg))
                    {
                        return false;
                    }
                }
                if (objpage.BackName != null)
                {
                    sourcefileref = "";
                    sourcefileref = objpage.BackName;
                    if (!String.IsNullOrEmpty(objpages.Folder)) sourcefileref = objpages.Folder + "\\" + sourcefileref;
                    if (!FileTransfer.UploadFile(filetransfer, docid, sourcefileref, objpage.BackName, ref strerrmsg))
                    {
                        return false;
                    }
                }
            }
            return true;
        }
        /// <summary>
        /// Creates the id-named folder, then copies the list as "&lt;docid&gt;.dl" and each front
        /// and back image under its own name. File.Copy without overwrite throws when a target
        /// already exists, and that ends the copy with the exception message. A folder-creation
        /// failure returns the full exception text instead.
        /// </summary>
        private static bool CopyPageList(string depositname, int docid, DListBase objpages, string dbcqueuedocfolder, ref string strerrmsg)
        {
            try
            {
                System.IO.Directory.CreateDirectory(dbcqueuedocfolder);
            }
            catch(Exception ex)
            {
                strerrmsg = ex.ToString();
                return false;
            }
            try
            {
                System.IO.File.Copy(depositname, dbcqueuedocfolder + "\\" + docid.ToString() + ".dl");
                string sourcefileref;
                foreach (Page objpage in objpages.Pages)
                {
                    if (objpage.FrontName != null)
                    {
                        sourcefileref = "";
                        sourcefileref = objpage.FrontName;
                        if (!String.IsNullOrEmpty(objpages.Folder)) sourcefileref = objpages.Folder + "\\" + sourcefileref;
                        System.IO.File.Copy(sourcefileref, dbcqueuedocfolder + "\\" + objpage.FrontName);
                    }
                    if (objpage.BackName != null)
                    {
                        sourcefileref = "";
                        sourcefileref = objpage.BackName;
                        if (!String.IsNullOrEmpty(objpages.Folder)) sourcefileref = objpages.Folder + "\\" + sourcefileref;
                        System.IO.File.Copy(sourcefileref, dbcqueuedocfolder + "\\" + objpage.BackName);
                    }
                }
            }
            catch(Exception ex)
            {
                strerrmsg = ex.Message.ToString();
                return false;
            }
            return true;
        }
        /// <summary>
        /// dbcqueuedocfolder is the id-named folder built by DepositDocument. It is created if
        /// absent, and the file is copied in as "&lt;docid&gt;&lt;extn&gt;", for example
        /// "1000\1000.tif". Any exception becomes a false result with its message.
        /// </summary>
        private static bool CopyFile(int docid, string name, string dbcqueuedocfolder, string extn, ref string strerrmsg)
        {
            if (!System.IO.Directory.Exists(dbcqueuedocfolder))
            {
                try
                {
                    System.IO.Directory.CreateDirectory(dbcqueuedocfolder);
                }
                catch (Exception ex)
                {
                    strerrmsg = ex.Message.ToString();
                    return false;
                }
            }
            try
            {
                System.IO.File.Copy(name, dbcqueuedocfolder + "\\" + docid + extn);
            }
            catch (Exception ex)
            {
                strerrmsg = ex.Message.ToString();
                return false;
            }
            return true;
        }
        /// <summary>
        /// Decides between upload and direct copy. UseWCF set to "0" always means copy. ForceUpload
        /// set to "1" always means upload. Otherwise upload is used only when the queue folder
        /// cannot be seen from this machine. For example, with defaults and a reachable share, the
        /// result is false and files are copied.
        /// </summary>
        static private bool UseUpload(string dbcqueuefolder)
        {
            string strforceupload = QuaneRo.RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture\Settings", "ForceUpload", "0");
            string strenableusewcf = QuaneRo.RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture\Settings", "UseWCF", "1");
            if (strenableusewcf == "0")
                return false;

            if (strforceupload != "1")
            {
                if (System.IO.Directory.Exists(dbcqueuefolder))
                {
                    return false;
                }
            }
            return true;
        }
        /// <summary>
        /// Returns the server's queue folder, or null on failure with strerrmsg set.
        /// </summary>
        static private string GetRemotePath(object objsession, ref string strerrmsg)
        {
            return ClientIf.TryGetRemotePath(objsession, ref strerrmsg);
        }
        private static bool SelectProfile(object session, string name, ref string[] arrstrprofiledata, ref string strerrmsg)
        {
            if (!ClientIf.TryDbLISelectProfileByName(session, name, ref arrstrprofiledata, ref strerrmsg)) return false;
            return true;
        }
        /// <summary>
        /// Steps run in a fixed order: WCF connect, engine init, licence check, then logon token.
        /// Each step after the connect closes the new connection and session on failure. The
        /// ConnectionFaulted flag is reset first so an earlier fault does not carry over. A licence
        /// result of 0 counts as failure.
        /// </summary>
        private static bool GetServerConnection(string servername, int port, string environment, ref wcfClientService objwcfconnection, ref object session, ref object filetransfer, ref int version, ref string licensenumber, ref string companyname, ref bool linelevelenabled, ref bool pdfsupport, ref string strerrmsg)
        {
            ClientIf.ConnectionFaulted = false;
            objwcfconnection = new wcfClientService();
            if (!objwcfconnection.ConnectWcf(servername, ref session, ref filetransfer, port, ref version, ref strerrmsg))
                return false;

            if (!EngineInit(session, servername, port, m_environment, ref strerrmsg))
            {
                Disconnect(objwcfconnection, session);
                return false;
            }
            if (LicenceValidation(session, ref m_licensenumber, ref companyname, ref linelevelenabled, ref pdfsupport, ref strerrmsg)==0)
            {
                Disconnect(objwcfconnection, session);
                return false;
            }
            if (!SetLogonToken(session, version, ref strerrmsg))
            {
                Disconnect(objwcfconnection, session);
                return false;
            }
            return true;
        }
        /// <summary>
        /// Clears the message, then returns the server's integer result unchanged.
        /// GetServerConnection treats only 0 as failure.
        /// </summary>
        static private int LicenceValidation(object session, ref string licensenumber, ref string companyname, ref bool linelevelenabled, ref bool pdfsupport, ref string strerrmsg)
        {
            strerrmsg = "";
            return ClientIf.TryLicenceValidation2(session, ref licensenumber, ref companyname, ref linelevelenabled, ref pdfsupport, ref strerrmsg);
        }
        /// <summary>
        /// A current-user registry value "local" of 1 sets the local flag. The login-server version
        /// defaults to 1 if asking for it throws. Servers of version 104 or later use
        /// TryEngineInitEx, which also sets m_usedbase. Older servers use the overload with the
        /// environment when one is set, or the one without it.
        /// </summary>
        private static bool EngineInit(object session, string server, int port, string environment, ref string strerrmsg)
        {
            bool bresult = false;
            bool blocal = false;
            int cltver = 101;
            strerrmsg = "";
            int nregvalue = QuaneRo.RegEdit.GetSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbCapUtil\Settings", "local", 0);
            if (nregvalue == 1) blocal = true;
            int dbliversion = 1;
            try
            {
                // Any exception is swallowed, so a login service that cannot report its version
                // does not stop the run.
                dbliversion = DbLoginInterface.DbLoginIf.DbCSGetServerVer();
            }
            catch
            {

            }
            if (m_version >= 104)
            {
                bresult = ClientIf.TryEngineInitEx(session, environment, dbliversion, cltver, blocal, server, port, ref m_usedbase, ref strerrmsg);
            }
            else
            {
                if (environment != null)
                    bresult = ClientIf.TryEngineInit(session, environment, dbliversion, cltver, blocal, server, port, ref strerrmsg);
                else
                    bresult = ClientIf.TryEngineInit(session, cltver, blocal, server, port, ref strerrmsg);

            }
            if (!bresult)
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// Takes the session token from the login client. A null token fails at once. Version 107
        /// or later servers return the caller's access level. Older ones only authenticate, so full
        /// control is applied locally and the accept and delete checks then pass.
        /// </summary>
        static bool SetLogonToken(object session, int serverversion, ref string strerrmsg)
        {
            int authtype = 0;
            strerrmsg = "";
            string groupLoginToken = DbLoginCmdClient.GetSID(ref strerrmsg);
            if (groupLoginToken is null) return false;
            if (serverversion >= 107)
            {
                if (!ClientIf.TrySetLogonTokenEx(session, "", m_dbliserver, m_dbliport, groupLoginToken, 0, 0, ref m_accesslevel, ref strerrmsg))
                    return false;
            }
            else
            {
                if (!ClientIf.TrySetLogonToken(session, "", m_dbliserver, m_dbliport, groupLoginToken, 0, 0, ref authtype, ref strerrmsg))
                    return false;
                m_accesslevel.ApplyFullControl();
            }
            return true;
        }
        /// <summary>
        /// Either argument may be null, so callers can use it after a partly failed connect. Errors
        /// from closing the session are ignored.
        /// </summary>
        private static void Disconnect(wcfClientService objwcfconnection, object session)
        {
            string strerrmsg = "";
            if (session != null)
            {
                ClientIf.TryCloseSession(session, ref strerrmsg);
            }
            if (objwcfconnection != null)
            {
                objwcfconnection.Close();
            }
        }
    }
}
