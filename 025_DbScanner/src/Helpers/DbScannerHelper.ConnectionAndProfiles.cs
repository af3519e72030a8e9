/*
 * Connects the scanner's shared static state to its two back ends, and keeps scan profiles and
 * document sets in stored XML. ConnectDbCaptureServer runs ConnectionProcess and then Connect or
 * ConnectRemoting. It then runs InitializeSession, which calls GetVersion, EngineInit,
 * LicenceValidation, SetLogonToken and DisplayProfileEnvironment in that order; each step works
 * through the shared m_remoteClient and shows a message box when it fails. Personal scan profiles
 * come from the user XML and global ones from the environment application XML. Add, import, update
 * and delete each load the current list, change it in memory, serialize it and write the whole
 * ScanProfiles branch back. The flags isConnectDbCapture and m_CanAccessDbCapture decide whether
 * loaded lists keep DbCapture profiles, and document sets are cached in static fields after their
 * first load.
 */
using System.Windows.Forms;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using DBQuery.BusinessEntity;
using DBQuery.BusinessLogic;
using DbCapRemote;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using ZALBEREN.Globalization;
using DbScanner.BusinessEntities;
using DbCapCommon;
using DbLoginLib;
using System.Xml;

namespace DbScanner.Helpers
{
    public static partial class DbScannerHelper
    {
        #region Common Methods

