using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using DbLoginLib;
using ZALBEREN.Globalization;
namespace DbArchiveLib
{
   /// <summary>
   /// An interface implemented by the utility classes containing a DbArchive connection.
   /// </summary>
   public interface IDbArchiveClient
   {
       /// <summary>
       /// The logon name of the current user.
       /// </summary>
       string UserName { get; }
       /// <summary>
       /// The identity of current logon session in DbArchive.
       /// </summary>
       int SID { get; }
       /// <summary>
       /// The connection identity.
       /// </summary>
       int Connection { get; }
   }
   /// <summary>
   /// Interface implemented by the DocumentType class.
   /// </summary>
   public interface IDocumentType
   {
       /// <summary>
       /// The name of the document type, a unique word identifier up 16 characters.
       /// </summary>
       string Name { get; }
       /// <summary>
       /// The name of the document type used as a visual identifier, i.e. in title bars.
       /// </summary>
       string DisplayName { get; }
       /// <summary>
       /// A handle identifying an instance of the document type returned by RemoteGetDocumentType
       /// </summary>
       int hDocType { get; }
       /// <summary>
       /// A 32-bit permissions flag.
       /// </summary>
       int Permissions { get; }
   };
   /// <summary>
   /// Utility class which wraps a DbArchive document type and exposes it details for querying and indexing.
   /// </summary>
   public class DocumentType : IDocumentType
   {
       private string m_Name;
       private string m_DisplayName;
       private int m_Position;
       private int m_hDocType;
       private int m_Permissions;
       /// <summary>
       /// This is the server's field count, which includes the FTS and image fields, so it can
       /// exceed Fields.Count.
       /// </summary>
       private int m_Numfields;
       private List<Field> m_fields;
       private List<Link> m_links;
       /// <summary>
       /// The FTS and image fields are held here and in m_BLOBfield, not in m_fields. If several
       /// exist, the last one read wins.
       /// </summary>
       private Field m_ftsfield;
       private Field m_BLOBfield;
       private IDbArchiveClient m_dbarchive;
       /// <summary>
       /// The links defined for this document type.
       /// </summary>
       public List<Link> Links { get { return m_links; } }
       /// <summary>
       /// The document type FTS field where FTS search is enabled.
       /// </summary>
       public Field FtsField { get { return m_ftsfield; } }
       /// <summary>
       /// The document type BLOB or image field where the image is stored.
       /// </summary>
       public Field BLOBField { get { return m_BLOBfield; } }
       /// <summary>
       /// The DbArchive client associated with this document type..
       /// </summary>
       public IDbArchiveClient DbArchive { get { return m_dbarchive; } }
       /// <summary>
       /// The number of fields in the document type.
       /// </summary>
       public int Numfields { get { return m_Numfields; } }
       /// <summary>
       /// The fields defined for this document type.
       /// </summary>
       public List<Field> Fields { get { return m_fields; } }
       /// <summary>
       /// The 32-bit permissions for this document type.
       /// </summary>
       public int Permissions { get { return m_Permissions; } }
       /// <summary>
       /// The search results handle of this document type.
       /// </summary>
       public int hDocType { get { return m_hDocType; } }
       /// <summary>
       /// Position index of this document type within the DbArchive instance.
       /// </summary>
       public int Position { get { return m_Position; } }
       /// <summary>
       /// Name of the document type.
       /// </summary>
       public string Name { get { return m_Name; } }
       /// <summary>
       /// Display name of the document type.
       /// </summary>
       public string DisplayName { get { return m_DisplayName; } }
       /// <summary>
       /// Create an instance of a DocumentType.
       /// </summary>
       public DocumentType()
       {
           m_fields = new List<Field>();
           m_links = new List<Link>();
           m_Numfields = 0;
           m_Permissions = 0;
           m_hDocType = 0;
           m_Position = 0;
           m_dbarchive = null;
           m_ftsfield = null;
           m_BLOBfield = null;
           m_Name = null;
           m_DisplayName = null;
       }
       /// <summary>
       /// Destroy an instance of a DocumentType.
       /// </summary>
       ~DocumentType()
       {
           // RemoteReleaseDocumentType zeroes the handle, so an earlier explicit release is not
           // repeated here.
           RemoteReleaseDocumentType();
       }
       /// <summary>
       /// Initialise a DocumentType instance.
       /// </summary>
       /// <param name="connection">The DbArchive connection id. Should be set otherwise caller has an error.</param>
       /// <param name="position">Position index of this document type within the DbArchive instance.</param>
       /// <param name="dbarchive">DbArchive client using this DocumentType instance.</param>
       /// <returns>True is initialisation is successful.</returns>
       public bool RemoteGetDocumentType(int connection, int position, IDbArchiveClient dbarchive)
       {
           // Checks run in order: a handle, a non-empty name, a name not starting with "_", then
           // permission bit 1 clear. The first one that fails returns false.
           int hdoctype = DbArchiveIF.DbCSGetDocumentTypeN(connection, position);
           if (hdoctype == 0) // Unable to get a handle on this DocumentType
               return false;
           RemoteGetDocumentTypeName(hdoctype);
           if (m_Name == null)
           { RemoteReleaseDocumentType(hdoctype); return false; }
           else if (m_Name.Length == 0)
           { RemoteReleaseDocumentType(hdoctype); return false; }
           else if (m_Name.Substring(0, 1) == "_")
           { RemoteReleaseDocumentType(hdoctype); return false; }
           RemoteGetPermissions(hdoctype);
           // Tests bit value 1 only. For example, flags 5 reject the type and flags 4 accept it.
           if (Convert.ToBoolean(m_Permissions & 1)) // virtual document type
           { RemoteReleaseDocumentType(hdoctype); return false; }
           RemoteGetDocumentTypeDisplayName(hdoctype);
           // Position, handle and client are stored only when every check passes. Until then
           // DbArchive stays null.
           m_Position = position;
           m_hDocType = hdoctype;
           m_dbarchive = dbarchive;
           return true;
       }
       /// <summary>
       /// Release the handle for this instance of a document type.
       /// </summary>
       public void RemoteReleaseDocumentType()
       {
           if (m_hDocType != 0)
           {
               DbArchiveIF.DbCSReleaseDocumentTypeHandle(m_hDocType);
               m_hDocType = 0;
           }
       }
       /// <summary>
       /// Release the specified document type handle.
       /// </summary>
       /// <param name="hdoctype">Document type handle.</param>
       public void RemoteReleaseDocumentType(int hdoctype)
       {
           // Releases whatever handle is given. m_hDocType is left unchanged.
           DbArchiveIF.DbCSReleaseDocumentTypeHandle(hdoctype);
       }
       private int RemoteGetPermissions(int hdoctype)
       {
           m_Permissions = DbArchiveIF.DbCSGetDocumentFlags(hdoctype);
           return m_Permissions;
       }
       private string RemoteGetDocumentTypeName(int hdoctype)
       {
           int nresult;
           System.Text.StringBuilder docname = new System.Text.StringBuilder(256);
           nresult = DbArchiveIF.DbCSGetDocumentTypeName(hdoctype, docname, 256);
           // A zero result leaves m_Name as it was.
           if (nresult == 0)
               return null;
           m_Name = docname.ToString();
           return m_Name;
       }
       private string RemoteGetDocumentTypeDisplayName(int hdoctype)
       {
           int nresult;
           System.Text.StringBuilder docdisplayname = new System.Text.StringBuilder(256);
           nresult = DbArchiveIF.DbCSGetDocumentTypeDisplayName(hdoctype, docdisplayname, 256);
           if (nresult == 0)
               return null;
           m_DisplayName = docdisplayname.ToString();
           return m_DisplayName;
       }
       /// <summary>
       /// Retrieve the links for this document type.
       /// </summary>
       public void RemoteGetLinks()
       {
           int hsearch;
           int hresults;
           int nlinks = 0;

           // Needs DbArchive to be set by a successful RemoteGetDocumentType. Links are appended
           // without clearing, so a second call adds them again.
           hsearch = DbArchiveIF.CreateLinkSearch(DbArchive.Connection, m_Name);
           hresults = DbArchiveIF.DbCSGetLinks(DbArchive.Connection, hsearch, ref nlinks);
           for (int i = 0; i < nlinks; i++)
           {
               Link link = new Link();
               if (link.RemoteGetLink(hresults, i))
               {
                   m_links.Add(link);
               }
           }
           // Freed only after every Link has read from hresults. Each handle is released only when
           // positive.
           if (hresults > 0)
               DbArchiveIF.DbCSFreeBuffer(hresults);
           if (hsearch > 0)
               DbArchiveIF.DbCSEndLinkSearch(DbArchive.Connection, hsearch);
       }
       /// <summary>
       /// Retrieve the document type fields defining a document type from the specified DbArchive instance, i.e. as set by
       /// this instance's DbArchive connection,.
       /// </summary>
       public void RemoteGetFields()
       {
           // Needs DbArchive to be set by a successful RemoteGetDocumentType.
           RemoteGetFields(DbArchive.Connection, m_hDocType);
       }
       /// <summary>
       /// Retrieve the document type fields defining a document type from the specified DbArchive instance, i.e. as set by
       /// the specified connection
       /// </summary>
       /// <param name="connection">DbArchive connection handle.</param>
       /// <param name="hdoctype">A handle, returned by RemoteGetDocumentType, identifying the document type and all its
       /// associated fields.</param>
       public void RemoteGetFields(int connection, int hdoctype)
       {
           int fieldtype = 0;

           // Reset first so that a reload does not duplicate fields or keep stale FTS or image
           // fields.
           m_fields.Clear();
           m_ftsfield = null;
           m_BLOBfield = null;
           m_Numfields = DbArchiveIF.DbCSGetNumFields(hdoctype);
           for (int i = 0; i < m_Numfields; i++)
           {
               Field field = new Field();
               if (field.RemoteGetField(hdoctype, i, this, ref fieldtype))
               {
                   // Type 2 is FTS and type 3 is image. Both are kept out of m_fields, and fields
                   // that fail to load are skipped.
                   if (fieldtype == 2) // FTS field
                       m_ftsfield = field;
                   else if (fieldtype == 3) // image field
                       m_BLOBfield = field;
                   else
                       m_fields.Add(field);
               }
           }
       }
       /// <summary>
       /// Search this document type for the specified field.
       /// </summary>
       /// <param name="name">Name of the field to search.</param>
       /// <returns>Field if found, otherwise null.</returns>
       public Field FindField(string name)
       {
           List<Field> lstresults = m_fields.FindAll(
              delegate(Field fieldtest)
              {
                  // Case-insensitive. FTS and image fields cannot be found here because they are
                  // not in m_fields. A null name throws.
                  return fieldtest.Name.ToUpper() == name.ToUpper();
              }
           );
           if (lstresults.Count == 0)
               return null;
           else
               return lstresults[0];
       }
       /// <summary>
       /// Search this document type for the field at the specified index.
       /// </summary>
       /// <param name="position">Zero-base position of field to find.</param>
       /// <returns>Field if found, otherwise null.</returns>
       public Field FindField(int position)
       {
           List<Field> lstresults = m_fields.FindAll(
              delegate(Field fieldtest)
              {
                  // Matches the field's own Position, not its index in m_fields. The two can
                  // differ because FTS and image fields are left out of the list.
                  return fieldtest.Position == position;
              }
           );
           if (lstresults.Count == 0)
               return null;
           else
               return lstresults[0];
       }
       /// <summary>
       /// Use the document type name as the string conversion for this instance.
       /// </summary>
       /// <returns>Document type name.</returns>
       public override string ToString()
       {
           // Null until RemoteGetDocumentType has read a name.
           return m_Name;
       }
   }
}
