using System;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using SyriRia;

namespace DbScanner.BusinessEntities
{
    /// <summary>
    /// The lock of a batch: a file "<batch name>.lck" in the scanning folder holding
    /// "owner,date,eventID,session,message". The session is this machine and process.
    /// </summary>
    public class LockFile
    {
        public static readonly string Session = Environment.MachineName + ":" + Process.GetCurrentProcess().Id;

        private string batchId = "";

        public string FileName { get; private set; }

        /// <summary>Names the lock file of the batch in the scanning folder of the settings key.</summary>
        public bool SetLockBatchId(string settingsKey, string batchName)
        {
            // The silent export works on the batch folder of its command line.
            string folder = Helpers.DbScannerHelper.isSilentMode ? Helpers.DbScannerHelper.silentModeBatchDir : RegEdit.GetSetting(settingsKey, "BatchScanningFolder", "");
            batchId = batchName;
            FileName = "";
            if (string.IsNullOrEmpty(folder) || !Directory.Exists(Path.Combine(folder, batchName)))
                return false;
            FileName = Path.Combine(folder, batchName + ".lck");
            return true;
        }

        /// <summary>Records in the events file that this session is about to lock the batch.</summary>
        public bool IntentToLockBatchId(string settingsKey, string batchName)
        {
            if (!SetLockBatchId(settingsKey, batchName))
                return false;
            EventsFile events = new EventsFile();
            events.LoadEventsFile(settingsKey);
            return string.IsNullOrEmpty(events.FileName) || events.AddRecord(batchName, "LOCK");
        }

        public bool IsPresent()
        {
            return !string.IsNullOrEmpty(FileName) && File.Exists(FileName);
        }

        /// <summary>Creates the lock; false when it exists already or cannot be written.</summary>
        public bool CreateLockFile(string msg)
        {
            if (string.IsNullOrEmpty(FileName))
                return false;
            try
            {
                EventsFile events = new EventsFile();
                events.LoadEventsFile(Helpers.DbScannerHelper.DbScannerSetting);
                using (FileStream fs = new FileStream(FileName, FileMode.CreateNew))
                using (StreamWriter sw = new StreamWriter(fs))
                    sw.Write(Helpers.DbScannerHelper._username + "," + DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss", CultureInfo.InvariantCulture)
                        + "," + events.GetCurrentEventID() + "," + Session + "," + msg);
                return true;
            }
            catch (IOException)
            {
                return false;
            }
        }

        public void DeleteLockFile()
        {
            if (IsPresent())
                File.Delete(FileName);
        }

        /// <summary>
        /// 1 when this session holds the lock, 0 when another does (its details returned),
        /// 2 when there is no lock, -1 when the lock cannot be read.
        /// </summary>
        public int CurrentSessionOwnsLock(ref string owner, ref string date, ref int eventID, ref string session)
        {
            if (!IsPresent())
                return 2;
            try
            {
                string[] data = File.ReadAllText(FileName).Split(new char[] { ',' }, 5);
                if (data.Length < 4)
                    return -1;
                owner = data[0];
                date = data[1];
                int.TryParse(data[2], out eventID);
                session = data[3];
                return session == Session ? 1 : 0;
            }
            catch (IOException)
            {
                return -1;
            }
        }
    }
}