        /// <summary>
        /// Checks if a status value is valid.
        /// </summary>
        /// <param name="failReason">The status value.</param>
        /// <returns>True if valid</returns>
        private static bool ValidLoginStatus(int failReason)
        {
            // Each code from 1 to 7 shows its own localized message and gives false. Codes 1 and 2
            // appear as warnings and codes 3 to 7 as errors. Any other value, such as 0, 8 or a
            // negative number, falls through to the end and is reported as valid.
            if (failReason == 1)
            {
                MessageBoxEx.ShowWarningMessage(MessageFactory.GetString("UserLogin_InvalidUserNamePassword"), Application.ProductName);
                return false;
            }
            else if (failReason == 2)
            {
                MessageBoxEx.ShowWarningMessage(MessageFactory.GetString("UserLogin_LimitedConnection"), Application.ProductName);
                return false;
            }
            else if (failReason == 3)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("UserLogin_NoDbArchiveAvailable"), Application.ProductName);
                return false;
            }
            else if (failReason == 4)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("UserLogin_NoDbArchiveUserData"), Application.ProductName);
                return false;
            }
            else if (failReason == 5)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("UserLogin_InvalidAccessLevel"), Application.ProductName);
                return false;
            }
            else if (failReason == 6)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("UserLogin_InvalidArguments"), Application.ProductName);
                return false;
            }
            else if (failReason == 7)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("UserLogin_CommonicationsError"), Application.ProductName);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Builds all document type fields.
        /// </summary>
        public static void BuildDocumentTypeField()
        {
            // Only document types whose Fields are null or empty are built, so a repeated call
            // does no server work for types that are already filled. The entry is fetched again
            // through the session indexer by name because BuildDocumentType takes it by ref, and a
            // foreach iteration variable cannot be passed by ref.
            DocumentType docType;
            foreach (DocumentType doc in _session.DocumentTypes.DocumentTypeList)
            {
                if (doc.Fields == null || doc.Fields.Count == 0)
                {
                    docType = _session.DocumentTypes[doc.DocumentTypeName];
                    _documentTypeBC.BuildDocumentType(_hServer, ref docType);
                }
            }
        }

        /// <summary>
        /// Looks up one document type by name and builds its fields on demand when the list is
        /// empty. An unknown name returns null without any server call.
        /// </summary>
        public static DocumentType BuildDocumentTypeField(string docTypeName)
        {
            DocumentType doc = _session.DocumentTypes.FindDocumentTypes(docTypeName);
            if (doc != null && doc.Fields.Count == 0)
            {
                _documentTypeBC.BuildDocumentType(_hServer, ref doc);
            }
            return doc;
        }

        /// <summary>
        /// Configures DbScanner server set up
        /// </summary>
        public static bool GetServerDetails(ref Server serverInfo)
        {
            // Fills gaps in serverInfo rather than overwriting it. A null or empty name takes
            // DbArchiveServer, a port of -1 takes DbArchivePort, and an empty user name takes the
            // current logon's user. For example, {ServerName = "", ServerPort = -1} becomes the
            // configured archive server and port. The method always returns true once every check
            // has passed.
            bool b = true;
            Server tmpServer = new Server();
            tmpServer.ServerName = DbArchiveServer;
            tmpServer.ServerPort = DbArchivePort;
            tmpServer.Connected = 1;
            tmpServer.UserName = m_dblilogon.GetUserName();

            if (String.IsNullOrEmpty(serverInfo.ServerName))
            {
                serverInfo.ServerName = tmpServer.ServerName;
            }

            if (serverInfo.ServerPort == -1)
            {
                serverInfo.ServerPort = tmpServer.ServerPort;
            }

            // This branch is reached only when the configured defaults are empty themselves or the
            // port is 0, because a -1 port has already been replaced. A null name does not satisfy
            // string.Empty.Equals, so it skips the dialog and is rejected by the check below.
            if (string.Empty.Equals(serverInfo.ServerName) || serverInfo.ServerPort == 0)
            {
                if (!AcceptFirstConnection(ref serverInfo))
                {
                    return false;
                }
            }

            if (String.IsNullOrEmpty(serverInfo.ServerName))
            {
                MessageBoxEx.ShowWarningMessage(MessageFactory.GetString("ServerName_Illegal", "Server name invalid"));
                return false;
            }

            if (String.IsNullOrEmpty(serverInfo.UserName))
            {
                serverInfo.UserName = tmpServer.UserName;
            }

            // These static fields are written only after every check has passed, so a false return
            // leaves the values from the previous call in place, even though serverInfo itself may
            // already have been changed.
            _serverName = serverInfo.ServerName;
            _serverPort = serverInfo.ServerPort;
            _username = serverInfo.UserName;
            return b;
        }

        /// <summary>
        /// Set DbScanner server set up the first time
        /// </summary>
        public static bool AcceptFirstConnection(ref Server server)
        {
            // ShowDialog blocks until the configuration form closes. When OKProcess is false the
            // method returns false and leaves server unchanged.
            frmConfigureServerSetUp frmConfigureServer = new frmConfigureServerSetUp();
            frmConfigureServer.ShowDialog();

            if (!frmConfigureServer.OKProcess)
            {
                return false;
            }

            // The name is written into server before the port is checked. A false return for an
            // empty port therefore still leaves the new name in the caller's Server.
            server.ServerName = frmConfigureServer.ArchiveServer;

            if (frmConfigureServer.ArchivePort != "")
            {
                // Non-empty port text goes through int.Parse, which throws FormatException for
                // text that is not an integer; this method has no catch around it.
                server.ServerPort = int.Parse(frmConfigureServer.ArchivePort);
            }
            else
            {
                MessageBoxEx.ShowWarningMessage(MessageFactory.GetString("ServerPort_Illegal"), Application.ProductName);
                return false;
            }
            return true;
        }

        public static bool CheckDbArchiveAuthentication()
        {
            // Returns true when the user XML has a USER root whose USERDATA contains an element
            // named after the current environment at any depth, with a DbArchive element anywhere
            // below that. LoadXml is not guarded here, so an empty or malformed user XML throws to
            // the caller.
            string xmlDoc = GetUserXML();
            XmlDocument doc = new XmlDocument { XmlResolver = null };
            doc.LoadXml(xmlDoc);

            XmlNode rootNode = doc.SelectSingleNode("USER");

            if (rootNode != null)
            {
                // m_currEnvironment becomes an XPath step, so it must be a valid XML element name.
                // A value containing a space, for example, makes SelectSingleNode throw.
                string nodeName = "USERDATA//" + m_currEnvironment + "//DbArchive";

                if (rootNode.SelectSingleNode(nodeName) != null)
                {
                    return true;
                }
            }

            return false;
        }

        public static bool CheckDbCaptureAuthentication()
        {
            // Runs the same check as CheckDbArchiveAuthentication but looks for a DbCapture
            // element. The user XML is fetched and parsed again on every call.
            string xmlDoc = GetUserXML();
            XmlDocument doc = new XmlDocument { XmlResolver = null };
            doc.LoadXml(xmlDoc);

            XmlNode rootNode = doc.SelectSingleNode("USER");

            if (rootNode != null)
            {
                string nodeName = "USERDATA//" + m_currEnvironment + "//DbCapture";

                if (rootNode.SelectSingleNode(nodeName) != null)
                {
                    return true;
                }
            }

            return false;
        }

        public static bool ConnectDbCaptureServer()
        {
            // CloseDbCaptureSession is called on every attempt before connecting. The return value
            // reports only the transport connection: when InitializeSession fails the result is
            // still true, and only m_CanAccessDbCapture records the failure.
            CloseDbCaptureSession();
            if (!ConnectionProcess())
            {
                isConnectDbCapture = false;
            }
            else
            {
                isConnectDbCapture = true;
                // This method only ever clears m_CanAccessDbCapture. Together with
                // isConnectDbCapture, that flag makes the scan profile loaders drop profiles whose
                // destination is DbCapture.
                if (!InitializeSession())
                {
                    m_CanAccessDbCapture = false;
                }
            }
            return isConnectDbCapture;
        }

        private static bool ConnectionProcess()
        {
            string servername;
            string serverPort;
            const string servernameDef = "localhost";
            const int serverportDef = 31450;

            int port = 0;

            bool useDefaults = false;

            // An empty DbCaptureServer, or port text that does not parse, selects the localhost
            // and 31450 defaults and sets useDefaults. In that case Connect is never called, b
            // stays false and the method returns false.
            servername = DbCaptureServer;

            // Check main server.
            if (servername == "")
            {
                servername = servernameDef;
                useDefaults = true;
            }

            // The port is turned into text and parsed back with TryParse, so any value whose text
            // is not an Int32 falls to the default branch.
            serverPort = DbCapturePort.ToString();

            if (!Int32.TryParse(serverPort, out port))
            {
                port = serverportDef;
                useDefaults = true;
            }

            bool b = false;

            if (!useDefaults)
            {
                // m_serverVersion is passed by ref, so the WCF path can record the server version
                // while it connects.
                b = Connect(servername, port, ref m_serverVersion);
            }

            if (!b)
            {
                return false;
            }

            // m_server and m_port are updated only after a successful Connect, so EngineInit later
            // receives the address that actually answered.
            m_server = servername;
            m_port = port;
            return true;
        }

        private static bool Connect(string servername, int port, ref int version)
        {
            String appCube = "DbCaptureClientURI";
            String remoteCube;
            Boolean foundServer = false;

            // A UseWCF registry value of "0" selects .NET Remoting through ConnectRemoting. Any
            // other value, including the "1" passed as the fallback, uses the WCF client.
            string bUseWcf = SyriRia.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture\\Settings", "UseWCF", "1");

            appCube = "DbCaptureClientURI";

            remoteCube = @"tcp://" + servername + @":" + port + @"/" + appCube;
            string dbcaserverexe = "";

            try
            {
                if (bUseWcf == "0")
                {
                    return ConnectRemoting(servername, port);
                }

                m_wcfconnection = new wcfClientService();

                // ConnectWcf receives m_remoteClient, m_filetransfer and the caller's version by
                // ref. The Remoting path sets no version; if m_serverVersion is still 0
                // afterwards, InitializeSession fetches it through GetVersion.
                foundServer = m_wcfconnection.ConnectWcf(servername, ref m_remoteClient, ref m_filetransfer, port, ref version, ref dbcaserverexe);

                if (!foundServer)
                {
                    // m_wcfconnection is reset to null on both failure paths, so no client object
                    // from a failed attempt is kept.
                    m_wcfconnection = null;
                    return false;
                }
                else
                {
                    return true;
                }
            }
            catch (Exception e)
            {
                // Exceptions from the WCF attempt become an error box and a false return, so
                // callers only ever see the boolean result.
                m_wcfconnection = null;
                MessageBoxEx.ShowErrorMessage("Unable to connect to server. " + e.Message, Application.ProductName);
                return false;
            }
        }

        private static bool ConnectRemoting(String servername, int port)
        {
            string appCube = "DbCaptureClientURI";
            String remoteCube = @"tcp://" + servername + @":" + port + @"/" + appCube;
            string message = "";

            try
            {
                // Activator.GetObject only builds a Remoting proxy for the tcp URI, with no
                // network traffic. An unreachable server therefore surfaces when
                // CreateClientInteractive is invoked, and that exception lands in the catch below.
                m_dbcapClassFactory = (DbCapClassFactoryDef)Activator.GetObject(
                typeof(DbCapClassFactoryDef), remoteCube
                                     );

                m_remoteClient = m_dbcapClassFactory.CreateClientInteractive(ref message);


                // A null client comes with the server's own explanation in message, which is shown
                // unchanged before the method returns false.
                if (m_remoteClient == null)
                {
                    MessageBoxEx.ShowErrorMessage(message, Application.ProductName);
                    return false;
                }
            }
            catch (Exception e)
            {
                MessageBoxEx.ShowErrorMessage(Globals.FormattedErrorMessage(e), Application.ProductName);
                return false;
            }

            return true;
        }

        private static bool InitializeSession()
        {
            int licencestatus;
            bool b;
            // The steps run in a fixed order and stop at the first failure. The version must be
            // known before EngineInit picks its overload, and the engine is initialized before the
            // licence check. The logon token is set only when UseDbLogin is true, and the profile
            // list is loaded last. A version already set by ConnectWcf skips GetVersion.
            if (m_serverVersion == 0)
            {
                b = GetVersion();
                if (!b)
                {
                    return false;
                }
            }

            b = EngineInit();
            if (!b)
            {
                return false;
            }

            licencestatus = LicenceValidation();
            // LicenceValidation gives 0 both for a missing client and for a refused licence, and a
            // negative status is treated as failure too.
            if (licencestatus <= 0)
            {
                return false;
            }

            if (UseDbLogin() && !SetLogonToken())
            {
                return false;
            }

            if (!DisplayProfileEnvironment())
            {
                return false;
            }

            return true;
        }

        private static bool GetVersion()
        {
            int version = 0;
            string message = "";

            // Each server step in this group checks m_remoteClient first and shows the same
            // message when it is null, because the connection paths can leave it unset.
            if (m_remoteClient == null)
            {
                MessageBoxEx.ShowErrorMessage("DbCapture server connection not available", Application.ProductName);
                return false;
            }

            version = ClientIf.TryGetVersion(m_remoteClient, ref message);
            // Only a positive version is stored. A value of 0 or below shows the server message
            // and leaves m_serverVersion unchanged, so the next InitializeSession asks again.
            if (version <= 0)
            {
                MessageBoxEx.ShowErrorMessage(message, Application.ProductName);
                return false;
            }
            m_serverVersion = version;

            return true;
        }

        private static bool EngineInit()
        {
            bool b = false;
            string message = "";
            bool isGuest = false;

            // A local setting of 1 in the current user's registry hive makes the engine start as
            // guest. Any other value, including the 0 fallback, does not.
            int localDef = SyriRia.RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbCaptureAdmin\\Settings", "local", 0);

            if (localDef == 1)
            {
                isGuest = true;
            }

            if (m_remoteClient == null)
            {
                MessageBoxEx.ShowErrorMessage("DbCapture server connection not available", Application.ProductName);
                return false;
            }

            // Servers reporting version 103 or higher take the longer TryEngineInit, which also
            // passes m_runningEvn and m_dbliversion. Older servers get the shorter form; for
            // example, version 102 uses the second call.
            if (m_serverVersion >= 103)
            {
                b = ClientIf.TryEngineInit(m_remoteClient, m_runningEvn, m_dbliversion, m_clientVersion, isGuest,
                                                m_server, m_port, ref message);
            }
            else
            {
                b = ClientIf.TryEngineInit(m_remoteClient, m_clientVersion, isGuest, m_server, m_port, ref message);
            }

            if (!b)
            {
                MessageBoxEx.ShowErrorMessage(message, Application.ProductName);
                return false;
            }
            return true;
        }

        private static int LicenceValidation()
        {
            int licStatus = 0;
            string message = "";

            if (m_remoteClient == null)
            {
                MessageBoxEx.ShowErrorMessage("DbCapture server connection not available", Application.ProductName);
                return 0;
            }
            // The licence number, company name and line-level flag are written into static fields
            // by ref. Only a status of exactly 0 shows the server message; negative statuses
            // return without one, and InitializeSession treats both as failure.
            licStatus = ClientIf.TryLicenceValidation(m_remoteClient, ref m_licenseNumber, ref m_companyName,
                                                        ref m_lineLevelEnabled, ref message);

            if (licStatus == 0)
            {
                MessageBoxEx.ShowErrorMessage(message, Application.ProductName);
            }

            return licStatus;
        }

        private static bool SetLogonToken()
        {
            bool b;
            string message = "";

            if (m_remoteClient == null)
            {
                MessageBoxEx.ShowErrorMessage("DbCapture server connection not available", Application.ProductName);
                return false;
            }
            // The DbLogin server name and port are read from the local machine registry, with
            // "localhost" and "32000" as fallbacks. The port stays a string because
            // TrySetLogonToken takes it as text, and the SID comes from the current DbLogin logon.
            string serverName = SyriRia.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\Software\\ElviRa\\DbLogin", "ServerName", "localhost");
            string dbLIPort = SyriRia.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\Software\\ElviRa\\DbLogin", "ServerPort", "32000");
            string sid = m_dblilogon.GetSID();

            b = ClientIf.TrySetLogonToken(m_remoteClient, "", serverName, dbLIPort, sid, 0, 0, ref m_permissions, ref message);

            // When the token is refused, the server message is replaced by a localized
            // not-authorised text. m_CanAccessDbCapture is also cleared, so loaded profile lists
            // drop DbCapture profiles.
            if (!b)
            {
                m_CanAccessDbCapture = false;
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Msg_NotAuthoriseDbCapture"), Application.ProductName);
            }
            return b;
        }

        private static bool DisplayProfileEnvironment()
        {
            List<string[]> profilesenvList = new List<string[]>();
            string message = "";

            if (m_remoteClient == null)
            {
                MessageBoxEx.ShowErrorMessage("DbCapture server connection not available", Application.ProductName);
                return false;
            }
            bool b = false;

            // The source of the profile list follows UseDbLogin, the same choice
            // SelectProfileByName makes, so names loaded here can be looked up there.
            if (UseDbLogin())
            {
                b = ClientIf.TryDbLIGetProfiles(m_remoteClient, ref profilesenvList, ref message);
            }
            else
            {
                b = ClientIf.TryfileGetProfiles(m_remoteClient, ref profilesenvList, ref message);
            }

            if (!b)
            {
                MessageBoxEx.ShowErrorMessage(message, Application.ProductName);
                return false;
            }

            // An empty list counts as failure even when the call succeeded. m_profiles is
            // therefore loaded only when there is at least one entry, and otherwise keeps its
            // earlier content.
            if (profilesenvList.Count == 0)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("SelectProfile"), MessageFactory.GetString("NoProfilesConnect"));
                return false;
            }

            m_profiles.LoadProfiles(profilesenvList);
            return true;
        }

        public static DbCapAdmin.ProfileData SelectProfileByName(string name)
        {
            bool success = false;
            string message = "";
            if (m_remoteClient == null)
            {
                MessageBoxEx.ShowErrorMessage("DbCapture server connection not available", Application.ProductName);
                return null;
            }
            string[] profileData = null;

            // Every failure returns null after a message box, so callers need only a null check.
            // On success, the server's string array is handed to ProfileData.SetData as received.
            if (UseDbLogin())
            {
                success = ClientIf.TryDbLISelectProfileByName(m_remoteClient, name, ref profileData, ref message);
            }
            else
            {
                success = ClientIf.TryfileSelectProfileByName(m_remoteClient, name, ref profileData, ref message);
            }

            if (!success)
            {
                MessageBoxEx.ShowErrorMessage(message, Application.ProductName);
                return null;
            }
            DbCapAdmin.ProfileData profile = new DbCapAdmin.ProfileData();
            profile.SetData(profileData);

            return profile;
        }

        /// <summary>
        /// Add a new scan profile.
        /// </summary>
        /// <param name="profile">The scan profile to be added.</param>
        /// <returns>The scan profile list.</returns>
        public static ScanProfiles AddScanProfile(ScanProfile profile)
        {
            // The list is loaded from the same scope as the profile, so a personal profile is
            // never added to the global list, nor the other way round. A null load, such as an
            // unreadable user XML, stops here without writing.
            ScanProfiles profiles = LoadScanProfiles(profile.IsGlobal);
            if (profiles == null)
            {
                return null;
            }

            // A ProfileId that is already present turns the add into UpdateScanProfile. That
            // method loads the list again itself, so the copy loaded here is dropped.
            if (profiles.GetProfileIndex(profile.ProfileId) > -1)
            {
                return UpdateScanProfile(profile);
            }

            profiles.Add(profile);

            // The whole list is serialized and read back so that only the inner XML of the
            // ScanProfiles element is kept. The stored branch is therefore always the full list,
            // never a single profile.
            string xmlData = SerializeObject(profiles, typeof(ScanProfiles));
            xmlData = xmlData.Trim();
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlData);
            XmlNode newXMLtoSave = doc.SelectSingleNode("//ScanProfiles");
            // Remark: when save xml to Otiris, <?xml version='1.0' encoding='utf-8'?> tag will cause error.
            // Therefore, we are removing this.
            string xmlToSave = string.Format("<ScanProfiles>{0}</ScanProfiles>", newXMLtoSave.InnerXml);

            if (newXMLtoSave != null)
            {
                int rv = -1;
                if (!profile.IsGlobal)
                {
                    // Personal profiles are written as the ScanProfiles branch of the user's
                    // application XML. userXML is emptied and _scanProfiles is pointed at the new
                    // list before rv is checked, so both already reflect the add even when the
                    // write fails.
                    rv = SyriRia.DbLoginIf.DbCSSetCurUserAppBranchXML(m_currEnvironment, ApplicationName, "ScanProfiles", 1, xmlToSave);
                    userXML = "";
                    _scanProfiles = profiles;
                }
                else
                {
                    // Global profiles live inside the environment's application XML, so the whole
                    // document is read, the branch patched and the whole document written back.
                    // The read starts with a 32000-character buffer whose capacity is passed as
                    // envXMLsize.
                    StringBuilder envXML = new StringBuilder(32000);
                    int envXMLsize = envXML.Capacity;
                    rv = SyriRia.DbLoginIf.DbCSGetEnvAppXML(m_currEnvironment, ApplicationName, envXML, ref envXMLsize);
                    // On return code 13 the read is repeated once with a buffer sized to the
                    // envXMLsize reported by the first call; any other failure stops here, so the
                    // settings that could not be read are not written over.
                    if (rv == 13)
                    {
                        envXML = new StringBuilder(envXMLsize);
                        rv = SyriRia.DbLoginIf.DbCSGetEnvAppXML(m_currEnvironment, ApplicationName, envXML, ref envXMLsize);
                    }

                    if (rv != 0)
                    {
                        MessageBoxEx.ShowErrorMessage(SyriRia.DbLoginIf.ConvertErrorToString(rv), Application.ProductName);
                        return null;
                    }

                    XmlDocument appXmlDoc = new XmlDocument { XmlResolver = null };

                    string branchName = "DbScanner//CONFIGURATION//ScanProfiles";
                    string xmlstr = envXML.ToString();
                    if(string.IsNullOrEmpty(xmlstr))
                    {
                        // An empty environment XML is replaced by a bare DbScanner root, so that
                        // the first global profile can create the structure below it.
                        xmlstr = "<DbScanner/>";
                    }
                    appXmlDoc.LoadXml(xmlstr);

                    XmlNode branchNode = appXmlDoc.SelectSingleNode(branchName);
                    if (branchNode != null)
                    {
                        // Update Branch.
                        xmlToSave = newXMLtoSave.InnerXml;
                        // When the branch exists, its children are replaced by the new list's
                        // children and the ScanProfiles element itself is kept.
                        branchNode.InnerXml = xmlToSave;
                    }
                    else
                    {
                        // Add Branch.
                        XmlNode appEnvNode = appXmlDoc.SelectSingleNode("DbScanner//CONFIGURATION") ?? appXmlDoc.DocumentElement.AppendChild(appXmlDoc.CreateElement("CONFIGURATION"));
                        // Without a branch, a CONFIGURATION element is looked for anywhere under
                        // DbScanner, or else appended to the document root, and the full
                        // ScanProfiles element is appended to its inner XML. For example,
                        // <DbScanner/> becomes
                        // <DbScanner><CONFIGURATION><ScanProfiles>…</ScanProfiles></CONFIGURATION></DbScanner>.
                        appEnvNode.InnerXml += xmlToSave;
                    }

                    xmlData = appXmlDoc.InnerXml;
                    // Unlike the personal path, a global write does not touch _scanProfiles.
                    rv = SyriRia.DbLoginIf.DbCSSetEnvAppXML(m_currEnvironment, ApplicationName, xmlData);
                }

                if (rv != 0)
                {
                    MessageBoxEx.ShowErrorMessage(SyriRia.DbLoginIf.ConvertErrorToString(rv), Application.ProductName);
                    return null;
                }
            }
            return profiles;
        }

        /// <summary>
        /// Import a scan profile.
        /// </summary>
        /// <param name="importList">The scan profiles to be imported.</param>
        /// <returns>The scan profile list.</returns>
        public static ScanProfiles ImportScanProfiles(ScanProfiles importList)
        {
            int index;
            // Imports always go to the personal list, and the global list is never loaded. Every
            // imported profile has IsGlobal set to false on the caller's own objects.
            ScanProfiles profiles = LoadScanProfiles(false);
            if (profiles == null)
            {
                return null;
            }

            //Merge profile
            foreach (ScanProfile p in importList)
            {
                // Profiles are matched by ProfileId: an existing id is replaced in place and a new
                // one is appended. For example, stored ids {A, B} and imported {B, C} give {A, B',
                // C} in that order.
                index = profiles.GetProfileIndex(p.ProfileId);
                p.IsGlobal = false;

                if (index < 0)
                {
                    profiles.Add(p);
                }
                else
                {
                    profiles[index] = p;
                }
            }

            string xmlData = SerializeObject(profiles, typeof(ScanProfiles));
            xmlData = xmlData.Trim();
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlData);
            XmlNode newXMLtoSave = doc.SelectSingleNode("//ScanProfiles");
            // Remark: when save xml to Otiris, <?xml version='1.0' encoding='utf-8'?> tag will cause error.
            // Therefore, we are removing this.
            string xmlToSave = string.Format("<ScanProfiles>{0}</ScanProfiles>", newXMLtoSave.InnerXml);

            int rv = -1;

            // userXML is emptied whether or not the write succeeded, while _scanProfiles moves to
            // the merged list only on success.
            rv = SyriRia.DbLoginIf.DbCSSetCurUserAppBranchXML(m_currEnvironment, ApplicationName, "ScanProfiles", 1, xmlToSave);
            userXML = "";
            if (rv != 0)
            {
                MessageBoxEx.ShowErrorMessage(SyriRia.DbLoginIf.ConvertErrorToString(rv), Application.ProductName);
                return null;
            }
            _scanProfiles = profiles;
            return profiles;
        }

        /// <summary>
        /// Update a scan profile.
        /// </summary>
        /// <param name="profile">The scan profile to be updated.</param>
        /// <returns>The scan profile list.</returns>
        public static ScanProfiles UpdateScanProfile(ScanProfile profile)
        {
            ScanProfiles profiles = LoadScanProfiles(profile.IsGlobal);
            if (profiles == null)
            {
                return null;
            }

            // An id not found in the scope's list returns null with no message and no write. A
            // personal profile with IsGlobal set to true therefore fails here, because the global
            // list is searched.
            int index = profiles.GetProfileIndex(profile.ProfileId);

            if (index != -1)
            {
                // For personal profiles this is the same list object that LoadLocalScanProfiles
                // stored in _scanProfiles when the branch existed. The in-place replacement is
                // therefore visible there before anything is written.
                profiles[index] = profile;
            }
            else
            {
                return null;
            }

            string xmlData = SerializeObject(profiles, typeof(ScanProfiles));
            xmlData = xmlData.Trim();
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xmlData);

            XmlNode newXMLtoSave = doc.SelectSingleNode("//ScanProfiles");
            // Remark: when save xml to Otiris, <?xml version='1.0' encoding='utf-8'?> tag will cause error.
            // Therefore, we are removing this.
            string xmlToSave = string.Format("<ScanProfiles>{0}</ScanProfiles>", newXMLtoSave.InnerXml);

            if (newXMLtoSave != null)
            {
                int rv = -1;
                if (!profile.IsGlobal)
                {
                    rv = SyriRia.DbLoginIf.DbCSSetCurUserAppBranchXML(m_currEnvironment, ApplicationName, "ScanProfiles", 1, xmlToSave);
                    userXML = "";
                }
                else
                {
                    // Uses the same read, with one retry on 13, as AddScanProfile.
                    StringBuilder envXML = new StringBuilder(32000);
                    int envXMLsize = envXML.Capacity;
                    rv = SyriRia.DbLoginIf.DbCSGetEnvAppXML(m_currEnvironment, ApplicationName, envXML, ref envXMLsize);
                    if (rv == 13)
                    {
                        envXML = new StringBuilder(envXMLsize);
                        rv = SyriRia.DbLoginIf.DbCSGetEnvAppXML(m_currEnvironment, ApplicationName, envXML, ref envXMLsize);
                    }

                    if (rv != 0)
                    {
                        MessageBoxEx.ShowErrorMessage(SyriRia.DbLoginIf.ConvertErrorToString(rv), Application.ProductName);
                        return null;
                    }

                    XmlDocument appXmlDoc = new XmlDocument { XmlResolver = null };
                    string branchName = "DbScanner//CONFIGURATION//ScanProfiles";
                    string xmlstr = envXML.ToString();
                    appXmlDoc.LoadXml(xmlstr);

                    XmlNode branchNode = appXmlDoc.SelectSingleNode(branchName);
                    // Only an existing branch is updated. When it is missing, no branch is created
                    // and the environment XML is written back as it was read.
                    if (branchNode != null)
                    {
                        // Update Branch.
                        xmlToSave = newXMLtoSave.InnerXml;
                        branchNode.InnerXml = xmlToSave;
                    }

                    xmlData = appXmlDoc.InnerXml;
                    rv = SyriRia.DbLoginIf.DbCSSetEnvAppXML(m_currEnvironment, ApplicationName, xmlData);
                }

                if (rv != 0)
                {
                    MessageBoxEx.ShowErrorMessage(SyriRia.DbLoginIf.ConvertErrorToString(rv), Application.ProductName);
                    return null;
                }
            }

            return profiles;
        }

        /// <summary>
        /// Load scan profiles.
        /// </summary>
        /// <param name="isGlobal">Save as global profile or a personal profile</param>
        /// <returns>A list of scan profiles</returns>
        public static ScanProfiles LoadScanProfiles(bool isGlobal)
        {
            // The two loaders differ on failure. The global one swallows exceptions and returns
            // what it has built, while the personal one returns null when the user XML cannot be
            // read; callers such as AddScanProfile stop on null.
            if (isGlobal)
            {
                return LoadGlobalScanProfiles();
            }
            else
            {
                return LoadLocalScanProfiles();
            }
        }

        /// <summary>
        /// Load destination fields from a saved destination table.
        /// </summary>
        /// <param name="profileName">The source profile.</param>
        /// <param name="tableName">The table name.</param>
        /// <param name="desType">The destination type.</param>
        /// <returns>The destination fields if found</returns>
        public static List<DestinationField> LoadDestinationFields(string profileName, string tableName, DestinationType desType)
        {
            // Only personal profiles are searched, and the result comes from the first table in
            // the named profile whose name matches exactly. A missing list, profile or table gives
            // the empty list created here.
            List<DestinationField> fields = new List<DestinationField>();

            // The result is null when the user XML cannot be read.
            ScanProfiles profiles = LoadLocalScanProfiles();

            if (profiles != null)
            {
                ScanProfile profile = profiles.GetProfileByName(profileName);

                if (profile != null)
                {
                    DestinationTable destTable = profile.Tables.Find(des => des.TableName == tableName);

                    if (destTable != null)
                    {
                        // The table's own Fields list is returned, not a copy, so changes made by
                        // the caller alter the loaded profile object.
                        fields = destTable.Fields;
                    }
                }
            }
            return fields;
        }

        /// <summary>
        /// Load all global scan profiles.
        /// </summary>
        /// <returns>A list of scan profiles</returns>
        private static ScanProfiles LoadGlobalScanProfiles()
        {
            // Any exception is swallowed, leaving profiles as the empty list created here unless
            // deserialization has already replaced it. The read is judged only by whether its
            // buffer parses: content that does not parse ends in the empty catch.
            ScanProfiles profiles = new ScanProfiles();
            int rv = -1;
            StringBuilder envXML = new StringBuilder(32000);
            int envXMLsize = envXML.Capacity;
            try
            {
                rv = SyriRia.DbLoginIf.DbCSGetEnvAppXML(m_currEnvironment, ApplicationName, envXML, ref envXMLsize);
                if (rv == 13)
                {
                    envXML = new StringBuilder(envXMLsize);
                    rv = SyriRia.DbLoginIf.DbCSGetEnvAppXML(m_currEnvironment, ApplicationName, envXML, ref envXMLsize);
                }

                XmlDocument appXmlDoc = new XmlDocument { XmlResolver = null };
                string branchName = "DbScanner//CONFIGURATION//ScanProfiles";
                string xmlstr = envXML.ToString();

                appXmlDoc.LoadXml(xmlstr);

                XmlNode branchNode = appXmlDoc.SelectSingleNode(branchName);

                if (branchNode != null)
                {
                    // Newlines are stripped on the stored node itself. Its children are then
                    // wrapped in a ScanProfiles root so that the deserializer receives a single
                    // element.
                    branchNode.InnerXml = branchNode.InnerXml.Replace("\n", "");
                    // Add root node before to deserialize.
                    xmlstr = string.Format("<ScanProfiles>{0}</ScanProfiles>", branchNode.InnerXml);
                    profiles = (ScanProfiles)DeserializeObject(xmlstr, typeof(ScanProfiles));
                    // Profiles whose destination is DbCapture are removed whenever there is no
                    // DbCapture connection or no access to it, so in that case the returned list
                    // holds none of them.
                    if (!isConnectDbCapture || !m_CanAccessDbCapture)
                    {
                        ExceptDbCaptureProfile(profiles);
                    }
                }
            }
            catch
            {
            }

            return profiles;
        }

        /// <summary>
        /// Load all local scan profiles created by the user.
        /// </summary>
        /// <returns>A list of scan profiles</returns>
        private static ScanProfiles LoadLocalScanProfiles()
        {
            // Starts as an empty list, which a user without stored profiles gets. A user XML that
            // cannot be read gives null, as a stored branch that cannot be read does.
            ScanProfiles profiles = new ScanProfiles();

            // m_currEnvironment is used as an XPath step under USERDATA. A value that is not a
            // valid element name throws and gives null, like any other failure here.
            try
            {
                XmlDocument doc = new XmlDocument { XmlResolver = null };
                string xmlDoc = GetUserXML();

                XmlNode rootNode;

                string nodeName = "USERDATA//" + m_currEnvironment + "//DbScanner//ScanProfiles";

                doc.LoadXml(xmlDoc);
                rootNode = doc.SelectSingleNode("USER");

                // A document without a USER root makes rootNode null; the resulting exception is
                // caught and null is returned.
                XmlNode branchNode = rootNode.SelectSingleNode(nodeName);

                if (branchNode != null)
                {
                    branchNode.InnerXml = branchNode.InnerXml.Replace("\n", "");
                    // Add root node before to deserialize.
                    string xml = string.Format("<ScanProfiles>{0}</ScanProfiles>", branchNode.InnerXml);
                    profiles = (ScanProfiles)DeserializeObject(xml, typeof(ScanProfiles));
                    if (!isConnectDbCapture || !m_CanAccessDbCapture)
                    {
                        ExceptDbCaptureProfile(profiles);
                    }
                    // _scanProfiles is replaced only when a stored branch exists. A user with no
                    // branch gets a new empty list, while _scanProfiles keeps its earlier value.
                    _scanProfiles = profiles;
                }
            }
            catch
            {
                return null;
            }

            return profiles;
        }

        /// <summary>
        /// Delete a scan profile.
        /// </summary>
        /// <param name="profile">The scan profile to be deleted.</param>
        /// <returns>The new scan profile list.</returns>
        public static ScanProfiles DeleteScanProfile(ScanProfile profile)
        {
            // Only the first profile with a matching id is removed, and the break ends the loop
            // before the enumerator sees the changed list. An id that matches nothing still writes
            // the unchanged list back.
            ScanProfiles profiles = LoadScanProfiles(profile.IsGlobal);
            if (profiles != null)
            {
                foreach (ScanProfile p in profiles)
                {
                    if (p.ProfileId == profile.ProfileId)
                    {
                        profiles.Remove(p);
                        break;
                    }
                }

                string xmlData = SerializeObject(profiles, typeof(ScanProfiles));
                xmlData = xmlData.Trim();
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(xmlData);

                XmlNode newXMLtoSave = doc.SelectSingleNode("//ScanProfiles");
                // Remark: when save xml to Otiris, <?xml version='1.0' encoding='utf-8'?> tag will cause error.
                // Therefore, we are removing this.
                string xmlToSave = string.Format("<ScanProfiles>{0}</ScanProfiles>", newXMLtoSave.InnerXml);

                if (newXMLtoSave != null)
                {
                    int rv = -1;
                    if (!profile.IsGlobal)
                    {
                        // As in AddScanProfile, userXML and _scanProfiles change before rv is
                        // checked.
                        rv = SyriRia.DbLoginIf.DbCSSetCurUserAppBranchXML(m_currEnvironment, ApplicationName, "ScanProfiles", 1, xmlToSave);
                        userXML = "";
                        _scanProfiles = profiles;
                    }
                    else
                    {
                        StringBuilder envXML = new StringBuilder(32000);
                        int envXMLsize = envXML.Capacity;
                        rv = SyriRia.DbLoginIf.DbCSGetEnvAppXML(m_currEnvironment, ApplicationName, envXML, ref envXMLsize);
                        if (rv == 13)
                        {
                            envXML = new StringBuilder(envXMLsize);
                            rv = SyriRia.DbLoginIf.DbCSGetEnvAppXML(m_currEnvironment, ApplicationName, envXML, ref envXMLsize);
                        }

                        if (rv != 0)
                        {
                            MessageBoxEx.ShowErrorMessage(SyriRia.DbLoginIf.ConvertErrorToString(rv), Application.ProductName);
                            return null;
                        }

                        XmlDocument appXmlDoc = new XmlDocument { XmlResolver = null };
                        string branchName = "DbScanner//CONFIGURATION//ScanProfiles";
                        string xmlstr = envXML.ToString();

                        appXmlDoc.LoadXml(xmlstr);

                        XmlNode branchNode = appXmlDoc.SelectSingleNode(branchName);

                        // A missing global branch is not created, so the environment XML goes back
                        // as it was read.
                        if (branchNode != null)
                        {
                            // Update Branch.
                            branchNode.InnerXml = newXMLtoSave.InnerXml;
                        }
                        xmlData = appXmlDoc.InnerXml;
                        rv = SyriRia.DbLoginIf.DbCSSetEnvAppXML(m_currEnvironment, ApplicationName, xmlData);
                    }

                    if (rv != 0)
                    {
                        MessageBoxEx.ShowErrorMessage(SyriRia.DbLoginIf.ConvertErrorToString(rv), Application.ProductName);
                        return null;
                    }
                }
            }
            else
            {
                // A null load returns null here without any message.
                return null;
            }
            return profiles;
        }

        private static void ExceptDbCaptureProfile(ScanProfiles profiles)
        {
            // The loop runs over a copied List, so Remove on the original collection does not
            // break the enumeration. Every profile whose Destination is DbCapture is removed from
            // the list passed in, which the caller goes on using.
            foreach (ScanProfile profile in profiles.Cast<ScanProfile>().ToList())
            {
                if (profile.Destination == DestinationType.DbCapture)
                {
                    profiles.Remove(profile);
                }
            }
        }
        #endregion

        public static DocumentSets LoadDocumentSets(bool isGlobal)
        {
            // Each scope has its own static cache. The first call for a scope reads the stored
            // XML, and later calls return the same object without reading again. Only null
            // triggers a read, so a cached empty list counts as loaded.
            if (isGlobal)
            {

                if (_globalDocumentSetList == null)
                {
                    _globalDocumentSetList = LoadGlobalDocumentSets();
                }

                return _globalDocumentSetList;
            }
            else
            {
                if (_localDocumentSetList == null)
                {
                    _localDocumentSetList = LoadLocalDocumentSets();
                }

                return _localDocumentSetList;
            }
        }

        private static DocumentSets LoadLocalDocumentSets()
        {
            // Reads the DocumentSets branch for the current environment from the user XML, in the
            // same way as LoadLocalScanProfiles. An exception before deserialization returns this
            // empty list rather than null, so LoadDocumentSets caches the empty result and does
            // not read again.
            DocumentSets documentSets = new DocumentSets();

            try
            {
                XmlDocument doc = new XmlDocument { XmlResolver = null };
                string xmlDoc = GetUserXML();

                string nodeName = "USERDATA//" + m_currEnvironment + "//DbScanner//DocumentSets";

                XmlNode rootNode;

                doc.LoadXml(xmlDoc);
                rootNode = doc.SelectSingleNode("USER");

                XmlNode branchNode = rootNode.SelectSingleNode(nodeName);

                if (branchNode != null)
                {
                    branchNode.InnerXml = branchNode.InnerXml.Replace("\n", "");
                    // Add root node before to deserialize.
                    string xml = string.Format("<DocumentSets>{0}</DocumentSets>", branchNode.InnerXml);
                    // Document sets are not filtered by the DbCapture connection state, unlike
                    // scan profiles.
                    documentSets = (DocumentSets)DeserializeObject(xml, typeof(DocumentSets));
                }
            }
            catch
            {
                return documentSets;
            }

            return documentSets;
        }
    }
}
