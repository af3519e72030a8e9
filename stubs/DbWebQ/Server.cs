// Stand-in for the DbWebQ web server: the HTTP answers that the viewer control (uctlViewer) asks for, on
// http://127.0.0.1:<port>/<alias>?DbQCMD=<command>&SID=<session>&BLOB=<document>&..., from the archive
// stand-in's store (documents, their tags and pages, through DbCSArchive.ArchiveClient and archive.xml).
// Its own data lives in the folder that DBWEBQ_STORE names, else <local application data>/DbWebQ:
// dbclient.dbini (the viewer's settings, made with the defaults on first use), permissions.txt ("user=bits"
// lines, "*" for everyone; with none every right is given), contacts.txt (the mail and fax lookups: blocks of
// "KEY:value" lines, a blank line between blocks, "MATCH:<tag value>" lines naming the documents a block is
// for), annotations/<document>.txt, print/<printer>/ (pages printed server side), mail/ (mail sent server
// side, as .eml) and fax/ (faxes handed to the fax server stand-in DbCSFax). A session id is the archive
// logon token (10 digits) followed by the user's name. Errors answer "**DBAERR**<tab>message" as text/plain.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;
using System.IO;
using System.Net;
using System.Net.Mail;
using System.Text;
using System.Threading;
using System.Web;
using System.Xml;
using DbCSArchive;
using DbCSFax;
using DbImageViewer;

namespace DbWebQ
{
    public class Server
    {
        private const int ArchivePort = 4000, FaxPort = 4001;
        private static readonly Dictionary<int, string> annotationFields = new Dictionary<int, string> { { 4, "VALUE" }, { 6, "XPOS" }, { 7, "YPOS" }, { 8, "WIDTH" }, { 9, "HEIGHT" } };
        private readonly HttpListener listener = new HttpListener();
        private Thread thread;

        private class Failure : Exception
        {
            public Failure(string message) : base(message) { }
        }

        public Server(int port)
        {
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
        }

        public static string StoreFolder
        {
            get
            {
                string folder = Environment.GetEnvironmentVariable("DBWEBQ_STORE");
                if (string.IsNullOrEmpty(folder))
                    folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "DbWebQ");
                return folder;
            }
        }

