// Stand-in for the native DbArchive client DLL (dbcsarchive.dll, also named DbCSArchive.dll) and its server
// together: connections, logons, document types, their fields and links. Connect answers only for this
// machine's names (localhost, 127.0.0.1, ::1, the machine name). A logon takes a DbLogin SID or a user and
// password, checked against the sign-in server (SyriRia.DbLoginIf) in an application domain of its own, so
// the calling program's own DbLogin session stays as it is; it gives a logon token kept in the store, which
// other programs (dbcsblob) take up with DbCSSetLogonToken. Logon fail reasons: 1 wrong user or password,
// 6 bad arguments, 7 no connection or sign-in server. Handles of document types are positive numbers;
// functions give 0 or a negative number on failure unless their comment says otherwise.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using SyriRia;

namespace DbCSArchive
{
    public static partial class ArchiveClient
    {
        private class Connection
        {
            public string Server;
            public int Port, Token;
            public string User;
        }

        private static readonly Dictionary<int, Connection> connections = new Dictionary<int, Connection>();
        private static readonly Dictionary<int, TypeDef> typeHandles = new Dictionary<int, TypeDef>();
        private static readonly Dictionary<int, int> cachedTypes = new Dictionary<int, int>();
        private static int nextConnection = 1, nextHandle = 0x1000;
        private static bool messageBoxes;

