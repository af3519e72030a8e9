using System;
using System.Collections.Generic;
using System.IO;

namespace DbArchiveLib
{
    /// <summary>
    /// It defines the methods for managing the corresponding call structures
    /// for acting as a client of the DbArchive document storage server
    /// </summary>
    public abstract class DbArchiveClient : IDbArchiveClient
    {
        #region data_members

        /// <summary>
        /// Connection settings used by the parameterless RemoteConnect and by the reconnect in
        /// RemoteSetLogonToken.
        /// </summary>
        private string m_servername;

        private int m_port;
        /// <summary>
        /// Native session handle. 0 means no session, which is also what RemoteConnect returns when
        /// connecting fails.
        /// </summary>
        private int m_connection;
        private int m_SID;
        private int m_numdoctypes;
        private string m_username;

        /// <summary>
        /// Holds the failreason from the last RemoteLogOn. LastLogonErr turns it into text.
        /// </summary>
        int m_lasterr;
        private string m_lasterrormessage;

        private List<DocumentType> m_doctypes;

        #endregion

        #region accessors

        public string Servername {
            get { return m_servername; }
            set { m_servername = value; }
        }

        public int Port {
            get { return m_port; }
            set { m_port = value; }
        }

        /// <summary>
        /// Codes 1 to 7 give the code followed by its text, so code 2 gives "2 Maximum number of
        /// users currently logged on". Any other value, including 0 and negatives, reads as a valid
        /// logon, so the text only means something after a RemoteLogOn call.
        /// </summary>
        public string LastLogonErr {
            get
            {
                string strerr = "";
                if (m_lasterr == 1)
                {
                    strerr = m_lasterr + " Invalid user name password combination";
                    return strerr;
                }
                if (m_lasterr == 2)
                {
                    strerr = m_lasterr + " Maximum number of users currently logged on";
                    return strerr;
                }
                if (m_lasterr == 3)
                {
                    strerr = m_lasterr + " No DbArchive system logon list available";
                    return strerr;
                }
                if (m_lasterr == 4)
                {
                    strerr = m_lasterr + " No DbArchive system user data";
                    return strerr;
                }
                if (m_lasterr == 5)
                {
                    strerr = m_lasterr + " Invalid access level";
                    return strerr;
                }

                if (m_lasterr == 6)
                {
                    strerr = m_lasterr + " Invalid arguments passed to log on routine";
                    return strerr;
                }
                if (m_lasterr == 7)
                {
                    strerr = m_lasterr + " Communications error occurred during log on routine";
                    return strerr;
                }
                return "Valid logon operation";
            }
        }

        public string LastErrorMessage {
            get { return m_lasterrormessage; }
            set { m_lasterrormessage = value; }
        }

        public string UserName {
            get { return m_username; }
            set { m_username = value; }
        }

        /// <summary>
        /// Returns the live list, not a copy, so a caller's reference sees the clearing done by
        /// RemoteGetDocumentTypes and ClearDocumentTypes.
        /// </summary>
        public List<DocumentType> DocumentTypes {
            get { return m_doctypes; }
        }

        /// <summary>
        /// RemoteGetDocumentTypes sets this to the number of types actually loaded, which can be
        /// below the server's count.
        /// </summary>
        public int Numdoctypes {
            get { return m_numdoctypes; }
            set { m_numdoctypes = value; }
        }

        public int SID {
            get { return m_SID; }
            set { m_SID = value; }
        }

        /// <summary>
        /// Read-only here. Only RemoteConnect, RemoteDisconnect and the reconnect path of
        /// RemoteSetLogonToken change it.
        /// </summary>
        public int Connection {
            get { return m_connection; }
        }

        #endregion

        #region constructors

        /// <summary>
        /// Constructor
        /// </summary>
        public DbArchiveClient()
        {
            m_doctypes = new List<DocumentType>();
            m_connection = 0;
            m_SID = 0;
            m_numdoctypes = 0;
            m_username = "";

            m_lasterr = 0;
            m_lasterrormessage = "";
            m_servername = "";
            m_port = 0;
        }

        #endregion

        #region remote_methods

        /// <summary>
        /// RemoteConnect
        /// 
        /// This will open a session with the server using the connection name and port number
        /// held in the class. This function must be called before the other operations.
        /// </summary>
        /// <returns></returns>
        public int RemoteConnect()
        {
            return RemoteConnect(m_servername, m_port);
        }

