using System;
using System.Collections.Generic;

namespace DBQuery.BusinessEntity
{
    /// <summary>A DbArchive server to connect to, and who is connected.</summary>
    public class Server
    {
        public string ServerName { get; set; }
        /// <summary>-1 until set: the connection then takes the configured archive port.</summary>
        public int ServerPort { get; set; } = -1;
        public string UserName { get; set; }
        public int Connected { get; set; }
    }

    /// <summary>The DbArchive logon: its token and the server's document types.</summary>
    public class Session
    {
        public string Username { get; set; }
        public int Token { get; set; }
        public DocumentTypes DocumentTypes { get; set; }
    }

    public class DocumentTypes
    {
        public List<DocumentType> DocumentTypeList { get; private set; }

        public DocumentTypes()
        {
            DocumentTypeList = new List<DocumentType>();
        }

        public DocumentType this[string documentTypeName]
        {
            get { return FindDocumentTypes(documentTypeName); }
        }

        public DocumentType FindDocumentTypes(string documentTypeName)
        {
            return DocumentTypeList.Find(d => string.Equals(d.DocumentTypeName, documentTypeName, StringComparison.OrdinalIgnoreCase));
        }
    }

    /// <summary>A document type of the archive; Position is its index on the server.</summary>
    public class DocumentType
    {
        public int Position { get; set; }
        public string DocumentTypeName { get; set; }
        public string DocumentTypeDisplay { get; set; }
        public FieldList Fields { get; set; } = new FieldList();
    }

    /// <summary>The fields of a document type, also found by name.</summary>
    public class FieldList : List<Field>
    {
        public Field this[string fieldName]
        {
            get { return Find(f => f.FieldName == fieldName); }
        }
    }

    /// <summary>A field of a document type; FieldType is the archive's type code (DBQuery.Common.DataType).</summary>
    public class Field
    {
        public int FieldNum { get; set; }
        public string FieldName { get; set; }
        public string FieldDisplayName { get; set; }
        public int FieldType { get; set; }
        public int MaxLength { get; set; }
        public bool IsHidden { get; set; }
    }
}

namespace DBQuery.Common
{
    /// <summary>The archive's field type codes.</summary>
    public enum DataType
    {
        UNKNOWN, INTEGER, INT32, INT16, INT8, BYTE, WORD, DWORD, FLOAT, CHARACTERS, DATE, TIME, BLOB, CURRENCY, ASCII, NUMBER = INTEGER, UTF8 = 15
    }
}
