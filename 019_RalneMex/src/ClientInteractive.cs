/*
 * Serves one client session of a document-capture server by holding an engine object in
 * m_comengine and passing it to the static EngineIf helpers that do the work. The constructor
 * creates the engine and loads every system profile. An EngineInit variant then reads the queue
 * folders and checks the background processor version. A logon follows, either fileLogon or one of
 * the DbLISetLogonToken variants, which use DbLoginInterface and fill the allowed-profile list.
 * After a profile is selected into m_profile, documents open into m_document with m_queueentry and
 * a page snapshot in m_pages, and CloseDocument writes changes back before the next open. Queue
 * batch actions, profile and template file maintenance and SQL helpers share registry settings
 * read through QuaneRo.RegEdit, and CloseSession releases the engine.
 */
using System;
using System.IO;
using System.Text;
using System.Diagnostics;
using System.Collections.Generic;
using System.Reflection;
using DbCapCommon;
using DbCapRemote;

using V1DocumentList;

using VBA;


namespace RalneMex
{
   public partial class ClientInteractive : ClientInteractiveDef
   {
      /// <summary>
      /// Registry key for the component settings read throughout: ActiveXExe, UseDatabase, DbLogin,
      /// QueueDir, QueueRemoteDir, TemplateDir, ProfileDir, DbFormDir, DbFormCmd, ExportedDir and
      /// CheckBackProcessor.
      /// </summary>
      private const string REGCOMPONENT = "HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture Server\\Default";
      /// <summary>
      /// Registry key whose .NETConnectionToDatabase value gives the connection string used by
      /// UpdateDocumentAddTableTags and SQLExecuteQueryData.
      /// </summary>
      private const string REGSQLDB = "HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture Server\\Database";

      // ref to .Net type
      private System.Type m_tDbCapture = null;

      System.Object m_Connection = null;

      /// <summary>
      /// Document currently open in the session. OpenDocumentEx and both OpenFirstAvailableDocument
      /// overloads set it, and CloseDocument resets it to null, so a non-null value means the next
      /// open must close it first.
      /// </summary>
      private Document m_document = null; 
      /// <summary>
      /// Queue entry header of the open document, rebuilt from the engine on every successful open.
      /// CloseDocument reads its DocId and DBCState and leaves it in place after closing.
      /// </summary>
      private QueueEntry m_queueentry = null;
      /// <summary>
      /// Copy of the page list taken right after an open. CloseDocument compares the live page list
      /// against it to decide whether the .dl page file must be rewritten.
      /// </summary>
      private DListBase m_pages = null;
      /// <summary>
      /// Engine object that every EngineIf call works on. It is null when creation failed or after
      /// CloseSession, and COMAvailable turns that state into an error message.
      /// </summary>
      private object m_comengine = null;
      /// <summary>
      /// Profile selected for the session. OpenFirstAvailableDocument refuses to run while it is
      /// null, and the template manager receives it when a single profile is checked.
      /// </summary>
      private Profile m_profile = null;
      /// <summary>
      /// Session id returned by the engine logon in fileLogon; zero means the logon failed.
      /// </summary>
      private int m_sid = 0;
      /// <summary>
      /// Permission bit mask in the older numeric scheme. CloseDocument tests its bit of value 1,
      /// and each new Document receives the whole mask.
      /// </summary>
      private int m_permissions = 0;
      /// <summary>
      /// Every profile known to the engine, filled by GetAllProfiles in the constructor;
      /// FindProfile(string) searches only this list.
      /// </summary>
      private List<Profile>     m_profiles = new List<Profile>();
      /// <summary>
      /// Subset of m_profiles named in the user's ProfilesAllowed data, rebuilt by the private
      /// DbLIGetProfiles. Restricted profile selection only accepts names found here.
      /// </summary>
      private List<Profile>     m_allowedprofiles = new List<Profile>();
      /// <summary>
      /// Profiles rebuilt from the engine after a first selection. Every select method searches
      /// this list first, so a profile's engine data is fetched at most once per session.
      /// </summary>
      private List<Profile>     m_cachedprofiles = new List<Profile>();

      /// <summary>
      /// License details cached by the LicenceValidation methods, and only after the engine reports
      /// a non-zero license type.
      /// </summary>
      private string m_licensenumber = "";
      private string m_companyname = "";
      private bool m_linelevelenabled = false;
      private bool m_ocrenabled = false;
      private bool m_pdfsupport = false;
      private string m_username = "";
      /// <summary>
      /// Folder prefix for the remote view of the queue. SetQueueDir replaces it from
      /// QueueRemoteDir; it starts the first page row and is returned by GetRemotePath.
      /// </summary>
      private string m_queueremoteref = "";
      /// <summary>
      /// Local queue folder, replaced by SetQueueDir from QueueDir and joined with the document id
      /// to give each open document's page folder.
      /// </summary>
      private string m_queuelocalref = "";
      /// <summary>
      /// Server version reported by GetVersion. It starts at 109 and is passed by reference into
      /// the queue engine calls, which can therefore change it.
      /// </summary>
      private int m_serverversion = 109;
      /// <summary>
      /// Client version handed to the engine and used when profile data is serialised for the
      /// client; EngineInitLocal overwrites the default of 100.
      /// </summary>
      private int m_clientversion = 100;
      /// <summary>
      /// Comma-separated profile names from the user's ProfilesAllowed field, parsed by the private
      /// DbLIGetProfiles.
      /// </summary>
      private string m_string_profiles = "";

      /// <summary>
      /// Message from the constructor when engine creation or profile loading fails, read back
      /// through GetLastErrorMessage.
      /// </summary>
      private string m_lasterrormessage = "";
      /// <summary>
      /// Login environment and interface version, both set by EngineInitLocal. GetUserDataField
      /// uses the environment-scoped lookup only when the version is 2 or more.
      /// </summary>
      private string m_dblienvironment = "";
      private int m_dbliversion = 0;

      /// <summary>
      /// Template manager created on first use by TemplateManagerCheckProfile and kept for the
      /// session, so profiles added to it stay loaded across calls.
      /// </summary>
      private TemplateManager m_tplmanager = null;
      private object m_lock = new object();


      /// <summary>
      /// Returns only what the constructor recorded; the later methods report through their own
      /// strerrmsg parameters and do not update this field.
      /// </summary>
      public string GetLastErrorMessage()
      {
         return m_lasterrormessage;
      }

      // public properties

      public string QueueRemoteRef
      {
         set { m_queueremoteref = value; }
         get{ return m_queueremoteref; }
      }

      public string QueueLocalRef
      {
         set { m_queuelocalref = value; }
         get{ return m_queuelocalref; }
      }

      /// <summary>
      /// Creates the engine in-process from the DbCaptureVB library. On any exception it leaves
      /// m_comengine null, returns false and puts the exception text after a fixed installation
      /// hint in strerrmsg.
      /// </summary>
      public bool CreateEngineActiveXDll(ref string strerrmsg)
      {
         try
         {
            m_comengine = new DbCaptureVB.EngineClass();
            return true;
         }
         catch (Exception ex)
         {
            strerrmsg = "Unable to reference DbCaptureVB.dll, check DbCapture installation\r\n" + ex.Message;
            Console.WriteLine(strerrmsg);
            m_comengine = null;
            return false;
         }
      }



      /// <summary>
      /// Lets a caller swap in a different engine object; every later EngineIf call and
      /// CloseSession work on whatever is stored here.
      /// </summary>
      public object COMEngine
      {
         set { m_comengine = value; }
         get { return m_comengine; }
      }

      public string UserName
      {
         set { m_username = value; }
         get { return m_username; }
      }

      public int Permissions
      {
         set { m_permissions = value; }
         get { return m_permissions; }
      }

      public string LicenseNumber
      {
         set { m_licensenumber = value; }
         get { return m_licensenumber; }
      }

      public string CompanyName
      {
         set { m_companyname = value; }
         get { return m_companyname; }
      }

      public bool LineLevelEnabled
      {
         set { m_linelevelenabled = value; }
         get { return m_linelevelenabled; }
      }

      public List<Profile> Profiles
      {
         set { m_profiles = value; }
         get { return m_profiles; }
      }

      public Profile Profile
      {
         set { m_profile = value; }
         get { return m_profile; }
      }

      /// <summary>
      /// The setter casts to the concrete Document type. A DocumentDef of another type throws
      /// InvalidCastException, and null clears the open document without closing it in the engine.
      /// </summary>
      public DocumentDef Document
      {
         set 
         {
            m_document = (Document)value; 
         }
         get { return m_document; }
      }

      public override DocumentDef GetDocument()
      {
         Globals.LogServerEvent("ClientDef.Document GetDocument", true, 1);
         return m_document;
      }


      public QueueEntry QueueEntry
      {
         set { m_queueentry = value; }
         get { return m_queueentry; }
      }

      /// <summary>
      /// Chooses how the engine is hosted from the ActiveXExe setting. That setting defaults to
      /// "1", which selects the executable-based creator, and any other value selects
      /// CreateEngineActiveXDll. The default queue paths are set and the full profile list loaded
      /// only when creation succeeds. A failure leaves m_comengine null and the reason in
      /// m_lasterrormessage.
      /// </summary>
      public ClientInteractive()
      {
         string strerrmsg = "";
         bool bcreated = false;
         string activex = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "ActiveXExe", "1");
         if (activex == "1")
            bcreated = CreateEngineActiveXExe(ref strerrmsg);
         else bcreated = CreateEngineActiveXDll(ref strerrmsg);
         if (!bcreated)
         {
            m_lasterrormessage = strerrmsg;
            Console.WriteLine(m_lasterrormessage);
            m_comengine = null;
         }
         else
         {
            // Initial queue folders; SetQueueDir replaces them from the registry when an
            // EngineInit variant runs.
            m_queueremoteref = "d:\\elvira\\DbCapture\\queue1\\";
            m_queuelocalref = "d:\\elvira\\DbCapture\\queue1\\";
            m_profiles = new List<Profile>();
            // Profile loading errors land in m_lasterrormessage, but the constructor finishes
            // either way, possibly with an empty or partial m_profiles.
            GetAllProfiles(ref m_lasterrormessage);
         }
      }

      // public members
      public override int fileLogon(string username, string password, ref int perms, ref string strerrmsg)
      {
         // Logs on by name and password through the engine, and the returned session id is also
         // the result. Zero means failure, and then the permissions and user name stay unchanged.
         // On success perms, filled by the engine, is copied into m_permissions.
         Globals.LogServerEvent("ClientDef.fileLogon", true, 1);
         if (!COMAvailable(ref strerrmsg))
            return 0;

         m_sid = EngineIf.dbcsLogin(m_comengine, ref username, ref password, ref perms, ref strerrmsg);
         if (m_sid == 0)
            return m_sid;
         
         m_permissions = perms;
         // although filelogon does not require server logging to validate password, we must log on here to access user specific data, 
         // i.e. profiles.
         m_username = username;
         return m_sid;
      }

      /// <summary>
      /// Token logon. It connects to the login server, opens the session from the sid string and
      /// reads the user name and the ProfilesAllowed and AccessLevel fields. It converts the access
      /// level to a fixed permission mask, pushes that mask into the engine and builds the allowed
      /// profile list. The username, version and length parameters are not read; the name comes
      /// from the login session. On success the login session is logged off and disconnected before
      /// true is returned.
      /// </summary>
      public override bool DbLISetLogonToken(string username, string dbliservername, string dbliserverport, string sid, int version, int length, ref int perms, ref string strerrmsg)
      {
         Globals.LogServerEvent("ClientDef.DbLISetLogonToken", true, 1);
         if (!COMAvailable(ref strerrmsg))
            return false;

         Globals.LogServerEvent("DbCapture server DbLogin connection " + dbliservername + ":" + dbliserverport, true, 1);
         // The two unsigned constants become the client id and key handed to SetClientID inside
         // Connect.
         if (!Connect(dbliservername, dbliserverport, 0x10200u, 0x8100u, ref strerrmsg))
            return false;

         Globals.LogServerEvent("DbCapture server about to perform token logon on sid " + sid, true, 1);
         int retcode = 0;
         // DbCSSIDStrLogon returns 0 on success; any other value is reported back as an error
         // code.
         retcode = DbLoginInterface.DbLoginIf.DbCSSIDStrLogon(sid);
         if (retcode != 0)
         {
            strerrmsg = "DbLogin error accessing SID, error code " + retcode;
            return false;
         }

         string usrnm = "";
         usrnm = DbLoginInterface.DbLoginFcnWrap.GetUserName();
         if (usrnm == "")
         {
            strerrmsg = "Error occurred in DbLogin system in attempting to access session user name";
            return false;
         }

         // Up to 4000 characters are requested, and an empty result counts as not configured.
         m_string_profiles = GetUserDataField("ProfilesAllowed", 4000);
         if (m_string_profiles == "")
         {
            strerrmsg = "Profiles list has not been configured in DbLogin.";
            return false;
         }

         string accesslevel = "";
         accesslevel = GetUserDataField("AccessLevel", 64);
         if (accesslevel == "")
         {
            strerrmsg = "Access level has not been configured in DbLogin.";
            return false;
         }
         // The level matches by digit, by LEVELn or by role name; the last two ignore case through
         // ToUpper. So "input user" gives 1133 and "Level4" gives 6141. Any unmatched text,
         // including "5", falls through to 32767.
         if (accesslevel == "1" || accesslevel.ToUpper() == "LEVEL1" || accesslevel.ToUpper() == "VIEW ONLY USER")
            m_permissions = 0;
         else if (accesslevel == "2" || accesslevel.ToUpper() == "LEVEL2" || accesslevel.ToUpper() == "INPUT USER")
            m_permissions = 1133;
         else if (accesslevel == "3" || accesslevel.ToUpper() == "LEVEL3" || accesslevel.ToUpper() == "BASIC USER")
            m_permissions = 1645;
         else if (accesslevel == "4" || accesslevel.ToUpper() == "LEVEL4" || accesslevel.ToUpper() == "PRIMARY USER")
            m_permissions = 6141;
         else m_permissions = 32767;

         // The engine receives the mask by reference before perms is set, so perms reports
         // whatever value the engine leaves in m_permissions.
         EngineIf.dbcsSetAccessLevel(m_comengine, ref usrnm, ref m_permissions);
         perms = m_permissions;

         // Needs m_profiles filled by the constructor and m_string_profiles read above; it fails
         // when no listed name exists.
         if (!DbLIGetProfiles(ref strerrmsg))
            return false;

         DbLoginInterface.DbLoginIf.DbCSLogoff();
         DbLoginInterface.DbLoginIf.DisconnectFromDbLoginServer();
         Globals.LogServerEvent("ClientDef.DbLISetLogonToken successfully completed", true, 1);
         m_username = usrnm;
         return true;
      }

      /// <summary>
      /// Lighter token logon for maintenance use. It checks only that the sid opens a session with
      /// a non-empty user name, then logs off, disconnects and records the name. It does not need
      /// the engine, sets no permissions and leaves accesslevel as passed.
      /// </summary>
      public bool DbLISetLogonTokenSystemMaintenance(string username, string dbliservername, string dbliserverport, string sid, int version, int length, ref AccessLevel accesslevel, ref string strerrmsg)
      {
         string usrnm = "";
         Globals.LogServerEvent("ClientDef.DbLISetLogonTokenSystemMaintenance", true, 1);
         Globals.LogServerEvent("DbCapture server DbLogin connection " + dbliservername + ":" + dbliserverport, true, 1);
         if (!Connect(dbliservername, dbliserverport, 0x10200u, 0x8100u, ref strerrmsg))
            return false;

         Globals.LogServerEvent("DbCapture server about to perform token logon on sid " + sid, true, 1);
         int retcode = 0;
         retcode = DbLoginInterface.DbLoginIf.DbCSSIDStrLogon(sid);
         if (retcode != 0)
         {
            strerrmsg = "DbLogin error accessing SID, error code " + retcode;
            return false;
         }

         usrnm = DbLoginInterface.DbLoginFcnWrap.GetUserName();
         if (usrnm == "")
         {
            DbLoginInterface.DbLoginIf.DbCSLogoff();
            DbLoginInterface.DbLoginIf.DisconnectFromDbLoginServer();
            strerrmsg = "Error occurred in DbLogin system in attempting to access session user name";
            return false;
         }
         
         DbLoginInterface.DbLoginIf.DbCSLogoff();
         DbLoginInterface.DbLoginIf.DisconnectFromDbLoginServer();
         m_username = usrnm;
         Globals.LogServerEvent("ClientDef.DbLISetLogonTokenSystemMaintenance successfully completed", true, 1);
         return true;
      }

      /// <summary>
      /// Token logon that builds permissions from AccessLevel objects. It reads the ProfilesAllowed
      /// and AccessLevel fields and looks the level up among the configured access levels, falling
      /// back to the fixed ApplyLevelN presets when the name is not found. The chosen level goes
      /// back through accesslevel and is converted to the older numeric mask for the engine. Every
      /// failure after the sid logon logs off and disconnects before returning false.
      /// </summary>
      public bool DbLISetLogonTokenEx(string username, string dbliservername, string dbliserverport, string sid, int version, int length, ref AccessLevel accesslevel, ref string strerrmsg)
      {
         int perms = 0;
         Globals.LogServerEvent("ClientDef.DbLISetLogonToken", true, 1);
         if (!COMAvailable(ref strerrmsg))
            return false;

         Globals.LogServerEvent("DbCapture server DbLogin connection " + dbliservername + ":" + dbliserverport, true, 1);
         if (!Connect(dbliservername, dbliserverport, 0x10200u, 0x8100u, ref strerrmsg))
            return false;

         Globals.LogServerEvent("DbCapture server about to perform token logon on sid " + sid, true, 1);
         int retcode = 0;
         retcode = DbLoginInterface.DbLoginIf.DbCSSIDStrLogon(sid);
         if (retcode != 0)
         {
            strerrmsg = "DbLogin error accessing SID, error code " + retcode;
            return false;
         }

         string usrnm = "";
         usrnm = DbLoginInterface.DbLoginFcnWrap.GetUserName();
         if (usrnm == "")
         {
            DbLoginInterface.DbLoginIf.DbCSLogoff();
            DbLoginInterface.DbLoginIf.DisconnectFromDbLoginServer();
            strerrmsg = "Error occurred in DbLogin system in attempting to access session user name";
            return false;
         }

         m_string_profiles = GetUserDataField("ProfilesAllowed", 4000);
         if (m_string_profiles == "")
         {
            DbLoginInterface.DbLoginIf.DbCSLogoff();
            DbLoginInterface.DbLoginIf.DisconnectFromDbLoginServer();
            strerrmsg = "Profiles list has not been configured in DbLogin.";
            return false;
         }

         string straccesslevel = "";
         // Here 128 characters are requested, against 64 in DbLISetLogonToken.
         straccesslevel = GetUserDataField("AccessLevel", 128);
         if (straccesslevel == "")
         {
            DbLoginInterface.DbLoginIf.DbCSLogoff();
            DbLoginInterface.DbLoginIf.DisconnectFromDbLoginServer();
            strerrmsg = "Access level has not been configured in DbLogin.";
            return false;
         }

         AccessLevels accessdata = new AccessLevels();
         // Access levels come from DbCapPerms.xml in the folder of the executing assembly. LoadXML
         // is called only when that file exists; otherwise the list is whatever a new AccessLevels
         // object holds.
         string baseDir = System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
         Globals.AppendTrailingDirSeparators(ref baseDir);
         string strpath = baseDir + "DbCapPerms.xml";
         if (System.IO.File.Exists(strpath))
         {
            if (!accessdata.LoadXML(ref strerrmsg))
            {
               DbLoginInterface.DbLoginIf.DbCSLogoff();
               DbLoginInterface.DbLoginIf.DisconnectFromDbLoginServer();
               strerrmsg = "Failed to read access levels";
               Globals.LogServerEvent(strerrmsg, true, 1);
               return false;
            }
         }
         // An empty level list ends the logon, whether it came from the file or no file was
         // loaded.
         if (accessdata.AccList.Count == 0)
         {
            DbLoginInterface.DbLoginIf.DbCSLogoff();
            DbLoginInterface.DbLoginIf.DisconnectFromDbLoginServer();
            strerrmsg = "System does not have any access levels configured.";
            Globals.LogServerEvent(strerrmsg, true, 1);
            return false;
         }

         // now find the permission level
         accesslevel = accessdata.FindAccLevel(straccesslevel);
         // The name was not found among the configured levels, so the same text matching as
         // DbLISetLogonToken picks a preset, with ApplyLevel5 for anything unmatched.
         if (accesslevel == null)
         {
            accesslevel = new AccessLevel();
            if (straccesslevel == "1" || straccesslevel.ToUpper() == "LEVEL1" || straccesslevel.ToUpper() == "VIEW ONLY USER")
               accesslevel.ApplyLevel1();
            else if (straccesslevel == "2" || straccesslevel.ToUpper() == "LEVEL2" || straccesslevel.ToUpper() == "INPUT USER")
               accesslevel.ApplyLevel2();
            else if (straccesslevel == "3" || straccesslevel.ToUpper() == "LEVEL3" || straccesslevel.ToUpper() == "BASIC USER")
               accesslevel.ApplyLevel3();
            else if (straccesslevel == "4" || straccesslevel.ToUpper() == "LEVEL4" || straccesslevel.ToUpper() == "PRIMARY USER")
               accesslevel.ApplyLevel4();
            else accesslevel.ApplyLevel5();
         }

         // The engine and Document still work with the older bit mask, so the level is converted
         // here before it is sent and stored.
         perms = MapFromNewToOldPermSystem( accesslevel );

         EngineIf.dbcsSetAccessLevel(m_comengine, ref usrnm, ref perms);
         
         m_permissions = perms;

         if (!DbLIGetProfiles(ref strerrmsg))
         {
            DbLoginInterface.DbLoginIf.DbCSLogoff();
            DbLoginInterface.DbLoginIf.DisconnectFromDbLoginServer();
            return false;
         }
         DbLoginInterface.DbLoginIf.DbCSLogoff();
         DbLoginInterface.DbLoginIf.DisconnectFromDbLoginServer();
         Globals.LogServerEvent("ClientDef.DbLISetLogonToken successfully completed", true, 1);
         m_username = usrnm;
         return true;
      }