        /// <summary>
        /// RemoteConnect
        /// 
        /// This will open a session with the server using the specified connection name and 
        /// port number.
        /// </summary>
        /// <param name="servername"></param>
        /// <param name="port"></param>
        /// <returns></returns>
        public int RemoteConnect(string servername, int port)
        {
            // Cleared first so that a failed connect leaves 0 instead of the previous handle.
            m_connection = 0;
            m_servername = servername;
            m_port = port;
            m_lasterrormessage = "";
            // Message box errors are on only when the registry value is "true" in any case, or
            // "1". A missing value defaults to off.
            String strdebug = RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbArchive\\Settings", "debug", "false");
            try
            {
                // Inside the try because this is the first call into the native library.
                if (strdebug.ToUpper() == "TRUE" || strdebug == "1")
                {
                    DbArchiveIF.UseMessageBoxErrors(1);
                }
                else
                {
                    DbArchiveIF.UseMessageBoxErrors(0);
                }
                m_connection = DbArchiveIF.DbCSConnect(servername, port);
                
                return m_connection;
            }
            catch (Exception ex) 
            {
                // Every exception is reported as a missing library with the exception text
                // appended, and 0 is returned as for a failed connect.
                m_lasterrormessage = "Missing dbcsarchive.dll. " + ex.Message;
                return 0;
            }
        }

        /// <summary>
        /// RemoteDisconnect
        /// 
        /// Disconnects the session registered in the class if there is one.
        /// </summary>
        /// <returns></returns>
        public int RemoteDisconnect()
        {
            return RemoteDisconnect(m_connection);
        }

        /// <summary>
        /// RemoteDisconnect
        /// 
        /// Disconnects the session held by the connection argument
        /// </summary>
        /// <param name="connection"></param>
        /// <returns></returns>
        public int RemoteDisconnect(int connection)
        {
            // The class handle is cleared before the call. This happens even when a different
            // connection is passed in and even if the server call fails.
            m_connection = 0;
            return  DbArchiveIF.DbCSDisconnect(connection);
        }

        /// <summary>
        /// RemoteSetLogonToken
        /// 
        /// Sets the logon token for the session specified by the class connection.
        /// </summary>
        /// <returns></returns>
        public int RemoteSetLogonToken()
        {
            return RemoteSetLogonToken(m_connection, m_SID);
        }

        /// <summary>
        /// RemoteSetLogonToken
        /// 
        /// Sets the logon token for the session specified by the connection value with
        /// the logon identifier
        /// </summary>
        /// <param name="connection"></param>
        /// <param name="sid"></param>
        /// <returns></returns>
        public int RemoteSetLogonToken(int connection, int sid)
        {
            int nRet;
            int numdoctypes = 0;

            // The cached document type structures belong to the previous logon, so they are
            // dropped before the token changes.
            DeleteDbArchiveStructureCache();

            try
            {
                // Stored before the server call, so SID holds the new value even when setting the
                // token fails.
                m_SID = sid;
                nRet = DbArchiveIF.DbCSSetLogonToken(connection, sid);
                if (nRet < 0)
                {
                    return 0;
                }
                
                numdoctypes = DbArchiveIF.DbCSGetNumDocumentTypes(connection);
                if (numdoctypes < 0)
                {
                    // repeat set logon token to refresh server
                    DbArchiveIF.DbCSDisconnect(connection);
                    // The new handle replaces the class connection even when a different
                    // connection was passed in. The session is left with token 0 while SID keeps
                    // the value just set.
                    m_connection = DbArchiveIF.DbCSConnect(m_servername, m_port);
                    DbArchiveIF.DbCSSetLogonToken(m_connection, 0);
                    return 0;

                }
                // 0 is returned both on failure and for a user with no document types, so callers
                // cannot tell these apart by the result.
                return numdoctypes;
            }
            catch (Exception ex)
            {
                m_lasterrormessage = ex.Message;
                return 0;
            }
            
        }

        /// <summary>
        /// RemoteLogon
        /// 
        /// Logs onto to the server using the username and password identifier using the class 
        /// held connection.
        /// </summary>
        /// <param name="password"></param>
        /// <param name="failreason"></param>
        /// <returns></returns>
        public int RemoteLogOn(string password, ref int failreason)
        {
            return RemoteLogOn(m_connection, m_username, password, ref failreason);
        }