        private static string ArchiveFolder
        {
            get
            {
                string folder = Environment.GetEnvironmentVariable("DBARCHIVE_STORE");
                if (string.IsNullOrEmpty(folder))
                    folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "DbArchive");
                return folder;
            }
        }

        /// <summary>Logs on to the archive: the session id for the viewer, or null.</summary>
        public static string Logon(string user, string password)
        {
            int connection = ArchiveClient.DbCSConnect("localhost", ArchivePort), reason = 0;
            try
            {
                int token = ArchiveClient.DbCSLogon(connection, user, password, ref reason);
                return token == 0 ? null : token.ToString("D10") + user;
            }
            finally
            {
                ArchiveClient.DbCSDisconnect(connection);
            }
        }

        /// <summary>Answers the requests one after the other on a thread of its own.</summary>
        public void Start()
        {
            listener.Start();
            thread = new Thread(delegate()
            {
                while (listener.IsListening)
                {
                    HttpListenerContext context;
                    try { context = listener.GetContext(); }
                    catch (Exception e) when (e is HttpListenerException || e is ObjectDisposedException || e is InvalidOperationException) { return; }
                    Answer(context);
                }
            });
            thread.IsBackground = true;
            thread.Start();
        }

        public void Stop()
        {
            listener.Close();
        }

        private static void Send(HttpListenerContext context, byte[] body, string contentType)
        {
            try
            {
                context.Response.ContentType = contentType;
                context.Response.ContentLength64 = body.Length;
                context.Response.OutputStream.Write(body, 0, body.Length);
                context.Response.OutputStream.Close();
            }
            catch (Exception e) when (e is HttpListenerException || e is IOException) { }
        }

        private static void Text(HttpListenerContext context, string text)
        {
            Send(context, Encoding.UTF8.GetBytes(text), "text/plain");
        }

        private static void Answer(HttpListenerContext context)
        {
            NameValueCollection q = HttpUtility.ParseQueryString(context.Request.Url.Query);
            if (context.Request.Url.AbsolutePath.EndsWith("/dbclient.dbini", StringComparison.OrdinalIgnoreCase))
            {
                Text(context, File.ReadAllText(Settings()));
                return;
            }
            int connection = ArchiveClient.DbCSConnect("localhost", ArchivePort);
            List<string> temp = new List<string>();
            try
            {
                string command = (q["DbQCMD"] ?? "").ToUpperInvariant(), sid = q["SID"] ?? "";
                int token;
                if (sid.Length <= 10 || !int.TryParse(sid.Substring(0, 10), out token) || ArchiveClient.DbCSSetLogonToken(connection, token) != 0)
                    throw new Failure("Session is not valid, log on again");
                int blob;
                int.TryParse(q["BLOB"], out blob);
                int page;
                if (!int.TryParse(q["PAGEIDX"], out page))
                    page = 1;
                switch (command)
                {
                    case "GETDL":
                        Send(context, File.ReadAllBytes(Entry(connection, blob, 1, temp)), "text/plain");
                        break;
                    case "GETBLOBCACHE":
                        string file = PageFile(connection, blob, page, temp);
                        Send(context, File.ReadAllBytes(file), ContentType(file));
                        break;
                    case "GETBLOBCONVERT":
                        Send(context, File.ReadAllBytes(Convert(connection, blob, page, q["USAGE"], temp)), (q["USAGE"] ?? "").ToUpperInvariant() == "PDF" ? "application/pdf" : "image/tiff");
                        break;
                    case "GETTAGS":
                        Text(context, Tags(connection, Document(blob)));
                        break;
                    case "GETPERMS":
                        Text(context, Permissions(sid.Substring(10)).ToString());
                        break;
                    case "GETLINKS":
                        Text(context, Links(connection, Document(blob).GetAttribute("type")));
                        break;
                    case "GETANNOTATIONS":
                        Document(blob);
                        Text(context, string.Join("\f", Annotations(blob).ConvertAll(r => string.Join("\n", r.ToArray())).ToArray()));
                        break;
                    case "CREATEANNOTATION":
                        Text(context, CreateAnnotation(blob, q));
                        break;
                    case "EDITANNOTATIONS":
                        Text(context, EditAnnotations(blob, q));
                        break;
                    case "MAILLOOKUP":
                    case "FAXLOOKUP":
                        Text(context, Lookup(q));
                        break;
                    case "SVRPRINT":
                        Text(context, PrintServer(connection, blob, q["PRNSVR"], temp));
                        break;
                    case "SVRMAIL":
                        Text(context, MailServer(connection, blob, q, temp));
                        break;
                    case "SVRFAX":
                        Text(context, FaxServer(connection, blob, q, temp));
                        break;
                    case "SEARCH":
                        Search(context, connection, q);
                        break;
                    default:
                        throw new Failure("Unknown command " + command);
                }
            }
            catch (Failure e)
            {
                Text(context, "**DBAERR**\t" + e.Message);
            }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException || e is XmlException || e is ArgumentException || e is ExternalException || e is OutOfMemoryException || e is SmtpException || e is FormatException)
            {
                Text(context, "**DBAERR**\t" + e.Message);
            }
            finally
            {
                ArchiveClient.DbCSDisconnect(connection);
                temp.ForEach(f => { try { File.Delete(f); } catch (IOException) { } });
            }
        }

        #region settings
        private static string Settings()
        {
            string file = Path.Combine(StoreFolder, "dbclient.dbini");
            if (!File.Exists(file))
            {
                Directory.CreateDirectory(StoreFolder);
                File.WriteAllText(file, "EmailEnabled=True\r\nEmailLookupEnabled=True\r\nEmailType=client\r\nEmailMultiPageTiffs=True\r\nEmailToPDF=False\r\n"
                    + "FaxEnabled=True\r\nFaxLookupEnabled=True\r\nFaxType=client\r\nPrintEnabled=True\r\nPrintImageType=client\r\nPrintImagePrinter=\r\n"
                    + "AnnotationHeader=True\r\nAnnotationsDisplay=True\r\nAnnotationGraphical=True\r\nAnnotationsPrint=False\r\nAnnotationsFontSize=20\r\n"
                    + "LinksEnabled=True\r\nTifMulti.dll=False\r\nDeletePostEmail=False\r\nDeletePostFax=False\r\nViewDuplex=False\r\nHTMLCharSet=default\r\n"
                    + "OldFaxClient=False\r\nViewOpenMode=FitPage\r\n");
            }
            return file;
        }

        private static int Permissions(string user)
        {
            string file = Path.Combine(StoreFolder, "permissions.txt");
            int bits = 8160, value;
            if (File.Exists(file))
                foreach (string line in File.ReadAllLines(file))
                {
                    string[] pair = line.Split(new[] { '=' }, 2);
                    if (pair.Length == 2 && (pair[0].Trim() == "*" || pair[0].Trim().Equals(user, StringComparison.OrdinalIgnoreCase)) && int.TryParse(pair[1], out value))
                        bits = value;
                }
            return bits;
        }
        #endregion

        #region documents
        private static XmlDocument Archive()
        {
            for (int i = 0; ; i++)
            {
                try
                {
                    XmlDocument doc = new XmlDocument();
                    doc.XmlResolver = null;
                    doc.Load(Path.Combine(ArchiveFolder, "archive.xml"));
                    return doc;
                }
                catch (IOException) when (i < 50) { Thread.Sleep(20); }
            }
        }

        private static XmlElement Document(int blob)
        {
            XmlElement document = File.Exists(Path.Combine(ArchiveFolder, "archive.xml")) ? (XmlElement)Archive().SelectSingleNode("/DBARCHIVESTORE/DOCUMENTS/DOCUMENT[@id='" + blob + "']") : null;
            if (document == null)
                throw new Failure("Document " + blob + " is not in the archive");
            return document;
        }

        private static string Tag(XmlElement document, string name)
        {
            foreach (XmlElement tag in document.SelectNodes("TAG"))
                if (tag.GetAttribute("name").Equals(name, StringComparison.OrdinalIgnoreCase))
                    return tag.InnerText;
            return "";
        }

        /// <summary>The field names of a document type, in the order of its definition.</summary>
        private static List<string> Fields(int connection, string type)
        {
            List<string> fields = new List<string>();
            StringBuilder buf = new StringBuilder(256);
            for (int n = 0; n < ArchiveClient.DbCSGetNumDocumentTypes(connection); n++)
            {
                int handle = ArchiveClient.DbCSGetDocumentTypeN(connection, n);
                if (ArchiveClient.DbCSGetDocumentTypeName(handle, buf, 256) > 0 && buf.ToString().Equals(type, StringComparison.OrdinalIgnoreCase))
                    for (int pos = 0; pos < ArchiveClient.DbCSGetNumFields(handle); pos++)
                        fields.Add(ArchiveClient.DbCSGetFieldName(handle, pos, buf, 256) > 0 ? buf.ToString() : "");
            }
            return fields;
        }

        private static string Temp(List<string> temp, string extension)
        {
            string folder = Path.Combine(Path.GetTempPath(), "DbWebQServer");
            Directory.CreateDirectory(folder);
            string file = Path.Combine(folder, Guid.NewGuid().ToString("N") + extension);
            temp.Add(file);
            return file;
        }

        /// <summary>Entry n (from 1) of a document's stored files, copied to a temporary file.</summary>
        private static string Entry(int connection, int blob, int n, List<string> temp)
        {
            XmlNodeList pages = Document(blob).SelectNodes("PAGE");
            if (n < 1 || n > pages.Count)
                throw new Failure("Document " + blob + " has no page " + n);
            string file = Temp(temp, Path.GetExtension(((XmlElement)pages[n - 1]).GetAttribute("file")));
            if (ArchiveClient.DbCSGetContainerEntry(connection, blob, file, n) < 0)
                throw new Failure("Document " + blob + " page " + n + " could not be read");
            return file;
        }

        private static bool Container(XmlElement document)
        {
            return document.GetAttribute("compound") == "1";
        }

        private static int Frames(string file)
        {
            try
            {
                using (Image image = Image.FromFile(file))
                    return image.GetFrameCount(FrameDimension.Page);
            }
            catch (Exception e) when (e is OutOfMemoryException || e is ArgumentException || e is ExternalException)
            {
                return 1;
            }
        }

        /// <summary>The number of sides: the images of a compound document, the frames of a single one.</summary>
        private static int Sides(int connection, int blob, List<string> temp)
        {
            XmlElement document = Document(blob);
            int files = document.SelectNodes("PAGE").Count;
            return Container(document) ? files - 1 : Frames(Entry(connection, blob, 1, temp));
        }

        /// <summary>Side n (from 1) as it is stored: an image of a compound document, or a frame of a single one.</summary>
        private static string PageFile(int connection, int blob, int n, List<string> temp)
        {
            XmlElement document = Document(blob);
            if (Container(document) && (n < 1 || n >= document.SelectNodes("PAGE").Count))
                throw new Failure("Document " + blob + " has no page " + n);
            if (Container(document))
                return Entry(connection, blob, n + 1, temp);
            string file = Entry(connection, blob, 1, temp);
            int frames = Frames(file);
            if (n == 1 && frames == 1)
                return file;
            if (n < 1 || n > frames)
                throw new Failure("Document " + blob + " has no page " + n);
            string frame = Temp(temp, ".tif");
            string extension = Path.GetExtension(file).ToUpperInvariant();
            if (extension == ".TIF" || extension == ".TIFF")
            {
                ImageProcessor.SavePage(file, n - 1, frame);
                return frame;
            }
            using (Image image = Image.FromFile(file))
            {
                image.SelectActiveFrame(FrameDimension.Page, n - 1);
                using (Bitmap copy = new Bitmap(image))
                    copy.Save(frame, ImageFormat.Tiff);
            }
            return frame;
        }

        /// <summary>Side n as a black and white CCITT4 TIFF page, as a fax sends it (USAGE=FAX or none), or the document as a PDF (USAGE=PDF, PDF documents only).</summary>
        private static string Convert(int connection, int blob, int n, string usage, List<string> temp)
        {
            string file = PageFile(connection, blob, n, temp);
            bool pdf = (usage ?? "").ToUpperInvariant() == "PDF";
            if (pdf != (Path.GetExtension(file).ToUpperInvariant() == ".PDF"))
                throw new Failure("Document " + blob + " cannot be converted" + (pdf ? " to PDF" : " to TIFF"));
            if (pdf)
                return file;
            string tiff = Temp(temp, ".tif");
            ImageProcessor page = new ImageProcessor();
            page.FileNames.Add(file);
            page.JoinTIFFImages(tiff, EncoderValue.CompressionCCITT4);
            return tiff;
        }

        private static string ContentType(string file)
        {
            switch (Path.GetExtension(file).ToUpperInvariant())
            {
                case ".TIF": case ".TIFF": return "image/tiff";
                case ".JPG": case ".JPEG": return "image/jpeg";
                case ".PNG": return "image/png";
                case ".PDF": return "application/pdf";
                case ".TXT": case ".DL": return "text/plain";
                default: return "application/octet-stream";
            }
        }

        /// <summary>The document type name, then every field of the type as "NAME:value", in the type's order.</summary>
        private static string Tags(int connection, XmlElement document)
        {
            StringBuilder tags = new StringBuilder(document.GetAttribute("type")).Append("\n");
            foreach (string field in Fields(connection, document.GetAttribute("type")))
                tags.Append(field).Append(':').Append(Tag(document, field)).Append("\n");
            return tags.ToString();
        }

        private static string Links(int connection, string type)
        {
            StringBuilder links = new StringBuilder(type).Append("\n");
            int search = ArchiveClient.CreateLinkSearch(connection, type), count = 0;
            StringBuilder buf = new StringBuilder(256);
            if (search == 0 || ArchiveClient.DbCSGetLinks(connection, search, ref count) == 0)
                count = 0;
            links.Append("NUM_LINKS:").Append(count).Append("\n");
            for (int n = 0; n < count; n++)
            {
                ArchiveClient.DbCSGetLinkNDescription(search, n, buf, 256);
                links.Append("LK").Append(n + 1).Append("_DESC:").Append(buf).Append("\n");
                ArchiveClient.DbCSGetLinkNDestTable(search, n, buf, 256);
                links.Append("LK").Append(n + 1).Append("_DEST_DOC_TYPE:").Append(buf).Append("\n");
                links.Append("LK").Append(n + 1).Append("_SOURCE_FIELD_NO:").Append(ArchiveClient.DbCSGetLinkNSrcField(search, n)).Append("\n");
                links.Append("LK").Append(n + 1).Append("_DEST_FIELD_NO:").Append(ArchiveClient.DbCSGetLinkNDestField(search, n)).Append("\n");
            }
            if (search != 0)
                ArchiveClient.DbCSEndLinkSearch(connection, search);
            return links.ToString();
        }

        /// <summary>The documents of type DOCID whose fields S<i>F (a name or a field number) equal S<i>V; empty values match all.</summary>
        private static List<XmlElement> Find(int connection, NameValueCollection q)
        {
            string type = q["DOCID"] ?? "";
            List<string> fields = Fields(connection, type);
            List<XmlElement> found = new List<XmlElement>();
            foreach (XmlElement document in Archive().SelectNodes("/DBARCHIVESTORE/DOCUMENTS/DOCUMENT"))
            {
                bool match = document.GetAttribute("type").Equals(type, StringComparison.OrdinalIgnoreCase);
                for (int i = 0; match && q["S" + i + "F"] != null; i++)
                {
                    string field = q["S" + i + "F"], value = q["S" + i + "V"] ?? "";
                    int number;
                    if (int.TryParse(field, out number) && number >= 0 && number < fields.Count)
                        field = fields[number];
                    match = value.Trim() == "" || Tag(document, field).Equals(value.Trim(), StringComparison.OrdinalIgnoreCase);
                }
                if (match)
                    found.Add(document);
            }
            return found;
        }

        private static void Search(HttpListenerContext context, int connection, NameValueCollection q)
        {
            List<XmlElement> found = Find(connection, q);
            List<string> temp = new List<string>();
            StringBuilder answer = new StringBuilder();
            try
            {
                if (q["XMLOUT"] == "1")
                {
                    answer.Append("<DOCUMENTS><DOCUMENTS_INFO DOCUMENT_COUNT=\"").Append(found.Count).Append("\" />");
                    foreach (XmlElement document in found)
                    {
                        int blob = int.Parse(document.GetAttribute("id"));
                        string first = ((XmlElement)document.SelectNodes("PAGE")[Container(document) ? 1 : 0]).GetAttribute("file");
                        answer.Append("<OBJECT><PARAM NAME=\"BLOBVALUE\" VALUE=\"").Append(blob).Append("\" /><PARAM NAME=\"BLOBTYPEVALUE\" VALUE=\"")
                            .Append(ArchiveClient.DbCSGetBLOBType(connection, blob)).Append("\" /><PARAM NAME=\"MAXNUMSIDES\" VALUE=\"").Append(Sides(connection, blob, temp))
                            .Append("\" /><PARAM NAME=\"EXTN\" VALUE=\"").Append(Path.GetExtension(first)).Append("\" /></OBJECT>");
                    }
                    Send(context, Encoding.UTF8.GetBytes(answer.Append("</DOCUMENTS>").ToString()), "text/xml");
                    return;
                }
                answer.Append("<html><body><h3>").Append(HttpUtility.HtmlEncode(q["DOCID"])).Append(": ").Append(found.Count).Append(" documents</h3><table border=\"1\">");
                foreach (XmlElement document in found)
                {
                    answer.Append("<tr><td>").Append(document.GetAttribute("id")).Append("</td>");
                    foreach (XmlElement tag in document.SelectNodes("TAG"))
                        answer.Append("<td>").Append(HttpUtility.HtmlEncode(tag.GetAttribute("name") + ": " + tag.InnerText)).Append("</td>");
                    answer.Append("</tr>");
                }
                Send(context, Encoding.UTF8.GetBytes(answer.Append("</table></body></html>").ToString()), "text/html");
            }
            finally
            {
                temp.ForEach(File.Delete);
            }
        }
        #endregion

        #region annotations
        private static readonly object annotationLock = new object();

        private static string AnnotationFile(int blob)
        {
            return Path.Combine(Path.Combine(StoreFolder, "annotations"), blob + ".txt");
        }

        /// <summary>The annotations of a document, each a list of "KEY:value" lines.</summary>
        private static List<List<string>> Annotations(int blob)
        {
            List<List<string>> records = new List<List<string>>();
            if (File.Exists(AnnotationFile(blob)))
                foreach (string record in File.ReadAllText(AnnotationFile(blob)).Split('\f'))
                    if (record.Trim() != "")
                        records.Add(new List<string>(record.Split('\n')));
            return records;
        }

        private static void Save(int blob, List<List<string>> records)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(AnnotationFile(blob)));
            File.WriteAllText(AnnotationFile(blob), string.Join("\f", records.ConvertAll(r => string.Join("\n", r.ToArray())).ToArray()));
        }

        private static void Set(List<string> record, string key, string value)
        {
            value = (value ?? "").Replace("\r", "\\r").Replace("\n", "\\n");
            int at = record.FindIndex(line => line.StartsWith(key + ":", StringComparison.OrdinalIgnoreCase));
            if (at < 0)
                record.Add(key + ":" + value);
            else
                record[at] = key + ":" + value;
        }

        /// <summary>CREATEANNOTATION: T<k>F field names with their T<k>V values make a new annotation at the end.</summary>
        private static string CreateAnnotation(int blob, NameValueCollection q)
        {
            Document(blob);
            List<string> record = new List<string>();
            for (int k = 0; q["T" + k + "F"] != null; k++)
                Set(record, q["T" + k + "F"].ToUpperInvariant(), q["T" + k + "V"]);
            lock (annotationLock)
            {
                List<List<string>> records = Annotations(blob);
                records.Add(record);
                Save(blob, records);
                return "Annotation " + records.Count + " created";
            }
        }

        /// <summary>
        /// EDITANNOTATIONS: for each update D<n>, fields D<n>T<k>F with values D<n>T<k>V: DEL deletes the
        /// annotation at that position, else POS names the position and 4, 6, 7, 8, 9 set its text, x, y,
        /// width and height. Positions are those before this request.
        /// </summary>
        private static string EditAnnotations(int blob, NameValueCollection q)
        {
            Document(blob);
            lock (annotationLock)
            {
                List<List<string>> records = Annotations(blob);
                List<int> deleted = new List<int>();
                int n;
                for (n = 0; q["D" + n + "T0F"] != null; n++)
                {
                    Dictionary<string, string> update = new Dictionary<string, string>();
                    for (int k = 0; q["D" + n + "T" + k + "F"] != null; k++)
                        update[q["D" + n + "T" + k + "F"].ToUpperInvariant()] = q["D" + n + "T" + k + "V"] ?? "";
                    int pos;
                    if (!int.TryParse(update.ContainsKey("DEL") ? update["DEL"] : update.ContainsKey("POS") ? update["POS"] : "", out pos) || pos < 0 || pos >= records.Count)
                        throw new Failure("Update " + n + " names no annotation of document " + blob);
                    if (update.ContainsKey("DEL"))
                        deleted.Add(pos);
                    foreach (KeyValuePair<int, string> field in annotationFields)
                        if (update.ContainsKey(field.Key.ToString()))
                            Set(records[pos], field.Value, update[field.Key.ToString()]);
                }
                deleted.Sort();
                for (int i = deleted.Count - 1; i >= 0; i--)
                    if (i == deleted.Count - 1 || deleted[i] != deleted[i + 1])
                        records.RemoveAt(deleted[i]);
                Save(blob, records);
                return n + " updates saved";
            }
        }
        #endregion

        #region lookups and server side output
        /// <summary>The first contacts.txt block with a MATCH line equal to one of the S<i>V tag values.</summary>
        private static string Lookup(NameValueCollection q)
        {
            string file = Path.Combine(StoreFolder, "contacts.txt");
            List<string> values = new List<string>();
            for (int i = 0; q["S" + i + "F"] != null; i++)
                if ((q["S" + i + "V"] ?? "").Trim() != "")
                    values.Add(q["S" + i + "V"].Trim());
            string[] blocks = File.Exists(file) ? File.ReadAllText(file).Replace("\r", "").Split(new[] { "\n\n" }, StringSplitOptions.RemoveEmptyEntries) : new string[0];
            foreach (string block in blocks)
            {
                List<string> lines = new List<string>(block.Split('\n'));
                if (lines.Exists(l => l.StartsWith("MATCH:") && values.Exists(v => v.Equals(l.Substring(6).Trim(), StringComparison.OrdinalIgnoreCase))))
                    return "1 contact found\f" + string.Join("\n", lines.FindAll(l => !l.StartsWith("MATCH:")).ToArray());
            }
            return "0 contacts found\f";
        }

        /// <summary>Every side of a document as files named <document>_<side>.</summary>
        private static List<string> Pages(int connection, int blob, bool tiff, List<string> temp)
        {
            List<string> pages = new List<string>();
            string folder = Path.Combine(Path.Combine(Path.GetTempPath(), "DbWebQServer"), Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            for (int n = 1; n <= Sides(connection, blob, temp); n++)
            {
                string file = tiff ? Convert(connection, blob, n, "FAX", temp) : PageFile(connection, blob, n, temp);
                string page = Path.Combine(folder, blob + "_" + n + Path.GetExtension(file));
                File.Copy(file, page, true);
                temp.Add(page);
                pages.Add(page);
            }
            return pages;
        }

        private static string PrintServer(int connection, int blob, string printer, List<string> temp)
        {
            if (string.IsNullOrEmpty(printer) || printer.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0)
                throw new Failure("No valid printer given");
            string folder = Path.Combine(Path.Combine(StoreFolder, "print"), printer);
            Directory.CreateDirectory(folder);
            List<string> pages = Pages(connection, blob, false, temp);
            pages.ForEach(p => File.Copy(p, Path.Combine(folder, Path.GetFileName(p)), true));
            return "Printed " + pages.Count + " pages on " + printer;
        }

        private static string MailServer(int connection, int blob, NameValueCollection q, List<string> temp)
        {
            string folder = Path.Combine(StoreFolder, "mail");
            Directory.CreateDirectory(folder);
            using (MailMessage mail = new MailMessage("DbWebQ@" + Environment.MachineName, q["MAILADDR"] ?? "", q["MAILSUB"] ?? "", q["MAILMSG"] ?? ""))
            {
                foreach (string page in Pages(connection, blob, false, temp))
                    mail.Attachments.Add(new Attachment(page));
                SmtpClient client = new SmtpClient { DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory, PickupDirectoryLocation = folder };
                client.Send(mail);
            }
            return "Mail sent to " + q["MAILADDR"];
        }

        /// <summary>Hands the document's pages as TIFF to the fax server stand-in, as a request file of its own.</summary>
        private static string FaxServer(int connection, int blob, NameValueCollection q, List<string> temp)
        {
            string id = DateTime.Now.ToString("yyMMddHHmmss") + blob;
            string folder = Path.Combine(Path.Combine(StoreFolder, "fax"), id);
            Directory.CreateDirectory(folder);
            StringBuilder request = new StringBuilder("REQ:1.1\r\n:Fax DbArchive document " + blob + "\r\n");
            request.Append("c").Append(q["FAXNAME"]).Append("\r\nn").Append(q["FAXNO"]).Append("\r\nb").Append(q["FAXCO"]).Append("\r\na").Append(q["FAXSUB"]).Append("\r\n");
            foreach (string line in (q["FAXMSG"] ?? "").Replace("\r", "").Split('\n'))
                request.Append("e").Append(line).Append("\r\n");
            foreach (string page in Pages(connection, blob, true, temp))
            {
                File.Copy(page, Path.Combine(folder, Path.GetFileName(page)), true);
                request.Append("+").Append(Path.Combine(folder, Path.GetFileName(page))).Append("\r\n");
            }
            File.WriteAllText(Path.Combine(Path.GetDirectoryName(folder), id + ".REQ"), request.ToString(), Encoding.Default);
            int fax = DbCSFaxDll.DbCSConnect("localhost", FaxPort);
            try
            {
                if (DbCSFaxDll.DbCSFaxSendRequest(fax, Path.GetDirectoryName(folder), id) <= 0)
                    throw new Failure("The fax server did not take the fax");
            }
            finally
            {
                DbCSFaxDll.DbCSDisconnect(fax);
            }
            return "Fax to " + q["FAXNAME"] + " (" + q["FAXNO"] + ") queued as " + id;
        }
        #endregion
    }
}
