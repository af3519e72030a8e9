using System;
using System.Collections.Generic;

namespace DbScanner.BusinessEntities
{
    /// <summary>Expected or actual counts of a scan: batches, documents, pages.</summary>
    public class ExpectedBatch
    {
        public int NumOfBatch { get; set; }
        public int NumOfDocument { get; set; }
        public int NumOfPage { get; set; }
    }

    /// <summary>A batch whose counts did not match those expected.</summary>
    [Serializable]
    public class InvalidBatch
    {
        public string Name { get; set; }
    }

    /// <summary>The page count check of one scan with a profile: expected and actual counts.</summary>
    [Serializable]
    public class ProfileLog
    {
        public string Id { get; set; }
        public string ProfileId { get; set; }
        public string ScanDateTime { get; set; }
        public int ExpBatch { get; set; }
        public int ExpDoc { get; set; }
        public int ExpPage { get; set; }
        public int ActBatch { get; set; }
        public int ActDoc { get; set; }
        public int ActPage { get; set; }
        public int PageSide { get; set; }
        public int DiscardedPage { get; set; }
        public List<InvalidBatch> InvalidBatches { get; set; }

        public ProfileLog()
        {
            Id = Guid.NewGuid().ToString();
            ProfileId = "";
            ScanDateTime = DateTime.Now.ToString("s");
            InvalidBatches = new List<InvalidBatch>();
        }

        public ProfileLog(string profileId) : this()
        {
            ProfileId = profileId;
        }
    }

    /// <summary>The page count logs, kept as XML (root Profiles) in the batch folder.</summary>
    [Serializable, System.Xml.Serialization.XmlRoot("Profiles")]
    public class ProfilesLog : List<ProfileLog>
    {
        /// <summary>The first log that lists one of the batches as invalid, or null.</summary>
        public ProfileLog GetByBatchName(List<string> batchNames)
        {
            return Find(log => log.InvalidBatches.Exists(b => batchNames.Contains(b.Name)));
        }

        /// <summary>
        /// For the log that lists batchName: the names of its invalid batches (", " separated)
        /// in actBatches, those still to be checked in expBatches, and the log itself.
        /// </summary>
        public void GetByBatchList(string batchName, ref string actBatches, ref string expBatches, ref ProfileLog profileLog)
        {
            ProfileLog found = GetByBatchName(new List<string>(new string[] { batchName }));
            if (found == null)
                return;
            profileLog = found;
            List<string> names = found.InvalidBatches.ConvertAll(b => b.Name);
            actBatches = string.Join(", ", names.ToArray());
            names.Remove(batchName);
            expBatches = string.Join(", ", names.ToArray());
        }
    }
}
