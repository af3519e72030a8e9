/*
 * Holds the document sets of a scan profile, each an ordered list of documents with their
 * DbArchive destination, expected page count and separation. DocumentSets is the XML root list and
 * finds sets by their id.
 */
using System;
using System.Collections.Generic;
using DbScanner.Helpers;

namespace DbScanner.BusinessEntities
{
    /// <summary>A set of documents scanned in one go, each with its destination and separation.</summary>
    [Serializable]
    public class DocumentSet
    {
        public string DocumentSetId { get; set; }
        public string Name { get; set; }
        public bool IsGlobal { get; set; }
        public List<DocumentSetDetail> Documents { get; set; }

        public DocumentSet()
        {
            Documents = new List<DocumentSetDetail>();
        }
    }

    /// <summary>One document of a set: name, DbArchive destination, pages, separation.</summary>
    [Serializable]
    public class DocumentSetDetail
    {
        public string Id { get; set; }
        public string Name { get; set; }
        public string Destination { get; set; }
        public int NumOfPage { get; set; }
        public SeparationType Separation { get; set; }

        public DocumentSetDetail()
        {
            Id = Name = Destination = "";
        }
    }

    /// <summary>
    /// Serialized as a list under the root element DocumentSets.
    /// </summary>
    [Serializable]
    [System.Xml.Serialization.XmlRoot("DocumentSets")]
    public class DocumentSets : List<DocumentSet>
    {
        /// <summary>
        /// Index of the first set with that id, or -1 when none matches.
        /// </summary>
        public int GetDocumentSetIndex(string documentSetId)
        {
            return FindIndex(s => s.DocumentSetId == documentSetId);
        }

        /// <summary>
        /// The first set with that id, or null when none matches. With duplicate ids, later sets
        /// are never returned.
        /// </summary>
        public DocumentSet GetByID(string documentSetId)
        {
            return Find(s => s.DocumentSetId == documentSetId);
        }
    }
}
