using DbArchiveLib;

namespace DbWebQViewer
{
    /// <summary>
    /// Document document object used in DocumentList
    /// </summary>
    public class Document
    {
        /// <summary>
        /// Holds a document type name, its tags and the blob values assigned to it.
        /// </summary>
        private Tags m_tags = new Tags();
        private string m_name = "";
        private int m_blobtype = 0;
        private int m_totalsides = 0;
        private int m_blobvalue = 0;
        private string m_extension = "";

        /// <summary>
        /// File extension
        /// </summary>
        public string Extension
        {
            get { return m_extension; }
            set { m_extension = value; }
        }

        /// <summary>
        /// Blob assoc. with document
        /// </summary>
        public int BlobValue
        {
            get { return m_blobvalue; }
            set { m_blobvalue = value; }
        }

        /// <summary>
        /// Blob type assoc. with document
        /// </summary>
        public int BlobType
        {
            get { return m_blobtype; }
            set { m_blobtype = value; }
        }

        /// <summary>
        /// Total sides for document
        /// </summary>
        public int TotalSides
        {
            get { return m_totalsides; }
            set { m_totalsides = value; }
        }

        /// <summary>
        /// Name of document type
        /// </summary>
        public string Name
        {
            get { return m_name; }
            set 
            { 
                // Setting Name also sets Tags.DocumentTypeName. Assigning a new Tags does not, so
                // the two can differ until Name is set again.
                m_name = value;
                m_tags.DocumentTypeName = value;
            }
        }

        /// <summary>
        /// Tags object
        /// </summary>
        public Tags Tags 
        { 
            get { return m_tags; }
            set { m_tags = value; }
        }
    }
}
