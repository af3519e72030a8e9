using System;
using System.IO;
using System.Runtime.InteropServices.ComTypes;
using Microsoft.Win32;

namespace DbArchiveLib
{
    /// <summary>
    /// Class used for interrogating a DbArchive system
    /// </summary>
    public class DbQuery : DbArchiveClient
    {
        /// <summary>
        /// Holds the container from the latest GetBLOBContainer call. Each call purges and drops it
        /// first, so after a failed call it is null.
        /// </summary>
        private BlobContainer m_blobcontainer;
        public BlobContainer Blobcontainer { get { return m_blobcontainer; } }
        /// <summary>
        /// Only the username/password overload sets this. The finalizer logs off only when it is
        /// true.
        /// </summary>
        private bool m_autologoff;

        public DbQuery()
        {
        }
        /// <summary>
        /// Logs off before disconnecting, because the log-off call uses the connection. Each step
        /// runs only when its session or connection id is nonzero.
        /// </summary>
        ~DbQuery()
        {
            if (m_autologoff && SID != 0)
            {
                RemoteLogOff(Connection);
            }
            if (Connection != 0)
            {
                RemoteDisconnect(Connection);
            }
        }
        /// <summary>
        /// Purge any old file entries from the DbQuery cache folder. This should be called, if DbQuery is to be
        /// used, on system startup, to clear any cached files that were locked by another process, but not removed on
        /// current program exit.
        /// </summary>
        public void PurgeUnusedCache()
        {
            string FilePath;
            string[] filenames;
            int pos;
            int nblob;
            string file;

            //BLOB cache files
            FilePath = Path.GetTempPath() + "DbQuery"; //blobs
            // A missing DbQuery folder throws here. The exception is caught below and only written
            // to the console.
            try
            {
                // Only files whose names start with "~" are considered. For example, "~1234" leads
                // to DeleteBlobFiles(1234).
                filenames = Directory.GetFiles(FilePath, "~*");
                foreach (string filename in filenames)
                {
                    // Strips the folder part: "...\DbQuery\~1234" becomes "~1234".
                    pos = filename.LastIndexOf("\\");
                    if (pos > 0)
                    {
                        file = filename.Substring(pos + 1, filename.Length - (pos + 1));
                        // A bare "~" has nothing after it to parse and is skipped.
                        if (file.Length > 1)
                        {
                            file = file.Substring(1, file.Length - 1);
                            // Names with a non-numeric part after "~" are left in place.
                            if (Int32.TryParse(file, out nblob))
                            {
                                DeleteBlobFiles(nblob);
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                Console.WriteLine("The process failed: {0}", e.ToString());
            }
        }
        // Delete files, where files of the form blobid-nn are removed
        // Also the specified logfile blobid.log is also removed
        // The blob cache folder is named after the blobid, e.g. ~blobid
        // This is removed if the log files have been successfully removed
        private void DeleteBlobFiles(int blob)
        {
            string FilePath;
            string[] filenames;
            string SearchPattern;
            bool ok = false;
            // Starts true, so when no matching files are found the "~blob" file is still deleted.
            bool removedir = true;
            // Path of the "~blob" file. It is deleted only if every matching file was deleted.
            string blobcachestore = FileHandler.GetTempFileName("~" + blob.ToString(), "", "DbQuery");
            SearchPattern = blob.ToString() + "*";
            try
            {
                FilePath = Path.GetTempPath() + "DbQuery";
                filenames = Directory.GetFiles(FilePath, SearchPattern);
                foreach (string filename in filenames)
                {
                    // "42*" also matches "420_0.tif": a digit after the id means another blob.
                    string name = Path.GetFileName(filename);
                    if (name.Length > blob.ToString().Length && Char.IsDigit(name[blob.ToString().Length]))
                        continue;
                    // A failed delete does not stop the loop. It only keeps the "~blob" file in
                    // place.
                    ok = FileHandler.DeleteFile(filename);
                    if (!ok)
                        removedir = false;
                    Console.WriteLine(filename);
                }
                if (removedir)
                    FileHandler.DeleteFile(blobcachestore);

            }
            catch (Exception e)
            {
                Console.WriteLine("The process failed: {0}", e.ToString());
            }
        }
        /// <summary>
        /// Connect to the the specified DbArchive instance, and obtain the BLOB container having the specified BLOB id.
        /// </summary>
        /// <param name="servername">DbArchive server name.</param>
        /// <param name="port">DbArchive server port.</param>
        /// <param name="sid">DbArchive logon session token.</param>
        /// <param name="blob">BLOB id.</param>
        /// <returns>The container having the specified BLOB id.</returns>
        public BlobContainer GetBLOBContainer(string servername, int port, int sid, int blob)
        {
            int hresults = 0;
            bool success = false;
            // The old container is purged before any connection work, so every failure path below
            // returns with no container held.
            if (m_blobcontainer != null)
            {
                m_blobcontainer.Purge();
                m_blobcontainer = null;
            }
            // Reconnects when there is no connection, or when the server name (compared
            // case-insensitively) or the port differs.
            if (Connection == 0 || (servername.ToUpper() != Servername.ToUpper() || port != Port))
            {
                hresults = RemoteConnect(servername, port);
                if (hresults == 0)
                {
                    // Keeps any message RemoteConnect already set. The generic text is used only
                    // when none was set.
                    if (LastErrorMessage == "")
                        LastErrorMessage = "Unable to establish a DbArchive connection.";
                    return null;
                }
            }
            // Sets the caller's token only when it differs from the current session. m_autologoff
            // is not set, so the finalizer leaves this session logged on.
            if (SID != sid)
            {
                if (RemoteSetLogonToken(Connection, sid) <= 0)
                {
                    LastErrorMessage = "Unable to set DbArchive logon token.";
                    return null;
                }
            }
            m_blobcontainer = new BlobContainer();
            success = m_blobcontainer.GetContainer(Connection, blob);
            if (!success)
            {
                // Copies the container's message before the container is dropped.
                LastErrorMessage = m_blobcontainer.LastErrorMessage;
                m_blobcontainer = null;
                return null;
            }
            else
                return m_blobcontainer;
        }
        /// <summary>
        /// Connect to the the specified DbArchive instance, and obtain the BLOB container having the specified BLOB id.
        /// </summary>
        /// <param name="servername">DbArchive server name.</param>
        /// <param name="port">DbArchive server port.</param>
        /// <param name="username">DbArchive user name</param>
        /// <param name="password">DbArchive password</param>
        /// <param name="blob">BLOB id.</param>
        /// <returns>The container having the specified BLOB id.</returns>
        public BlobContainer GetBLOBContainer(string servername, int port, string username, string password, int blob)
        {
            int hresults = 0;
            bool success = false;
            int sid = 0;
            int code = 0;
            if (m_blobcontainer != null)
            {
                m_blobcontainer.Purge();
                m_blobcontainer = null;
            }
            if (Connection == 0 || (servername.ToUpper() != Servername.ToUpper() || port != Port))
            {
                hresults = RemoteConnect(servername, port);
                if (hresults == 0)
                {
                    if (LastErrorMessage == "")
                        LastErrorMessage = "Unable to establish a DbArchive connection.";
                    return null;
                }
            }
            // An existing session is reused, and then username and password are not used.
            if (SID == 0) // User is not logged on to DbArchive. Log them in
            {
                code = RemoteLogOn(Connection, username, password, ref sid);
                if (code == 0) // logon failed
                {
                    LastErrorMessage = "DbArchive logon authentication failed. " + LastLogonErr;
                    return null;
                }
            }
            // Set even when an existing session was reused, so the finalizer also logs that
            // session off.
            m_autologoff = true; // We have logged on, so make sure we log off when destructor called
            m_blobcontainer = new BlobContainer();
            success = m_blobcontainer.GetContainer(Connection, blob);
            if (!success)
            {
                LastErrorMessage = m_blobcontainer.LastErrorMessage;
                m_blobcontainer = null;
                return null;
            }
            else
                return m_blobcontainer;
        }
    }
}