        /// <summary>
        /// RemoteLogon
        /// 
        /// Logs onto to the server using the connection username and password.
        /// </summary>
        /// <param name="username"></param>
        /// <param name="password"></param>
        /// <param name="failreason"></param>
        /// <returns></returns>
        public int RemoteLogOn(string username, string password, ref int failreason)
        {
            return RemoteLogOn(m_connection, username, password, ref failreason);
        }
        /// <summary>
        /// RemoteLogOn
        /// 
        /// Logs onto to the server using the supplied connection username and password.
        /// </summary>
        /// <param name="connection"></param>
        /// <param name="username"></param>
        /// <param name="password"></param>
        /// <param name="failreason"></param>
        /// <returns></returns>
        public int RemoteLogOn(int connection, string username, string password, ref int failreason)
        {
            m_lasterr = 0;
            m_lasterrormessage = "";

            DeleteDbArchiveStructureCache();
            // The session token is reset to 0 before logging on, the same state the reconnect path
            // in RemoteSetLogonToken leaves.
            DbArchiveIF.DbCSSetLogonToken(connection, 0);
  
            m_SID = DbArchiveIF.DbCSLogon(connection, username, password, ref failreason);
   
            // User name and failure code are stored whatever the outcome, so UserName can name a
            // user whose logon failed.
            m_username = username;
            m_lasterr = failreason;

            return m_SID;
        }

        /// <summary>
        /// DeleteDbArchiveStructureCache
        /// 
        /// This deletes the local cache file for doctypes created when document type
        /// data structures are fetched from the document storage server.
        /// </summary>
        private void DeleteDbArchiveStructureCache()
        {

            // Fixed name in the user's temp folder, so every client instance for the same user
            // shares this cache file.
            string strpath = Path.GetTempPath() + "dbadoccache.dat";

            if (File.Exists(strpath))
            {
                try
                {
                    File.Delete(strpath);
                }
                catch (Exception ex)
                {
                    // A cache file that cannot be deleted is only reported to the console, and the
                    // logon or token change carries on.
                    Console.WriteLine(ex.Message);
                }
            }
        }

        /// <summary>
        /// RemoteMessageBoxErrors
        /// 
        /// Sets the server to use or not use the default message boxes for the sever error messages. The use of message boxes is typically used in debug mode
        /// </summary>
        /// <param name="value"></param>
        public void RemoteMessageBoxErrors(int value)
        {
            DbArchiveIF.UseMessageBoxErrors(value);
        }

        /// <summary>
        /// RemoteLogoff
        /// 
        /// Log off the session associated with the provided connection
        /// </summary>
        /// <param name="connection"></param>
        /// <returns></returns>
        public int RemoteLogOff(int connection)
        {
            // SID is cleared whatever the connection argument and whatever the server returns.
            m_SID = 0;
            return DbArchiveIF.DbCSLogoff(connection);
        }

        /// <summary>
        /// RemoteServerVersion()
        /// 
        /// A function to attain the version of the server for the session on the class
        /// </summary>
        /// <returns></returns>
        public int RemoteServerVersion()
        {
            return DbArchiveIF.DbCSServerVersion(m_connection);
        }

    /// <summary>
    /// Uses the class connection, so RemoteConnect must have succeeded first.
    /// </summary>
    public int RemoteHasServerDefFile(string doctypename)
    {
        return DbArchiveIF.DbCSHasServerDefFile(m_connection, doctypename);
    }

        /// <summary>
        /// RemoteServerVersion
        /// 
        /// A function to attain the version of the server for the session associated with the connection.
        /// This can be used to check if the logon/logoff will force a session restart.
        /// </summary>
        /// <param name="connection"></param>
        /// <returns></returns>
        public int RemoteServerVersion(int connection)
        {
            return DbArchiveIF.DbCSServerVersion(connection);
        }

        /// <summary>
        /// RemoteGetDocumentTypes
        /// 
        /// When a logon is allowed on the server, the server can return a list of the document types available to the logged on user.
        /// This creates a list of document types for this document type.
        /// 
        /// </summary>
        /// <returns></returns>
        public int RemoteGetDocumentTypes()
        {
            return RemoteGetDocumentTypes(m_connection);
        }