      /// <summary>
      /// Builds a fixed three-character string by decoding a six-byte table as little-endian
      /// UTF-16, two bytes per character.
      /// </summary>
      public static string HardCodeutf16()
      {
         byte[] bytes16 = new byte[6];
         bytes16[0] = 0x41;
         bytes16[1] = 0;
         bytes16[2] = 0x6d;
         bytes16[3] = 0;
         bytes16[4] = 0xe9;
         bytes16[5] = 0;
         return Encoding.Unicode.GetString(bytes16);
      }

      /// <summary>
      /// Encodes the text as UTF-8, converts those bytes to UTF-16 and decodes them again. For
      /// strings without unpaired surrogates, the result equals the input.
      /// </summary>
      public static string UTF8toUTF16(string text)
      {
         // convert UTF-8 to UTF-16
         byte[] utf8bytes = Encoding.UTF8.GetBytes(text);
         byte[] utf16bytes = Encoding.Convert(Encoding.UTF8, Encoding.Unicode, utf8bytes);

         return Encoding.Unicode.GetString(utf16bytes);
      }

      /// <summary>
      /// Converts through Encoding.Default, the process default encoding, so characters that
      /// encoding cannot represent come back as its replacement character. The variable named
      /// utf16bytes holds bytes in that default encoding.
      /// </summary>
      public static string UTF8toASCII(string text)
      {
         Encoding utf8 = Encoding.UTF8;
         byte[] utf8bytes = utf8.GetBytes(text);

         byte[] utf16bytes = Encoding.Convert(Encoding.UTF8, Encoding.Default, utf8bytes);
         Encoding ascii = Encoding.Default;
         return ascii.GetString(utf16bytes);
      }

      // Mapping function from later versions to 4.9 permissions scheme
      private int MapFromNewToOldPermSystem(AccessLevel accesslevel)
      {
         // Converts an AccessLevel to the older mask. A read-only level gives 0. Any other level
         // starts at 8+32+64+4+1 = 109 and adds 512 for accept, 2 for delete, 1024 for on hold,
         // 2048 for reinstate and 4096 for reprocess. It also adds 400 for template extraction
         // changes, 8192 if any of four viewing or maintenance flags is set and 16384 for
         // administration. Example: accept and delete only gives 109+512+2 = 623. Every flag set
         // gives 32767, the mask DbLISetLogonToken uses for unmatched levels.
         int perms = 0;

            // if not readonly access that has conditions
         if (!accesslevel.ReadOnlyAccess)
         {
            perms += 8;
            perms += 32;
            perms += 64;
            perms += 4;
            if (!accesslevel.ReadOnlyAccess)
               perms++;
            if (accesslevel.AcceptDocument)
               perms += 512;
            if (accesslevel.DeleteDocument)
               perms += 2;
            if (accesslevel.OnHoldDocument)
               perms += 1024;
            if (accesslevel.ReinstateDocument)
               perms += 2048;
            if (accesslevel.ReprocessDocument)
               perms += 4096;
            if (accesslevel.ModifyTemplateExtraction)
               perms = perms + 256 + 16 + 128;
            if (accesslevel.ViewAllDBCStates || accesslevel.TemplateManager || accesslevel.DocumentLockMaintenance || accesslevel.AllowHiddenFields)
               perms += 8192;
            if (accesslevel.AdministrationAccess)
               perms += 16384;
         }
         return perms;
      }

      // DbLogin functions exposed here
      private string GetUserDataField(string name, int len)
      {
         // Reads a named field of the logged-on user's data, limited to len characters. From
         // interface version 2 the lookup is scoped to m_dblienvironment and the dbcapture
         // section, so an EngineInit variant must run before a token logon for that scoping to
         // apply.
         string field = "";
         if (m_dbliversion >= 2)
            field = DbLoginInterface.DbLoginFcnWrap.GetUserDataField(m_dblienvironment, "dbcapture", name, len);
         else
            field = DbLoginInterface.DbLoginFcnWrap.GetUserDataField(name, len);         
         return field;
      }

      // should it be nessesary to connect to the dblogin system
      public bool Connect(string servername, string port, uint cal, uint key, ref string strerrmsg)
      {
         // Prepares the login interface and connects; each failure sets strerrmsg and returns
         // false. A null or empty server name or port is rejected before StartIF runs, and
         // exceptions from StartIF are caught. The two calls use opposite success codes:
         // ConnectToDbLoginServer fails on 0, while SetClientID fails on anything but 0.
         if ((servername == null || servername == "") || (port == null || port == ""))
         {
            strerrmsg = "Incomplete DbLogin server details provided";
            return false;
         }
         try
         {
            DbLoginInterface.DbLoginIf.StartIF();
         }
         catch (Exception ex)
         {
            strerrmsg = "DbLogin StartIF Failed. " + ex.Message;
            return false;
         }
         
         int retcode = DbLoginInterface.DbLoginIf.ConnectToDbLoginServer(servername, port);
         if (retcode == 0)
         {
            strerrmsg = "Unable to connect to DbLogin server " + servername + ":" + port + ", contact administrator";
            return false;
         }

         retcode = DbLoginInterface.DbLoginIf.SetClientID(cal, key);
         if (retcode != 0)
         {
            strerrmsg = "Client side DbLogin set client ID failed, error code " + retcode;
            return false;
         }
         return true;
      }

      /// <summary>
      /// Forwards to the engine. -1 signals that no engine is available; otherwise the engine's own
      /// return code is passed through.
      /// </summary>
      public override int GetRejectMessage(int docid, ref string strmsg, ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.GetRejectMessage", true, 1);
         if (!COMAvailable(ref strerrmsg))
            return -1;

         return EngineIf.dbcsGetRejectMessage(m_comengine, ref docid, ref strmsg, ref strerrmsg);
      }

      /// <summary>
      /// Set by the file-based queue methods when they refuse to run. Once it is set,
      /// GetLockedQueueEntrySlots also refuses for the rest of the session.
      /// </summary>
      private bool m_qslotsrequested = false;
      /// <summary>
      /// Returns each queue entry string the engine lists, in the engine's collection order. qslots
      /// is replaced with a new list only after the engine call succeeds, so a failure leaves the
      /// caller's list as it was.
      /// </summary>
      public override bool GetLockedQueueEntrySlots(ref List<string> qslots, ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.GetLockedQueueEntrySlots", true, 1);
         if (m_qslotsrequested)
         {
            strerrmsg = "QSlots file based queue handling is no longer available, please update client to suitable version.";
            return false;
         }

         VBA.Collection gqss = null;
         if (!COMAvailable(ref strerrmsg))
            return false;

         bool bretv = EngineIf.dbcsGetQueueEntriesAndSlots(m_comengine, ref gqss, ref strerrmsg);
         if (!bretv)
            return false;

         
         qslots = new List<string>();
         // foreach casts each collection item to string, so a non-string item throws
         // InvalidCastException.
         foreach (string gq in gqss)
         {
            qslots.Add(gq);
         }
         return true;
      }

      // caution Used GetLockedQueueEntrySlots instead
      public override bool GetQueue(ref Array queue, ref Array documents, ref Array profiles, ref string strerrmsg)
      {
         // File-based queue listing. UseDatabase defaults to "1", so unless the registry value
         // holds something other than 1 or TRUE, this refuses and sets m_qslotsrequested.
         // Otherwise the three output arrays start empty and the engine fills them.
         Globals.LogServerEvent(m_username, "ClientDef.GetQueue", true, 1);

         string usedb = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "UseDatabase", "1");
         if (usedb == "1" || usedb.ToUpper() == "TRUE")
         {
            strerrmsg = "QSlots file based queue handling is no longer available, please update client to suitable version.";
            m_qslotsrequested = true;
            return false;
         }

         if (!COMAvailable(ref strerrmsg))
            return false;

         queue = Array.CreateInstance(typeof(string), 0);
         documents = Array.CreateInstance(typeof(string), 0);
         profiles = Array.CreateInstance(typeof(string), 0);

         bool bretv = EngineIf.dbcsGetQueueSlotsArrayOut(m_comengine, ref m_serverversion, ref queue, ref documents, ref profiles, ref strerrmsg);
         if (!bretv)
            return false;

