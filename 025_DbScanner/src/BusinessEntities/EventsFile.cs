using System;
using System.IO;
using SyriRia;

namespace DbScanner.BusinessEntities
{
    /// <summary>
    /// The events log shared by every scanning station on a batch folder: file "events.log" in
    /// the scanning folder, one line "id,date,user,session,batchId,message" per event.
    /// </summary>
    public class EventsFile
    {
        public string FileName { get; private set; }

        public void LoadEventsFile(string settingsKey)
        {
            // The silent export works on the batch folder of its command line.
            string folder = Helpers.DbScannerHelper.isSilentMode ? Helpers.DbScannerHelper.silentModeBatchDir : RegEdit.GetSetting(settingsKey, "BatchScanningFolder", "");
            FileName = string.IsNullOrEmpty(folder) || !Directory.Exists(folder) ? "" : Path.Combine(folder, "events.log");
        }

        private string[][] Read()
        {
            if (!File.Exists(FileName))
                return new string[0][];
            string[] lines = File.ReadAllLines(FileName);
            string[][] records = new string[lines.Length][];
            for (int i = 0; i < lines.Length; i++)
            {
                records[i] = lines[i].Split(new char[] { ',' }, 6);
                int id;
                if (records[i].Length < 6 || !int.TryParse(records[i][0], out id))
                    throw new FormatException(FileName + ": line " + (i + 1));
            }
            return records;
        }

        /// <summary>The id of the last event, 0 with none, -1 when the log cannot be read.</summary>
        public int GetCurrentEventID()
        {
            if (string.IsNullOrEmpty(FileName))
                return 0;
            try
            {
                string[][] records = Read();
                return records.Length == 0 ? 0 : int.Parse(records[records.Length - 1][0]);
            }
            catch (Exception)
            {
                return -1;
            }
        }

        public bool AddRecord(string batchId, string msg)
        {
            if (string.IsNullOrEmpty(FileName))
                return false;
            int id = GetCurrentEventID();
            if (id < 0)
                return false;
            try
            {
                File.AppendAllText(FileName, (id + 1) + "," + DateTime.Now.ToString("s") + "," + Helpers.DbScannerHelper._username + ","
                    + LockFile.Session + "," + batchId + "," + (msg ?? "").Replace("\r", " ").Replace("\n", " ") + Environment.NewLine);
                return true;
            }
            catch (IOException)
            {
                return false;
            }
        }

        /// <summary>1 when another session logged an event on the batch after eventId, 0 if not, -1 on a read error.</summary>
        public int EventsUpdatedElsewhere(int eventId, string batchId)
        {
            try
            {
                foreach (string[] record in Read())
                    if (int.Parse(record[0]) > eventId && record[4] == batchId && record[3] != LockFile.Session)
                        return 1;
                return 0;
            }
            catch (Exception)
            {
                return -1;
            }
        }
    }
}
