/*
 * Wraps the DbCSArchive client calls that connect to an archive server and read its document types
 * and their fields into the BusinessEntity classes. ServerBC opens a connection handle.
 * SessionBC.Build then lists the server's document types by index.
 * DocumentTypeBC.BuildDocumentType reopens one type by the Position that Build stored and fills in
 * its fields. Calls must follow that order, because BuildDocumentType relies on Position having
 * been set by Build against the same server.
 */
using System;
using System.Collections.Generic;
using System.Text;
using DbCSArchive;
using DBQuery.BusinessEntity;

namespace DBQuery.BusinessLogic
{
    /// <summary>The archive client calls, on the DbCSArchive client library.</summary>
    public static class DBCSArchiveLib
    {
        public static int DbCSSIDLogon(int connection, string sid, ref int reply)
        {
            return ArchiveClient.DbCSSIDLogon(connection, sid, ref reply);
        }
    }

    public class ServerBC
    {
        /// <summary>A connection handle on the server, 0 when it cannot be reached.</summary>
        public int DbCSConnect(Server server)
        {
            int connection = ArchiveClient.DbCSConnect(server.ServerName, server.ServerPort);
            // Any non-positive handle from the library is turned into 0, so callers only need to
            // test for 0; for example, -3 becomes 0.
            return connection > 0 ? connection : 0;
        }

        public int DbCSServerVersion(int connection)
        {
            return ArchiveClient.DbCSServerVersion(connection);
        }
    }

    public class SessionBC
    {
        /// <summary>Lists the server's document types (names only; fields come with DocumentTypeBC).</summary>
        public void Build(int connection, ref Session session)
        {
            // The list is created only when it is missing, so a second Build on the same session
            // appends every type again.
            if (session.DocumentTypes == null)
                session.DocumentTypes = new DocumentTypes();
            int count = ArchiveClient.DbCSGetNumDocumentTypes(connection);
            for (int n = 0; n < count; n++)
            {
                int handle = ArchiveClient.DbCSGetDocumentTypeN(connection, n);
                // A type whose handle is 0 is skipped, but Position still records the server index
                // n, so positions can have gaps; if index 1 fails, the list holds positions 0 and
                // 2.
                if (handle == 0)
                    continue;
                DocumentType type = new DocumentType();
                type.Position = n;
                type.DocumentTypeName = Text(buf => ArchiveClient.DbCSGetDocumentTypeName(handle, buf, buf.Capacity));
                type.DocumentTypeDisplay = Text(buf => ArchiveClient.DbCSGetDocumentTypeDisplayName(handle, buf, buf.Capacity));
                session.DocumentTypes.DocumentTypeList.Add(type);
            }
        }

        internal static string Text(Func<StringBuilder, int> get)
        {
            // The text is read into a 256-character buffer whose capacity is passed as the size
            // limit. The callee's return value is ignored, so the result is whatever the buffer
            // holds afterwards, which may be empty.
            StringBuilder buf = new StringBuilder(256);
            get(buf);
            return buf.ToString();
        }
    }

    public class DocumentTypeBC
    {
        /// <summary>Fills the fields of the document type from the server.</summary>
        public void BuildDocumentType(int connection, ref DocumentType documentType)
        {
            if (documentType == null)
                return;
            // The handle is looked up again by the index stored by SessionBC.Build; a null type or
            // a 0 handle leaves the existing Fields untouched.
            int handle = ArchiveClient.DbCSGetDocumentTypeN(connection, documentType.Position);
            if (handle == 0)
                return;
            // The new list replaces Fields only after every field has been read.
            FieldList fields = new FieldList();
            int count = ArchiveClient.DbCSGetNumFields(handle);
            for (int pos = 0; pos < count; pos++)
            {
                Field field = new Field();
                field.FieldNum = pos;
                field.FieldName = SessionBC.Text(buf => ArchiveClient.DbCSGetFieldName(handle, pos, buf, buf.Capacity));
                field.FieldDisplayName = SessionBC.Text(buf => ArchiveClient.DbCSGetFieldDisplayName(handle, pos, buf, buf.Capacity));
                int maxlen = 0;
                field.FieldType = ArchiveClient.DbCSGetFieldType(handle, pos, ref maxlen);
                field.MaxLength = maxlen;
                // Bit value 2 of the flags marks a hidden field; flags 3 give 3 & 2 = 2, so the
                // field is hidden, while flags 1 give 0, so it is not.
                field.IsHidden = (ArchiveClient.DbCSGetFieldFlags(handle, pos) & 2) != 0;
                fields.Add(field);
            }
            documentType.Fields = fields;
        }
    }
}
