/*
 * Gathers the archive server's name, port, login and document-type choice in one object of plain
 * get/set properties. Nothing is checked or defaulted beyond the field defaults. The document type
 * is held twice: as a name string, and as library objects (DocumentTypes, DocType). Nothing here
 * keeps the string and the objects in step.
 */
using GUIDbACm;

namespace SolviFen.BusinessEntities
{
    /// <summary>
    /// Connection and login values for the archive server. Fields marked [DbArchive] line up with
    /// the DBARCHIVE_* keys in SolviFenConstants. The rest start at 0, false or null.
    /// </summary>
    public class ArchiveSetting
    {
        int _server;
        int _versionNo;
        /// <summary>
        /// Stored as text, unlike Server.ServerPort, which is an int, so a port moved between the
        /// two must be parsed or formatted by the caller.
        /// </summary>
        string _serverPort;
        string _serverName;
        string _userName;           //[DbArchive].,[UserName]
        string _password;           //[DbArchive].,[Password]
        string _documentType;       //[DbArchive].,[DocumentType]
        /// <summary>
        /// ServerName, ServerPort and Lookup also have same-named DBARCHIVE_* keys in
        /// SolviFenConstants, such as DBARCHIVE_LOOKUP.
        /// </summary>
        bool _lookup;
        cDocumentTypesClass _documentTypes;
        cDocumentTypeClass _docType;

        public ArchiveSetting()
        {

        }

        public int Server
        {
            get { return _server; }
            set { _server = value; }
        }

        public int VersionNo
        {
            get { return _versionNo; }
            set { _versionNo = value; }
        }

        public string ServerName
        {
            get { return _serverName; }
            set { _serverName = value; }
        }

        public string ServerPort
        {
            get { return _serverPort; }
            set { _serverPort = value; }
        }

        public string UserName
        {
            get { return _userName; }
            set { _userName = value; }
        }

        public string Password
        {
            get { return _password; }
            set { _password = value; }
        }

        public bool Lookup
        {
            get { return _lookup; }
            set { _lookup = value; }
        }

        public string DocumentType
        {
            get { return _documentType; }
            set { _documentType = value; }
        }

        public cDocumentTypesClass DocumentTypes
        {
            get { return _documentTypes; }
            set { _documentTypes = value; }
        }

        /// <summary>
        /// Set independently of DocumentType; assigning one does not update the other.
        /// </summary>
        public cDocumentTypeClass DocType
        {
            get { return _docType; }
            set { _docType = value; }
        }
    }
}
