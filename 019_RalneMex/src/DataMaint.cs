/*
 * Prepares the server's storage at startup from registry settings, either by refreshing a
 * folder-based document queue or by creating and filling SQL Server tables. ServerStartupConfigure
 * picks the mode. The database path creates the database if needed and guards its work with a
 * queue.lck file. It then either makes sure the Queue and per-profile _Tags tables exist or, for a
 * queue update, rebuilds them and reloads every queue folder into them. Both paths walk the queue
 * folders the same way: read the .id entry, match its profile ignoring case, then read or create
 * the .dat document and rewrite it to the profile's fields. Profiles come from *.dbcp files whose
 * names pass ProfileNameIsValid, and UpdateProfile with UpdateDocumentToNewTagsTable lets callers
 * rebuild one profile's tags table and re-add a document's tags.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Diagnostics;
using DbCapCommon;
using QuaneRo;

namespace RalneMex
{
    /// <summary>
    /// Holds only static members and no instance state; every setting is read from the registry
    /// when a method needs it, and nothing is cached here.
    /// </summary>
    public class DataMaint
    {
        /// <summary>
        /// Registry key for general server settings: UseDatabase, ProfileDir, QueueDir and
        /// QueueTable2250 are read from here.
        /// </summary>
        private const string REGSERVERDEFAULT = "HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture Server\\Default";
        /// <summary>
        /// Registry key for database settings: DatabaseName, the two .NET connection strings and
        /// DeleteAll are read from here.
        /// </summary>
        private const string REGSERVERDATABASE = "HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture Server\\Database";

        /// <summary>
        /// Entry point at server start. queueupdate chooses between a full rebuild of queue data
        /// (true) and only making sure the storage exists (false); in file mode, false does nothing
        /// at all.
        /// </summary>
        public static void ServerStartupConfigure(bool queueupdate)
        {
            //check the registry for use database setting
            string strusedb = RegEdit.GetSetting(REGSERVERDEFAULT, "UseDatabase", "1");
            // UseDatabase defaults to "1". Only "false" in any letter case or "0" selects file
            // mode, so any other value, including an empty one, selects the database.
            if (strusedb.ToUpper() == "FALSE" || strusedb == "0")
            {
                //no database, configure the file based queue
                if(queueupdate) SetupFileBasedQueue();
            }
            else
            {
                // The running executable's name without extension is stored in Globals before any
                // database work, e.g. Server for ...\Server.exe.
                ProcessModule objpm = Process.GetCurrentProcess().MainModule;
                Globals.ServerProcessName = Path.GetFileNameWithoutExtension(objpm.FileName);
                SetupDatabase(queueupdate);
            }
        }

        /// <summary>
        /// Brings every document in the queue folders into line with its current profile, then
        /// removes the queue slot files. Returns early with a log line if the profiles can't be
        /// loaded; if the queue folder can't be listed it returns silently.
        /// </summary>
        private static void SetupFileBasedQueue()
        {
            Document objdoc = null;
            QueueEntry objqe;
            int npos = 0;
            int nprocessed = 0;
            string strfolderid = "";

            string strerrmsg = "";
            string strprofiledir = RegEdit.GetSetting(REGSERVERDEFAULT, "ProfileDir", "");
            string strqueuedir = RegEdit.GetSetting(REGSERVERDEFAULT, "QueueDir", "");

            // Both folders default to empty and get a trailing separator here, so the paths below
            // can be joined by plain concatenation.
            Globals.AppendTrailingDirSeparators(ref strprofiledir);
            Globals.AppendTrailingDirSeparators(ref strqueuedir);
            
            // qslots and qslots.slt are deleted only after all folders are processed, at the end
            // of the method.
            string strqueueslotsdir = strqueuedir + "qslots";

            //remove slots file
            string strqueueslotsfile = strqueuedir + "qslots.slt";



            Globals.LogServerEvent("Updating queue files...", true, 1);
            // LoadProfiles returns 0 when some .dbcp files failed to read. That is not below zero,
            // so the refresh continues with the profiles that did load.
            List<Profile> colProfiles = new List<Profile>();

            //Load the profiles
            if(LoadProfiles(strprofiledir, ref colProfiles, ref strerrmsg) < 0)
            {
                Globals.LogServerEvent(strerrmsg, true, 1);
                return;
            }

            // Each subfolder of the queue folder is one queue entry. A null result means listing
            // failed, and the exception text left in strerrmsg is not logged here.
            string[] strfolders = GetQueueFolders(strqueuedir, ref strerrmsg);
            if (strfolders == null) return;
            int nfolders = strfolders.Length;

            Globals.LogServerEvent(string.Format("Processing {0} entries", nfolders), true, 1);
            
            
            Profile objprofile;
            string strqefile, strdocfile;

            foreach(string strfolder in strfolders)
            {
                // A fresh QueueEntry is made for each folder, so values read for a previous entry
                // cannot remain.
                objqe = new QueueEntry();
                
                //get the folder name, its also the docname and guid
                npos = strfolder.LastIndexOf('\\');
                // LastIndexOf gives -1 when the path has no backslash. That case and a backslash
                // at index 0 leave no folder name to take, so the entry is skipped but still
                // counted for progress.
                if (npos <= 0 && npos < strfolder.Length)
                {
                    //process update count display
                    DisplayQueueBuildStatus(ref nprocessed, nfolders, 0);
                    continue;
                }

                // The folder name is the entry id: for C:\Q\ab12 it is ab12, giving
                // C:\Q\ab12\ab12.id and C:\Q\ab12\ab12.dat.
                strfolderid = strfolder.Substring(npos + 1);

                //build the file names
                strqefile = strfolder + "\\" + strfolderid + ".id";
                strdocfile = strfolder + "\\" + strfolderid + ".dat";

                //read the id
                if (!objqe.Read(strqefile, ref strerrmsg))
                {
                    Globals.LogServerEvent(string.Format("{0} error, {1}", strqefile, strerrmsg), true, 1);
                    DisplayQueueBuildStatus(ref nprocessed, nfolders, 0);
                    continue;
                }
                //find a profile associated with the queue entry
                if ((objprofile = FindProfile(objqe.DbCaptureProfile, colProfiles)) == null) continue;

                //load or create a document
                if (!File.Exists(strdocfile))
                    objdoc = NewDocument(objprofile);
                else
                {
                    // Only an existing .dat file is read and rewritten. A missing one gets an
                    // in-memory document from NewDocument that this method never writes.
                    Document objdocfile = new Document(objprofile);

                    if (!objdocfile.Read(strdocfile, ref strerrmsg))
                    {
                        Globals.LogServerEvent(string.Format("{0} error, {1}", strdocfile, strerrmsg), true, 1);
                        DisplayQueueBuildStatus(ref nprocessed, nfolders, 0);
                        continue;
                    }

                    //copy and adjust
                    objdoc = objdocfile.Copy(objprofile);
                    // The adjusted copy overwrites the same .dat it was read from; a failed write
                    // is only logged and the loop moves on.
                    if (!objdoc.Write(strdocfile, ref strerrmsg)) Globals.LogServerEvent(strerrmsg, true, 1);
                }

                DisplayQueueBuildStatus(ref nprocessed, nfolders, 0);                
            }

            // TryDeleteFile swallows every exception, so a missing or undeletable slot path does
            // not stop the final message.
            TryDeleteFile(strqueueslotsdir);
            TryDeleteFile(strqueueslotsfile);
            Globals.LogServerEvent("Queue files sucessfully updated", true, 1);
        }

        
        /// <summary>
        /// Rebuilds the schema for a queue update: empties an existing Queue table, drops each
        /// valid profile's _Tags table, creates Queue if it was absent and recreates the tags
        /// tables. Returns false only when the legacy column check, the Queue creation or the tags
        /// table creation fails. A failed column change, delete or drop is logged and the work
        /// continues.
        /// </summary>
        private static bool UpdateDatabaseTables(string strconnectionstring, List<Profile> objprofiles)
        { 
            string strstatement = "";
            int nresult = 0;
            int ntableexists = 0;
            string strerrmsg = "";
            bool btmp = false;
            
            // Positive means Queue exists, zero means absent and negative means an error. The
            // value is kept for the create step below, so an error result also leads to a create
            // attempt.
            ntableexists = DBaseApi.SQLExecuteTableExists(strconnectionstring, "Queue", ref strerrmsg);
            if (ntableexists > 0)
            {
                string struseqv2250 = RegEdit.GetSetting(REGSERVERDEFAULT, "QueueTable2250", "0");
                // When QueueTable2250 is "1", the column-count check runs; it can add the six
                // template columns to an older Queue table.
                if (struseqv2250 == "1")
                {
                    if (!QueueTableVersionCompatility(strconnectionstring, ref strerrmsg))
                    {
                        Globals.LogServerEvent(strerrmsg, true, 1);
                        return false;
                    }
                }

                // Widens the two message columns of an existing table to VARCHAR(512) NOT NULL; a
                // failure is only logged and does not stop the rebuild.
                string strstate = "ALTER TABLE Queue ALTER COLUMN data_state_message VARCHAR(512) NOT NULL; " +
                                    "ALTER TABLE Queue ALTER COLUMN on_hold_message VARCHAR(512) not null";

                bool bresult = DBaseApi.SQLExecuteStatement(strconnectionstring, strstate, ref strerrmsg);
                if (!bresult) Globals.LogServerEvent(strerrmsg, false, 1);

                int ndelresult = 0;
                // All queue rows are removed because SetupDatabase then calls BuildDatabaseQueue,
                // which inserts one row per queue folder.
                string strdelstatement = "DELETE FROM Queue";
                Globals.LogServerEvent("Deleting from queue table", true, 1);
                ndelresult = DBaseApi.SQLExecuteIntFunction(strconnectionstring, strdelstatement, ref strerrmsg);
                if(ndelresult < 0)
                    Globals.LogServerEvent(string.Format("Queue data delete error: {0}", strerrmsg), true, 1);
                else
                    Globals.LogServerEvent(string.Format("Queue data successfully deleted"), true, 1);
            }

            foreach (Profile objprofile in objprofiles)
            {
                // Only names passing ProfileNameIsValid reach the DROP statement below, where the
                // name is inserted unquoted.
                if (!ProfileNameIsValid(objprofile.Name))
                {
                    Globals.LogServerEvent(string.Format("Profile '{0}' could not be created in database, due to invalid profile name",objprofile.Name),true, 1);
                    continue;
                }
                
                nresult = DBaseApi.SQLExecuteTableExists(strconnectionstring, objprofile.Name + "_Tags", ref strerrmsg);
                // Each existing tags table is dropped so LoadProfileTables recreates it with the
                // profile's current fields. After a failed drop the old table stays, and
                // LoadProfileTables leaves existing tables untouched.
                if (nresult > 0)
                {

                    strstatement = string.Format("DROP TABLE {0}_Tags", objprofile.Name);
                    Globals.LogServerEvent(string.Format("About to drop table {0}_Tags", objprofile.Name), true, 1);
                    btmp = DBaseApi.SQLExecuteStatement(strconnectionstring, strstatement, ref strerrmsg);
                    if (!btmp) Globals.LogServerEvent(string.Format("Table drop error on {0}_Tags. {1}", objprofile.Name, strerrmsg), true, 1);
                    else Globals.LogServerEvent(string.Format("Table {0}_Tags successfully dropped", objprofile.Name), true, 1);               
                }
                
            }

            // Queue is created only if the first check did not report it present; a table that did
            // exist was already emptied above.
            if(ntableexists <= 0)
            {
                Globals.LogServerEvent("About to create Queue", true, 1);                
                if (DBaseApi.SQLExecuteCreateQueueTable(strconnectionstring, ref strerrmsg) <= 0)
                {
                    Globals.LogServerEvent(strerrmsg, true, 1);
                    return false;
                }
            }

            int nuildableswithoutfail = 0;
            // Returns the number of tags tables created, or -1 at the first failure; zero is
            // success when nothing needed creating.
            nuildableswithoutfail = LoadProfileTables(strconnectionstring,objprofiles, ref strerrmsg);
            if (nuildableswithoutfail < 0)
            {
                Globals.LogServerEvent(strerrmsg, true, 1);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Database-mode setup. Checks the settings, creates the database if missing and loads
        /// profiles. Then, while holding queue.lck in the queue folder, it either makes sure the
        /// Queue and tags tables exist (queueupdate false) or rebuilds them and reloads the queue
        /// folders (queueupdate true).
        /// </summary>
        private static void SetupDatabase(bool queueupdate)
        {
            int nresult = 0;
            string strerrmsg = "";
            int ntableexists = 0;
            bool bupdate = false;

            string strprofiledir = RegEdit.GetSetting(REGSERVERDEFAULT, "ProfileDir", "");
            string strdbname = RegEdit.GetSetting(REGSERVERDATABASE, "DatabaseName", "DbCapture");
            string strconnectionstringroot = RegEdit.GetSetting(REGSERVERDATABASE, ".NETConnectionRoot", "");
            string strconnectiontodatabase = RegEdit.GetSetting(REGSERVERDATABASE, ".NETConnectionToDatabase", "");
            string strqueuedir = RegEdit.GetSetting(REGSERVERDEFAULT, "QueueDir", "");
            string strqsync = "";
            string strdeleteall = RegEdit.GetSetting(REGSERVERDATABASE, "DeleteAll", "0");

            Globals.AppendTrailingDirSeparators(ref strprofiledir);
            Globals.AppendTrailingDirSeparators(ref strqueuedir);

            strqsync = strqueuedir + "qsync";

            Globals.LogServerEvent("Configuring database..", true, 1);

            

            // Both connection strings are required: the root one reaches the server to check or
            // create the database, and the other works inside it.
            if (string.IsNullOrEmpty(strconnectionstringroot) || string.IsNullOrEmpty(strconnectiontodatabase))
            {
                Globals.LogServerEvent("Database connection not provided", true, 1);
                return;
            }

            if (string.IsNullOrEmpty(strprofiledir))
            {
                Globals.LogServerEvent("Profiles directory has not been configured", true, 1);
                return;
            }

            //first thing to do is check if database is connectable, and if so, check if
            //the database exists

            ntableexists = DBaseApi.SQLExecuteDatabaseExists(strconnectionstringroot, strdbname, ref strerrmsg);
            // Here the value is a database-exists result: negative is an error and ends setup, and
            // zero means missing, so the database is created.
            if (ntableexists <= 0)
            {
                if(ntableexists < 0)
                {
                    Globals.LogServerEvent(strerrmsg, true,1);
                    return;
                }

                Globals.LogServerEvent(string.Format("Database {0} does not exist",strdbname),true,1);
                Globals.LogServerEvent(string.Format("About to create {0}", strdbname),true, 1);
                if (!DBaseApi.SQLExecuteCreateDatabase(strconnectionstringroot, strdbname, ref strerrmsg))
                {
                    Globals.LogServerEvent(strerrmsg, true, 1);
                    return;
                }                    
            }

            // The value is still zero after a fresh create, so AUTO_CLOSE is set only on a
            // database that already existed. The name is put in brackets with each ] doubled, e.g.
            // my]db becomes [my]]db].
            if (ntableexists > 0)
            {
                if (!DBaseApi.SQLExecuteStatement(strconnectiontodatabase,
                    string.Format("ALTER DATABASE [{0}] SET AUTO_CLOSE OFF", strdbname.Replace("]", "]]")),
                    ref strerrmsg))
                {
                    Globals.LogClientDebugMessage(strerrmsg); //Intentionally left as LogClientDebugMessage
                    // Failure to turn AUTO_CLOSE off is only a warning; setup continues.
                    Globals.LogServerEvent("Unable to apply AUTOCLOSE, please ensure that AUTO_CLOSE is OFF.",true,1);
                }
            }

            List<Profile> colProfiles = new List<Profile>();

            //load profiles
            if (LoadProfiles(strprofiledir, ref colProfiles, ref strerrmsg) < 0)
            {
                // A load failure skips all table and queue work. No lock file exists yet, so
                // nothing has to be removed.
                Globals.LogServerEvent(strerrmsg, true, 1);
            }
            else
            {


                // The queue folder is created if missing because the lock file is kept inside it.
                bool bqueuedir = Directory.Exists(strqueuedir);
                if (!bqueuedir && !TryCreateDirectory(strqueuedir))
                {
                    Globals.LogServerEvent("Failed to create queue directory", true, 1);
                    return;
                }

                string strqlck = strqueuedir + "queue.lck";
                // queue.lck marks a run in progress, so its presence stops this run. A lock left
                // behind by a run that ended without removing it blocks later runs until the file
                // is deleted.
                if(File.Exists(strqlck))
                {
                    Globals.LogServerEvent("Queue update already in process",true,1);
                    return;
                }

                // From here on, every return path calls DeleteLockFile first, so the lock is held
                // only for this run.
                if (!TryCreateFile(strqueuedir + "queue.lck"))
                {
                    Globals.LogServerEvent("Unable to lock queue", true, 1);
                    return;
                }

                                
                // Without a queue update, existing data is kept: Queue is created only if missing,
                // and tags tables only for profiles that lack one.
                if(!queueupdate)
                {
                    // Existence check on Queue: negative is an error, zero means missing and
                    // positive means present; the lock is released on every error exit.
                    ntableexists = DBaseApi.SQLExecuteTableExists(strconnectiontodatabase, "Queue", ref strerrmsg);
                    if(ntableexists <= 0)
                    {
                        if (ntableexists < 0)
                        {
                            Globals.LogServerEvent(strerrmsg, true, 1);
                            DeleteLockFile(strqueuedir + "queue.lck");
                            return;
                        }

                        Globals.LogServerEvent("Queue table does not exist.",true,1);
                        Globals.LogServerEvent("About to create Queue", true, 1);
                        if (DBaseApi.SQLExecuteCreateQueueTable(strconnectiontodatabase, ref strerrmsg) <= 0)
                        {
                            Globals.LogServerEvent(strerrmsg, true, 1);
                            DeleteLockFile(strqueuedir + "queue.lck");
                            return;
                        }
                    }
                    else
                    {
                        // For an existing Queue table, the legacy column check runs only when
                        // QueueTable2250 is "1".
                        string struselegacyqv2250 = RegEdit.GetSetting(REGSERVERDEFAULT, "QueueTable2250", "0");
                        if (struselegacyqv2250 == "1")
                        {
                            if (!QueueTableVersionCompatility(strconnectiontodatabase, ref strerrmsg))
                            {
                                Globals.LogServerEvent(strerrmsg, true, 1);
                                DeleteLockFile(strqueuedir + "queue.lck");
                                return;
                            }
                        }
                    }

                    // Missing tags tables are created for the loaded profiles; tables that already
                    // exist keep their columns even if the profile's fields have changed.
                    nresult = LoadProfileTables(strconnectiontodatabase,colProfiles, ref strerrmsg);
                    if (nresult < 0)
                    {
                        Globals.LogServerEvent(strerrmsg, true, 1);
                        DeleteLockFile(strqueuedir + "queue.lck");
                        return;
                    }

                }

                // A queue update rebuilds the tables and then fills them from the queue folders;
                // the rebuild result decides whether the fill runs.
                if(queueupdate)
                {
                    // On failure UpdateDatabaseTables has already logged the reason, so only the
                    // lock is released here.
                    if (!UpdateDatabaseTables(strconnectiontodatabase, colProfiles))
                    {
                        DeleteLockFile(strqueuedir + "queue.lck");
                        return;
                    }
                    // UpdateDatabase logs its own error, and the completion message below is
                    // logged whether or not it succeeded.
                    bupdate = UpdateDatabase(strconnectiontodatabase,strqueuedir,colProfiles,ref strerrmsg);
                }

                //remove the lock file
                DeleteLockFile(strqueuedir + "queue.lck");
                Globals.LogServerEvent("Database configuration completed", true, 1);
            }
        }

        /// <summary>
        /// Checks an existing Queue table's column count and upgrades the older layout in place.
        /// Returns true for 21 or more columns, or for 15 columns once the six template columns are
        /// added. Returns false for an error, for zero, or for any other count below 21, with the
        /// reason in strerrmsg.
        /// </summary>
        private static bool QueueTableVersionCompatility(string connectiontodatabase, ref string strerrmsg)
        {
            bool bresult = false;

            Globals.LogServerEvent("About to check Queue structure compatibility", true, 1);

            string strstatement = "SELECT Count(*) FROM INFORMATION_SCHEMA.COLUMNS where TABLE_NAME = 'Queue'";
            
            // Negative means the query failed, and strerrmsg already holds the reason.
            int ncolumncount = DBaseApi.SQLExecuteScalerNumeric(connectiontodatabase,strstatement,ref strerrmsg);

            if (ncolumncount < 0) return false;
            if(ncolumncount == 0)
            {
                strerrmsg = "Queue table reported to have zero columns, unexpected error, queue rebuild required";
                return false;
            }

            // 15 columns is the older layout: adding six columns gives 15 + 6 = 21, the count
            // accepted below. Each new column is NOT NULL with a default, so existing rows receive
            // the default value.
            if(ncolumncount == 15)
            {
                strstatement = "ALTER TABLE Queue ADD primary_template_id VARCHAR(256) NOT NULL DEFAULT '', primary_template_text VARCHAR(256) NOT NULL DEFAULT '', secondary_template_id INT not null DEFAULT '0', secondary_template_text VARCHAR(256) not null DEFAULT '', template_type INT not null DEFAULT '0', template_type_display VARCHAR(256) not null DEFAULT ''";

                bresult = DBaseApi.SQLExecuteStatement(connectiontodatabase, strstatement, ref strerrmsg);
                if (!bresult) return false;
            }
            else if (ncolumncount < 21)
            {
                // For example, 18 columns is neither the old 15 nor at least 21, so it is
                // rejected.
                strerrmsg = string.Format("Queue table reported to have an invalid number of columns, number found is {0}", ncolumncount);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Deletes the file only when it is present; a failed delete is logged rather than thrown.
        /// </summary>
        private static void DeleteLockFile(string filename)
        {
            if(File.Exists(filename))
                if (!TryDeleteFile(filename)) Globals.LogServerEvent("Unable to delete " + filename, true, 1);
        }
        /// <summary>
        /// Returns false instead of throwing. An existing folder counts as success because
        /// Directory.CreateDirectory does nothing for it.
        /// </summary>
        private static bool TryCreateDirectory(string folder)
        {
            try
            {
                Directory.CreateDirectory(folder);
                return true;
            }
            catch
            {
                return false;
            }
        }
        /// <summary>
        /// Returns false instead of throwing; File.Delete raises no error for a missing file in an
        /// existing folder, so that case returns true.
        /// </summary>
        private static bool TryDeleteFile(string filename)
        {
            try
            {
                File.Delete(filename);
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Creates an empty file, overwriting any existing one, and closes it at once so no handle
        /// stays open; any exception gives false.
        /// </summary>
        private static bool TryCreateFile(string filename)
        {
            try
            {
                using (File.Create(filename));
                return true;
            }
            catch (System.Exception)
            {
                return false;
            }
        }
        /// <summary>
        /// Fills the database from the queue folders. The failure reason is logged only when the
        /// build could not start, since that is the only case in which BuildDatabaseQueue returns
        /// false.
        /// </summary>
        private static bool UpdateDatabase(string connectiontodatabase, string queuedir, List<Profile> objprofiles, ref string strerrmsg)
        {            
            if (! BuildDatabaseQueue(connectiontodatabase, queuedir, objprofiles,ref strerrmsg))
            {
                Globals.LogServerEvent(strerrmsg, true, 1);
                return false;
            }
            return true;
        }

        /// <summary>
        /// The name is cut to its file name without extension before the checks, so Invoices.dbcp
        /// and Invoices get the same answer; null or empty is invalid.
        /// </summary>
        private static bool ProfileNameIsValid(string name)
        {
            if (string.IsNullOrEmpty(name)) return false;

            name = Path.GetFileNameWithoutExtension(name);
            if (Globals.IsDBaseKeyword(name)) return false;
            if (!Globals.SQLTablePrefixSequenceIsValid(name)) return false;
            return true;
        }

        /// <summary>
        /// Creates a _Tags table for each valid profile that lacks one and leaves existing tables
        /// as they are. Returns how many it created, e.g. 2 for three profiles of which one already
        /// has a table. Returns -1 at the first failed check or create, with the reason in
        /// strerrmsg. Invalid names are logged and skipped.
        /// </summary>
        private static int LoadProfileTables(string strconnectionstring, List<Profile> objprofiles, ref string strerrmsg)
        {
            int ntableexists = 0;
            int nbuiltcount = 0;
            
            foreach (Profile objprofile in objprofiles)
            {
                
                if (!ProfileNameIsValid(objprofile.Name))
                {
                    Globals.LogServerEvent(string.Format("Profile '{0}' could not be created in database, due to invalid profile name", objprofile.Name), true, 1);
                    continue;
                }


                //next create that profiles table if not present 
                ntableexists = DBaseApi.SQLExecuteTableExists(strconnectionstring, objprofile.Name + "_Tags", ref strerrmsg);

                if (ntableexists < 0)
                {
                    return -1;
                }

                if (ntableexists == 0)
                {
                    Globals.LogServerEvent(string.Format("About to create {0}_Tags", objprofile.Name), true, 1);
                    if (!CreateProfileTagsFromDBCP(strconnectionstring, objprofile, ref strerrmsg))
                    {
                        return -1;
                    }

                    nbuiltcount++;                    
                }                
            }

            return nbuiltcount;
        }
        /// <summary>
        /// Clears the list, then reads every *.dbcp file in the folder. Returns -1 when the folder
        /// is missing or listing throws, otherwise the result of the array overload.
        /// </summary>
        public static int LoadProfiles(string strfolder, ref List<Profile> objprofiles, ref string strerrmsg)
        {
            string[] list = null;

            objprofiles.Clear();

            if (!Directory.Exists(strfolder))
            {
                strerrmsg = "Profile folder does not exist";
                Globals.LogServerEvent(strerrmsg, true,1);
                return -1;
            }

            try
            {
                // Only files in the folder itself are listed; subfolders are not searched.
                list = Directory.GetFiles(strfolder, "*.dbcp");
                return LoadProfiles(list, ref objprofiles, ref strerrmsg);
            }
            catch (Exception e)
            {
                // The full exception text is logged first, then strerrmsg is replaced by a short
                // message for the caller.
                strerrmsg = e.ToString();
                Globals.LogServerEvent(strerrmsg, true, 1);
                strerrmsg = "Load profiles operation failed";
                Globals.LogServerEvent(strerrmsg, true, 1);
                
                
                return -1;
            }            
        }
        /// <summary>
        /// Clears the list and adds each profile that reads successfully. Returns 1 when no read
        /// failed and 0 when at least one did, and never -1. Files skipped for their names do not
        /// lower the result, and an empty array gives 1 with an empty list.
        /// </summary>
        public static int LoadProfiles(string[] strfiles, ref List<Profile> objprofiles, ref string strerrmsg)
        {
          
            int retmode = 0;
            bool bsomeerrors = false;
            objprofiles.Clear();

            foreach (string strfile in strfiles)
            {
                
                string strval = "";
                // Only the file-name part of the path goes into the name checks below.
                if (!Globals.TryGetFilenameFromPath(strfile, ref strval))
                {
                    Globals.LogServerEvent(string.Format("Profile '{0}' is an invalid name, please ensure only alphanumeric characters",  strfile), true, 1);
                    continue;
                }

                if (! ProfileNameIsValid(strval))
                {
                    //Report potential problem to user
                    Globals.LogServerEvent(string.Format("Profile '{0}' could not be created in database, due to invalid profile name", strfile), true, 1);
                    continue;
                }

                Profile objprofile = new Profile();
                // A read failure marks the whole load as partial, but the remaining files are
                // still read.
                if (!objprofile.Read(strfile, ref strerrmsg))
                {
                    Globals.LogServerEvent(string.Format("Profile '{0}' failed to read, error {1}", strfile, strerrmsg), true, 1);
                    bsomeerrors = true;
                    continue;
                }
                objprofiles.Add(objprofile);
            }

            // strerrmsg keeps the last read error until here, where any failure replaces it with a
            // summary; with no failures it is left as the caller passed it.
            if (bsomeerrors) strerrmsg = "One or more profiles failed to read";
            if (!bsomeerrors) retmode = 1;
            return retmode;
        }
        /// <summary>
        /// Builds the tags table for a profile, with one varchar(512) NOT NULL column per field in
        /// field order. A profile with no fields fails in CreateProfileTagsTable.
        /// </summary>
        private static bool CreateProfileTagsFromDBCP(string strconnectionstring, Profile objprofile, ref string strerrmsg)
        {
            

            if(objprofile == null)
            {
                strerrmsg = "Null profile presented to CreateProfileTagsFromDBCP";
                return false;
            }

            int idx = 0;
            // Both arrays are created with string as the element type, so the casts to string[]
            // below succeed.
            Array colnames = Array.CreateInstance(typeof(System.String), objprofile.Fields.Count);
            Array datadesc = Array.CreateInstance(typeof(System.String), objprofile.Fields.Count);


            foreach (Field objfield in objprofile.Fields)
            {
                colnames.SetValue(objfield.Name, idx);
                datadesc.SetValue("varchar(512) NOT NULL", idx);
                idx++;
            }

            if (! CreateProfileTagsTable(strconnectionstring, objprofile.Name, (string[])colnames,
                (string[])datadesc,ref strerrmsg))
                return false;
            
            return true;
        }

        /// <summary>
        /// Returns false for mismatched array lengths, for no columns, or for a result of zero or
        /// less from the create call. Each column name is quoted with SQLQuoteName and paired with
        /// the type at the same index.
        /// </summary>
        private static bool CreateProfileTagsTable(string strconnectionstring, string profilename, string[] colnames, string[] datadesc, ref string strerrmsg)
        {
            string strtags = "";
            int nresult = 0;

            // Each column needs a type at the same index, so the two arrays must have equal
            // length.
            if (colnames.Length != datadesc.Length)
            {
                strerrmsg = "Invalid input parmeters";
                return false;
            }

            if (colnames.Length == 0)
            {
                strerrmsg = "No column provided";
                return false;
            }

            // For the fields Name and Amount, this builds "doc_id INT NOT NULL, [Name] varchar(512)
            // NOT NULL, [Amount] varchar(512) NOT NULL". strtags already starts non-empty, so every
            // field is preceded by a comma.
            strtags = "doc_id INT NOT NULL";
            int i = 0;


            foreach (string strvalue in colnames)
            {
                if (!string.IsNullOrEmpty(strtags)) strtags += ", ";
                strtags += DBaseApi.SQLQuoteName(strvalue) + " " + datadesc[i];
                i++;
            }

            // Success requires a result above zero; zero and negative both fail.
            nresult = DBaseApi.SQLExecuteCreateProfileTagsTable(strconnectionstring, profilename, strtags, ref strerrmsg);
            if (!(nresult > 0))
            {                
                return false;
            }
            return true;
        }

        /// <summary>
        /// Empties the Queue table, then each valid profile's _Tags table, and stops with false at
        /// the first negative result.
        /// </summary>
        private static bool DeleteDatabaseQueue(string strconnectionstring, List<Profile> objprofiles, ref string strerrmsg)
        {
            int nresult = 0;
            string strstatement = "DELETE FROM Queue";
            Globals.LogServerEvent("About to delete queue entries from database...", true, 1);
            Globals.LogServerEvent("Deleting from queue table", true, 1);
            nresult = DBaseApi.SQLExecuteIntFunction(strconnectionstring, strstatement, ref strerrmsg);
            if (nresult < 0) return false;

            
            foreach(Profile objprofile in objprofiles)
            {
                if (!ProfileNameIsValid(objprofile.Name))
                {
                    continue;
                }

                Globals.LogServerEvent(string.Format("Deleting from {0} table", objprofile.Name), true, 1);
                string strdel2statement = string.Format("DELETE FROM {0}_Tags OUTPUT DELETED.doc_id",objprofile.Name);
                nresult = DBaseApi.SQLExecuteIntFunction(strconnectionstring, strdel2statement, ref strerrmsg);
                if (nresult < 0) return false;
            }

            Globals.LogServerEvent("Successfully deleted queue entries from database...", true, 1);
            return true;
        }

        /// <summary>
        /// Replaces one profile's tags table: drops it if present and recreates it from the
        /// profile's fields, which discards its rows. Returns 1 on success, -2 if the drop fails
        /// and -3 if the create fails. A negative existence check skips the drop and goes on to the
        /// create.
        /// </summary>
        public static int UpdateProfile(Profile objprofile, ref string strerrmsg)
        {
            int nresult = 0;
            string strstatement = "";
            bool bresult = false;
            string strconnectiontodatabase = RegEdit.GetSetting(REGSERVERDATABASE, ".NETConnectionToDatabase", "");

            nresult = DBaseApi.SQLExecuteTableExists(strconnectiontodatabase, objprofile.Name + "_Tags", ref strerrmsg);

            if (nresult > 0)
            {                
                // The full table name, profile name plus _Tags, is quoted as one identifier.
                strstatement = string.Format("DROP TABLE {0}", DBaseApi.SQLQuoteName(objprofile.Name + "_Tags"));
                Globals.LogServerEvent(string.Format("About to drop table {0}_Tags", objprofile.Name), true, 1);
                bresult = DBaseApi.SQLExecuteStatement(strconnectiontodatabase, strstatement, ref strerrmsg);
                if (!bresult)
                {
                    Globals.LogServerEvent(string.Format("Table drop error on {0}_Tags. {1}", objprofile.Name, strerrmsg), true, 1);
                    strerrmsg = string.Format("Failed to drop table {0}_Tags", objprofile.Name);
                    return -2;
                }
            }

            if (!CreateProfileTagsFromDBCP(strconnectiontodatabase, objprofile, ref strerrmsg))
            {
                Globals.LogServerEvent(string.Format("Failed to create table {0}_Tags. {1}", objprofile.Name, strerrmsg), true, 
                    1);
                strerrmsg = string.Format("Failed to create table {0}_Tags", objprofile.Name);
                return -3;
            }

            return 1;
        }

        /// <summary>
        /// Re-adds one document's tags after its profile's table was rebuilt. The .dat file is read
        /// and rewritten to the profile, or built fresh if missing, and its tags are sent with
        /// SQLExecuteAddTags. Returns 1 on success, -2 for a read failure, -3 for a write failure
        /// and -4 for a database failure; in each failure the full error is logged first and
        /// strerrmsg gets a short message.
        /// </summary>
        public static int UpdateDocumentToNewTagsTable(Profile objprofile, string strdocname, ref string strerrmsg)
        {            
            int nresult = 0;
            Document objdoc = null;
            string strqueuedir = RegEdit.GetSetting(REGSERVERDEFAULT, "QueueDir", "");

            Globals.AppendTrailingDirSeparators(ref strqueuedir);
            // For document ab12 and QueueDir C:\Q\ this is C:\Q\ab12\ab12.dat, the same layout the
            // folder walks use.
            string strdocfile = strqueuedir + strdocname + "\\" + strdocname + ".dat";
            string strconnectiontodatabase = RegEdit.GetSetting(REGSERVERDATABASE, ".NETConnectionToDatabase", "");

            string[] strtagnames = null;
            string[] strtagvalues = null;
            
            // A missing .dat file yields a document with the profile's tags but no values
            // assigned; it is not saved, yet its tags are still sent to the database.
            if (!File.Exists(strdocfile))
                objdoc = NewDocument(objprofile);
            else
            {
                Document objdocfile = new Document(objprofile);

                if (!objdocfile.Read(strdocfile, ref strerrmsg))
                {
                    Globals.LogServerEvent(string.Format("{0} error, {1}", strdocfile, strerrmsg), true, 1);
                    strerrmsg = "Failed to read " + strdocfile;
                    return -2;
                }

                //copy and adjust
                objdoc = objdocfile.Copy(objprofile);
                if (!objdoc.Write(strdocfile, ref strerrmsg))
                {
                    Globals.LogServerEvent(string.Format("{0} error, {1}", strdocfile, strerrmsg), true, 1);
                    strerrmsg = "Failed to write " + strdocfile;
                    return -3;
                }
            }

            // Tag names and values are sent as parallel arrays for this document and profile; a
            // result of zero or less counts as failure.
            GenerateTagDataFromDocument(objdoc, ref strtagnames, ref strtagvalues);                
            nresult = DBaseApi.SQLExecuteAddTags(strconnectiontodatabase, strdocname, objprofile.Name,
                strtagnames, strtagvalues,ref strerrmsg);
                        
            if (!(nresult > 0))
            {
                Globals.LogServerEvent("SQL update error on doc " + strdocname + ". " + strerrmsg, true, 1);
                strerrmsg = "Failed to update document " + strdocname + " in SQL server database";
                return -4;
            }

            return 1;
        }
        /// <summary>
        /// Inserts one Queue row with tags for each queue folder whose entry, profile and document
        /// can be read. Returns false only when there are no profiles, no queue folder setting, or
        /// the folders can't be listed; skipped folders and failed inserts still end with true.
        /// </summary>
        private static bool BuildDatabaseQueue(string strconnectionstring, string queuedir, List<Profile> objprofiles, ref string strerrmsg)
        {
            QueueEntry objqe;
            Document objdoc = null;
            int npos = 0;
            string strfolderid = "";
            int nresult = 0;
            string stronholdmessage = "";
            int nprocessed = 0;
            bool bfail = false;
            Globals.LogServerEvent("Bulding database queue...", true, 1);

            if (objprofiles == null)
            {
                strerrmsg = "Profiles have not been configured";
                return false;
            }

            if (objprofiles.Count == 0)
            {
                strerrmsg = "No profiles have been loaded";
                return false;
            }

            if (string.IsNullOrEmpty(queuedir))
            {
                strerrmsg = "Queue directory has not been configured";
                return false;
            }

            string[] strfolders = GetQueueFolders(queuedir, ref strerrmsg);
            if (strfolders == null) return false;
            int nfolders = strfolders.Length;

            Globals.LogServerEvent(string.Format("Processing {0} entries", nfolders), true, 1);


            foreach (string strfolder in strfolders)
            {
                string[] strtagnames = null;
                string[] strtagvalues = null;
                objqe = new QueueEntry();

                //get the folder name, its also the docname and guid
                npos = strfolder.LastIndexOf('\\');
                // Uses the same skip rule as the file-based walk: with no usable backslash there
                // is no id to take.
                if (npos <= 0 && npos < strfolder.Length)
                {
                    //process update count display
                    DisplayQueueBuildStatus(ref nprocessed, nfolders, 0);
                    continue;
                }

                strfolderid = strfolder.Substring(npos + 1);

                //build the file names
                string strqefile = strfolder + "\\" + strfolderid + ".id";
                string strdocfile = strfolder + "\\" + strfolderid + ".dat";

                //read the id
                if (!objqe.Read(strqefile, ref strerrmsg))
                {
                    Globals.LogServerEvent(string.Format("{0} error, {1}", strqefile, strerrmsg), true, 1);
                    DisplayQueueBuildStatus(ref nprocessed, nfolders, 0);
                    continue;
                }
                //find a profile associated with the queue entry
                Profile objprofile = FindProfile(objqe.DbCaptureProfile, objprofiles);
                // Unlike the file-based walk, an entry with no matching profile is both logged and
                // counted here.
                if (objprofile == null)
                {
                    Globals.LogServerEvent(string.Format("Doc{0} was not added to the database, referenced profile '{1}' cannot be found", objqe.DocId, objqe.DbCaptureProfile), true, 1);
                    DisplayQueueBuildStatus(ref nprocessed, nfolders, 0);
                    continue;
                }
                
                // The name checked is the one stored in the entry, before it is replaced by the
                // matched profile's name below.
                if (!ProfileNameIsValid(objqe.DbCaptureProfile))
                {
                    Globals.LogServerEvent(string.Format("Doc{0} was not added to the database, referenced profile '{1}' has invalid name", objqe.DocId, objqe.DbCaptureProfile),true, 1);
                    DisplayQueueBuildStatus(ref nprocessed, nfolders, 0);
                    continue;
                }

                //load or create a document
                if (!File.Exists(strdocfile))
                    objdoc = NewDocument(objprofile);
                else
                {
                    Document objdocfile = new Document(objprofile);

                    if (!objdocfile.Read(strdocfile, ref strerrmsg))
                    {
                        Globals.LogServerEvent(string.Format("{0} error, {1}", strdocfile, strerrmsg), true, 1);
                        DisplayQueueBuildStatus(ref nprocessed, nfolders, 0);
                        continue;
                    }

                    //copy and adjust
                    objdoc = objdocfile.Copy(objprofile);
                    if (!objdoc.Write(strdocfile, ref strerrmsg)) Globals.LogServerEvent(strerrmsg, true, 1);
                }

                // A priority of -1 in the entry is stored as 5; all other values pass through
                // unchanged.
                if (objqe.Priority == -1)objqe.Priority = 5;

                //get the on hold message
                stronholdmessage = "";
                // Only rejected entries read a .reject file. If the file is missing or yields
                // nothing, the message stays empty.
                if (objqe.Reject)
                {
                    // The .reject file sits in the entry folder and is named after the id, e.g.
                    // ab12\ab12.reject.
                    string strtmpholdmessage = GetOnHoldMessage(strfolder + "\\" + strfolderid + ".reject",ref strerrmsg);
                    if (!string.IsNullOrEmpty(strtmpholdmessage)) stronholdmessage = strtmpholdmessage;
                }

                //generate a field name and value list
                GenerateTagDataFromDocument(objdoc, ref strtagnames, ref strtagvalues);

                //mimic profile changes at a qcap level
                string strpname = objqe.DbCaptureProfile;

                // FindProfile ignores letter case, so the entry may name the profile differently,
                // e.g. invoices for Invoices. The found spelling is used for the insert and
                // written back to the .id file.
                strpname = objprofile.Name; //use profile name as found

                if (strpname != objqe.DbCaptureProfile)
                {
                    objqe.DbCaptureProfile = strpname;
                    // A failed rewrite of the .id file is only logged; the insert below still uses
                    // the corrected name.
                    if (!objqe.Write(strqefile, ref strerrmsg)) Globals.LogServerEvent(strerrmsg, true, 1);
                }

                
                // Entry and document values are passed as text through ToString, together with the
                // parallel tag name and value arrays.
                nresult = DBaseApi.SQLExecuteAddExistingDocument(strconnectionstring, objqe.DocId,
                strpname, objqe.DBCState.ToString(), objqe.Priority.ToString(),
                objqe.Reject.ToString(), stronholdmessage, objqe.PageCount.ToString(), objdoc.Status.ToString(), objdoc.StatusMessage,
                "0", "", objqe.DateScanned.ToString(), objqe.DateModified.ToString(),
                objqe.Unpacked.ToString(), objqe.DepositType.ToString(), objqe.TemplateIdentifier, 
                objqe.PrimaryText, objqe.TemplateSubType, objqe.SecondaryText, 
                objqe.TemplateType, objqe.TemplateDisplayName,
                strtagnames, strtagvalues, ref strerrmsg);

                

                // A failed insert does not stop the loop; the next folder is still processed.
                if (!(nresult > 0))
                {

                    // bfail limits the log to the first failed insert, so a run where many inserts
                    // fail logs one error instead of one per document.
                    if (!bfail)
                    {
                        if (objqe.DbCaptureProfile != objprofile.Name)
                            Globals.LogServerEvent("Check case sensitivity issue in queue n.id profile reference and .dbcp file name, consider a case insensitive database collation. Doc " + objqe.DocId, true, 1);
                        Globals.LogServerEvent("SQL insert error on dbcapture doc " + objqe.DocId + ". " + strerrmsg, true, 1);
                    }
                    bfail = true;
                }

                // Every folder, whether skipped or inserted, advances the progress count once, so
                // the last message can reach the folder total.
                DisplayQueueBuildStatus(ref nprocessed, nfolders, 0);
            }

            Globals.LogServerEvent("Database queue successfully built.", true, 1);
            return true;
        }

        /// <summary>
        /// Adds one to the caller's counter and logs on every 50th call: with 120 folders, messages
        /// appear at 50 and 100 only. mode 1 words the message as deletions; any other mode words
        /// it as processing.
        /// </summary>
        private static void DisplayQueueBuildStatus(ref int nprocessed, int ntotaltoprocess, int mode)
        {
            nprocessed++;
            if (nprocessed % 50 == 0)
            {
                if(mode == 1) Globals.LogServerEvent(string.Format("Deleted {0} of {1}", nprocessed, ntotaltoprocess), true, 1);
                else Globals.LogServerEvent(string.Format("Proccessed {0} of {1}", nprocessed, ntotaltoprocess), true, 1);
            }
            
        }
        /// <summary>
        /// Returns the immediate subfolders of the queue folder, or null with the exception text in
        /// strerrmsg.
        /// </summary>
        private static string[] GetQueueFolders(string queuedir, ref string strerrmsg)
        {
            string[] strfolders;
            //find the directories in the queue dir
            try
            {
                strfolders = Directory.GetDirectories(queuedir);
                return strfolders;
            }
            catch (Exception e)
            {
                strerrmsg = e.ToString();
                return null;
            }
        }
        /// <summary>
        /// Fills two arrays of equal length with each tag's name and value at the same index; a
        /// document with no tags gives two empty arrays.
        /// </summary>
        private static void GenerateTagDataFromDocument(Document objdoc, ref string[] names, ref string[] values)
        {
            names = new string[objdoc.Tags.Count];
            values = new string[objdoc.Tags.Count];

            for (int i = 0; i < objdoc.Tags.Count; i++)
            {
                Tag objtag = (Tag)objdoc.Tags[i];
                names[i] = objtag.Name;
                values[i] = objtag.Value;
            }
        }
        /// <summary>
        /// Reads a .reject file, discards its first line and returns the rest with trailing
        /// whitespace trimmed. On any exception it returns null and puts the exception text in
        /// strerrmsg.
        /// </summary>
        private static string GetOnHoldMessage(string filename, ref string strerrmsg)
        {
            string stronholdmsg = "";
            bool btmp = false;
            StreamReader objsr = null;
            
            try
            {
                objsr = new StreamReader(filename, System.Text.Encoding.Default);
                // btmp records that the reader opened, so the finally block closes it only in that
                // case; a failed open leaves objsr null.
                btmp = true;
                // The first line is read only to move past it.
                string strtmp = objsr.ReadLine();
                stronholdmsg = objsr.ReadToEnd();
                stronholdmsg = stronholdmsg.TrimEnd();
                return stronholdmsg;
            }
            catch (Exception e)
            {
                strerrmsg = e.ToString();
                return null;
            }
            finally
            {
                if (btmp) objsr.Close();
            }
        }

        //Find a profile at the server level...
        public static Profile FindProfile(string name, List<Profile> objprofiles)
        {
            // Returns the first profile in list order whose name matches after ToUpper on both
            // sides, or null when none does. name must not be null, because ToUpper is called on
            // it.
            List<Profile> FoundProfiles = objprofiles.FindAll(delegate(Profile objprofiletest)
            {
                return (objprofiletest.Name.ToUpper() == name.ToUpper());
            });

            if (FoundProfiles.Count == 0) return null;
            return FoundProfiles[0]; //return the first one
        }
        /// <summary>
        /// Builds a document for a profile with one tag per field, copying the name, data type and
        /// location and linking each tag back to the document; tag values are not assigned here.
        /// </summary>
        private static Document NewDocument(Profile objprofile)
        {
            Document objdoc = new Document(objprofile);

            foreach (Field objfield in objprofile.Fields)
            {
                Tag objtag = new Tag();
                objtag.ClientVersion = objdoc.ClientVersion;
                objtag.Document = objdoc;
                objtag.Name = objfield.Name;
                objtag.DataType = objfield.DataType;
                objtag.DataLocation = objfield.DataLocation;
                objdoc.Tags.Add(objtag);
            }
            return objdoc;
        }
    }
}