        /// <summary>
        /// RemoteGetDocumentTypes
        /// 
        /// When a logon is allowed on the server, the server can return a list of the document types available to the logged on user.
        /// This creates a list of document types for this document type.
        /// </summary>
        /// <param name="connection"></param>
        /// <returns></returns>
        public int RemoteGetDocumentTypes(int connection)
        {
            // Entries are dropped without RemoteReleaseDocumentType being called on them.
            // RemoteReleaseDocumentTypes is the call that releases them.
            m_doctypes.Clear();
            DocumentType doctype;
            int i;
            int numdoctypes = DbArchiveIF.DbCSGetNumDocumentTypes(connection);
            // With -1 the call is used as a count of entries. When it is 0 the method returns 0
            // with the list already cleared, but Numdoctypes keeps its previous value.
            int numentries = DbArchiveIF.DbCSGetDocumentTypeN(connection, -1);
            if (numentries == 0) 
            {
                return 0;
            }
            // The loop runs to the type count, not to numentries, and a negative count runs no
            // iterations. Types whose fetch returns false are skipped, so list positions need not
            // match server indexes.
            for (i = 0; i < numdoctypes; i++)
            {
                doctype = new DocumentType();
                if (doctype.RemoteGetDocumentType(connection, i, this))
                {
                    m_doctypes.Add(doctype);		
                }
            }
            
            m_numdoctypes = m_doctypes.Count;
            return m_numdoctypes;
        }

        /// <summary>
        /// RemoteReleaseDocumentTypes
        /// 
        /// This function is used to release the doctype list created by RemoteGetDocumentTypes.
        /// Memory would otherwise leak if a new list were to be created without the prior one being 
        /// released properly
        /// </summary>
        public void RemoteReleaseDocumentTypes()
        {
            // Entries stay in the list after release. ClearDocumentTypes or the next
            // RemoteGetDocumentTypes empties it.
            foreach (DocumentType doctype in m_doctypes)
            {
                doctype.RemoteReleaseDocumentType();
            }
        }

        /// <summary>
        /// RemoteLookup
        /// 
        /// This function is used to lookup field choices from within the server and requires the use of
        /// a logon token.
        /// 
        /// </summary>
        /// <param name="connection"></param>
        /// <param name="resultfile"></param>
        /// <param name="tags"></param>
        /// <param name="cmd"></param>
        /// <returns></returns>
        public int RemoteLookup(int connection, string resultfile, string tags, int cmd)
        {
            return DbArchiveIF.DbCSLookup(connection, resultfile, tags, cmd);
        }

        #endregion

        #region local_methods

        /// <summary>
        /// FindDocumentType
        /// 
        /// This function is used to search for the DocumentType with a name property
        /// matching the name argument. If not, it will return null.
        /// </summary>
        /// <param name="name"></param>
        /// <returns></returns>
        public DocumentType FindDocumentType(string name)
        {
            // Case-insensitive and the first match wins. Every listed type must have a non-null
            // Name or the comparison throws.
            if (name == null) return null;
            List<DocumentType> doctypes = m_doctypes.FindAll(
                delegate(DocumentType dtypetest) { return dtypetest.Name.ToUpper() == name.ToUpper(); }
            );
            if (doctypes.Count==0)
            {
                return null;		
            }
            return doctypes[0];
        }

        /// <summary>
        /// FindDocumentType
        /// 
        /// This function is used to search for the DocumentType with a position property
        /// matching the position argument. If not, it will return null.
        /// </summary>
        /// <param name="position"></param>
        /// <returns></returns>
        public DocumentType FindDocumentType(int position)
        {
            // The first match wins when two types share a position.
            List<DocumentType> doctypes = m_doctypes.FindAll(
                delegate(DocumentType dtypetest) { return dtypetest.Position == position; }
            );
            if (doctypes.Count==0)
            {
                return null;		
            }
            return doctypes[0];
        }

        /// <summary>
        /// ClearDocumentTypes
        /// 
        /// This clears the document type list.
        /// </summary>
        public void ClearDocumentTypes()
        {
            // Entries are not released here.
            m_numdoctypes = 0;
            m_doctypes.Clear();
        }
        
        #endregion
    }

}