        private static void Error(string text)
        {
            if (messageBoxes)
                MessageBox.Show(text, "DbArchive", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        private static Connection Conn(int connection)
        {
            Connection c;
            return connections.TryGetValue(connection, out c) ? c : null;
        }

        /// <summary>The connection when a logon token is set on it, else null.</summary>
        private static Connection LoggedOn(int connection)
        {
            Connection c = Conn(connection);
            return c != null && c.Token != 0 ? c : null;
        }

        private static int Give(string value, StringBuilder buffer, int length)
        {
            if (buffer == null || value == null || length <= value.Length)
                return 0;
            buffer.Length = 0;
            buffer.Append(value);
            return value.Length > 0 ? value.Length : 1;
        }

        #region connection
        public static void UseMessageBoxErrors(int value)
        {
            messageBoxes = value != 0;
        }

        public static int DbCSConnect(string servername, int port)
        {
            string name = (servername ?? "").Trim().Trim('[', ']');
            bool local = name.Equals("localhost", StringComparison.OrdinalIgnoreCase) || name == "127.0.0.1" || name == "::1"
                || name.Equals(Environment.MachineName, StringComparison.OrdinalIgnoreCase)
                || name.Equals(Dns.GetHostName(), StringComparison.OrdinalIgnoreCase);
            if (!local || port <= 0 || port > 65535)
            {
                Error("Unable to connect to the DbArchive server " + servername + " port " + port);
                return 0;
            }
            int handle = nextConnection++;
            connections[handle] = new Connection { Server = name, Port = port };
            return handle;
        }

        public static int DbCSDisconnect(int connection)
        {
            return connections.Remove(connection) ? 0 : -1;
        }

        public static int DbCSServerVersion(int connection)
        {
            return Conn(connection) == null ? -1 : 260;
        }

        /// <summary>Puts the shipped definitions into the store, where an administrator may change them.</summary>
        public static int DbCSInitialiseArchive(int connection)
        {
            if (LoggedOn(connection) == null)
                return -1;
            try
            {
                Directory.CreateDirectory(Store.Folder);
                File.Copy(Store.ShippedDefinitions, Path.Combine(Store.Folder, "DbArchiveTypes.xml"), true);
                return Store.Use(true, doc => 0);
            }
            catch (IOException)
            {
                return -1;
            }
        }
        #endregion

        #region logon
        /// <summary>Signs in to DbLogin in an application domain of its own; gives the DbLogin code and the user's name.</summary>
        internal class SignInCheck : MarshalByRefObject
        {
            public int Check(string sid, string user, string password, out string name)
            {
                name = null;
                DbLoginIf.StartIF();
                int code = DbLoginIf.ConnectToDbLoginServer("localhost", "32000");
                if (code == 0)
                    code = sid != null ? DbLoginIf.DbCSSIDStrLogon(sid) : DbLoginIf.DbCSInternalLogon(user, password);
                if (code == 0)
                {
                    StringBuilder line1 = new StringBuilder(256), line2 = new StringBuilder(256), line3 = new StringBuilder(256);
                    DbLoginIf.DbCSGetCurUserDetails(line1, 256, line2, 256, line3, 256);
                    name = line1.ToString();
                    DbLoginIf.DbCSLogoff();
                }
                DbLoginIf.DisconnectFromDbLoginServer();
                DbLoginIf.StopIF();
                return code;
            }
        }

        private static int SignIn(string sid, string user, string password, out string name)
        {
            AppDomainSetup setup = new AppDomainSetup { ApplicationBase = Store.Home };
            AppDomain domain = AppDomain.CreateDomain("DbArchive sign-in", null, setup);
            try
            {
                SignInCheck check = (SignInCheck)domain.CreateInstanceAndUnwrap(typeof(SignInCheck).Assembly.FullName, typeof(SignInCheck).FullName,
                    false, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, null, null, null);
                return check.Check(sid, user, password, out name);
            }
            finally
            {
                AppDomain.Unload(domain);
            }
        }

        /// <summary>Checks the logon with DbLogin and starts an archive session: its token, or 0 with the fail reason.</summary>
        private static int Logon(int connection, string sid, string user, string password, ref int failreason)
        {
            Connection c = Conn(connection);
            if (c == null)
            {
                failreason = 7;
                return 0;
            }
            if (sid == null && string.IsNullOrEmpty(user) || sid != null && sid == "")
            {
                failreason = 6;
                return 0;
            }
            string name;
            int code = SignIn(sid, user, password, out name);
            if (code != 0)
            {
                failreason = code == 4 || code == 19 ? 7 : 1;
                Error("DbArchive logon failed: " + DbLoginIf.ConvertErrorToString(code));
                return 0;
            }
            byte[] random = new byte[4];
            using (RandomNumberGenerator rng = RandomNumberGenerator.Create())
                rng.GetBytes(random);
            int token = (BitConverter.ToInt32(random, 0) & 0x7FFFFFFF) | 0x10000;
            Store.Use(true, doc =>
            {
                XmlElement session = doc.CreateElement("SESSION");
                session.SetAttribute("token", token.ToString());
                session.SetAttribute("user", name);
                session.SetAttribute("started", DateTime.Now.ToString("s"));
                Store.Part(doc, "SESSIONS").AppendChild(session);
                return 0;
            });
            c.Token = token;
            c.User = name;
            failreason = 0;
            return token;
        }

        public static int DbCSLogon(int connection, string username, string password, ref int failreason)
        {
            return Logon(connection, null, username, password, ref failreason);
        }

        public static int DbCSSIDLogon(int connection, string sid, ref int reply)
        {
            return Logon(connection, sid ?? "", null, null, ref reply);
        }

        /// <summary>Takes up the session of a token given out by a logon (0 leaves the connection logged off).</summary>
        public static int DbCSSetLogonToken(int connection, int sid)
        {
            Connection c = Conn(connection);
            if (c == null)
                return -1;
            c.Token = 0;
            c.User = null;
            if (sid == 0)
                return 0;
            string user = Store.Use(false, doc =>
            {
                XmlElement session = (XmlElement)Store.Part(doc, "SESSIONS").SelectSingleNode("SESSION[@token='" + sid + "']");
                return session == null ? null : session.GetAttribute("user");
            });
            if (user == null)
                return -1;
            c.Token = sid;
            c.User = user;
            return 0;
        }

        public static int DbCSLogoff(int connection)
        {
            Connection c = LoggedOn(connection);
            if (c == null)
                return -1;
            int token = c.Token;
            c.Token = 0;
            return Store.Use(true, doc =>
            {
                XmlNode session = Store.Part(doc, "SESSIONS").SelectSingleNode("SESSION[@token='" + token + "']");
                if (session != null)
                    session.ParentNode.RemoveChild(session);
                return 0;
            });
        }
        #endregion

        #region document types
        private static List<TypeDef> Types()
        {
            List<BlobTypeDef> blobTypes;
            return Store.LoadTypes(out blobTypes);
        }

        private static TypeDef Type(int hdoctype)
        {
            TypeDef type;
            return typeHandles.TryGetValue(hdoctype, out type) ? type : null;
        }

        private static FieldDef Field(int hdoctype, int pos)
        {
            TypeDef type = Type(hdoctype);
            return type == null || pos < 0 || pos >= type.Fields.Count ? null : type.Fields[pos];
        }

        private static TypeDef TypeByName(string name)
        {
            return Types().Find(t => string.Equals(t.Name, (name ?? "").Trim(), StringComparison.OrdinalIgnoreCase));
        }

        public static int DbCSGetNumDocumentTypes(int connection)
        {
            return LoggedOn(connection) == null ? -1 : Types().Count;
        }

        /// <summary>A handle on the nth document type; n = -1 gives the number of types instead.</summary>
        public static int DbCSGetDocumentTypeN(int connection, int n)
        {
            if (LoggedOn(connection) == null)
                return 0;
            List<TypeDef> types = Types();
            if (n == -1)
                return types.Count;
            if (n < 0 || n >= types.Count)
                return 0;
            int handle = nextHandle++;
            typeHandles[handle] = types[n];
            cachedTypes[n] = handle;
            return handle;
        }

        /// <summary>The handle last given for the nth document type, or a new one when none was.</summary>
        public static int GetCachedDocumentTypeN(int n)
        {
            int handle;
            if (cachedTypes.TryGetValue(n, out handle) && typeHandles.ContainsKey(handle))
                return handle;
            List<TypeDef> types = Types();
            if (n < 0 || n >= types.Count)
                return 0;
            handle = nextHandle++;
            typeHandles[handle] = types[n];
            cachedTypes[n] = handle;
            return handle;
        }

        public static void DbCSReleaseDocumentTypeHandle(int hdoctype)
        {
            typeHandles.Remove(hdoctype);
        }

        public static int DbCSGetDocumentTypeName(int hdoctype, StringBuilder buf, int buflen)
        {
            TypeDef type = Type(hdoctype);
            return type == null ? 0 : Give(type.Name, buf, buflen);
        }

        public static int DbCSGetDocumentTypeDisplayName(int hdoctype, StringBuilder buf, int buflen)
        {
            TypeDef type = Type(hdoctype);
            return type == null ? 0 : Give(type.Display == "" ? type.Name : type.Display, buf, buflen);
        }

        public static int DbCSGetDocumentFlags(int hdoctype)
        {
            TypeDef type = Type(hdoctype);
            return type == null ? 0 : type.Flags;
        }

        /// <summary>1 when the type has server definitions (validation and lookups), 0 when not, -1 for no such type or no logon.</summary>
        public static int DbCSHasServerDefFile(int connection, string tableName)
        {
            TypeDef type = LoggedOn(connection) == null ? null : TypeByName(tableName);
            return type == null ? -1 : (type.Flags & Store.DF_VERIFY_WITH_DEF) != 0 ? 1 : 0;
        }
        #endregion

        #region fields
        public static int DbCSGetNumFields(int hdoctype)
        {
            TypeDef type = Type(hdoctype);
            return type == null ? 0 : type.Fields.Count;
        }

        public static int DbCSGetFieldName(int hdoctype, int pos, StringBuilder buf, int buflen)
        {
            FieldDef field = Field(hdoctype, pos);
            return field == null ? 0 : Give(field.Name, buf, buflen);
        }

        public static int DbCSGetFieldDisplayName(int hdoctype, int pos, StringBuilder buf, int buflen)
        {
            FieldDef field = Field(hdoctype, pos);
            return field == null ? 0 : Give(field.Display, buf, buflen);
        }

        public static int DbCSGetFieldComment(int hdoctype, int pos, StringBuilder buf, int buflen)
        {
            FieldDef field = Field(hdoctype, pos);
            return field == null || field.Comment == "" ? 0 : Give(field.Comment, buf, buflen);
        }

        public static int DbCSGetFieldMaxLen(int hdoctype, int pos)
        {
            FieldDef field = Field(hdoctype, pos);
            return field == null ? 0 : field.MaxLen;
        }

        /// <summary>The bytes a value takes in a record.</summary>
        public static int DbCSGetFieldSize(int hdoctype, int pos)
        {
            FieldDef field = Field(hdoctype, pos);
            if (field == null)
                return 0;
            switch (field.Type)
            {
                case 4: case 5: return 1;
                case 3: case 6: return 2;
                case 8: case 13: return 8;
                case 9: case 14: case 15: return field.MaxLen + 1;
                default: return 4;
            }
        }

        public static int DbCSGetFieldType(int hdoctype, int pos, ref int maxlen)
        {
            FieldDef field = Field(hdoctype, pos);
            if (field == null)
                return 0;
            maxlen = field.MaxLen;
            return field.Type;
        }

        public static int DbCSGetFieldFlags(int hdoctype, int pos)
        {
            FieldDef field = Field(hdoctype, pos);
            return field == null ? 0 : field.Flags;
        }
        #endregion

        #region links
        private static readonly Dictionary<int, List<LinkDef>> linkResults = new Dictionary<int, List<LinkDef>>();

        /// <summary>A search handle on the links of a document type.</summary>
        public static int CreateLinkSearch(int connection, string tablename)
        {
            TypeDef type = LoggedOn(connection) == null ? null : TypeByName(tablename);
            if (type == null)
                return 0;
            int handle = nextHandle++;
            linkResults[handle] = type.Links;
            return handle;
        }

        /// <summary>The results handle of a link search (the same number) with the number of links.</summary>
        public static int DbCSGetLinks(int connection, int hresults, ref int numlinks)
        {
            List<LinkDef> links;
            if (LoggedOn(connection) == null || !linkResults.TryGetValue(hresults, out links))
                return 0;
            numlinks = links.Count;
            return hresults;
        }

        private static LinkDef Link(int buflink, int n)
        {
            List<LinkDef> links;
            return linkResults.TryGetValue(buflink, out links) && n >= 0 && n < links.Count ? links[n] : null;
        }

        public static int DbCSGetLinkNDestTable(int buflink, int n, StringBuilder bufresult, int maxlen)
        {
            LinkDef link = Link(buflink, n);
            return link == null ? 0 : Give(link.DestTable, bufresult, maxlen);
        }

        public static int DbCSGetLinkNDescription(int buflink, int n, StringBuilder bufresult, int maxlen)
        {
            LinkDef link = Link(buflink, n);
            return link == null ? 0 : Give(link.Description, bufresult, maxlen);
        }

        public static int DbCSGetLinkNSrcField(int buflink, int n)
        {
            LinkDef link = Link(buflink, n);
            return link == null ? -1 : link.SrcField;
        }

        public static int DbCSGetLinkNDestField(int buflink, int n)
        {
            LinkDef link = Link(buflink, n);
            TypeDef dest = link == null ? null : TypeByName(link.DestTable);
            return dest == null ? -1 : dest.Fields.FindIndex(f => f.Name == link.DestFieldName);
        }

        public static void DbCSFreeBuffer(int hresults)
        {
        }

        public static int DbCSEndLinkSearch(int connection, int hresults)
        {
            return linkResults.Remove(hresults) ? 0 : -1;
        }
        #endregion
    }
}