         Globals.LogServerEvent(m_username, "ClientDef.GetQueue successfully completed", true, 1);
         return true;
      }


      // caution deprecated use SQLGetQueue2
      public override int SQLGetQueue(ref int dbcstate, ref bool rejected, ref Array docids, ref Array dbcstates, ref Array onholds, ref Array onholdmsgs, ref Array pagecounts, ref Array datastates, ref Array datastatemsgs, ref Array datesscanned, ref Array docs, ref string strerrmsg)
      {
         // Database queue listing with the older signature. The template id and template type
         // arrays the engine call requires are local and discarded, which is the only difference
         // from SQLGetQueue2. A negative engine code is logged and returned, and zero or positive
         // codes are returned unchanged.
         Globals.LogServerEvent(m_username, "ClientDef.SQLGetQueue", true, 1);
         if (!COMAvailable(ref strerrmsg))
            return -1;

         // Every output array is replaced by an empty array of the expected element type before
         // the call, so the engine always receives arrays of the right shape whatever the caller
         // passed.
         docids = Array.CreateInstance(typeof(int), 0);
         dbcstates = Array.CreateInstance(typeof(int), 0);        
         onholds = Array.CreateInstance(typeof(bool), 0);
         onholdmsgs = Array.CreateInstance(typeof(string), 0);
         pagecounts = Array.CreateInstance(typeof(int), 0);
         datastates = Array.CreateInstance(typeof(int), 0);
         datastatemsgs = Array.CreateInstance(typeof(string), 0);
         datesscanned = Array.CreateInstance(typeof(string), 0);
         
         docs = Array.CreateInstance(typeof(string), 0);;        

         Array primarytplids = Array.CreateInstance(typeof(string), 0);
         Array primarytpltexts = Array.CreateInstance(typeof(string), 0); 
         Array secondarytplids = Array.CreateInstance(typeof(int), 0);
         Array secondarytpltexts = Array.CreateInstance(typeof(string), 0); 
         Array templatetypes = Array.CreateInstance(typeof(int), 0); 
         Array templatetypedisplays = Array.CreateInstance(typeof(string), 0); 

         Globals.LogServerEvent(m_username, "about to COM:dbcsSQLGetQueue", false, 1);
         int retcode = EngineIf.dbcsSQLGetQueue(m_comengine, ref m_serverversion, 
             ref dbcstate, ref rejected, ref docids, ref dbcstates, ref onholds, ref onholdmsgs, ref pagecounts, 
             ref datastates, ref datastatemsgs, ref datesscanned, 
             ref primarytplids, ref primarytpltexts, ref secondarytplids, ref secondarytpltexts, ref templatetypes, ref templatetypedisplays, ref docs, 
             ref strerrmsg);
         Globals.LogServerEvent(m_username, "COM:dbcsSQLGetQueue complete", false, 1);
         
         if (retcode < 0)
         {
            Globals.LogServerEvent(strerrmsg, true, 1);
            return retcode;
         }
         Globals.LogServerEvent(m_username, "ClientDef.SQLGetQueue successfully completed", true, 1);
         return retcode;
      }


      /// <summary>
      /// Same engine call as SQLGetQueue, but the primary and secondary template ids and texts and
      /// the template type columns reach the caller. -1 means no engine; negative engine codes are
      /// logged.
      /// </summary>
      public override int SQLGetQueue2(ref int dbcstate, ref bool rejected, ref Array docids, ref Array dbcstates, ref Array onholds, ref Array onholdmsgs, ref Array pagecounts, 
          ref Array datastates, ref Array datastatemsgs, ref Array datesscanned, 
          ref Array primarytplids, ref Array primarytpltexts, ref Array secondarytplids, ref Array secondarytpltexts, 
          ref Array templatetypes, ref Array templatetypedisplays, ref Array docs, ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.SQLGetQueue", true, 1);
         if (!COMAvailable(ref strerrmsg))
            return -1;
         
         docids = Array.CreateInstance(typeof(int), 0);
         dbcstates = Array.CreateInstance(typeof(int), 0);        
         onholds = Array.CreateInstance(typeof(bool), 0);
         onholdmsgs = Array.CreateInstance(typeof(string), 0);
         pagecounts = Array.CreateInstance(typeof(int), 0);
         datastates = Array.CreateInstance(typeof(int), 0);
         datastatemsgs = Array.CreateInstance(typeof(string), 0);
         datesscanned = Array.CreateInstance(typeof(string), 0);
         
         docs = Array.CreateInstance(typeof(string), 0);

         primarytplids = Array.CreateInstance(typeof(string), 0);
         primarytpltexts = Array.CreateInstance(typeof(string), 0); 
         secondarytplids = Array.CreateInstance(typeof(int), 0);
         secondarytpltexts = Array.CreateInstance(typeof(string), 0); 
         templatetypes = Array.CreateInstance(typeof(int), 0); 
         templatetypedisplays = Array.CreateInstance(typeof(string), 0); 

         int retcode = EngineIf.dbcsSQLGetQueue(m_comengine, ref m_serverversion, 
             ref dbcstate, ref rejected, ref docids, ref dbcstates, ref onholds, ref onholdmsgs, ref pagecounts, 
             ref datastates, ref datastatemsgs, ref datesscanned, 
             ref primarytplids, ref primarytpltexts, ref secondarytplids, ref secondarytpltexts, ref templatetypes, ref templatetypedisplays, ref docs, 
             ref strerrmsg);
         
         if (retcode < 0)
         {
            Globals.LogServerEvent(strerrmsg, true, 1);
            return retcode;
         }
         Globals.LogServerEvent(m_username, "ClientDef.SQLGetQueue successfully completed", true, 1);
         return retcode;
      }

      // called when assigned session has SQL connection 
      public override bool SQLResetFailedEntries(ref string strerrmsg)
      {
         // Returns the engine's result directly; the success line is logged only when it is true.
         bool bretv = false;
         Globals.LogServerEvent(m_username, "ClientDef.SQLResetFailedEntries", true, 1);
         bretv = EngineIf.dbcsSQLResetFailedEntries(m_comengine, ref strerrmsg);
         if (bretv)
            Globals.LogServerEvent(m_username, "ClientDef.SQLResetFailedEntries successfully completed", true, 1);
         return bretv;
      }


      /// <summary>
      /// Copies a two-dimensional string array into a list of row arrays, one per first-dimension
      /// index. A 3×2 input yields three arrays of two strings each. Any Array that is not
      /// string[,] throws InvalidCastException at the cast.
      /// </summary>
      private List<string[]> ArrayToList(Array arrin)
      {
         List<string[]> arrtmp = new List<string[]>();
         string[,] objectParams = (string[,])arrin;
         int x = objectParams.GetLength(0);
	 int y = objectParams.GetLength(1);
	 for (int i = 0; i < x; i++)
         {
             string[] strary = new string[y];
	     for (int n = 0; n < y; n++)
             {
                 strary[n] = objectParams[i, n];
             }
             arrtmp.Add(strary);
	 }
         return arrtmp;
      }

      /// <summary>
      /// Mode 1 is passed to the engine for failed entries only; ResetQueueAllEntries passes 0 for
      /// all entries.
      /// </summary>
      public override bool ResetQueueFailedEntries(ref Array queue, ref Array documents, ref Array profiles, ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.ResetQueueFailedEntries", true, 1);
         return ResetQueue(1, ref queue, ref documents, ref profiles, ref strerrmsg);
      }

      public override bool ResetQueueAllEntries(ref Array queue, ref Array documents, ref Array profiles, ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.ResetQueueAllEntries", true, 1);
         return ResetQueue(0, ref queue, ref documents, ref profiles, ref strerrmsg);
      }

      /// <summary>
      /// Uses the same UseDatabase gate and empty-array preparation as GetQueue. It then asks the
      /// engine to reset queue entries in the given mode and return the resulting queue, document
      /// and profile arrays.
      /// </summary>
      private bool ResetQueue(int mode, ref Array queue, ref Array documents, ref Array profiles, ref string strerrmsg)
      {
         bool bretv = false;

         string usedb = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "UseDatabase", "1");
         if (usedb == "1" || usedb.ToUpper() == "TRUE")
         {
            strerrmsg = "QSlots file based queue handling is no longer available, please update client to suitable version.";
            m_qslotsrequested = true;
            return false;
         }

         if (!COMAvailable(ref strerrmsg))
            return false;

         queue = Array.CreateInstance(typeof(string), 0);
         documents = Array.CreateInstance(typeof(string), 0);
         profiles = Array.CreateInstance(typeof(string), 0);

         bretv = EngineIf.dbcsResetQueueArrayOut(m_comengine, ref m_serverversion, ref queue, ref documents, ref profiles, ref mode, ref strerrmsg);
         if (!bretv)
            return false;
         return true;
      }

      // caution used GetLockedQueueEntrySlots instead
      public override bool GetQueue(ref List<string[]> queue, ref List<string[]> documents, ref List<string[]> profiles, ref string strerrmsg)
      {
         // Older list-shaped queue listing. After the UseDatabase gate it fetches the three arrays
         // from the engine and requires their lengths to be equal. It then parses the document
         // strings into rows appended to documents, which must already exist.
         Globals.LogServerEvent(m_username, "ClientDef.GetQueue should not be used!!!", true, 1);

         string usedb = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "UseDatabase", "1");
         if (usedb == "1" || usedb.ToUpper() == "TRUE")
         {
            strerrmsg = "QSlots file based queue handling is no longer available, please update client to suitable version.";
            m_qslotsrequested = true;
            return false;
         }

         if (!COMAvailable(ref strerrmsg))
            return false;

         Array queue2 = Array.CreateInstance(typeof(string), 0);
         Array documents2 = Array.CreateInstance(typeof(string), 0);
         Array profiles2 = Array.CreateInstance(typeof(string), 0);
         
         bool bretv = EngineIf.dbcsGetQueueSlotsArrayOut(m_comengine, ref m_serverversion, ref queue2, ref documents2, ref profiles2, ref strerrmsg);
         if (!bretv)
            return false;

         if (queue2.Length != documents2.Length || queue2.Length != profiles2.Length)
         {
            strerrmsg = "Incorrect document data format, inconsistant collection sizes";
            return false;
         }
         // Each document string holds a state, a status message and then tag lines. Parsing stops
         // at the first null entry, and the rows already added stay in documents.
         foreach (string strdoc in documents2)
         {
            string strval = strdoc;
            string strtmp = "";
            string state = "";
            string statusmsg = "";
            string[] tags = new string[0];
            int numtags = 0;

            if (strdoc == null)
               break;
            // Each NextValue call supplies one value in strtmp. strval is passed by reference, and
            // whatever it holds after the second call is treated as the tag text.
            bretv = Globals.NextValue(ref strval, ref strtmp);
            if (!bretv)
            {
               strerrmsg = "Incorrect document data format, status error";
               return false;
            }
            state = strtmp;
            bretv = Globals.NextValue(ref strval, ref strtmp);
            if (!bretv)
            {
               strerrmsg = "Incorrect document data format, status message error";
               return false;
            }
            statusmsg = strtmp;
            if (strval != null)
            {
               tags = strval.Split(new char[] { '\n' });
               numtags = tags.Length;
               // Tags must come in groups of four lines: 8 lines pass, while 6 lines fail the
               // whole call and leave earlier rows in documents.
               if ((numtags % 4) != 0)
               {
                  strerrmsg = "Incorrect document data format, tags error";
                  return false;
               }
               Console.WriteLine(tags.Length);
            }
            // The row layout is state, status message, tag count, then the tags. With four tags
            // the row has 7 entries and the tags fill indexes 3 to 6, because nowidx is
            // incremented before each store. With no tag text the row has 3 entries and a count of
            // "0".
            int nowidx = 2;
            string[] docarr = new string[3 + numtags];
            docarr[0] = state;
            docarr[1] = statusmsg;
            docarr[2] = numtags.ToString();
            foreach (string tag in tags)
            {
               nowidx++;
               docarr[nowidx] = tag;
            }
            documents.Add( docarr );
         }
         return true;
      }


      /// <summary>
      /// Profile list taken straight from the engine. Each entry must contain a newline that is not
      /// its first character and must split into exactly two parts, name and display name. So
      /// "INV\nInvoices" becomes ["INV","Invoices"], while entries with a second newline are
      /// skipped. Rows are appended to the caller's list, which must not be null.
      /// </summary>
      public override bool fileGetProfiles(ref List<string[]> profiles, ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.fileGetProfiles", true, 1);

         if (!COMAvailable(ref strerrmsg))
            return false;
         Array profarray = Array.CreateInstance(typeof(string), 0);
         EngineIf.dbcsGetProfilesDataArrayOut(m_comengine, ref profarray);

         foreach (string profwithvalue in profarray)
         {
            if (profwithvalue != null)
            {
               int indx = profwithvalue.IndexOf( "\n" );
               // Once IndexOf has found the newline, indx <= Length - 1 always holds; the useful
               // test is indx > 0, which rejects a leading newline.
               if (indx > 0 && indx <= profwithvalue.Length - 1)
               {
                  char[] delim = { '\n' };
                  string[] info = profwithvalue.Split(delim);
                  if( info.Length == 2)
                     profiles.Add(info);
               }
            }
         }
         return true;
      }


      /// <summary>
      /// Returns name and display name pairs of the allowed profiles, building the allowed list
      /// first when it is empty. Rows are appended to the caller's list.
      /// </summary>
      public override bool DbLIGetProfiles(ref List<string[]> profiles, ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.DbLIGetProfiles", true, 1);
         if (m_allowedprofiles.Count == 0)
         {
            if (!DbLIGetProfiles(ref strerrmsg))
               return false;
         }

         foreach (Profile p in m_allowedprofiles)
         {
            string[] arr = new string[2];
            arr[0] = p.Name;
            arr[1] = p.DisplayName;
            profiles.Add(arr);
         }
         return true;
      }

      /// <summary>
      /// Rebuilds m_allowedprofiles from m_string_profiles. Each comma-separated token is trimmed;
      /// TrimStart and TrimEnd with an empty array trim white space. The token is then looked up
      /// case-insensitively in m_profiles, unknown names are skipped, and a repeated name is added
      /// again. " inv ,Missing" gives only INV when that profile exists. The method fails when no
      /// system profiles are loaded or no token matches.
      /// </summary>
      private bool DbLIGetProfiles(ref string strerrmsg)
      {
         Globals.LogServerEvent( m_username, "DbLIGetProfiles system profile count = " + m_profiles.Count + " user access profiles = " + m_string_profiles, true, 1);
         if (m_profiles.Count == 0)
         {
            strerrmsg = "Unable to find any DbCapture system profiles";
            return false;
         }
         string[] tmp1 = m_string_profiles.Split(new char[] { ',' });

         m_allowedprofiles.Clear();
         foreach (string mylstok in tmp1)
         {
            string mylstok2 = mylstok.TrimStart(new char[0]);
            mylstok2 = mylstok2.TrimEnd(new char[0]);
            Profile p = this.FindProfile(mylstok2);
            if (p != null)
            {
               m_allowedprofiles.Add(p);
            }
         }
         if (m_allowedprofiles.Count == 0)
         {
            strerrmsg = "Do not have access to any system profiles";
            return false;
         }
         return true;
      }

      /// <summary>
      /// Rebuilds m_profiles from the engine, whose profiles are numbered from 1 to
      /// COMGetNumProfiles. Any exception is caught and reported, and the profiles read before it
      /// stay in the list.
      /// </summary>
      private bool GetAllProfiles(ref string strerrmsg)
      {
         if (!COMAvailable(ref strerrmsg))
            return false;

         m_profiles.Clear();
         try
         {
            int numprofiles = EngineIf.COMGetNumProfiles(m_comengine);
            for (int delindx = 1; delindx <= numprofiles; delindx++)
            {
               Profile profile = COMCreateProfile_DLLMethod(delindx);
               m_profiles.Add(profile);
            }
         }
         catch (Exception ex)
         {
            strerrmsg = "Unable to reference server object, check DbCapture installation\r\n" + ex.Message;
            Console.WriteLine(strerrmsg);
            return false;
         }
         return true;
      }

      /// <summary>
      /// Returns the engine's dependency text, prefixed by a line holding the entry assembly's file
      /// name and file version when that version can be read. A failure while reading it, such as
      /// GetEntryAssembly returning null in a hosted process, is logged, and the engine text is
      /// returned alone.
      /// </summary>
      public override string FileDependances(ref string strerrmsg)
      {
         string version = "";
         Globals.LogServerEvent(m_username, "ClientDef.FileDependencies", true, 1);
         if (!COMAvailable(ref strerrmsg))
            return null;
         string dependances = EngineIf.dbcsFileDependances(m_comengine);

         // append dlls used use of the client
         string filename = "";
         string fullpath = "";
         try
         {
            fullpath = Assembly.GetEntryAssembly().Location;
            filename = System.IO.Path.GetFileName(fullpath);
            version = FileVersionInfo.GetVersionInfo(fullpath).FileVersion;
         }
         catch (Exception ex)
         {
            Globals.LogServerEvent(ex.ToString(), true, 1);
         }
         
         if( !string.IsNullOrEmpty(version) )
         {
            dependances = filename + " " + version + "\r\n" + dependances; 
         }
         return dependances;
      }




      /// <summary>
      /// License check through the engine. A license type of 0 means failure and leaves the cached
      /// fields untouched. Otherwise the values the engine wrote into the reference parameters are
      /// cached, and the type is returned.
      /// </summary>
      public override int LicenceValidation(ref string licensenumber, ref string companyname, ref bool linelevelenabled, ref string strerrmsg)
      {
         Globals.LogServerEvent("ClientDef.LicenceValidation", true, 1);
         if (!COMAvailable(ref strerrmsg))
            return 0;
         int lictype = EngineIf.dbcsLicenseValidation(m_comengine, ref licensenumber, ref companyname, ref linelevelenabled, ref strerrmsg);
         if (lictype == 0)
            return 0;
         m_licensenumber = licensenumber;
         m_companyname = companyname;
         m_linelevelenabled = linelevelenabled;
         Globals.LogServerEvent("ClientDef.LicenceValidation successfully completed", true, 1);
         return lictype;
      }

      // No longer in use
      public override int LicenceValidation2(ref string licensenumber, ref string companyname, ref bool linelevelenabled, ref bool pdfsupport, ref string strerrmsg)
      {
         // Same pattern as LicenceValidation, additionally caching the PDF support flag; no
         // success line is logged.
         Globals.LogServerEvent("ClientDef.LicenceValidation2", true, 1);
         if (!COMAvailable(ref strerrmsg))
            return 0;
         int lictype = EngineIf.dbcsLicenseValidation2(m_comengine, ref licensenumber, ref companyname, ref linelevelenabled, ref pdfsupport, ref strerrmsg);
         if (lictype == 0)
            return 0;
         m_licensenumber = licensenumber;
         m_companyname = companyname;
         m_linelevelenabled = linelevelenabled;
         m_pdfsupport = pdfsupport;
         return lictype;
      }

      /// <summary>
      /// Same pattern again, additionally caching the OCR and PDF flags; no success line is logged.
      /// </summary>
      public override int LicenceValidation3(ref string licensenumber, ref string companyname, ref bool linelevelenabled, ref bool ocrenabled, ref bool pdfsupport, ref string strerrmsg)
      {
         Globals.LogServerEvent("ClientDef.LicenceValidation3", true, 1);
         if (!COMAvailable(ref strerrmsg))
            return 0;
         int lictype = EngineIf.dbcsLicenseValidation3(m_comengine, ref licensenumber, ref companyname, ref linelevelenabled, ref ocrenabled, ref pdfsupport, ref strerrmsg);
         if (lictype == 0)
            return 0;
         m_licensenumber = licensenumber;
         m_companyname = companyname;
         m_linelevelenabled = linelevelenabled;
         m_ocrenabled = ocrenabled;
         m_pdfsupport = pdfsupport;
         return lictype;
      }

      /// <summary>
      /// Selects a profile by name through the engine, without the allowed-profile restriction. A
      /// result of -2 ends with false. A result of -1, unknown name, falls back to the engine's
      /// first available profile and writes its name back into name. Other results return true.
      /// </summary>
      public override bool fileSelectProfile(ref string name, ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.fileSelectProfile", true, 1);
         int retcode = 0;
         if (!COMAvailable(ref strerrmsg))
            return false;
         retcode = fileSelectProfileByName(name, ref strerrmsg);
         if (retcode == -2)
            return false;
         // now select first available
         if (retcode == -1)
         {
            Profile profileavailable = fileSelectFirstAvailableProfile(ref strerrmsg);
            if (profileavailable == null)
               return false;
            name = profileavailable.Name;
         }
         return true;
      }

      // caution not wscript friendly
      public override bool fileSelectProfile(ref string name, ref string[] profiledata, ref string strerrmsg)
      {
         // Array-returning variant. profiledata receives the serialised profile from
         // _fileSelectProfileByName, or from the first available profile when the name is unknown.
         Globals.LogServerEvent(m_username, "ClientDef.fileSelectProfile", true, 1);
         int retcode = 0;
         if (!COMAvailable(ref strerrmsg))
            return false;
         retcode = _fileSelectProfileByName(name, ref profiledata, ref strerrmsg);
         if (retcode == -2)
            return false;
         // now select first available
         if (retcode == -1)
         {
            Profile profile = fileSelectFirstAvailableProfile(ref strerrmsg);
            if (profile == null)
               return false;
            name = profile.Name;
            profiledata = profile.GetData(m_clientversion);
         }
         return true;
      }



      /// <summary>
      /// Selects among the allowed profiles. A result of -2, no permission or engine refusal, ends
      /// with false, and -1, unknown name, falls back to the first allowed profile. -3 cannot arise
      /// here because COMAvailable has already been checked.
      /// </summary>
      public override bool DbLISelectProfile(ref string name, ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.DbLISelectProfile 1", true, 1);
         int retcode = 0;
         if (!COMAvailable(ref strerrmsg))
            return false;
         retcode = _DbLISelectProfileByName(name, ref strerrmsg);
         if (retcode == -2)
            // -2 means that the session does not have a valid profile, pass -1 and 1 return or profile conencted
            return false;
         // now select first available
         if (retcode == -1)
         {
            Profile profile = DbLISelectFirstAvailableProfile(ref strerrmsg);
            if (profile == null)
               return false;
            name = profile.Name;
         }
         Globals.LogServerEvent(m_username, "ClientDef.DbLISelectProfile 1 successfully completed", true, 1);
         return true;
      }

      /// <summary>
      /// Here any negative result, including a permission refusal, falls back to the first allowed
      /// profile and returns its serialised data.
      /// </summary>
      public override bool DbLISelectProfile(ref string name, ref string[] profiledata, ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.DbLISelectProfile 2", true, 1);
         int retcode = 0;
         if (!COMAvailable(ref strerrmsg))
            return false;
         retcode = _DbLISelectProfileByName(name, ref profiledata, ref strerrmsg);
         // now select first available
         if (retcode < 0)
         {
            Profile profile = DbLISelectFirstAvailableProfile(ref strerrmsg);
            if (profile == null)
               return false;
            name = profile.Name;
            profiledata = profile.GetData( m_clientversion );
         }
         Globals.LogServerEvent(m_username, "ClientDef.DbLISelectProfile 2 successfully completed", true, 1);
         return true;
      }

      /// <summary>
      /// Chooses between the restricted and the file-based selection by the DbLogin registry value.
      /// That value defaults to 1, so the allowed-profile list is used unless it is set otherwise.
      /// </summary>
      private int SelectProfileByName(string name, ref string strerrmsg)
      {
         int retcode = 0;

         int useDBLi = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "DbLogin", 1);
         if (useDBLi == 1)
            retcode = _DbLISelectProfileByName(name, ref strerrmsg);
         else retcode = _fileSelectProfileByName(name, ref strerrmsg);

         return retcode;
      }

      public override int fileSelectProfileByName(string name, ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.fileSelectProfileByName", true, 1);
         return _fileSelectProfileByName(name, ref strerrmsg);
      }

      public override int fileSelectProfileByName(string name, ref string[] profiledata, ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.fileSelectProfileByName", true, 1);
         return _fileSelectProfileByName(name, ref profiledata, ref strerrmsg);
      }

      /// <summary>
      /// Asks the engine to select name, then finds the matching Profile object. It looks first in
      /// the cache; otherwise it takes the one from m_profiles and replaces it with a fresh copy
      /// built from the engine's current index and cached. Returns -10 without an engine, -2 or -1
      /// as the engine reports, 0 when the name is in neither list, and 1 after setting m_profile.
      /// </summary>
      private int _fileSelectProfileByName(string name, ref string strerrmsg)
      {
         if (!COMAvailable(ref strerrmsg))
            return -10;

         int retcode = EngineIf.dbcsSetProfile(m_comengine, ref name, ref strerrmsg);
         if (retcode == -2)
         {
            return retcode;
         }
         else if (retcode == -1)
         {
            return retcode;
         }
         
         // need to check if returned profile is valid and assign current profile
         Profile profile;
         bool bnewprofile = false;
         profile = this.FindProfile(m_cachedprofiles, name);
         if (profile == null)
         {
            profile = this.FindProfile(name);
            bnewprofile = true;
         }
         if (profile == null)
         {
            strerrmsg = "Unexpected error occurred during selection of profile";
            return 0;
         }

         // When the engine reports no current index, 0 or less, the copy from m_profiles stays
         // selected and nothing is cached.
         if( bnewprofile )
         {
            int compindex = EngineIf.ProfileIndex(m_comengine);
            if (compindex > 0)
            {
               profile = this.COMCreateProfile_DLLMethod(compindex);
               m_cachedprofiles.Add(profile);
            }
         }
         m_profile = profile;
         return 1;
      }

      /// <summary>
      /// Builds a Profile from the engine's currently selected profile. Index 0 means none is
      /// selected and yields null with a message.
      /// </summary>
      public Profile COMCreateProfile_DLLMethod(ref string strerrmsg)
      {
         int compindex = EngineIf.ProfileIndex(m_comengine);
         if( compindex == 0 )
         {
            strerrmsg = "Failed to connect to document profile, unexpected system error";
            return null;
         }
         return this.COMCreateProfile_DLLMethod(compindex);
      }

      /// <summary>
      /// Copies a profile out of the engine by its 1-based index. The scalar attributes come by
      /// fixed attribute numbers 1 to 23. Then each child list is cleared and refilled by item
      /// index from 1 to the count the engine reports.
      /// </summary>
      private Profile COMCreateProfile_DLLMethod(int comprofileidx)
      {
         Profile profile = new Profile();

         profile.Name = EngineIf.COMGetProfileDataString(m_comengine, comprofileidx, 1);
         profile.DisplayName = EngineIf.COMGetProfileDataString(m_comengine, comprofileidx, 2);
         profile.TemplateDir = EngineIf.COMGetProfileDataString(m_comengine, comprofileidx, 3);
         profile.Version = EngineIf.COMGetProfileDataString(m_comengine, comprofileidx, 4);
         profile.ValidateScript = EngineIf.COMGetProfileDataString(m_comengine, comprofileidx, 5);
         profile.ExportScript = EngineIf.COMGetProfileDataString(m_comengine, comprofileidx, 6);
         profile.TemplateConfig = EngineIf.COMGetProfileDataString(m_comengine, comprofileidx, 7);
         profile.InternalValidateLevel = EngineIf.COMGetProfileDataInt(m_comengine, comprofileidx, 8);
         profile.FlattenDuplex = EngineIf.COMGetProfileDataInt(m_comengine, comprofileidx, 9);
         profile.OCRAllPages = EngineIf.COMGetProfileDataInt(m_comengine, comprofileidx, 10);
         profile.LineLevel = EngineIf.COMGetProfileDataInt(m_comengine, comprofileidx, 11);
         profile.DocEndMarkInclusive = EngineIf.COMGetProfileDataInt(m_comengine, comprofileidx, 12);
         profile.DocEndMarkSideMode = EngineIf.COMGetProfileDataInt(m_comengine, comprofileidx, 13);
         profile.ExpectedAttachments = EngineIf.COMGetProfileDataInt(m_comengine, comprofileidx, 14);
         profile.LineDataRowSpaceMax = EngineIf.COMGetProfileDataString(m_comengine, comprofileidx, 15);
         profile.LineDataEntitySpaceMax = EngineIf.COMGetProfileDataString(m_comengine, comprofileidx, 16);

         profile.DeleteScript = EngineIf.COMGetProfileDataString(m_comengine, comprofileidx, 17);
         profile.RejectScript = EngineIf.COMGetProfileDataString(m_comengine, comprofileidx, 18);

         profile.DeletePrompt = EngineIf.COMGetProfileDataInt(m_comengine, comprofileidx, 19);
         profile.OnEntryScript = EngineIf.COMGetProfileDataString(m_comengine, comprofileidx, 20);
         profile.InvalidState = EngineIf.COMGetProfileDataInt(m_comengine, comprofileidx, 21);

         profile.OCREnabled = EngineIf.COMGetProfileDataInt(m_comengine, comprofileidx, 22);
         profile.LineLevelEnabled = EngineIf.COMGetProfileDataInt(m_comengine, comprofileidx, 23);


         // Each list is cleared before it is filled, so only the engine's entries end up in it.
         profile.Fields.Clear();
         int num_fields = EngineIf.COMGetNumFields(m_comengine, comprofileidx);
         for (int indx = 1; indx <= num_fields; indx++)
         {
            Field f = new Field();  
            f.Name = EngineIf.COMGetFieldDataString(m_comengine, comprofileidx, indx, 1);
            f.DisplayName = EngineIf.COMGetFieldDataString(m_comengine, comprofileidx, indx, 2);
            f.DataType = EngineIf.COMGetFieldDataInt(m_comengine, comprofileidx, indx, 3);
            f.DataLocation = EngineIf.COMGetFieldDataInt(m_comengine, comprofileidx, indx, 4);
            f.Candidate = EngineIf.COMGetFieldDataString(m_comengine, comprofileidx, indx, 5);    // candidate name
            f.InternalValidateLevel = EngineIf.COMGetFieldDataInt(m_comengine, comprofileidx, indx, 6);
            f.DefaultValue = EngineIf.COMGetFieldDataString(m_comengine, comprofileidx, indx, 7);
            f.CaptionSearch = EngineIf.COMGetFieldDataString(m_comengine, comprofileidx, indx, 8);
            f.Catagory = EngineIf.COMGetFieldDataInt(m_comengine, comprofileidx, indx, 9);
            f.Hidden = EngineIf.COMGetFieldDataInt(m_comengine, comprofileidx, indx, 10);
            f.Pattern = EngineIf.COMGetFieldDataString(m_comengine, comprofileidx, indx, 11);
            f.Patternmode = EngineIf.COMGetFieldDataInt(m_comengine, comprofileidx, indx, 12);
            f.PatternAllowOverride = EngineIf.COMGetFieldDataInt(m_comengine, comprofileidx, indx, 13);
            profile.Fields.Add(f);
         }



         profile.LineHeaders.Clear();
         int num_lvalues = EngineIf.COMGetNumLineHeaders(m_comengine, comprofileidx);
         for (int indx = 1; indx <= num_lvalues; indx++)
         {
            LineHeader lvalue = new LineHeader();
            lvalue.Name = EngineIf.COMGetLineHeaderString(m_comengine, comprofileidx, indx, 1);
            lvalue.DisplayName = EngineIf.COMGetLineHeaderString(m_comengine, comprofileidx, indx, 2);
            lvalue.DataType = EngineIf.COMGetLineHeaderInt(m_comengine, comprofileidx, indx, 3);
            lvalue.Flags = EngineIf.COMGetLineHeaderInt(m_comengine, comprofileidx, indx, 4);
            lvalue.InternalValidationLevel = EngineIf.COMGetLineHeaderInt(m_comengine, comprofileidx, indx, 5);
            lvalue.Hidden = EngineIf.COMGetLineHeaderInt(m_comengine, comprofileidx, indx, 6);
            // Line headers are read with attribute numbers 1 to 6 and 8 to 10; number 7 is not
            // read.
            lvalue.Pattern = EngineIf.COMGetLineHeaderString(m_comengine, comprofileidx, indx, 8);
            lvalue.PatternMode = EngineIf.COMGetLineHeaderInt(m_comengine, comprofileidx, indx, 9);
            lvalue.PatternAllowOverride = EngineIf.COMGetLineHeaderInt(m_comengine, comprofileidx, indx, 10);
            profile.LineHeaders.Add(lvalue);
         }

         profile.PseudoFields.Clear();
         // pseudo fields
         int num_ofpfields = EngineIf.COMGetNumPseudoFields(m_comengine, comprofileidx);
         for (int indx = 1; indx <= num_ofpfields; indx++)
         {
            Field p = new Field();
            p.Name = EngineIf.COMGetPseudoFieldDataString(m_comengine, comprofileidx, indx, 1);
            p.DisplayName = EngineIf.COMGetPseudoFieldDataString(m_comengine, comprofileidx, indx, 2);
            p.DataType = EngineIf.COMGetPseudoFieldDataInt(m_comengine, comprofileidx, indx, 3);
            p.DataLocation = EngineIf.COMGetPseudoFieldDataInt(m_comengine, comprofileidx, indx, 4);
            p.Candidate = EngineIf.COMGetPseudoFieldDataString(m_comengine, comprofileidx, indx, 5);    // candidate name
            p.InternalValidateLevel = EngineIf.COMGetPseudoFieldDataInt(m_comengine, comprofileidx, indx, 6);
            p.DefaultValue = EngineIf.COMGetPseudoFieldDataString(m_comengine, comprofileidx, indx, 7);
            p.CaptionSearch = EngineIf.COMGetPseudoFieldDataString(m_comengine, comprofileidx, indx, 8);
            p.Catagory = EngineIf.COMGetPseudoFieldDataInt(m_comengine, comprofileidx, indx, 9);
            p.Hidden = EngineIf.COMGetPseudoFieldDataInt(m_comengine, comprofileidx, indx, 10);
            profile.PseudoFields.Add(p);
         }

         profile.UsersAllowed.Clear();
         int numofusers = EngineIf.COMGetNumUsers(m_comengine, comprofileidx);
         for (int indx = 1; indx <= numofusers; indx++)
         {
            // For users, the engine call takes the user index before the profile index, the
            // reverse order of the other per-item calls.
            string usr = EngineIf.COMGetUser(m_comengine, indx, comprofileidx);
            profile.UsersAllowed.Add(usr);
         }

         profile.DbcStates.Clear();
         int numofdbcstates = EngineIf.COMGetNumDbcStates(m_comengine, comprofileidx);
         for (int indx = 1; indx <= numofdbcstates; indx++)
         {
            string tbcmsg = "";
            string onholdmsg = "";
            int dbcstate = 0;
            dbcState dbcstatex = new dbcState();
            // The state number and both display messages come back through reference parameters in
            // one call per state.
            EngineIf.COMGetDbcStateData(m_comengine, comprofileidx, indx, ref dbcstate, ref tbcmsg, ref onholdmsg);
            dbcstatex.State = dbcstate;
            dbcstatex.TbcDisplayMessage = tbcmsg;
            dbcstatex.OnHoldDisplayMessage = onholdmsg;
            profile.DbcStates.Add(dbcstatex);
         }

         profile.OnHoldReasons.Clear();
         int numofonholds = EngineIf.COMGetNumOnHoldReasons(m_comengine, comprofileidx);
         for (int indx = 1; indx <= numofonholds; indx++)
         {
            string rejectreason = EngineIf.COMGetNumOnHoldReason(m_comengine, comprofileidx, indx);
            profile.OnHoldReasons.Add(rejectreason);
         }


         profile.DeleteReasons.Clear();
         int numofdeletes = EngineIf.COMGetNumDeleteReasons(m_comengine, comprofileidx);
         for (int indx = 1; indx <= numofdeletes; indx++)
         {
            string deletereason = EngineIf.COMGetNumDeleteReason(m_comengine, comprofileidx, indx);
            profile.DeleteReasons.Add(deletereason);
         }
         return profile;
      }


      /// <summary>
      /// Array-returning form of _fileSelectProfileByName, with the same return codes. m_profile is
      /// set to the profile found in the cache or m_profiles before any fresh copy is built.
      /// profiledata is serialised from the fresh copy when one is built.
      /// </summary>
      private int _fileSelectProfileByName(string name, ref string[] profiledata, ref string strerrmsg)
      {
         if (!COMAvailable(ref strerrmsg))
            return -10;

         int retcode = EngineIf.dbcsSetProfile(m_comengine, ref name, ref strerrmsg);
         if (retcode == -2)
         {
            return retcode;
         }
         else if (retcode == -1)
         {
            return retcode;
         }

         // need to check if returned profile is valid and assign current profile
         Profile profile;
         bool bmustaddtocache = false;
         profile = this.FindProfile(m_cachedprofiles, name);
         if (profile == null)
         {
            profile = this.FindProfile(name);
            bmustaddtocache = true;
         }
         if (profile == null)
         {
            strerrmsg = "Unexpected error occurred during selection of profile";
            return 0;
         }

         m_profile = profile;
         if (bmustaddtocache)
         {
            int compindex = EngineIf.ProfileIndex(m_comengine);
            if (compindex > 0)
            {
               profile = this.COMCreateProfile_DLLMethod(compindex);
               m_cachedprofiles.Add(profile);
            }
         }
         profiledata = profile.GetData(m_clientversion);
         return 1;
      }

      // caution not wscript friendly
      public override int DbLISelectProfileByName(string name, ref string strerrmsg)
      {
         // Logs around _DbLISelectProfileByName and returns its code unchanged; the completion
         // line is logged whatever the code.
         int retcode = 0;
         Globals.LogServerEvent(m_username, "ClientDef.DbLISelectProfileByName 1", true, 1);
         retcode = _DbLISelectProfileByName(name, ref strerrmsg);
         Globals.LogServerEvent(m_username, "ClientDef.DbLISelectProfileByName 1 successfully completed", true, 1);
         return retcode;
      }

      public override int DbLISelectProfileByName(string name, ref string[] profiledata, ref string strerrmsg)
      {
         int retcode = 0;
         Globals.LogServerEvent(m_username, "ClientDef.DbLISelectProfileByName 2", true, 1);
         retcode = _DbLISelectProfileByName(name, ref profiledata, ref strerrmsg);
         Globals.LogServerEvent(m_username, "ClientDef.DbLISelectProfileByName 2 successfully completed", true, 1);
         return retcode;
      }

      /// <summary>
      /// Restricted selection. The lookup order is the cache, then m_allowedprofiles. A name found
      /// only in m_profiles yields -2 with a permission message, and a name found nowhere yields
      /// -1. The engine is then told the stored profile name, giving -2 on refusal, and a first use
      /// caches a fresh copy built from the engine. Returns -3 without an engine and 1 after
      /// setting m_profile.
      /// </summary>
      private int _DbLISelectProfileByName(string name, ref string strerrmsg)
      {
         if (!COMAvailable(ref strerrmsg))
            return -3;

         Profile profile;
         bool bmustaddtocache = false;
         // check if cached
         profile = this.FindProfile(m_cachedprofiles, name);

         // now find in list of allowed profiles
         if (profile == null)
         {
            profile = this.FindProfile(m_allowedprofiles, name);
            bmustaddtocache = true;
         }

         if (profile == null)
         {
            Profile pcheck = this.FindProfile(name);
            if (pcheck != null)
            {
               strerrmsg = "You do not have permission to connect to profile " + name;
               return -2;
            }
            strerrmsg = "Cannot find profile " + name;
            return -1;
         }
         // Because the lookups ignore case, replacing name with the stored spelling means the
         // engine receives the profile's own casing even when the caller's differed.
         name = profile.Name;

         if (!EngineIf.dbcsSetProfileName(m_comengine, ref name))
         {
            strerrmsg = "Unexpected error occurred trying to set profile " + name;
            return -2;
         }

         if (bmustaddtocache)
         {
            int compindex = EngineIf.ProfileIndex(m_comengine);
            if (compindex > 0)
            {
               profile = this.COMCreateProfile_DLLMethod(compindex);
               m_cachedprofiles.Add(profile);
            }
         }

         m_profile = profile;
         return 1;
      }

      /// <summary>
      /// Same steps as the string-only overload, additionally serialising the selected profile into
      /// profiledata with m_clientversion.
      /// </summary>
      private int _DbLISelectProfileByName(string name, ref string[] profiledata, ref string strerrmsg)
      {
         if (!COMAvailable(ref strerrmsg))
            return -3;

         Profile profile;
         bool bmustaddtocache = false;

         // check if cached
         profile = this.FindProfile(m_cachedprofiles, name);

         // now find in list of allowed profiles
         if (profile == null)
         {
            profile = this.FindProfile(m_allowedprofiles, name);
            bmustaddtocache = true;
         }

         if (profile == null)
         {
            Profile pcheck = this.FindProfile(name);
            if (pcheck != null)
            {
               strerrmsg = "You do not have permission to connect to profile " + name;
               return -2;
            }
            strerrmsg = "Cannot find profile " + name;
            return -1;
         }
         name = profile.Name;

         if (!EngineIf.dbcsSetProfileName(m_comengine, ref name))
         {
            strerrmsg = "Unexpected error occurred trying to set profile " + name;
            return -2;
         }

         if (bmustaddtocache)         
         {
            int compindex = EngineIf.ProfileIndex(m_comengine);
            if (compindex > 0)
            {
               profile = this.COMCreateProfile_DLLMethod(compindex);
               m_cachedprofiles.Add(profile);
            }
         }

         profiledata = profile.GetData(m_clientversion);
         m_profile = profile;
         return 1;
      }


      /// <summary>
      /// Asks the engine to select its first available profile and return its name; a result of 0
      /// means none exists. The name is then resolved through the cache or m_profiles and cached
      /// from the engine on first use, as in _fileSelectProfileByName.
      /// </summary>
      public Profile fileSelectFirstAvailableProfile(ref string strerrmsg)
      {
         if (!COMAvailable(ref strerrmsg))
            return null;
         string name = "";
         int blexists = EngineIf.dbcsSetFirstAvailableProfile(m_comengine, ref name, ref strerrmsg);
         if (blexists == 0)
            return null;

         Profile profile;
         bool bmustaddtocache = false;

         profile = this.FindProfile(m_cachedprofiles, name);
         if (profile == null)
         {
            profile = this.FindProfile(name);
            bmustaddtocache = true;
         }

         if (profile == null)
         {
            strerrmsg = "Unexpected error occurred during selection of profile";
            return null;
         }
         if (bmustaddtocache)         
         {
            int compindex = EngineIf.ProfileIndex(m_comengine);
            if (compindex > 0)
            {
               profile = this.COMCreateProfile_DLLMethod(compindex);
               m_cachedprofiles.Add(profile);
            }
         }

         m_profile = profile;
         return m_profile;
      }


      /// <summary>
      /// Selects the first entry of m_allowedprofiles, which is the first name listed in
      /// ProfilesAllowed that exists in the system. m_profile is set before the engine call, so it
      /// already points at that profile if the engine refuses it.
      /// </summary>
      public Profile DbLISelectFirstAvailableProfile(ref string strerrmsg)
      {
         if (m_allowedprofiles.Count == 0)
         {
            strerrmsg = "No profiles accessible for connection";
            return null;
         }
         m_profile = m_allowedprofiles[0];
         string profilename = m_profile.Name;
         if (!EngineIf.dbcsSetProfileName(m_comengine, ref profilename))
         {
            strerrmsg = "Unexpected error occurred trying to set profile " + profilename;
            return null;
         }

         Profile profile;
         // The cached copy is preferred; otherwise a fresh copy is built from the engine's current
         // index and added to the cache.
         profile = this.FindProfile(m_cachedprofiles, m_profile.Name);
         if (profile == null)
         {
            int compindex = EngineIf.ProfileIndex(m_comengine);
            if (compindex > 0)
            {
               profile = this.COMCreateProfile_DLLMethod(compindex);
               m_cachedprofiles.Add(profile);
            }
         }
         m_profile = profile;
         return m_profile;
      }


      // helpers
      public Profile FindProfile(string name)
      {
         // Case-insensitive match made by upper-casing both names; the first match in m_profiles
         // wins, and null means no match.
         List<Profile> profs = m_profiles.FindAll(delegate(Profile test) { return test.Name.ToUpper() == name.ToUpper(); });
         if( profs.Count == 0 )
            return null;
         return profs[0];
      }

      /// <summary>
      /// Same case-insensitive first-match search, over the given list.
      /// </summary>
      private Profile FindProfile(List<Profile> profiles, string name)
      {
         List<Profile> profs = profiles.FindAll(delegate(Profile test) { return test.Name.ToUpper() == name.ToUpper(); });
         if (profs.Count == 0)
            return null;
         return profs[0];
      }

      /// <summary>
      /// Guard used before engine calls: it returns false with a fixed message when no engine
      /// exists.
      /// </summary>
      public bool COMAvailable(ref string strerrmsg)
      {
         if (m_comengine == null)
         {
            strerrmsg = "Unable to reference server object, check DbCapture installation";
            return false;
         }
         return true;
      }


      /// <summary>
      /// Creates the Document for the engine's currently open document. It combines a fresh Profile
      /// from the current profile index, a Template over the engine and that profile, and the
      /// session's queue entry, permissions and client version. m_queueentry must already be set,
      /// since the new document receives it.
      /// </summary>
      public Document COMCreateDocument_DLLMethod(ref string strerrmsg)
      {
         int compindex = EngineIf.ProfileIndex(m_comengine);
         Document document = null;
         if (compindex == 0)
         {
            strerrmsg = "Failed to connect to document profile, unexpected system error";
            return null;
         }
         Profile profile = COMCreateProfile_DLLMethod(compindex);
         Template template = new Template(m_comengine, profile);
         document = new Document(m_comengine, this, m_queueentry, profile, template, m_permissions, m_clientversion);
         document.UserName = m_username;
         return document;
      }

      // Open document
      // compulsory method has user validation
      public override bool OpenDocument(int docid, ref string profilename, ref List<string[]> pages, ref string[] profile, string dbcstatesallowed, ref string strrejectmsg, ref string strerrmsg)
      {
         // Delegates to OpenDocumentEx and discards the locked-out details it can return.
         Array lockedoutdata = null;
         return OpenDocumentEx(docid, ref profilename, ref pages, ref profile, dbcstatesallowed, ref lockedoutdata, ref strrejectmsg, ref strerrmsg);
      }   
      /// <summary>
      /// Opens a document by id, closing any open document first and aborting if that close fails.
      /// After the engine opens it, the method builds the queue entry and the Document and points
      /// the page list at the document's folder under the local queue. It snapshots the pages,
      /// returns the page rows, extracts identifiers and tags, and finally reports the profile name
      /// and serialised profile. Failures after the Document is built close it again.
      /// </summary>
      public override bool OpenDocumentEx(int docid, ref string profilename, ref List<string[]> pages, ref string[] profile, string dbcstatesallowed, ref Array lockedoutdata, ref string strrejectmsg, ref string strerrmsg)
      {
         Globals.LogServerEvent( m_username, "ClientDef.OpenDocument", true, 1);
         bool bretv = false;
         if (!COMAvailable(ref strerrmsg))
            return false;

         if( m_document != null )
         {
            if( !this.CloseDocument( ref strerrmsg ) )
               return false;
         }
         Globals.LogServerEvent(m_username, "about to COM:dbcsOpenDocumentEx", false, 1);
         bretv = EngineIf.dbcsOpenDocumentEx(m_comengine, ref docid, ref dbcstatesallowed, ref lockedoutdata, ref strerrmsg, ref strrejectmsg);
         Globals.LogServerEvent(m_username, "COM:dbcsOpenDocumentEx complete", false, 1);
         if (!bretv)
            return false;

         m_queueentry = new QueueEntry(m_comengine);
         Globals.LogServerEvent(m_username, "about to COMCreateDocument_DLLMethod", false, 1);
         m_document = COMCreateDocument_DLLMethod(ref strerrmsg);
         Globals.LogServerEvent(m_username, "COMCreateDocument_DLLMethod complete", false, 1);
         if(m_document == null)
            return false;
         
         m_document.Pages = new DocumentPageList( this );
         // For docid 42 the folder is the local queue folder followed by 42 and a backslash; the
         // page list and the .dl file live there.
         m_document.Pages.Folder = m_queuelocalref + docid.ToString() + "\\";

         // CONTROL TO RE-EXTRACT DATA ON FORM
         if (m_document.Template.TemplateIdDatumX == null || m_document.Template.TemplateIdDatumY == null)
         {
            // When the template lacks either datum coordinate, line-level extraction is switched
            // on if licensed and the profile has line headers. The queue entry is then marked as
            // extracted and written back to the engine.
            if (m_linelevelenabled && m_document.Profile.LineHeaders.Count > 0 )
               m_document.Template.LineLevel = 1;
            m_queueentry.DataExtracted = true;
            m_queueentry.UpdateToCOM_DLLMethod();
         }

         // Snapshot taken before the client can change the pages; CloseDocument writes the page
         // file only when the live list differs from it.
         m_pages = null;
         m_pages = new DListBase();
         m_document.Pages.Copy(ref m_pages);

         pages = new List<string[]>();
         // Must come after m_document is set, since the first row uses m_document.LastSheetIndex.
         GeneratePageListArray(docid, m_document.Pages, ref pages);

         string fullrejectmsg = "";
         if (!m_document.ExtractDocumentIdentifiers(ref strerrmsg))
         {
            // Close errors go into a separate string so that strerrmsg keeps the extraction error
            // for the caller.
            this.CloseDocument(ref fullrejectmsg);
            return false;
         }

         if (!m_document.ExtractDocumentTags("#~NONE~#", false, false, ref strerrmsg))
         {
            this.CloseDocument(ref fullrejectmsg);
            return false;
         }

         // The document's profile, rebuilt from the engine, becomes the session profile.
         m_profile = m_document.Profile;
         profilename = m_document.Profile.Name;
         profile = m_document.Profile.GetDataForClient(m_clientversion);
         Common.LogDocumentState(m_username, m_queueentry, m_document);

         Globals.LogServerEvent(m_username, "ClientDef.OpenDocument successfully completed", true, 1);
         return true;
      }

      /// <summary>
      /// Opens the next document the engine offers for the current profile. A positive result means
      /// opened and is returned as given. Zero means nothing is available, with profile still
      /// filled from the engine's current profile. A negative result means failure. Requires a
      /// selected profile and closes any open document first; the rest follows OpenDocumentEx,
      /// returning -1 where that returns false.
      /// </summary>
      public override int OpenFirstAvailableDocument(ref int docid, ref List<string[]> pages, ref string[] profile, string dbcstatesallowed, ref string specifieddbcstate, bool bresetcache, ref string strrejectmsg, ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.OpenFirstAvailableDocument", true, 1);
         if (m_profile == null)
         {
            strerrmsg = "DbCapture session has not connected to a profile";
            Globals.LogServerEvent(strerrmsg, true, 1);
            return -1;
         }

         if (!COMAvailable(ref strerrmsg))
         {
            Globals.LogServerEvent(strerrmsg, true, 1);
            return -1;
         }

         // Check and close any currently opened document
         if (m_document != null)
         {
            if (!this.CloseDocument(ref strerrmsg))
            {
               Globals.LogServerEvent(strerrmsg, true, 1);
               return -1;
            }
         }

         Globals.LogServerEvent(m_username, "about to COM:dbcsOpenNextDocument", false, 1);
         int retbool = EngineIf.dbcsOpenNextDocument(m_comengine, ref docid, ref bresetcache, ref specifieddbcstate, ref dbcstatesallowed, ref strerrmsg, ref strrejectmsg);
         Globals.LogServerEvent(m_username, "COM:dbcsOpenNextDocument complete", false, 1);

         if (retbool <= 0)
         {
            if (retbool == 0)
            {
               // return current profile if no document available
               string tmp = "";
               // The profile is rebuilt from the engine's current index so the client receives its
               // data even when there is no document to show.
               Profile profileavailable = COMCreateProfile_DLLMethod(ref tmp);
               Globals.LogServerEvent(m_username, "about to Profile.GetDataForClient", false, 1);
               profile = profileavailable.GetDataForClient(m_clientversion);
               Globals.LogServerEvent(m_username, "Profile.GetDataForClient complete", false, 1);
            }
            if (retbool < 0)
               Globals.LogServerEvent(strerrmsg, true, 1);
            return retbool;
         }
         
         m_queueentry = new QueueEntry(m_comengine);
         Globals.LogServerEvent(m_username, "about to COMCreateDocument_DLLMethod", false, 1);
         m_document = COMCreateDocument_DLLMethod(ref strerrmsg);
         Globals.LogServerEvent(m_username, "COMCreateDocument_DLLMethod complete", false, 1);
         if(m_document == null)
         {
            Globals.LogServerEvent(strerrmsg, true, 1);
            return -1;
         }

         m_document.Pages = new DocumentPageList( this );
         m_document.Pages.Folder = m_queuelocalref + docid.ToString() + "\\";

         // CONTROL TO RE-EXTRACT DATA ON FORM
         if (m_document.Template.TemplateIdDatumX == null || m_document.Template.TemplateIdDatumY == null)
         {
            if (m_linelevelenabled && m_document.Profile.LineHeaders.Count > 0 )
               m_document.Template.LineLevel = 1;
            m_queueentry.DataExtracted = true;
            m_queueentry.UpdateToCOM_DLLMethod();
         }


         m_pages = null;
         m_pages = new DListBase();
         m_document.Pages.Copy(ref m_pages);

         pages = new List<string[]>();
         GeneratePageListArray(docid, m_document.Pages, ref pages);
      
         string rejectedmsg = "";
         if (!m_document.ExtractDocumentIdentifiers(ref strerrmsg))
         {
            Globals.LogServerEvent(strerrmsg, true, 1);
            this.CloseDocument(ref rejectedmsg);
            return -1;
         }

         if (!m_document.ExtractDocumentTags("#~NONE~#", false, false, ref strerrmsg))
         {
            Globals.LogServerEvent(strerrmsg, true, 1);
            this.CloseDocument(ref rejectedmsg);
            return -1;
         }         

         Common.LogDocumentState(m_username, m_queueentry, m_document);
         profile = m_document.Profile.GetDataForClient(m_clientversion);
         Globals.LogServerEvent(m_username, "ClientDef.OpenFirstAvailableDocument successfully completed", true, 1);
         return retbool;
      }


      // caution deprecated use .Net method
      public override int OpenFirstAvailableDocument(ref int docid, ref List<string[]> pages, int nfilter, ref string[] profile, string dbcstatesallowed, ref string specifieddbcstate, bool bresetcache, ref string strrejectmsg, ref string strerrmsg)
      {
         // Same flow as the other OpenFirstAvailableDocument overload, except that nfilter is
         // passed to the engine's filtered next-document call.
         Globals.LogServerEvent(m_username, "ClientDef.OpenFirstAvailableDocument", true, 1);
         if (m_profile == null)
         {
            strerrmsg = "DbCapture session has not connected to a profile";
            Globals.LogServerEvent(strerrmsg, true, 1);
            return -1;
         }


         if (!COMAvailable(ref strerrmsg))
         {
            Globals.LogServerEvent(strerrmsg, true, 1);
            return -1;
         }

         // Check and close any currently opened document
         if (m_document != null)
         {
            if (!this.CloseDocument(ref strerrmsg))
            {
               Globals.LogServerEvent(strerrmsg, true, 1);
               return -1;
            }
         }

         Globals.LogServerEvent(m_username, "about to COM:dbcsOpenNextDocumentFilter", false, 1);
         int retbool = EngineIf.dbcsOpenNextDocumentFilter(m_comengine, ref docid, ref nfilter, ref bresetcache, ref specifieddbcstate, ref dbcstatesallowed, ref strerrmsg, ref strrejectmsg);
         Globals.LogServerEvent(m_username, "COM:dbcsOpenNextDocumentFilter complete", false, 1);
         if (retbool <= 0)
         {
            if (retbool == 0)
            {
               // return current profile if no document available
               string tmp = "";
               Profile profileavailable = COMCreateProfile_DLLMethod(ref tmp);
               Globals.LogServerEvent(m_username, "about to Profile.GetDataForClient", false, 1);
               profile = profileavailable.GetDataForClient(m_clientversion);
               Globals.LogServerEvent(m_username, "Profile.GetDataForClient complete", false, 1);
            }
            if (retbool < 0)
               Globals.LogServerEvent(strerrmsg, true, 1);
            return retbool;
         }
         
         m_queueentry = new QueueEntry(m_comengine);
         Globals.LogServerEvent(m_username, "about to COMCreateDocument_DLLMethod", false, 1);
         m_document = COMCreateDocument_DLLMethod(ref strerrmsg);
         Globals.LogServerEvent(m_username, "COMCreateDocument_DLLMethod complete", false, 1);
         if(m_document == null)
         {
            Globals.LogServerEvent(strerrmsg, true, 1);
            return -1;
         }

         m_document.Pages = new DocumentPageList( this );
         m_document.Pages.Folder = m_queuelocalref + docid.ToString() + "\\";

         // CONTROL TO RE-EXTRACT DATA ON FORM
         if (m_document.Template.TemplateIdDatumX == null || m_document.Template.TemplateIdDatumY == null)
         {
            if (m_linelevelenabled && m_document.Profile.LineHeaders.Count > 0 )
               m_document.Template.LineLevel = 1;
            m_queueentry.DataExtracted = true;
            m_queueentry.UpdateToCOM_DLLMethod();
         }


         m_pages = null;
         m_pages = new DListBase();
         m_document.Pages.Copy(ref m_pages);

         pages = new List<string[]>();
         GeneratePageListArray(docid, m_document.Pages, ref pages);
      
         string rejectedmsg = "";
         if (!m_document.ExtractDocumentIdentifiers(ref strerrmsg))
         {
            Globals.LogServerEvent(strerrmsg, true, 1);
            this.CloseDocument(ref rejectedmsg);
            return -1;
         }

         if (!m_document.ExtractDocumentTags("#~NONE~#", false, false, ref strerrmsg))
         {
            Globals.LogServerEvent(strerrmsg, true, 1);
            this.CloseDocument(ref rejectedmsg);
            return -1;
         }         

         Common.LogDocumentState(m_username, m_queueentry, m_document);
         profile = m_document.Profile.GetDataForClient(m_clientversion);
         Globals.LogServerEvent(m_username, "ClientDef.OpenFirstAvailableDocument successfully completed", true, 1);
         return retbool;
      }

      /// <summary>
      /// Fills the page rows for the client. The first row holds the document's remote folder and
      /// the last sheet index. Then comes one row per page with front name, front rotation, back
      /// name and back rotation, so a two-page document gives three rows.
      /// </summary>
      private void GeneratePageListArray(int ndocid, DocumentPageList objpages, ref List<string[]> pages)
      {
         int lastindx = m_document.LastSheetIndex;
         string[] page0 = new string[] { m_queueremoteref + ndocid + "\\", lastindx.ToString() };
         pages.Add(page0);
         string[] imagepage;
         foreach (Page P in objpages.Pages)
         {
            imagepage = new string[4];
            imagepage[0] = P.FrontName;
            imagepage[1] = P.FrontRotation.ToString();
            imagepage[2] = P.BackName;
            imagepage[3] = P.BackRotation.ToString();
            pages.Add(imagepage);
         }
      }

      /// <summary>
      /// Closes the open document in a fixed order. It saves the template if dirty, then rewrites
      /// the page list file if the mask has bit 1 and the pages differ from the snapshot. It then
      /// closes the document in the engine, logs, drops the Document references, and deletes the
      /// document only when the engine close succeeded and the state is -1. Later steps still run
      /// after a template or page file failure. No open document means true.
      /// </summary>
      public override bool CloseDocument(ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.CloseDocument", true, 1);
         bool retbool = false;
         int docid = 0;
         bool bdelfail = false;
         string strdelfailmsg = "";
         bool tbcprocfail = false;
	 string strtbcprocmsg = "";
         bool datatbcprocfail = false;
	 string strdatatbcprocmsg = "";
         bool datawebsvrfail = false;
	 string strdatawebsvrmsg = "";
         string strtmp = "";

         if (!COMAvailable(ref strerrmsg))
            return false;
         if (m_document == null)
            return true;
         if (!this.TemplateAvailable(ref strerrmsg))
            return false;
         if( !this.QueueEntryAvailable(ref strerrmsg) )
            return false;

         // A queue entry id that does not parse stops the close before anything is saved.
         if (!Int32.TryParse(m_queueentry.DocId, out docid))
         {
            strerrmsg = "Illegal Doc Id";
            return false;
         }

         if (m_document.TemplateIsDirty)
         {
            if (!m_document.SaveTemplate(ref strtmp))
               tbcprocfail = true;
         }

         // Every non-read-only mask built by MapFromNewToOldPermSystem has this bit, as do the
         // fixed values 1133, 1645, 6141 and 32767. The mask 0 does not, so view-only users never
         // rewrite the page file.
         if ((m_permissions & 1) != 0)
         {
            if (!m_document.Pages.EqualPages(m_pages))
            {
               // The page file is named after the document id with a .dl extension, inside the
               // document folder.
               string fullfilename = m_document.Pages.Folder + m_queueentry.DocId + ".dl";
               if (!m_document.Pages.Write(fullfilename, "dbcapture", ref strdatatbcprocmsg))
                  datatbcprocfail = true;
            }
         }

         Globals.LogServerEvent(m_username, "about to COM:dbcsCloseDocument", false, 1);
         if (!EngineIf.dbcsCloseDocument(m_comengine, ref strdatawebsvrmsg))
            datawebsvrfail = true;
         Globals.LogServerEvent(m_username, "COM:dbcsCloseDocument complete", false, 1);


         Common.LogDocumentState(m_username, m_queueentry, m_document);

         // The Document references are dropped before the delete; m_queueentry stays, and the
         // state test below reads it.
         if (m_document != null)
         {
            m_document.Pages = null;
            m_document.Template = null;
            m_document.Profile = null;
            m_document = null;
         }

         if (!datawebsvrfail)
         {
            // State -1 leads to the document being deleted, but only after a successful engine
            // close.
            if (m_queueentry.DBCState == -1)
            {
               Globals.LogServerEvent(m_username, "about to COM:dbcsDeleteDocument", false, 1);
               if (!EngineIf.dbcsDeleteDocument(m_comengine, ref docid, ref strdelfailmsg))
                  bdelfail = true;
               Globals.LogServerEvent(m_username, "COM:dbcsDeleteDocument complete", false, 1);
            }
         }

         // Success requires that no step failed. The reported message is the first non-empty one
         // in the order template, page file, engine close, delete.
         retbool = !tbcprocfail && !datatbcprocfail && !datawebsvrfail && !bdelfail;
         if (!retbool)
         {
            if (!string.IsNullOrEmpty(strtmp))
               strerrmsg = strtmp;
            else if (!string.IsNullOrEmpty(strdatatbcprocmsg))
               strerrmsg = strdatatbcprocmsg;
            else if (!string.IsNullOrEmpty(strdatawebsvrmsg))
               strerrmsg = strdatawebsvrmsg;
            else if (!string.IsNullOrEmpty(strdelfailmsg))
               strerrmsg = strdelfailmsg;
         }

         Globals.LogServerEvent(m_username, "ClientDef.CloseDocument successfully completed", true, 1);
         return retbool;
      }


      /// <summary>
      /// Checks that the open document has a template; callers must already know m_document is not
      /// null.
      /// </summary>
      private bool TemplateAvailable(ref string strerrmsg)
      {
         if (m_document.Template == null)
         {
            strerrmsg = "Cannot set property, document does not have template assigned.";
            return false;
         }
         return true;
      }
      
      private bool DocumentAvailable(ref string strerrmsg)
      {
         if (m_document == null)
         {
            strerrmsg = "Cannot set property, no document is opened.";
            return false;
         }
         return true;
      }

      private bool QueueEntryAvailable(ref string strerrmsg)
      {
         if (m_queueentry == null)
         {
            strerrmsg = "Cannot set property, no queue entry header is assigned.";
            return false;
         }
         return true;
      }



      // Ranges
      public override string[] GetDateFormats()
      {
         // Returns display name and code pairs in one flat array, four pairs in all: even indexes
         // hold names, and the following odd index holds the code as text.
         Globals.LogServerEvent(m_username, "ClientDef.GetDateFormats", true, 1);
         string[] formats = new string[8];
         formats[0] = "Default";
         formats[1] = "3";
         formats[2] = "'dd/mm/yyyy'";
         formats[3] = "100";
         formats[4] = "'mm/dd/yyyy'";
         formats[5] = "101";
         formats[6] = "'yyyy/mm/dd'";
         formats[7] = "102";
         return formats;
      }

      /// <summary>
      /// Same flat name and code layout as GetDateFormats, four pairs.
      /// </summary>
      public override string[] GetNumericFormats()
      {
         Globals.LogServerEvent(m_username, "ClientDef.GetNumericFormats", true, 1);
         string[] formats = new string[8];
         formats[0] = "Amount";
         formats[1] = "4";
         formats[2] = "Amount United States";
         formats[3] = "200";
         formats[4] = "Numeric";
         formats[5] = "2";
         formats[6] = "Numeric 123,00";
         formats[7] = "300";
         return formats;
      }


      /// <summary>
      /// Shortcut that initialises with client version 100.
      /// </summary>
      public override bool EngineInit(bool uselocalpath, string server, int port, ref string strerrmsg)
      {
         return EngineInit(100, uselocalpath, server, port, ref strerrmsg);
      }

      /// <summary>
      /// Initialises with an empty login environment and interface version 1, so user data lookups
      /// use the unscoped form.
      /// </summary>
      public override bool EngineInit(int cliversion, bool uselocalpath, string server, int port, ref string strerrmsg)
      {
         bool retbool = false;
         
         Globals.LogServerEvent("ClientDef.EngineInit", true, 1);
         if( !string.IsNullOrEmpty(Globals.LogLevel) )
            Globals.LogServerEvent("log level=" + Globals.LogLevel, true, 1);
         retbool = this.EngineInitLocal("", 1, cliversion, uselocalpath, server, port, ref strerrmsg);
         Globals.LogServerEvent("Using file based qslots file handler", true, 1);
         Globals.LogServerEvent("ClientDef.EngineInit successfully completed", true, 1);
         return retbool;
      }


      /// <summary>
      /// Initialises with an explicit login environment; a null environment falls back to empty
      /// text and version 1. usedbase reports the engine's database setting, read before
      /// initialisation runs, and otherwise only decides which queue handler line is logged.
      /// </summary>
      public override bool EngineInitEx(string dblienvironment, int dbliversion, int cliversion, bool uselocalpath, string server, int port, ref bool usedbase, ref string strerrmsg)
      {
         bool retbool = false;
         Globals.LogServerEvent("ClientDef.EngineInitEx", true, 1);
         usedbase = false;

         if( !string.IsNullOrEmpty(Globals.LogLevel) )
            Globals.LogServerEvent("log level=" + Globals.LogLevel, true, 1);

         usedbase = EngineIf.dbcsUseDatabase(m_comengine);
         if (dblienvironment == null)
         {
            Globals.LogServerEvent("Unspecified DbLogin environment", false, 1);
            retbool = EngineInitLocal("", 1, cliversion, uselocalpath, server, port, ref strerrmsg);
         }
         else
         {
            Globals.LogServerEvent("DbLogin environment:" + dblienvironment, false, 1);
            retbool = EngineInitLocal(dblienvironment, dbliversion, cliversion, uselocalpath, server, port, ref strerrmsg);
         }
         

         if( usedbase )
            Globals.LogServerEvent("Using SQL Server queue handler", true, 1);
         else
            Globals.LogServerEvent("Using file based qslots file handler", true, 1);

         if( retbool )
            Globals.LogServerEvent("ClientDef.EngineInitEx successfully completed", true, 1);
         return retbool;
      }

      /// <summary>
      /// Initialises with the given environment and version, passing them through even when the
      /// environment is null.
      /// </summary>
      public override bool EngineInit(string dblienvironment, int dbliversion, int cliversion, bool uselocalpath, string server, int port, ref string strerrmsg)
      {
         bool retbool = false;
         Globals.LogServerEvent("ClientDef.EngineInit", true, 1);

         if( !string.IsNullOrEmpty(Globals.LogLevel) )
            Globals.LogServerEvent("log level=" + Globals.LogLevel, true, 1);
         
         Globals.LogServerEvent("DbLogin environment:" + dblienvironment, false, 1);
         retbool = EngineInitLocal(dblienvironment, dbliversion, cliversion, uselocalpath, server, port, ref strerrmsg);
         
         if( retbool )
            Globals.LogServerEvent("ClientDef.EngineInit successfully completed", true, 1);
         Globals.LogServerEvent("Using file based qslots file handler", true, 1);
         return retbool;
      }


      /// <summary>
      /// Shared initialisation. It reads and checks the queue folders and verifies the background
      /// processor. It then stores the versions and environment and passes the client version, log
      /// level and server process name to the engine. Queue or version failures return false before
      /// any of these are stored.
      /// </summary>
      private bool EngineInitLocal(string dblienvironment, int dbliversion, int cliversion, bool uselocalpath, string server, int port, ref string strerrmsg)
      {
         if (!SetQueueDir())
         {
            strerrmsg = "Unable to access queue directory, check availability";
            return false;
         }
         
         // Only a result of 0, an incompatible version, stops initialisation. The check's other
         // failures return 1 with a message left in strerrmsg.
         int retcode = ValidDbCapSvrVersion( ref strerrmsg );
         if( retcode <= 0 )
            return false;

         m_clientversion = cliversion;
         m_dbliversion = dbliversion;
         m_dblienvironment = dblienvironment;

         EngineIf.dbcsSetClientVersionNumber(m_comengine, m_clientversion);
         if (!string.IsNullOrEmpty(Globals.LogLevel))
            EngineIf.dbcsSetLogLevel(m_comengine, Globals.LogLevel);
         EngineIf.dbcsSetServerProcessName(m_comengine, Globals.ServerProcessName);

         return true;
      }

      // control when component is loaded to check whether we have component with supported functionality
      private int ValidDbCapSvrVersion(ref string strerrmsg)
      {
         // Minimum accepted background processor version as major.minor.build, 2.1.1, where build
         // is compared with the file's private part.
         int major = 2;
         int minor = 1;
         int build = 1;
         int protected_pstr = 1;
         System.Diagnostics.FileVersionInfo objFileVersion;

         // CheckBackProcessor defaults to 1; any other value skips the check and returns 1.
         int nchkbkgrdproc = QuaneRo.RegEdit.GetSetting( REGCOMPONENT, "CheckBackProcessor", 1 );
         if( nchkbkgrdproc != 1 )
            return protected_pstr;

         // Reads the default value of the component class's registered local server entry, which
         // holds the executable path; an empty result means it is not registered.
         string strcomdep = QuaneRo.RegEdit.GetSetting("HKEY_CLASSES_ROOT\\CLSID\\{B373C7DF-34CF-43B1-A1DD-6394FC59BB74}\\LocalServer32", (string)null, "");
         if (strcomdep == "")
         {
            strerrmsg = "Faulty installation, background processor has not been registered correctly, contact administrator.";
            return protected_pstr;
         }
         if (!System.IO.File.Exists(strcomdep))
         {
            strerrmsg = "Faulty installation, background processor component is missing, contact administrator.";
            return protected_pstr;
         }
         try
         {
            objFileVersion = System.Diagnostics.FileVersionInfo.GetVersionInfo(strcomdep);
         }
         catch (Exception)
         {
            strerrmsg = "Verifying installation, unable to get version of background processor, contact administrator.";
            return protected_pstr;
         }

         int compmajor = objFileVersion.FileMajorPart;
         int compminor = objFileVersion.FileMinorPart;
         int compbuild = objFileVersion.FilePrivatePart;
         if ( !ValidVersion(major, minor, build, compmajor, compminor, compbuild) )
         {
            strerrmsg = "Background processing component version is incompatible, component update required, contact administrator";
            return 0;
         }
         return protected_pstr;
      }

      /// <summary>
      /// Compares (major, minor, build) against the stamp in that order of priority. Against 2.1.1,
      /// version 3.0.0 passes on the higher major, 2.1.0 fails on build, and 2.1.1 passes as equal.
      /// </summary>
      private bool ValidVersion(int stampmaj, int stampmin, int stampbuild, int major, int minor, int build)
      {
         if (major < stampmaj)
            return false;
         if( major == stampmaj && minor < stampmin )
            return false;
         if( major == stampmaj && minor == stampmin && build < stampbuild )
            return false;
         return true;
      }


      /// <summary>
      /// Reads the queue folders from the registry, and only the local folder is checked for
      /// existence. The remote folder defaults to the #~EMPTY~# marker when unset. The fields are
      /// overwritten before the check, so a failed call still leaves the new values in place. On
      /// success both get trailing separators.
      /// </summary>
      private bool SetQueueDir()
      {
         m_queueremoteref = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "QueueRemoteDir", "#~EMPTY~#");
         m_queuelocalref = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "QueueDir", "");
         if( !System.IO.Directory.Exists(m_queuelocalref) )
            return false;

         Globals.AppendTrailingDirSeparators(ref m_queueremoteref);
         Globals.AppendTrailingDirSeparators(ref m_queuelocalref);
         return true;
      }

      /// <summary>
      /// Logs the process identity and returns m_serverversion, which is 109 unless an engine queue
      /// call has changed it.
      /// </summary>
      public override int GetVersion()
      {
         Globals.LogServerEvent("ClientDef.GetVersion", true, 1);
         Globals.LogServerEvent("Domain:" + Environment.UserDomainName + " User:" + Environment.UserName + " DbCapComms Server Machine:" + Environment.MachineName, false, 1);
         return m_serverversion;
      }


      /// <summary>
      /// Appends a line "Doc&lt;id&gt;: &lt;message&gt;" to the running text while fewer than six
      /// errors have been counted, separating lines with CRLF. With ncount at 6 or more the text is
      /// returned unchanged, so batch messages name at most six documents.
      /// </summary>
      private string ErrorConcatenate(string docid, int ncount, string strerrmsg, string strerrmsconcat)
      {
         if (ncount < 6)
         {
            if (strerrmsconcat != "")
               strerrmsconcat += "\r\n";
            strerrmsconcat = strerrmsconcat + "Doc" + docid + ": " + strerrmsg;
         }
         return strerrmsconcat;
      }

      /// <summary>
      /// Parses a [docid, slot] pair. TryParse sets its out value to 0 on failure, so a bad docid
      /// is reported as Doc0, while a good docid with a bad slot keeps the parsed id in the
      /// message.
      /// </summary>
      private bool ExtractQueueId(string[] arrqeo, ref int ndocid, ref int nslot)
      {
         if (arrqeo.Length != 2)
            return false;
         string sdocid = arrqeo[0];
         string sslot = arrqeo[1];
         ndocid = 0;
         nslot = 0;
         if (!Int32.TryParse(sdocid, out ndocid))
            return false;
         if (!Int32.TryParse(sslot, out nslot))
            return false;
         return true;
      }

      /// <summary>
      /// Batch state change over [docid, slot] pairs. Entries that are not pairs are skipped
      /// without an error. Bad pairs and engine failures each add to the capped error text, and the
      /// loop continues. Returns false when any error was counted.
      /// </summary>
      public override bool ChangeDocumentState(List<string[]> docids, int newstate, ref string strerrconcat)
      {
         Globals.LogServerEvent(m_username, "ClientDef.ChangeDocumentState", true, 1);
         int error_count = 0;
         string errmsg = "";
         if (!COMAvailable(ref strerrconcat))
            return false;
         foreach( string[] arrqset in docids )
         {            
            if (arrqset.Length == 2)
            {
               int docid = 0;
               int slot = 0;
               if (!ExtractQueueId(arrqset, ref docid, ref slot))
               {
                  strerrconcat = ErrorConcatenate( docid.ToString(), error_count, "Invalid data passed", strerrconcat);
                  error_count++;
                  continue;
               }
               Array lockedoutdataout = null;
               string strerrmsg = "";
               if (!EngineIf.dbcsChangeStateOfDocument(m_comengine, ref docid, ref slot, ref newstate, ref lockedoutdataout, ref strerrmsg))
               {
                  // The reported text is built by LockedOutMessage from the locked-out data array
                  // and the engine message; the array must be null or a string[] for the cast to
                  // work.
                  errmsg = Globals.LockedOutMessage(docid, (string[])lockedoutdataout, strerrmsg);
                  strerrconcat = ErrorConcatenate( docid.ToString(), error_count, errmsg, strerrconcat);
                  error_count++;
               }
            }
         }
         if (error_count > 0)
         {
            return false;
         }
         Globals.LogServerEvent(m_username, "ClientDef.ChangeDocumentState successfully completed", true, 1);
         return true;
      }




      /// <summary>
      /// On hold is implemented with the engine's reject call; this overload discards the
      /// locked-out details.
      /// </summary>
      public override bool OnHoldDocumentSet(int docid, int slot, string strmsg, ref string strerrmsg)
      {
         Array lockedoutdataout = null;
         Globals.LogServerEvent(m_username, "ClientDef.OnHoldDocumentSet", true, 1);

         bool bretv = EngineIf.dbcsRejectDocument(m_comengine, ref docid, ref slot, ref strmsg, ref lockedoutdataout, ref strerrmsg);
         if (!bretv)
         {
            return false;
         }
         Globals.LogServerEvent(m_username, "ClientDef.OnHoldDocumentSet completed successfully completed", true, 1);
         return true;
      }

      public override bool OnHoldDocumentSet(int docid, int slot, string strmsg, ref Array lockedoutdata, ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.OnHoldDocumentSet", true, 1);

         bool bretv = EngineIf.dbcsRejectDocument(m_comengine, ref docid, ref slot, ref strmsg, ref lockedoutdata, ref strerrmsg);
         if (!bretv)
         {
            return false;
         }
         Globals.LogServerEvent(m_username, "ClientDef.OnHoldDocumentSet completed successfully completed", true, 1);
         return true;
      }

   
      /// <summary>
      /// Batch on-hold with one message for all documents, using the same pair rules and error
      /// capping as ChangeDocumentState.
      /// </summary>
      public override bool OnHoldDocumentsSet(List<string[]> docids, string strmsg, ref string strerrconcat)
      {
         Globals.LogServerEvent(m_username, "ClientDef.OnHoldDocumentsSet", true, 1);
         Array lockedoutdataout = null;
         int error_count = 0;
         string errmsg = "";
         if (!COMAvailable(ref strerrconcat))
            return false;
         foreach (string[] arrqset in docids)
         {           
            if (arrqset.Length == 2)
            {
               int docid = 0;
               int slot = 0;
               if (!ExtractQueueId(arrqset, ref docid, ref slot))
               {
                  strerrconcat = ErrorConcatenate( docid.ToString(), error_count, "Invalid data passed", strerrconcat);
                  error_count++;
                  continue;
               }
               if (!EngineIf.dbcsRejectDocument(m_comengine, ref docid, ref slot, ref strmsg, ref lockedoutdataout, ref errmsg))
               {
                  strerrconcat = ErrorConcatenate( docid.ToString(), error_count, errmsg, strerrconcat);
                  error_count++;
               }
            }
         }
         if (error_count > 0)
            return false;
         return true;
      }



      /// <summary>
      /// Reinstates through the engine; this overload discards the locked-out details.
      /// </summary>
      public override bool ReinstateDocument(int docid, int slot, string strmsg, ref string strerrmsg)
      {
         Array lockedoutdataout = null;
         Globals.LogServerEvent(m_username, "ClientDef.ReinstateDocument", true, 1);
         bool bretv = EngineIf.dbcsReinstateDocument(m_comengine, ref docid, ref slot, ref strmsg, ref lockedoutdataout, ref strerrmsg);
         if (!bretv)
         {
            return false;
         }
         Globals.LogServerEvent("ClientDef.ReinstateDocument successfully completed", true, 1);
         return true;
      }

      public override bool ReinstateDocument(int docid, int slot, string strmsg, ref Array lockedoutdata, ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.ReinstateDocument", true, 1);
         bool bretv = EngineIf.dbcsReinstateDocument(m_comengine, ref docid, ref slot, ref strmsg, ref lockedoutdata, ref strerrmsg);
         if (!bretv)
         {
            return false;
         }
         Globals.LogServerEvent(m_username, "ClientDef.ReinstateDocument successfully completed", true, 1);
         return true;
      }

      /// <summary>
      /// Batch reinstate with an empty message for every document, using the same pair rules and
      /// error capping.
      /// </summary>
      public override bool ReinstateDocuments(List<string[]> docids, ref string strerrconcat)
      {
         Globals.LogServerEvent(m_username, "ClientDef.ReinstateDocuments", true, 1);
         int error_count = 0;
         string errmsg = "";
         string strmsg = "";
         Array lockedoutdataout = null;
         if (!COMAvailable(ref strerrconcat))
            return false;
         foreach (string[] arrqset in docids)
         {
            if (arrqset.Length == 2)
            {
               int docid = 0;
               int slot = 0;
               if (!ExtractQueueId(arrqset, ref docid, ref slot))
               {
                  strerrconcat = ErrorConcatenate( docid.ToString(), error_count, "Invalid data passed", strerrconcat);
                  error_count++;
                  continue;
               }
               if (!EngineIf.dbcsReinstateDocument(m_comengine, ref docid, ref slot, ref strmsg, ref lockedoutdataout, ref errmsg))
               {
                  strerrconcat = ErrorConcatenate( docid.ToString(), error_count, errmsg, strerrconcat);
                  error_count++;
               }
            }
         }
         if (error_count > 0)
            return false;
         return true;
      }

      /// <summary>
      /// Batch lock clearing. For each valid pair the engine is asked whether the database is in
      /// use, and the matching unlock call runs. The slot is parsed, but only the document id is
      /// passed.
      /// </summary>
      public override bool ClearLocks(List<string[]> docids, ref string strerrconcat)
      {
         Globals.LogServerEvent(m_username, "ClientDef.ClearLocks", true, 1);
         int error_count = 0;
         string strerrmsg = "";
         if (!COMAvailable(ref strerrconcat))
            return false;
         foreach (string[] arrqset in docids)
         {
            if (arrqset.Length == 2)
            {
               int docid = 0;
               int slot = 0;
               if (!ExtractQueueId(arrqset, ref docid, ref slot))
               {
                  strerrconcat = ErrorConcatenate( docid.ToString(), error_count, "Invalid data passed", strerrconcat);
                  error_count++;
                  continue;
               }

               bool usedb = EngineIf.dbcsUseDatabase(m_comengine);
               if (usedb)
               {
                  if (!EngineIf.dbcsSQLUnLockDocument(m_comengine, ref docid, ref strerrmsg))
                  {
                     strerrconcat = ErrorConcatenate( docid.ToString(), error_count, strerrmsg, strerrconcat);
                     error_count++;
                  }
               }
               else
               {
                  if (!EngineIf.dbcsUnLockDocument_SLOTS(m_comengine, ref docid, ref strerrmsg))
                  {
                     strerrconcat = ErrorConcatenate( docid.ToString(), error_count, strerrmsg, strerrconcat);
                     error_count++;
                  }
               }
            }
         }
         if (error_count > 0)
            return false;         
         return true;
      }


      /// <summary>
      /// Batch reprocess with the same pair rules; failure text is built from the locked-out
      /// details, as in ChangeDocumentState.
      /// </summary>
      public override bool ReprocessDocuments(List<string[]> docids, ref string strerrconcat)
      {
         Globals.LogServerEvent(m_username, "ClientDef.ReprocessDocuments", true, 1);
         int error_count = 0;
         string errmsg = "";
         string strrejectmsg = "";
         if (!COMAvailable(ref strerrconcat))
            return false;
         foreach (string[] arrqset in docids)
         {
            if (arrqset.Length == 2)
            {
               int docid = 0;
               int slot = 0;
               if (!ExtractQueueId(arrqset, ref docid, ref slot))
               {
                  strerrconcat = ErrorConcatenate( docid.ToString(), error_count, "Invalid data passed", strerrconcat);
                  error_count++;
                  continue;
               }

               Array lockedoutdata = null;
               string strerrmsg = "";
               if (!EngineIf.dbcsReprocessDocumentPost(m_comengine, ref docid, ref slot, ref strrejectmsg, ref lockedoutdata, ref strerrmsg))
               {
                  errmsg = Globals.LockedOutMessage(docid, (string[])lockedoutdata, strerrmsg);
                  strerrconcat = ErrorConcatenate( docid.ToString(), error_count, errmsg, strerrconcat);
                  error_count++;
               }
            }
         }
         if (error_count > 0)
            return false;
         Globals.LogServerEvent(m_username, "ClientDef.ReprocessDocuments successfully completed", true, 1);
         return true;
      }

      /// <summary>
      /// Validates through the engine; this overload discards the locked-out details.
      /// </summary>
      public override bool ValidateDocument(int docid, int slot, ref string strerrmsg)
      {
         Array lockedoutdata = null;
         Globals.LogServerEvent(m_username, "ClientDef.ValidateDocument", true, 1);
         if (!EngineIf.dbcsValidateDocument(m_comengine, ref docid, ref slot, ref lockedoutdata, ref strerrmsg))
         {
            return false;
         }         
         Globals.LogServerEvent(m_username, "ClientDef.ValidateDocument successfully completed", true, 1);
         return true;
      }

      public override bool ValidateDocument(int docid, int slot, ref Array lockedoutdata, ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.ValidateDocument", true, 1);
         if (!EngineIf.dbcsValidateDocument(m_comengine, ref docid, ref slot, ref lockedoutdata, ref strerrmsg))
         {
            return false;
         }         
         Globals.LogServerEvent(m_username, "ClientDef.ValidateDocument successfully completed", true, 1);
         return true;
      }

      /// <summary>
      /// Re-identifies and re-extracts one document; the locked-out details go back to the caller.
      /// </summary>
      public override bool ReidentifyAndExtractDocument(int docid, ref Array lockedoutdata, ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.ReidentifyAndExtractDocument", true, 1);
         if (!EngineIf.dbcsReIdentifyAndExractDocument(m_comengine, ref docid, ref lockedoutdata, ref strerrmsg))
         {
            return false;
         }         
         Globals.LogServerEvent(m_username, "ClientDef.ReidentifyAndExtractDocument successfully completed", true, 1);
         return true;
      }


      /// <summary>
      /// Batch validation with the same pair rules and capped error text. The locked-out array is
      /// shared by all the calls and not reported.
      /// </summary>
      public override bool ValidateDocuments(List<string[]> docids, ref string strerrconcat)
      {
         Globals.LogServerEvent(m_username, "ClientDef.ValidateDocuments", true, 1);
         Array lockedoutdata = null;
         int error_count = 0;
         string strerrmsg = "";
         if (!COMAvailable(ref strerrconcat))
            return false;
         foreach (string[] arrqset in docids)
         {
            if (arrqset.Length == 2)
            {
               int docid = 0;
               int slot = 0;
               if (!ExtractQueueId(arrqset, ref docid, ref slot))
               {
                  strerrconcat = ErrorConcatenate( docid.ToString(), error_count, "Invalid data passed", strerrconcat);
                  error_count++;
                  continue;
               }
               if (!EngineIf.dbcsValidateDocument(m_comengine, ref docid, ref slot, ref lockedoutdata, ref strerrmsg))
               {
                  strerrconcat = ErrorConcatenate( docid.ToString(), error_count, strerrmsg, strerrconcat);
                  error_count++;
               }
            }
         }
         if (error_count > 0)
            return false;
         return true;
      }


      /// <summary>
      /// Export-post that returns state and status through its parameters; this overload discards
      /// the locked-out details.
      /// </summary>
      public override bool ExportDocumentPost(int docid, ref int dbcstate, ref int nstatus, ref string strstatus, ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.ExportDocumentPost", true, 1);
         Array lockedoutdata = null;
         return EngineIf.dbcsExportPost(m_comengine, ref docid, ref dbcstate, ref nstatus, ref strstatus, ref lockedoutdata, ref strerrmsg);
      }

      public override bool ExportDocumentPost(int docid, ref int dbcstate, ref int nstatus, ref string strstatus, ref Array lockedoutdata, ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.ExportDocumentPost", true, 1);
         return EngineIf.dbcsExportPost(m_comengine, ref docid, ref dbcstate, ref nstatus, ref strstatus, ref lockedoutdata, ref strerrmsg);         
      }

      /// <summary>
      /// Accepting uses the engine's export-post overload that takes a slot and returns no status.
      /// </summary>
      public override bool AcceptDocument(int docid, int slot, ref string strerrmsg)
      {
         Array lockedoutdataout = null;
         Globals.LogServerEvent(m_username, "ClientDef.AcceptDocument", true, 1);
         if (!EngineIf.dbcsExportPost(m_comengine, ref docid, ref slot, ref lockedoutdataout, ref strerrmsg))
         {
            return false;
         }
         Globals.LogServerEvent(m_username, "ClientDef.AcceptDocument successfully completed", true, 1);
         return true;
      }

      public override bool AcceptDocument(int docid, int slot, ref Array lockedoutdata, ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.AcceptDocument", true, 1);
         if (!EngineIf.dbcsExportPost(m_comengine, ref docid, ref slot, ref lockedoutdata, ref strerrmsg))
         {
            return false;
         }
         Globals.LogServerEvent(m_username, "ClientDef.AcceptDocument successfully completed", true, 1);
         return true;
      }

      /// <summary>
      /// Batch accept with the same pair rules and capped error text.
      /// </summary>
      public override bool AcceptDocuments(List<string[]> docids, ref string strerrconcat)
      {
         Globals.LogServerEvent(m_username, "ClientDef.AcceptDocuments", true, 1);
         Array lockedoutdataout = null;
         int error_count = 0;
         string strerrmsg = "";
         if (!COMAvailable(ref strerrconcat))
            return false;
         foreach (string[] arrqset in docids)
         {
            if (arrqset.Length == 2)
            {
               int docid = 0;
               int slot = 0;
               if (!ExtractQueueId(arrqset, ref docid, ref slot))
               {
                  strerrconcat = ErrorConcatenate( docid.ToString(), error_count, "Invalid data passed", strerrconcat);
                  error_count++;
                  continue;
               }
               if (!EngineIf.dbcsExportPost(m_comengine, ref docid, ref slot, ref lockedoutdataout, ref strerrmsg))
               {
                  strerrconcat = ErrorConcatenate( docid.ToString(), error_count, strerrmsg, strerrconcat);
                  error_count++;
               }
            }
         }
         if (error_count > 0)
            return false;
         return true;
      }


      public override string GetRemotePath()
      {
         Globals.LogServerEvent(m_username, "ClientDef.GetRemotePath", true, 1);
         return m_queueremoteref;
      }


      /// <summary>
      /// Deletes through the engine's delete process with slot 0. dbcstate, nstatus and strstatus
      /// come back from the engine.
      /// </summary>
      public override bool DeleteDocument(int docid, string message, ref int nstatus, ref string strstatus, ref int dbcstate, ref string strerrmsg)
      {
         Array lockedoutdataout = null;
         int slot = 0;
         Globals.LogServerEvent(m_username, "ClientDef.DeleteDocument", true, 1);
         if (!EngineIf.dbcsDeleteDocumentProcess(m_comengine, ref docid, ref slot, ref message, ref lockedoutdataout, ref strerrmsg, ref dbcstate, ref nstatus, ref strstatus))
            return false;
         Globals.LogServerEvent(m_username, "ClientDef.DeleteDocument successfully completed.", true, 1);
         return true;
      }

      public override bool DeleteDocument(int docid, string message, ref Array lockedoutdata, ref int nstatus, ref string strstatus, ref int dbcstate, ref string strerrmsg)
      {
         int slot = 0;
         Globals.LogServerEvent(m_username, "ClientDef.DeleteDocument", true, 1);
         if (!EngineIf.dbcsDeleteDocumentProcess(m_comengine, ref docid, ref slot, ref message, ref lockedoutdata, ref strerrmsg, ref dbcstate, ref nstatus, ref strstatus))
            return false;
         Globals.LogServerEvent(m_username, "ClientDef.DeleteDocument successfully completed.", true, 1);
         return true;
      }

      /// <summary>
      /// Batch delete. A document counts as deleted only when the engine call succeeds with nstatus
      /// 0 and dbcstate -1. Example: nstatus 1, dbcstate -1 and status "x" add "Warning: x".
      /// nstatus 0 with dbcstate 5 and no status adds "Unable to delete document: Error".
      /// </summary>
      public override bool DeleteDocuments(List<string[]> docids, string delmsg, ref string strerrconcat)
      {
         Globals.LogServerEvent(m_username, "ClientDef.DeleteDocuments", true, 1);
         Array lockedoutdataout = null;
         int error_count = 0;
         int nstatus = 0;
         string strstatus = "";
         string strerrmsg = "";
         int docid = 0;
         int slot = 0;
         if (!COMAvailable(ref strerrconcat))
            return false;
         foreach (string[] arrqset in docids)
         {
            if (arrqset.Length == 2)
            {
               docid = 0;
               slot = 0;
               int dbcstate = 0;
               if (!ExtractQueueId(arrqset, ref docid, ref slot))
               {
                  strerrconcat = ErrorConcatenate( docid.ToString(), error_count, "Invalid data passed", strerrconcat);
                  error_count++;
                  continue;
               }                
               
               // caution if there is an output error, we need to report the warning if there is one.
               if (!EngineIf.dbcsDeleteDocumentProcess(m_comengine, ref docid, ref slot, ref delmsg, ref lockedoutdataout, ref strerrmsg, ref dbcstate, ref nstatus, ref strstatus))
               {
                  strerrconcat = ErrorConcatenate( docid.ToString(), error_count, strerrmsg, strerrconcat);
                  error_count++;
                  continue;
               }

               string strerrmsgoutput = "";
               if (nstatus != 0 || dbcstate != -1)
               {
                  if (dbcstate != -1)
                     strerrmsgoutput = "Unable to delete document: ";
                  if (nstatus == 1)
                     strerrmsgoutput += "Warning";
                  else strerrmsgoutput += "Error";

                  if (strstatus != null && strstatus != "" )
                     strerrmsgoutput = strerrmsgoutput + ": " + strstatus;

                  strerrconcat = ErrorConcatenate( docid.ToString(), error_count, strerrmsgoutput, strerrconcat);
                  error_count++;
               }
            }
         }
         if (error_count > 0)
            return false;
         return true;
      }

      /// <summary>
      /// Asks the engine for a new queue document id, returned through docid; failures are logged.
      /// </summary>
      public override bool AllocateQueueID(ref int docid, ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.AllocateQueueID", true, 1);
         if (!COMAvailable(ref strerrmsg))
            return false;
         Globals.LogServerEvent(m_username, "about to COM:dbcsAllocateQueueID", false, 1);
         bool bretv = EngineIf.dbcsAllocateQueueID(m_comengine, ref docid, ref strerrmsg);
         Globals.LogServerEvent(m_username, "COM:dbcsAllocateQueueID complete", false, 1);
         if (!bretv)
         {
            Globals.LogServerEvent(strerrmsg, true, 1);
            return false;
         }
         Globals.LogServerEvent(m_username, "ClientDef.AllocateQueueID successfully completed", true, 1);
         return bretv;
      }

      // caption interface withjust scan and dbc profile
      public override bool AddQueueEntry(int docid, string scannerprofile, string dbcprofile, int pagecount, string tags, ref string strerrmsg)
      {
         // Adds a queue entry with scanner profile, capture profile, page count and tags; engine
         // failures are logged before false is returned.
         Globals.LogServerEvent(m_username, "ClientDef.AddQueueEntry", true, 1);
         if (!COMAvailable(ref strerrmsg))
            return false;
         Globals.LogServerEvent(m_username, "about to COM:dbcsAddQueueEntry", false, 1);
         bool bretv = EngineIf.dbcsAddQueueEntry(m_comengine, ref docid, ref scannerprofile, ref dbcprofile, ref pagecount, ref tags, ref strerrmsg);
         Globals.LogServerEvent(m_username, "COM:dbcsAddQueueEntry complete", false, 1);
         if (!bretv)
         {
            Globals.LogServerEvent(strerrmsg, true, 1);
            return false;
         }
         Globals.LogServerEvent(m_username, "ClientDef.AddQueueEntry successfully completed", true, 1);
         return bretv;
      }



      /// <summary>
      /// Extended add that passes priority, database type and password straight to the engine and
      /// returns its result without logging the outcome.
      /// </summary>
      public override bool AddQueueEntryEx(int docid, string scannerprofile, string dbcprofile, int pagecount, string tags, int priority, int dbtype, string password, ref string strerrmsg)
      {
         Globals.LogServerEvent(m_username, "ClientDef.AddQueueEntryEx", true, 1);
         if (!COMAvailable(ref strerrmsg))
            return false;
         return EngineIf.dbcsAddQueueEntryEx(m_comengine, ref docid, ref scannerprofile, ref dbcprofile, ref pagecount, ref tags, ref priority, ref dbtype, ref password, ref strerrmsg);
      }


      /// <summary>
      /// Asks the engine whether a field pattern specification is well formed.
      /// </summary>
      public override bool PatternSpecificationValid(string pattern)
      {
         Globals.LogServerEvent(m_username, "ClientDef.PatternSpecificationValid", true, 1);
         if (!EngineIf.dbcsPatternSpecificationValid(m_comengine, ref pattern))
         {
            return false;
         }
         Globals.LogServerEvent(m_username, "ClientDef.PatternSpecificationValid successfully completed", true, 1);
         return true;
      }


      /// <summary>
      /// Ends the engine session and releases the engine in one of three ways chosen by its type,
      /// then sets m_profiles to null. Methods that read m_profiles must therefore not run after
      /// it.
      /// </summary>
      public override void CloseSession()
      {
         int result;
         if (m_comengine != null)
         {
            EngineIf.dbcsCloseSession(m_comengine);
            // final release will kill all session, final release on COM object when object is instanciated in client side
            // will also guarantee object disposal, in this instance object has been created in server side and will be passed by reference to client
            // non final release will default to normal garbage collection handling in .Net clr
            // a managed engine is no COM object: it is only let go
            if (!System.Runtime.InteropServices.Marshal.IsComObject(m_comengine))
               m_comengine = null;
            else if (m_comengine is DbCaptureVB.Engine)
            {
               result = System.Runtime.InteropServices.Marshal.ReleaseComObject(m_comengine);
               m_comengine = null;
            }
            else
            {
               result = System.Runtime.InteropServices.Marshal.FinalReleaseComObject(m_comengine);
               m_comengine = null;
               System.GC.Collect();
            }
         }

         if (m_profiles != null)
            m_profiles = null;

         if( m_comengine != null)
            m_comengine = null;
      }

      // Template manager
      private bool TemplateManagerCheckProfile(string strprofile, ref string strerrmsg)
      {
         // The template manager is created once, but its folders are re-read from the registry on
         // every call. HomeDir always ends in a backslash; the other two get one only when not
         // empty, and an empty one fails the check.
         if (m_tplmanager == null)
            m_tplmanager = new TemplateManager();
         m_tplmanager.HomeDir = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "QueueDir", "");
         m_tplmanager.TemplateDir = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "TemplateDir", "");
         m_tplmanager.ProfileDir = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "ProfileDir", "");
         if (!m_tplmanager.HomeDir.EndsWith("\\"))
            m_tplmanager.HomeDir = m_tplmanager.HomeDir + "\\";

         if (!string.IsNullOrEmpty(m_tplmanager.ProfileDir) && !m_tplmanager.ProfileDir.EndsWith("\\"))
            m_tplmanager.ProfileDir = m_tplmanager.ProfileDir + "\\";
         if (!string.IsNullOrEmpty(m_tplmanager.TemplateDir) && !m_tplmanager.TemplateDir.EndsWith("\\"))
            m_tplmanager.TemplateDir = m_tplmanager.TemplateDir + "\\";

         if (string.IsNullOrEmpty(m_tplmanager.TemplateDir))
         {
            strerrmsg = "Unable to configure template manager, system template directory has not been configured.";
            return false;
         }
         if (string.IsNullOrEmpty(m_tplmanager.ProfileDir))
         {
            strerrmsg = "Unable to configure template manager, system profile directory has not been configured.";
            return false;
         }

         // "##ALL##" in any casing loads every system profile not yet known to the manager from
         // ProfileDir plus the name plus .dbcp; a read failure stops the loop with its message.
         // Any other value adds only the session profile, whatever name was passed.
         if (strprofile.ToUpper() == "##ALL##")
         {
            if (m_profiles.Count == 0)
            {
               strerrmsg = "Unable to configure template manager, System has not loaded any profiles.";
               return false;
            }
            foreach (Profile p in m_profiles)
            {
               if (m_tplmanager.FindProfile(p.Name) == null)
               {
                   Profile tmpp = new Profile();
                   if (!tmpp.Read(m_tplmanager.ProfileDir + p.Name + ".dbcp", ref strerrmsg))
                       return false;
                   m_tplmanager.Profiles.Add(tmpp);
               }
            }
         }
         else
         {
            if (m_profile == null)
            {
               strerrmsg = "Unable to configure template manager, Currently no profile has been assigned to session.";
               return false;
            }
            if (m_tplmanager.FindProfile(m_profile.Name) == null)
               m_tplmanager.Profiles.Add(m_profile);
         }
         return true;
      }

      public override bool TMDelete(string strusername, string strprofile, string strtemplatetype, string strprimaryid, string strsecondaryid, ref string strerrmsg)
      {
         bool retbool = false;
         Globals.LogServerEvent(m_username, "ClientDef.TMDelete", true, 1);
         retbool = this._TMDelete(strusername, strprofile, strtemplatetype, strprimaryid, strsecondaryid, ref strerrmsg);         
         if( retbool )         
            Globals.LogServerEvent(m_username, "ClientDef.TMDelete successfully completed", true, 1);
         return retbool;
      }

      /// <summary>
      /// Deletes a primary template, or a secondary one when strsecondaryid is not empty. The
      /// description built first only prefixes the logged errors. An open document is told about
      /// the deletion afterwards.
      /// </summary>
      private bool _TMDelete(string strusername, string strprofile, string strtemplatetype, string strprimaryid, string strsecondaryid, ref string strerrmsg)
      {         
         string strmsg = "";
         if (!string.IsNullOrEmpty(strsecondaryid))
            strmsg = "Secondary template:" + strtemplatetype + ":" + strprimaryid + ":" + strsecondaryid;
         else strmsg = "Primary template:" + strtemplatetype + ":" + strprimaryid;

         if (!TemplateManagerCheckProfile(strprofile, ref strerrmsg))
         {
            Globals.LogServerEvent(strmsg + " " + strerrmsg, true, 1);
            return false;
         }

         if (!m_tplmanager.Delete(strusername, strprofile, strtemplatetype, strprimaryid, strsecondaryid, ref strerrmsg))
         {
            Globals.LogServerEvent(strmsg + " " + strerrmsg, true, 1);
            return false;
         }

         // capture profile data and latest session data
         if (m_document != null)
         {
            m_document.AuditTemplateDelete();
         }
         return true;
      }

      public override bool GetTemplateDetectionTypes(string strprofile, ref List<string[]> results, ref string strerrmsg)
      {
         bool retbool = false;
         Globals.LogServerEvent(m_username, "ClientDef.GetTemplateDetectionTypes", true, 1);
         retbool = this._GetTemplateDetectionTypes(strprofile, ref results, ref strerrmsg);
         if (retbool)         
            Globals.LogServerEvent(m_username, "ClientDef.GetTemplateDetectionTypes successfully completed", true, 1);
         return retbool;
      }

      /// <summary>
      /// Lists the detection types as rows of ten text columns: type, display name, country,
      /// country format, format, locate, max digits, min digits, spaces allowed and delimiters. The
      /// manager is queried for m_profile, whatever strprofile names.
      /// </summary>
      private bool _GetTemplateDetectionTypes(string strprofile, ref List<string[]> results, ref string strerrmsg)
      {
         results = new List<string[]>();
         string profiledir = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "ProfileDir", "");
         if (!TemplateManagerCheckProfile(strprofile, ref strerrmsg))
         {
            Globals.LogServerEvent(strerrmsg, true, 1);
            return false;
         }

         TemplateDetectTypes myTemplateDetecttypes = m_tplmanager.GetTemplateDectionTypes(m_profile, ref strerrmsg);
         if (myTemplateDetecttypes == null)
         {
            return false;
         }
         else
         {
            string[] arrdata = null;
            foreach (TemplateDetectType x in myTemplateDetecttypes.TemplateDetecTypes)
            {
               arrdata = new string[10];
               arrdata[0] = x.TemplateType;
               arrdata[1] = x.DisplayName;
               arrdata[2] = x.Country;
               arrdata[3] = x.CountryFormat;
               arrdata[4] = x.Format;
               arrdata[5] = x.Locate.ToString();
               arrdata[6] = x.MaxDigits.ToString();
               arrdata[7] = x.MinDigits.ToString();
               arrdata[8] = x.SpacesAllowed.ToString();
               arrdata[9] = x.DelimsAllowed;
               results.Add(arrdata);
            }
            return true;
         }
      }


      public override bool TMSearch(string strprofile, string strtemplatetype, List<string> names, List<string> ops, List<string> values, bool alwaysretstruct, ref List<string[]> results, ref string strerrmsg)
      {
         bool retbool = false;
         Globals.LogServerEvent(m_username, "ClientDef.TMSearch", true, 1);
         retbool = this._TMSearch( strprofile, strtemplatetype, names, ops, values, alwaysretstruct, ref results, ref strerrmsg);
         if (retbool)
            Globals.LogServerEvent(m_username, "ClientDef.TMSearch successfully completed", true, 1);
         return retbool;
      }


      /// <summary>
      /// Logging wrapper over _DeleteProfile.
      /// </summary>
      public bool DeleteProfile(Profile profile, ref string strerrmsg)
      {
         bool retbool = false;
         Globals.LogServerEvent(m_username, "ClientDef.DeleteProfile", true, 1);
         retbool = this._DeleteProfile(profile, ref strerrmsg);
         if (retbool)
            Globals.LogServerEvent(m_username, "ClientDef.DeleteProfile successfully completed", true, 1);
         return retbool;
      }

      /// <summary>
      /// Deletes ProfileDir plus name.dbcp and name_template.ini when present. Both deletions are
      /// attempted even if the first fails, and strerrmsg holds the last failure. Missing files are
      /// not an error.
      /// </summary>
      public bool _DeleteProfile(Profile profile, ref string strerrmsg)
      {
         bool bfailed = false;

         string strtemp = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "ProfileDir", "");
         Globals.AppendTrailingDirSeparators(ref strtemp);


         string fullnameprofile = strtemp + profile.Name + ".dbcp";
         string fullnametemplate = strtemp + profile.Name + "_template.ini";

         if (System.IO.File.Exists(fullnameprofile))
         {
            try
            {
               System.IO.File.Delete(fullnameprofile);
            }
            catch (Exception ex)
            {
               strerrmsg = "Failed to delete profile " + profile.Name;
               Globals.LogServerEvent(strerrmsg, true, 1);
               Globals.LogServerEvent(ex.ToString(), false, 1);
               bfailed = true;
            }
         }

         if (System.IO.File.Exists(fullnametemplate))
         {
            try
            {
               System.IO.File.Delete(fullnametemplate);
            }
            catch (Exception ex)
            {
               strerrmsg = "Failed to delete template detection " + profile.Name + "_template.ini";
               Globals.LogServerEvent(strerrmsg, true, 1);
               Globals.LogServerEvent(ex.ToString(), false, 1);
               bfailed = true;
            }
         }
         return !bfailed;
      }


      public bool SaveProfile(Profile profile, TemplateDetectTypes templatedetection, bool bforcesavetplconfig, ref string strerrmsg)
      {
         bool retbool = false;
         Globals.LogServerEvent(m_username, "ClientDef.SaveProfile", true, 1);
         retbool = this._SaveProfile(profile, templatedetection, bforcesavetplconfig, ref strerrmsg);
         if (retbool)
            Globals.LogServerEvent("ClientDef.SaveProfile successfully completed", true, 1);
         return retbool;
      }

      public bool SaveProfile(Profile profile, TemplateDetectTypes templatedetection, ref string strerrmsg)
      {
         bool retbool = false;
         Globals.LogServerEvent(m_username, "ClientDef.SaveProfile", true, 1);
         retbool = this._SaveProfile(profile, templatedetection, false, ref strerrmsg);
         if (retbool)
            Globals.LogServerEvent(m_username, "ClientDef.SaveProfile successfully completed", true, 1);
         return retbool;
      }

      /// <summary>
      /// Writes the profile file, then the template detection file named by TemplateConfig, which
      /// defaults to template.ini and is set on the passed profile. The detection file is written
      /// only when forced or absent, so an existing file is kept by default. Both writes are
      /// attempted, and either failure gives false.
      /// </summary>
      public bool _SaveProfile(Profile profile, TemplateDetectTypes templatedetection, bool bforcesavetplconfig, ref string strerrmsg)
      {
         bool bfailed = false;

         string strtemp = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "ProfileDir", "");
         Globals.AppendTrailingDirSeparators(ref strtemp);
         string fullnameprofile = strtemp + profile.Name + ".dbcp";

         if (!profile.Write(fullnameprofile, ref strerrmsg))
         {
            Globals.LogServerEvent(strerrmsg, false, 1);
            strerrmsg = "Failed to save profile " + profile.Name;
            Globals.LogServerEvent(strerrmsg, true, 1);
            bfailed = true;
         }

         if (string.IsNullOrEmpty(profile.TemplateConfig) )
            profile.TemplateConfig = "template.ini";

         string fullnametemplate = strtemp + profile.TemplateConfig;
         if (bforcesavetplconfig || !System.IO.File.Exists(fullnametemplate))
         {
            if (!templatedetection.Write(fullnametemplate, ref strerrmsg))
            {
               Globals.LogServerEvent(strerrmsg, false, 1);
               strerrmsg = "Failed to save template detection " + profile.Name + "_template.ini";
               Globals.LogServerEvent(strerrmsg, true, 1);
               bfailed = true;
            }
         }
         return !bfailed;
      }

      public int SaveProfiles(List<Profile> profiles, List<TemplateDetectTypes> templatedetections, ref string strerrmsg)
      {
         int numsaved = 0;
         Globals.LogServerEvent(m_username, "ClientDef.SaveProfiles", true, 1);
         numsaved = this._SaveProfiles(profiles, templatedetections, false, ref strerrmsg);
         if (numsaved > 0)
            Globals.LogServerEvent(m_username, "ClientDef.SaveProfiles successfully completed", true, 1);
         return numsaved;
      }

      public int SaveProfiles(List<Profile> profiles, List<TemplateDetectTypes> templatedetections, bool bforcesavetplconfig, ref string strerrmsg)
      {
         int numsaved = 0;
         Globals.LogServerEvent(m_username, "ClientDef.SaveProfiles", true, 1);
         numsaved = this._SaveProfiles(profiles, templatedetections, bforcesavetplconfig, ref strerrmsg);
         if (numsaved > 0)
            Globals.LogServerEvent(m_username, "ClientDef.SaveProfiles successfully completed", true, 1);
         return numsaved;
      }

      /// <summary>
      /// Batch save of profiles paired by index with detection sets. Returns -1 without writing
      /// when the counts differ, 0 when any write fails and 1 when all succeed. A failure does not
      /// stop the later items.
      /// </summary>
      public int _SaveProfiles(List<Profile> profiles, List<TemplateDetectTypes> templatedetections, bool bforcesavetplconfig, ref string strerrmsg)
      {
         bool bfailed = false;
         int retcode = 0;
         string strtmp = "";

         string strdirectory = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "ProfileDir", "");
         Globals.AppendTrailingDirSeparators(ref strdirectory);

         if (profiles.Count != templatedetections.Count)
         {
            Globals.LogServerEvent("Illegal function call to SaveProfiles, number of profiles and template detections do no match.", true, 1);
            return -1;
         }

         for (int i = 0; i < profiles.Count; i++)
         {
            string fullnameprofile = strdirectory + profiles[i].Name + ".dbcp";
            if (!profiles[i].Write(fullnameprofile, ref strtmp))
            {
               Globals.LogServerEvent(strtmp, false, 1);
               Globals.LogServerEvent("Failed to save profile " + profiles[i].Name, true, 1);
               bfailed = true;
            }

            if (string.IsNullOrEmpty(profiles[i].TemplateConfig))
               profiles[i].TemplateConfig = "template.ini";
            string fullnametemplate = strdirectory + profiles[i].TemplateConfig;
            if (bforcesavetplconfig || !System.IO.File.Exists(fullnametemplate))
            {
               if (!templatedetections[i].Write(fullnametemplate, ref strtmp))
               {
                  Globals.LogServerEvent(strtmp, false, 1);
                  Globals.LogServerEvent("Failed to save template detection " + profiles[i].Name + "_template.ini", true, 1);
                  bfailed = true;
               }
            }
         }
         if (bfailed)
            strerrmsg = "One or more profiles failed to write";
         if (!bfailed)
            retcode = 1;
         return retcode;         
      }


      public bool GetTemplateDetectionTypes(string name, out TemplateDetectTypes templatedetection, ref string strerrmsg)
      {
         bool retbool = false;
         Globals.LogServerEvent(m_username, "ClientDef.GetTemplateDetection", true, 1);
         retbool = this._GetTemplateDetectionTypes(name, out templatedetection, ref strerrmsg);
         if (retbool)
            Globals.LogServerEvent(m_username, "ClientDef.GetTemplateDetection completed", true, 1);
         return retbool;

      }

      /// <summary>
      /// Reads a detection file by its file name from the profile folder. On failure the reader's
      /// message is logged and replaced by a fixed one.
      /// </summary>
      public bool _GetTemplateDetectionTypes(string name, out TemplateDetectTypes templatedetection, ref string strerrmsg)
      {
         bool bretv = false;
         string strdirectory = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "ProfileDir", "");
         Globals.AppendTrailingDirSeparators(ref strdirectory);
             
         templatedetection = new TemplateDetectTypes();
         bretv = templatedetection.Read(strdirectory + name, ref strerrmsg);
         if (!bretv)
         {
            Globals.LogServerEvent(strerrmsg, false, 1);
            strerrmsg = "Failed to get default template detetction";
            Globals.LogServerEvent(strerrmsg, true, 1);
         }
         return bretv;
      }

      public int GetProfiles(out List<Profile> profiles, out List<TemplateDetectTypes> templatedetection, ref string strerrmsg)
      {
         int retcode = 0;
         Globals.LogServerEvent(m_username, "ClientDef.GetProfiles", true, 1);
         retcode = this._GetProfiles(out profiles, out templatedetection, ref strerrmsg);
         if (retcode > 0)
            Globals.LogServerEvent(m_username, "ClientDef.GetProfiles successfully completed", true, 1);
         return retcode;
      }

      /// <summary>
      /// Delegates to DataMaint.UpdateProfile; a positive result counts as success.
      /// </summary>
      public int UpdateProfile(Profile objprofile, ref string strerrmsg)
      {
         int nretv = 0;
         Globals.LogServerEvent(m_username, "ClientDef.UpdateProfile", true, 1);
         nretv = DataMaint.UpdateProfile(objprofile, ref strerrmsg);
         if (nretv > 0)
            Globals.LogServerEvent(m_username, "ClientDef.UpdateProfile sucessfully completed", true, 1);
         return nretv;
      }

      // new call
      public int UpdateDocumentAddTableTags(Profile objprofile, string strdocname, ref string strerrmsg)
      {
         // Moves one document's tags into the tags table while the document is locked in the Queue
         // table, using the four local values as lock states in the SQL. It returns the lock
         // result if locking fails and the unlock result if unlocking fails. Otherwise it returns
         // the update result when that is not positive, else the unlock row count.
         int nretv = 0;
         int dbcuwrite = 1;
         int dbcuaddtag = 2;
         int dbcreadable = 3;
         int dbcno = 0;

         Globals.LogServerEvent(m_username, "ClientDef.UpdateDocumentAddTableTags", true, 1);
         // we need to lock the records from being updated from the background processor in the middle of the action, so 
         // that we cannot overwrite the data. Will only do this for the document being updated. I suggest you use both the queue state mechanism
         // and the locked state mechanism
         string connectionString = QuaneRo.RegEdit.GetSetting(REGSQLDB, ".NETConnectionToDatabase", "");
         int docid = 0;
         // strdocname must be the numeric document id; anything else returns 0 without touching
         // the database.
         if (!Int32.TryParse(strdocname, out docid))
         {
            Globals.LogServerEvent("Unable to lock document " + strdocname, true, 1);
            return nretv;
         }
         // Single quotes in the user name are doubled so that the name stays inside the quoted SQL
         // literal.
         string lockowner = (m_username ?? "").Replace("'", "''");
         // Locks only when the row is unlocked (0) or readable (3). A row in any other state
         // matches nothing, giving a count of 0 and an early return.
         string squery = string.Format("UPDATE Queue SET locked_state = {0}, locked_owner = '{1}' WHERE (locked_state = {2} OR locked_state = {3}) AND doc_id = {4}", dbcuwrite, lockowner, dbcno, dbcreadable, docid);
         nretv = DBaseApi.SQLExecuteIntFunction(connectionString, squery, ref strerrmsg);
         if (nretv <= 0)
         {
            Globals.LogServerEvent("Unable to lock document " + strdocname, true, 1);
            return nretv;
         }
         nretv = DataMaint.UpdateDocumentToNewTagsTable(objprofile, strdocname, ref strerrmsg);
         int nupdateretv = nretv;
         // The update's result and message are kept because the unlock below reuses nretv and can
         // overwrite strerrmsg.
         string strupdateerrmsg = strerrmsg;
         if (nretv > 0)
            Globals.LogServerEvent(m_username, "ClientDef.UpdateDocumentAddTableTags sucessfully completed", true, 1);

         // The unlock matches states 1 and 2, so it also releases a row left in the add-tag state,
         // and it clears the owner. It runs whether or not the update succeeded.
         squery = string.Format("UPDATE Queue SET locked_state = {0}, locked_owner = '' WHERE (locked_state = {1} OR locked_state = {2}) AND doc_id = {3}", dbcno, dbcuwrite, dbcuaddtag, docid);
         nretv = DBaseApi.SQLExecuteIntFunction(connectionString, squery, ref strerrmsg);
         if (nretv <= 0)
         {
            Globals.LogServerEvent("Unable to unlock document " + strdocname, true, 1);
            return nretv;
         }
         if (nupdateretv <= 0)
         {
            strerrmsg = strupdateerrmsg;
            return nupdateretv;
         }
         return nretv;
      }

      /// <summary>
      /// Runs a query into ds with the configured connection, returning 1 on success and 0 on
      /// failure; the completion line is logged either way.
      /// </summary>
      public int SQLExecuteQueryData(string sql, ref System.Data.DataSet ds, ref string strerrmsg)
      {
         string connectionString = QuaneRo.RegEdit.GetSetting(REGSQLDB, ".NETConnectionToDatabase", "");
         Globals.LogServerEvent(m_username, "ClientDef.SQLExecuteQueryData", true, 1);
         bool retbool = DBaseApi.SQLExecuteQueryData(connectionString, sql, ref ds, ref strerrmsg);
         Globals.LogServerEvent(m_username, "ClientDef.SQLExecuteQueryData successfully completed", true, 1);
         if (!retbool)
            return 0;
         return 1;
      }

      public int GetSupportDataForProfileMgr(out string profilesdir, out string queuedir, out string templatedir, out string dbformdir, out string dbformcmd, out string postcapturedir, out List<Profile> profiles, out List<TemplateDetectTypes> templatedetections, out Candidates candidaterefs, out List<string> dbformsriptnames, out bool usedbase, ref string strerrmsg)
      {
         int retcode = 0;
         Globals.LogServerEvent(m_username, "ClientDef.GetSupportDataForProfileMgr", true, 1);
         retcode = this._GetSupportDataForProfileMgr(out profilesdir, out queuedir, out templatedir, out dbformdir, out dbformcmd, out postcapturedir, out profiles, out templatedetections, out candidaterefs, out dbformsriptnames, out usedbase, ref strerrmsg);
         if (retcode > 0)
            Globals.LogServerEvent(m_username, "ClientDef.GetSupportDataForProfileMgr successfully completed", true, 1);
         return retcode;
      }

      /// <summary>
      /// Sets only the user name, which appears in log lines and is handed to new documents.
      /// </summary>
      public void SetEnvironment(string username)
      {
         Globals.LogServerEvent("ClientDef.SetEnvironment", true, 1);
         m_username = username; 
         Globals.LogServerEvent("ClientDef.SetEnvironment successfully completed", true, 1);
      }

      /// <summary>
      /// Gathers what the profile manager needs: the configured folders with trailing separators,
      /// the UseDatabase flag, candidates.ini from the profile folder and the .def script names. It
      /// also reads the default profiles in the DefaultProfiles folder beside the assembly, with
      /// their detection files looked up in the configured profile folder. When none load, one
      /// built-in profile is returned. Returns 1, or 0 with a summary message when any read failed.
      /// </summary>
      private int _GetSupportDataForProfileMgr(out string profilesdir, out string queuedir, out string templatedir, out string dbformdir, out string dbformcmd, 
          out string postcapturedir, out List<Profile> profiles, out List<TemplateDetectTypes> templatedetections, out Candidates candidaterefs, 
          out List<string> dbformsriptnames, out bool usedbase, ref string strerrmsg)
      {
           string defaultprofileDir = System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
           Globals.AppendTrailingDirSeparators(ref defaultprofileDir);
           defaultprofileDir = defaultprofileDir + "DefaultProfiles\\";

            strerrmsg = "";
            profiles = new List<Profile>();
            templatedetections = new List<TemplateDetectTypes>();
            candidaterefs = new Candidates();
            profilesdir = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "ProfileDir", "");
            queuedir = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "QueueDir", "");
            templatedir = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "TemplateDir", "");
            dbformdir = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "DbFormDir", "");
            postcapturedir = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "ExportedDir", "");
            dbformcmd = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "DbFormCmd", "");
            
            //retrieve global setting for m_usedatabase
            usedbase = false;
            string sval = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "UseDatabase", "1");
            // UseDatabase defaults to "1", so usedbase is true unless the value is set to
            // something else.
            if (sval == "1" || sval.ToUpper() == "TRUE")
               usedbase = true;


            Globals.AppendTrailingDirSeparators(ref profilesdir);
            Globals.AppendTrailingDirSeparators(ref queuedir);
            Globals.AppendTrailingDirSeparators(ref templatedir);
            Globals.AppendTrailingDirSeparators(ref dbformdir);
            Globals.AppendTrailingDirSeparators(ref postcapturedir);

            string tmp_name = "candidates.ini";
            string fullfilenamep = profilesdir + tmp_name;
            string fullfilenamed = defaultprofileDir + tmp_name;

            bool bexistsp = System.IO.File.Exists(fullfilenamep);
            bool bexistsd = System.IO.File.Exists(fullfilenamed);

            int nnumdef = 0;
            bool bfailed = false;

            if (bexistsp)
            {
               if (!candidaterefs.Read(fullfilenamep, ref strerrmsg)) 
               {
                  Globals.LogServerEvent("Failed to read " + fullfilenamep, true, 1);
                  Globals.LogServerEvent(strerrmsg, true, 1);
                  bfailed = true;
               }
            }
            
            GetDbFormScriptNames(dbformdir, out dbformsriptnames);

            if (Directory.Exists(defaultprofileDir))
            {
               // Exceptions from listing or reading the default profiles are ignored, and the
               // fallback below still runs.
               try
               {
                  string[] arrtmp = Directory.GetFiles(defaultprofileDir, "*.dbcp");
                  if (arrtmp != null)
                  {
                     nnumdef = _GetProfiles(arrtmp, profilesdir, out profiles, out templatedetections, ref strerrmsg);
                     if (nnumdef <= 0 )
                     {
                        Globals.LogServerEvent("Failed to read default profiles", true, 1);
                        Globals.LogServerEvent(strerrmsg, true, 1);
                        bfailed = true;
                     }
                  }
               }
               catch
               {
               }
            }

            // Guarantees at least one profile with a matching detection set for the manager.
            if( profiles.Count == 0 )
            {
               Profile profile;
               TemplateDetectTypes templatedetection;
               this.DefaultProfile(profilesdir, out profile, out templatedetection);
               profiles.Add( profile );
               templatedetections.Add(templatedetection);
            }
            if (bfailed)
               strerrmsg = "Failure occurred reading profile manager support files";
            if (!bfailed)
               return 1;
            return 0;
      }



      /// <summary>
      /// Builds an empty profile that uses template.ini and gives it the detection set found by the
      /// usual fallback chain, or the built-in default when reading fails.
      /// </summary>
      private void DefaultProfile(string profilesdir, out Profile newprofile, out TemplateDetectTypes newtemplatedetections)
      {
         string strerrmsg = "";
         
         newprofile = new Profile();
         newtemplatedetections = new TemplateDetectTypes();
         
         newprofile.TemplateConfig = "template.ini";

         string tmpname = "";
         string fullnametemplate = "";

         bool bretv = _GetTemplateDetectionTypes(newprofile, profilesdir, out newtemplatedetections, out tmpname, out fullnametemplate, ref strerrmsg);
         if(!bretv)
            newtemplatedetections = DefaultTemplateDetectTypes();
      }

      /// <summary>
      /// Lists the *.def files in folder as bare file names. Returns their count, 0 when the folder
      /// is missing, or -1 when listing throws, in which case the list stays empty.
      /// </summary>
      private int GetDbFormScriptNames(string folder, out List<string> filenames)
      {
          int numfiles = 0;
          string[] arrfile = new string[0];
          filenames = new List<string>();
          if (Directory.Exists(folder))
          {
              try
              {
                  arrfile = Directory.GetFiles(folder, "*.def");
                  if (arrfile != null)
                      numfiles = arrfile.Length;
              }
              catch
              {
                  return -1;
              }
          }
          for (int i = 0; i < arrfile.Length; i++)
          {
              filenames.Add(System.IO.Path.GetFileName(arrfile[i]));
          }
          return numfiles;
      }


      /// <summary>
      /// Loads every profile from the configured profile folder, paired with detection sets.
      /// </summary>
      private int _GetProfiles(out List<Profile> profiles, out List<TemplateDetectTypes> templatedetections, ref string strerrmsg)
      {
         string directory = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "ProfileDir", "");
         Globals.AppendTrailingDirSeparators(ref directory);

         return _GetProfiles(directory, out profiles, out templatedetections, ref strerrmsg);
      }

      /// <summary>
      /// Loads the given profile files and pairs each with a detection set. Results are cached by
      /// TemplateConfig name: the first profile using a file reads it, and later ones get a Copy,
      /// so no two profiles share one object. Returns -1 when loading fails outright, 0 when any
      /// file failed and 1 otherwise.
      /// </summary>
      private int _GetProfiles(string[] profilefilenames, string profilesdir, out List<Profile> profiles, out List<TemplateDetectTypes> templatedetections, ref string strerrmsg)
      {
         int numofsuccessfuls = 0;
         bool bfailedfiles = false;
         int retcode = 0;
         profiles = new List<Profile>();
         templatedetections = new List<TemplateDetectTypes>();

         retcode = DataMaint.LoadProfiles( profilefilenames, ref profiles, ref strerrmsg );
         if (retcode < 0)
         {
            return -1;
         }
         if (retcode == 0)
            bfailedfiles = true;


         TemplateDetectTypes templatedetection = new TemplateDetectTypes();
         Dictionary<string, TemplateDetectTypes> templatedetectionscache = new Dictionary<string, TemplateDetectTypes>();
         foreach (Profile objprofile in profiles)
         {
            if (string.IsNullOrEmpty(objprofile.TemplateConfig))
               objprofile.TemplateConfig = "template.ini";
            string sdataname = objprofile.TemplateConfig;
            string fullfilename = profilesdir + sdataname;
            try
            {
               // The indexer throws KeyNotFoundException for a name not yet seen, and the catch
               // turns that into null.
               templatedetection = templatedetectionscache[sdataname];
            }
            catch
            {
               templatedetection = null;
            }
            if (templatedetection == null)
            {            
               bool bretv = _GetTemplateDetectionTypes(objprofile, profilesdir, out templatedetection, out sdataname, out fullfilename, ref strerrmsg);
               // A failed read is not cached, so the next profile using the same file tries to
               // read it again.
               if (!bretv)
                  bfailedfiles = true;
               else templatedetectionscache.Add(sdataname, templatedetection);
            }
            else templatedetection = templatedetection.Copy();
            templatedetections.Add(templatedetection);
         }
         if (bfailedfiles)
            strerrmsg = "One or more profiles failed to read";
         if (!bfailedfiles)
            numofsuccessfuls = 1;
         return numofsuccessfuls;
      }

      /// <summary>
      /// Finds the detection set for a profile. It uses profilesdir plus TemplateConfig if that
      /// file exists, else template.ini beside the executing assembly, else the built-in default.
      /// An empty TemplateConfig becomes template.ini first. With neither file present the built-in
      /// set is returned with true; only a failed Read returns false.
      /// </summary>
      private bool _GetTemplateDetectionTypes(Profile objprofile, string profilesdir, out TemplateDetectTypes templatedetectiontypes, out string tplconfigname, out string tplconfigfilename, ref string strerrmsg)
      {
         string defaultprofileDir = System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
         Globals.AppendTrailingDirSeparators(ref defaultprofileDir);

         if (string.IsNullOrEmpty(objprofile.TemplateConfig))
            objprofile.TemplateConfig = "template.ini";

         tplconfigname = objprofile.TemplateConfig;
         tplconfigfilename = profilesdir + tplconfigname;

         if (!System.IO.File.Exists(tplconfigfilename))
         {
            tplconfigfilename = defaultprofileDir + "template.ini";
            if (!System.IO.File.Exists(tplconfigfilename))
               templatedetectiontypes = DefaultTemplateDetectTypes();
            else
            {
               templatedetectiontypes = new TemplateDetectTypes();
               if (!templatedetectiontypes.Read(tplconfigfilename, ref strerrmsg))
               {
                  Globals.LogServerEvent("Failed to read " + tplconfigfilename, true, 1);
                  Globals.LogServerEvent(strerrmsg, true, 1);
                  return false;
               }
            }
         }
         else
         {
            templatedetectiontypes = new TemplateDetectTypes();
            if (!templatedetectiontypes.Read(tplconfigfilename, ref strerrmsg))
            {
               Globals.LogServerEvent("Failed to read " + tplconfigfilename, true, 1);
               Globals.LogServerEvent(strerrmsg, true, 1);
               return false;
            }
         }
         return true;
      }

      
      /// <summary>
      /// Same as the file-list overload, except that DataMaint.LoadProfiles scans profilesdir
      /// itself.
      /// </summary>
      private int _GetProfiles(string profilesdir, out List<Profile> profiles, out List<TemplateDetectTypes> templatedetections, ref string strerrmsg)
      {
         int numofsuccessfuls = 0;
         bool bfailedfiles = false;
         int retcode = 0;
         profiles = new List<Profile>();
         templatedetections = new List<TemplateDetectTypes>();

         retcode = DataMaint.LoadProfiles( profilesdir, ref profiles, ref strerrmsg );
         if (retcode < 0)
         {
            return -1;
         }
         if (retcode == 0)
            bfailedfiles = true;


         TemplateDetectTypes templatedetection = new TemplateDetectTypes();
         Dictionary<string, TemplateDetectTypes> templatedetectionscache = new Dictionary<string, TemplateDetectTypes>();
         foreach (Profile objprofile in profiles)
         {
            if (string.IsNullOrEmpty(objprofile.TemplateConfig))
               objprofile.TemplateConfig = "template.ini";
            string sdataname = objprofile.TemplateConfig;
            string fullfilename = profilesdir + sdataname;
            try
            {
               templatedetection = templatedetectionscache[sdataname];
            }
            catch
            {
               templatedetection = null;
            }
            if (templatedetection == null)
            {            
               bool bretv = _GetTemplateDetectionTypes(objprofile, profilesdir, out templatedetection, out sdataname, out fullfilename, ref strerrmsg);
               if (!bretv)
                  bfailedfiles = true;
               else templatedetectionscache.Add(sdataname, templatedetection);
            }
            else templatedetection = templatedetection.Copy();
            templatedetections.Add(templatedetection);
         }
         if (bfailedfiles)
            strerrmsg = "One or more profiles failed to read";
         if (!bfailedfiles)
            numofsuccessfuls = 1;
         return numofsuccessfuls;
      }

      /// <summary>
      /// Built-in detection set with Validate 1 and two types: a GB VAT type with three spaced
      /// search strings, and a floating identifier type. Both use 5 to 9 digits, no spaces and a
      /// floating distance constant of 100.
      /// </summary>
      private TemplateDetectTypes DefaultTemplateDetectTypes()
      {
         TemplateDetectTypes templatedetectiontypes = new TemplateDetectTypes();
         templatedetectiontypes.Validate = 1;
         TemplateDetectType templatedetection = new TemplateDetectType();

         // GB VAT
         templatedetection.Country = "GB";
         templatedetection.CountryFormat = "9DIGIT_AND_12DIGIT";
         templatedetection.DelimsAllowed = "";
         templatedetection.DisplayName = "GB VAT Detection";
         templatedetection.FloatingDistanceConst = 100;
         templatedetection.Format = "VAT";
         templatedetection.Locate = 0;
         templatedetection.MaxDigits = 9;
         templatedetection.MinDigits = 5;
         templatedetection.SpacesAllowed = false;
         templatedetection.TemplateType = "1";
         templatedetection.SearchStrings.Add("V AT");
         templatedetection.SearchStrings.Add("VA T");
         templatedetection.SearchStrings.Add("V A T");
         templatedetectiontypes.TemplateDetecTypes.Add(templatedetection);

         // FLOAT
         templatedetection = new TemplateDetectType();
         templatedetection.Country = "";
         templatedetection.CountryFormat = "";
         templatedetection.DelimsAllowed = "";
         templatedetection.DisplayName = "Floating Identifier";
         templatedetection.FloatingDistanceConst = 100;
         templatedetection.Format = "FLOAT";
         templatedetection.Locate = 0;
         templatedetection.MaxDigits = 9;
         templatedetection.MinDigits = 5;
         templatedetection.SpacesAllowed = false;
         templatedetection.TemplateType = "256";
         templatedetectiontypes.TemplateDetecTypes.Add(templatedetection);
         return templatedetectiontypes;
      }

      /// <summary>
      /// Looks first for ProfileDir plus name_template.ini, then for the profile's TemplateConfig
      /// file, returning the file name found. When it returns false, fullfilename holds the last
      /// path tried.
      /// </summary>
      private bool TemplateDetectionExists(Profile objprofile, ref string name, ref string fullfilename)
      {
         string strdirectory = QuaneRo.RegEdit.GetSetting(REGCOMPONENT, "ProfileDir", "");
         Globals.AppendTrailingDirSeparators(ref strdirectory);

         fullfilename = strdirectory + objprofile.Name + "_template.ini";
         if (System.IO.File.Exists(fullfilename))
         {
            name = objprofile.Name + "_template.ini";
            return true;
         }
         fullfilename = strdirectory + objprofile.TemplateConfig;
         if (System.IO.File.Exists(fullfilename))
         {
            name = objprofile.TemplateConfig;
            return true;
         }
         return false;
      }

      /// <summary>
      /// Reads the access levels from the XML file; the completion line is logged even when the
      /// read fails.
      /// </summary>
      public bool GetAccessLevels(out List<AccessLevel> accesslevels, ref string strerrmsg)
      {
         bool retbool = false;
         Globals.LogServerEvent(m_username, "ClientDef.GetAccessLevels", true, 1);
         retbool = this._GetAccessLevels(out accesslevels, ref strerrmsg);
         Globals.LogServerEvent(m_username, "ClientDef.GetAccessLevels successfully completed", true, 1);
         return retbool;
      }

      /// <summary>
      /// On a load failure, accesslevels stays an empty list rather than null.
      /// </summary>
      private bool _GetAccessLevels(out List<AccessLevel> accesslevels, ref string strerrmsg)
      {
         accesslevels = new List<AccessLevel>();
         AccessLevels accessdef = new AccessLevels();
         if (!accessdef.LoadXML(ref strerrmsg))
            return false;
         accesslevels = accessdef.AccList;
         return true;
      }

      public bool SaveAccessLevels(List<AccessLevel> accesslevels, ref string strerrmsg)
      {
         bool retbool = false;
         Globals.LogServerEvent(m_username, "ClientDef.SaveAccessLevels", true, 1);
         retbool = this._SaveAccessLevels(accesslevels, ref strerrmsg);
         
         Globals.LogServerEvent(m_username, "ClientDef.SaveAccessLevels successfully completed", true, 1);
         return retbool;
      }


      /// <summary>
      /// Replaces the stored access levels with the given list; null is refused with a fixed
      /// message.
      /// </summary>
      private bool _SaveAccessLevels(List<AccessLevel> accesslevels, ref string strerrmsg)
      {
         if (accesslevels == null)
         {
            Globals.LogServerEvent("Illegal null accesslevels parameter input into SaveAccessLevels.", true, 1);
            strerrmsg = "Failed to write access levels";
            return false;
         }

         AccessLevels accessdef = new AccessLevels();
         accessdef.AccList = accesslevels;
         if (!accessdef.SaveXML(ref strerrmsg))
            return false;
         return true;
      }

      
      /// <summary>
      /// Searches templates and flattens the results into rows of 12 text columns. The columns are
      /// primary id, secondary id, user data, primary flag, user, profile, display text, detection
      /// type, its display name, format, country and secondary count. Each result adds a primary
      /// row unless DiscardPrimary is set, then one row per secondary repeating the primary id.
      /// names, ops and values must have equal lengths.
      /// </summary>
      private bool _TMSearch(string strprofile, string templatetype, List<string> names, List<string> ops, List<string> values, bool alwaysretstruct, ref List<string[]> results, ref string strerrmsg)
      {
         results = new List<string[]>();
         
         if (names.Count != ops.Count || names.Count != values.Count)
         {
            strerrmsg = "Template manager, illegal search directives";
            Globals.LogServerEvent(strerrmsg, true, 1);
            return false;
         }

         if (!TemplateManagerCheckProfile(strprofile, ref strerrmsg))
         {
            Globals.LogServerEvent(strerrmsg, true, 1);
            return false;
         }

         if (!m_tplmanager.Search(strprofile, templatetype, names, ops, values, alwaysretstruct, ref strerrmsg))
            return false;

         string[] arrdata = null;
         foreach (TemplateRefs receivedtemplatepair in m_tplmanager.SearchResults)
         {
            if (!receivedtemplatepair.DiscardPrimary)
            {

               arrdata = new string[12];

               arrdata[0] = receivedtemplatepair.Primary.TemplateIdentifier;
               arrdata[1] = "";
               arrdata[2] = receivedtemplatepair.Primary.UserData;
               arrdata[3] = receivedtemplatepair.Primary.UserDataPrimary.ToString();
               arrdata[4] = receivedtemplatepair.Primary.UserName;
               arrdata[5] = receivedtemplatepair.Primary.DbCaptureProfile;
               arrdata[6] = receivedtemplatepair.PrimaryText;
               arrdata[7] = receivedtemplatepair.TplDetectType.TemplateType;
               arrdata[8] = receivedtemplatepair.TplDetectType.DisplayName;
               arrdata[9] = receivedtemplatepair.TplDetectType.Format;
               arrdata[10] = receivedtemplatepair.TplDetectType.Country;
               arrdata[11] = receivedtemplatepair.TotalNumberOfSecondaries.ToString();
               results.Add(arrdata);
            }
            for (int i = 0; i < receivedtemplatepair.Secondaries.Count; i++ )
            {
               arrdata = new string[12];
               Template t = receivedtemplatepair.Secondaries[i];

               arrdata[0] = receivedtemplatepair.Primary.TemplateIdentifier;
               arrdata[1] = t.TemplateDisambiguatedID;
               arrdata[2] = t.UserData;
               arrdata[3] = t.UserDataPrimary.ToString();
               arrdata[4] = t.UserName;
               arrdata[5] = t.DbCaptureProfile;
               // A secondary without matching text leaves column 6 null.
               if( i < receivedtemplatepair.Secondarytexts.Count )
                  arrdata[6] = receivedtemplatepair.Secondarytexts[i];
               arrdata[7] = receivedtemplatepair.TplDetectType.TemplateType;
               arrdata[8] = receivedtemplatepair.TplDetectType.DisplayName;
               arrdata[9] = receivedtemplatepair.TplDetectType.Format;
               arrdata[10] = receivedtemplatepair.TplDetectType.Country;
               arrdata[11] = "0"; // leave at zero
               
               results.Add(arrdata);
            }
         }
         return true;
      }

      /// <summary>
      /// Allocates a zeroed buffer of numbytes bytes for transfer tests; a negative size throws
      /// OverflowException.
      /// </summary>
      public override void DiagGetData(int numbytes, ref byte[] gotbytes)
      {
         Globals.LogServerEvent(m_username, "ClientDef.DiagGetData", true, 1);
         gotbytes = new byte[numbytes];
         Globals.LogServerEvent("Num bytes to get = " + gotbytes.Length, true, 1);            
      }

      // caution Array based parameter merely test
      public override byte[] DiagGetData(int numbytes)
      {
         Globals.LogServerEvent(m_username, "ClientDef.DiagGetData", true, 1);
         byte[] gotbytes = new byte[numbytes];
         Globals.LogServerEvent("Num bytes to get = " + gotbytes.Length, true, 1);
         return gotbytes;
      }

      /// <summary>
      /// Only logs the received length; the bytes themselves are not read.
      /// </summary>
      public override void DiagPutData(int numbytes, byte[] putbytes)
      {
         Globals.LogServerEvent(m_username, "ClientDef.DiagPutData", true, 1);
         Globals.LogServerEvent("Num bytes put = " + putbytes.Length, true, 1);
      }
   }
}
