// Stand-in for the DbArchive client DLL's document calls and the server's work behind them: validation of
// tag values (client and server side, by the field definitions), lookups against the documents deposited,
// deposits of single and compound documents (tag file "DOCTYPE" then "NAME:value" lines; BLOB pages kept
// as files), the failed-entry log, BLOB fetch and conversion to TIFF/JPEG pages, and the MIME table.
// Tag blocks are "DOCTYPE\nNAME:value\n..."; answers of validation are "NAME:2:message" lines for the
// fields that fail and, from the server, a "VALID:<1 or 0>:message" line; a lookup answers "NAME:value"
// lines, a form feed on a line of its own, then the VALID line. Deposit codes: 0 done, 1 not logged on, 2 unknown document type,
// 3 tag file not readable, 4 tag values refused, 5 BLOB file missing, 6 store not writable.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Xml;
using SyriRia;

namespace DbCSArchive
{
    public static partial class ArchiveClient
    {
        public const uint BT_CONTAINER = 0x80000000;

        #region validation
        private static readonly string[] dateFormats = { "d/M/yyyy", "d-M-yyyy", "d.M.yyyy", "yyyy-MM-dd", "d/M/yyyy H:mm:ss" };
        private static readonly string[] timeFormats = { "H:mm", "H:mm:ss", "h:mm tt", "h:mm:ss tt" };

        private static bool Number(FieldDef field, string value, out decimal number)
        {
            NumberStyles styles = field.Type == 13 ? NumberStyles.Currency : field.Type == 8 ? NumberStyles.Float | NumberStyles.AllowThousands : NumberStyles.Integer;
            if (field.Type == 13)
                value = value.Trim().TrimStart('£', '$', '€', '¥').Trim();
            if (field.Type == 10)
            {
                DateTime date;
                number = DateTime.TryParseExact(value.Trim(), dateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, out date) ? date.Ticks : 0;
                return number != 0;
            }
            return decimal.TryParse(value, styles, CultureInfo.InvariantCulture, out number);
        }

        /// <summary>What is wrong with a value for a field, or null when it is right.</summary>
        private static string Check(FieldDef field, string value, bool restrictDate)
        {
            value = value ?? "";
            if (value.Trim() == "")
                return (field.Flags & Store.FF_REQUIRED) != 0 ? "Required but not present" : null;
            decimal number;
            switch (field.Type)
            {
                case 9: case 14: case 15:
                    if (field.Type == 14 && value.Exists(c => c > 127))
                        return "Value is not valid ASCII";
                    if (field.Type == 15 && (value = DbLoginIf.DeUTF8(value)).IndexOf('\uFFFD') >= 0)
                        return "Value is not valid UTF-8";
                    if (field.MaxLen > 0 && value.Length > field.MaxLen)
                        return "Value is longer than " + field.MaxLen + " characters";
                    return null;
                case 1: case 2: case 3: case 4: case 5: case 6: case 7:
                    if (!Number(field, value, out number))
                        return "Value is not a whole number";
                    long[] low = { 0, int.MinValue, int.MinValue, short.MinValue, sbyte.MinValue, 0, 0, 0 };
                    long[] high = { 0, int.MaxValue, int.MaxValue, short.MaxValue, sbyte.MaxValue, byte.MaxValue, ushort.MaxValue, uint.MaxValue };
                    if (number < low[field.Type] || number > high[field.Type])
                        return "Value is out of range for the field";
                    break;
                case 8:
                    if (!Number(field, value, out number))
                        return "Value is not a number";
                    break;
                case 13:
                    if (!Number(field, value, out number) || decimal.Round(number, 2) != number)
                        return "Value is not a currency amount";
                    break;
                case 10:
                    if (!Number(field, value, out number))
                        return "Value is not a date (day/month/year)";
                    if (restrictDate && new DateTime((long)number) > DateTime.Today)
                        return "Date is later than today";
                    return null;
                case 11:
                    DateTime time;
                    if (!DateTime.TryParseExact(value.Trim(), timeFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, out time))
                        return "Value is not a time (hours:minutes)";
                    return null;
                default:
                    return null;
            }
            decimal limit;
            if ((field.Flags & Store.FF_USE_MINMAX) != 0 && decimal.TryParse(field.Min, NumberStyles.Float, CultureInfo.InvariantCulture, out limit) && number < limit)
                return "Value is less than " + field.Min;
            if ((field.Flags & Store.FF_USE_MINMAX) != 0 && decimal.TryParse(field.Max, NumberStyles.Float, CultureInfo.InvariantCulture, out limit) && number > limit)
                return "Value is more than " + field.Max;
            return null;
        }

        private static bool Exists(this string s, Predicate<char> test)
        {
            foreach (char c in s)
                if (test(c))
                    return true;
            return false;
        }

        /// <summary>Splits a tag block or tag file into its document type name and its values by field name.</summary>
        private static string ParseTags(string block, Dictionary<string, string> values)
        {
            string[] lines = (block ?? "").Replace("\r", "").Split('\n');
            for (int i = 1; i < lines.Length; i++)
            {
                int colon = lines[i].IndexOf(':');
                if (colon > 0 && !values.ContainsKey(lines[i].Substring(0, colon).ToUpperInvariant()))
                    values.Add(lines[i].Substring(0, colon).ToUpperInvariant(), lines[i].Substring(colon + 1));
            }
            return lines[0].Trim();
        }

        private static string Value(Dictionary<string, string> values, FieldDef field)
        {
            string value;
            return values.TryGetValue(field.Name.ToUpperInvariant(), out value) ? value : "";
        }

        /// <summary>"NAME:2:message" lines for the fields whose values fail; hidden and BLOB fields are not checked.</summary>
        private static string Failures(TypeDef type, Dictionary<string, string> values, bool displayNames, bool restrictDate, bool required, ref string first)
        {
            StringBuilder lines = new StringBuilder();
            foreach (FieldDef field in type.Fields)
            {
                if ((field.Flags & Store.FF_HIDDEN) != 0 || field.Type == 12 || !required && Value(values, field).Trim() == "")
                    continue;
                string problem = Check(field, Value(values, field), restrictDate);
                if (problem == null)
                    continue;
                lines.Append(displayNames ? field.Display : field.Name).Append(":2:").Append(problem).Append('\n');
                if (first == null)
                    first = field.Display + ": " + problem;
            }
            return lines.ToString();
        }

        public static int DbCSClientValidateEx(int hdoctype, StringBuilder bufresult, string tags, int displayname, int restrictdate)
        {
            TypeDef type = Type(hdoctype);
            if (type == null || bufresult == null)
                return -1;
            string first = null;
            Dictionary<string, string> values = new Dictionary<string, string>();
            ParseTags(tags, values);
            bufresult.Length = 0;
            bufresult.Append(Failures(type, values, displayname != 0, restrictdate != 0, true, ref first));
            return bufresult.Length;
        }

        public static int DbCSClientValidate(int hdoctype, StringBuilder bufresult, string tags)
        {
            return DbCSClientValidateEx(hdoctype, bufresult, tags, 0, 0);
        }

        /// <summary>Checks one value of field n: 1 when right; else 0 with a heading line and "NAME:message" in buf.</summary>
        public static int TestFieldValidEx(int rfs, int n, string fieldValue, int useDisplayNames, StringBuilder buf)
        {
            FieldDef field = Field(rfs, n);
            if (field == null)
            {
                buf.Length = 0;
                buf.Append("Field validation failed\r\nUnknown document type or field");
                return -1;
            }
            string problem = Check(field, fieldValue, false);
            if (problem == null)
                return 1;
            buf.Length = 0;
            buf.Append("Field validation failed\r\n").Append(useDisplayNames != 0 ? field.Display : field.Name).Append(':').Append(problem);
            return 0;
        }

        private static int Answer(string resultfile, string text)
        {
            try
            {
                File.WriteAllBytes(resultfile, Encoding.GetEncoding(28591).GetBytes(text));
                return 0;
            }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException || e is ArgumentException)
            {
                return -3;
            }
        }

        /// <summary>Server-side validation of a whole tag block: the failing fields and the VALID line, written to resultfile.</summary>
        public static int DbCSServerValidate(int connection, string resultfile, string tags, int useadddoc)
        {
            if (LoggedOn(connection) == null)
                return -1;
            Dictionary<string, string> values = new Dictionary<string, string>();
            TypeDef type = TypeByName(ParseTags(tags, values));
            if (type == null)
                return -2;
            string first = null;
            string lines = Failures(type, values, false, false, true, ref first);
            return Answer(resultfile, lines + (first == null ? "VALID:1" : "VALID:0:" + first));
        }
        #endregion

        #region lookup
        /// <summary>
        /// Command 5 (lookup): the documents of the type whose lookup fields equal the lookup values given are
        /// found; each empty lookup field gets their values (with no value given, those of every document of the
        /// type and of a linked type's field). Values given are checked as the server checks them.
        /// </summary>
        public static int DbCSLookup(int connection, string resultfile, string tags, int cmd)
        {
            if (LoggedOn(connection) == null || cmd != 5)
                return -1;
            Dictionary<string, string> values = new Dictionary<string, string>();
            TypeDef type = TypeByName(ParseTags(tags, values));
            if (type == null)
                return -2;
            string first = null;
            Failures(type, values, false, false, false, ref first);
            List<TypeDef> types = Types();
            StringBuilder answer = new StringBuilder();
            int found = Store.Use(false, doc =>
            {
                List<XmlElement> matches = new List<XmlElement>();
                bool keyed = false;
                foreach (XmlElement document in Store.Part(doc, "DOCUMENTS").SelectNodes("DOCUMENT"))
                {
                    if (!string.Equals(document.GetAttribute("type"), type.Name, StringComparison.OrdinalIgnoreCase))
                        continue;
                    bool match = true;
                    foreach (FieldDef field in type.Fields)
                        if ((field.Flags & Store.FF_LOOKUP) != 0 && Value(values, field).Trim() != "")
                        {
                            keyed = true;
                            match &= string.Equals(Tag(document, field.Name), DbLoginIf.DeUTF8(Value(values, field)).Trim(), StringComparison.OrdinalIgnoreCase);
                        }
                    if (match)
                        matches.Add(document);
                }
                foreach (FieldDef field in type.Fields)
                {
                    if ((field.Flags & Store.FF_LOOKUP) == 0 || Value(values, field).Trim() != "")
                        continue;
                    List<string> choices = new List<string>();
                    foreach (XmlElement document in matches)
                        choices.Add(Tag(document, field.Name));
                    LinkDef link = type.Links.Find(l => l.SrcField == type.Fields.IndexOf(field));
                    if (!keyed && link != null)
                        foreach (XmlElement document in Store.Part(doc, "DOCUMENTS").SelectNodes("DOCUMENT[@type='" + link.DestTable + "']"))
                            choices.Add(Tag(document, link.DestFieldName));
                    choices.RemoveAll(c => c == "");
                    List<string> seen = new List<string>();
                    foreach (string choice in choices)
                        if (!seen.Exists(s => string.Equals(s, choice, StringComparison.OrdinalIgnoreCase)))
                        {
                            seen.Add(choice);
                            answer.Append(field.Name).Append(':').Append(field.Type == 15 ? DbLoginIf.ToUTF8(choice) : choice).Append('\n');
                        }
                }
                return matches.Count;
            });
            answer.Append("\n\f\n").Append(first != null ? "VALID:0:" + first : "VALID:1");
            return Answer(resultfile, answer.ToString());
        }

        private static string Tag(XmlElement document, string name)
        {
            foreach (XmlElement tag in document.SelectNodes("TAG"))
                if (string.Equals(tag.GetAttribute("name"), name, StringComparison.OrdinalIgnoreCase))
                    return tag.InnerText;
            return "";
        }
        #endregion

        #region deposit
        private static int Add(int connection, string tagFileName, List<string> files, int BLOBType, string source, bool compound, ref int BLOBHandleResult)
        {
            Connection c = LoggedOn(connection);
            if (c == null)
                return 1;
            string block;
            try
            {
                block = File.ReadAllText(tagFileName);
            }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException || e is ArgumentException)
            {
                return 3;
            }
            Dictionary<string, string> values = new Dictionary<string, string>();
            TypeDef type = TypeByName(ParseTags(block, values));
            if (type == null)
                return 2;
            if (type.Field("ARCH_USER") != null && Value(values, type.Field("ARCH_USER")).Trim() == "")
                values["ARCH_USER"] = c.User;
            if (type.Field("ARCH_DATE") != null && Value(values, type.Field("ARCH_DATE")).Trim() == "")
                values["ARCH_DATE"] = DateTime.Today.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture);
            string first = null;
            Failures(type, values, false, false, true, ref first);
            if (first != null)
            {
                DbCSFELogMessage(connection, source, "Deposit refused, " + first);
                return 4;
            }
            if (files.Count == 0 || !files.TrueForAll(File.Exists))
                return 5;
            try
            {
                int id = Store.Use(true, doc =>
                {
                    int next = Store.Next(doc, "NEXTDOC");
                    string folder = Path.Combine(Path.Combine(Store.Folder, "blobs"), next.ToString());
                    Directory.CreateDirectory(folder);
                    XmlElement document = doc.CreateElement("DOCUMENT");
                    document.SetAttribute("id", next.ToString());
                    document.SetAttribute("type", type.Name);
                    document.SetAttribute("blobtype", BLOBType.ToString());
                    document.SetAttribute("compound", compound ? "1" : "0");
                    document.SetAttribute("source", source ?? "");
                    document.SetAttribute("user", c.User);
                    document.SetAttribute("date", DateTime.Now.ToString("s"));
                    foreach (FieldDef field in type.Fields)
                        if (Value(values, field) != "")
                        {
                            XmlElement tag = (XmlElement)document.AppendChild(doc.CreateElement("TAG"));
                            tag.SetAttribute("name", field.Name);
                            tag.InnerText = field.Type == 15 ? DbLoginIf.DeUTF8(Value(values, field)) : Value(values, field);
                        }
                    for (int i = 0; i < files.Count; i++)
                    {
                        string page = (i + 1) + Path.GetExtension(files[i]).ToLowerInvariant();
                        File.Copy(files[i], Path.Combine(folder, page), true);
                        ((XmlElement)document.AppendChild(doc.CreateElement("PAGE"))).SetAttribute("file", page);
                    }
                    Store.Part(doc, "DOCUMENTS").AppendChild(document);
                    return next;
                });
                BLOBHandleResult = id;
                return 0;
            }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException)
            {
                return 6;
            }
        }

        public static int UniversalAddSingleDocument(int connection, string tagFileName, string BLOBFileName, string FTSFileName, int BLOBType, string source, ref int BLOBHandleResult)
        {
            return Add(connection, tagFileName, new List<string> { BLOBFileName }, BLOBType, source, false, ref BLOBHandleResult);
        }

        /// <summary>BLOBFileName lists the document list file and then its images, one a line; each becomes a page.</summary>
        public static int UniversalAddCompoundDocument(int connection, string tagFileName, string BLOBFileName, string FTSFileName, int BLOBType, string source, ref int BLOBHandleResult)
        {
            List<string> files = new List<string>((BLOBFileName ?? "").Replace("\r", "").Split(new[] { '\n' }, StringSplitOptions.RemoveEmptyEntries));
            return Add(connection, tagFileName, files, BLOBType, source, true, ref BLOBHandleResult);
        }

        /// <summary>Adds a line to the server's failed-entry log.</summary>
        public static int DbCSFELogMessage(int connection, string source, string msg)
        {
            Connection c = Conn(connection);
            if (c == null)
                return -1;
            return Store.Use(true, doc =>
            {
                XmlElement entry = (XmlElement)Store.Part(doc, "LOG").AppendChild(doc.CreateElement("ENTRY"));
                entry.SetAttribute("date", DateTime.Now.ToString("s"));
                entry.SetAttribute("user", c.User ?? "");
                entry.SetAttribute("source", source ?? "");
                entry.InnerText = msg ?? "";
                return 0;
            });
        }
        #endregion

        #region BLOBs
        /// <summary>The stored files of a document (full paths, in page order), its BLOB type and whether it is compound.</summary>
        private static List<string> Pages(int connection, int blob, out int type)
        {
            type = -1;
            if (LoggedOn(connection) == null)
                return null;
            int stored = -1;
            List<string> pages = Store.Use(false, doc =>
            {
                XmlElement document = (XmlElement)Store.Part(doc, "DOCUMENTS").SelectSingleNode("DOCUMENT[@id='" + blob + "']");
                if (document == null)
                    return null;
                stored = int.Parse(document.GetAttribute("blobtype")) | (document.GetAttribute("compound") == "1" ? unchecked((int)BT_CONTAINER) : 0);
                List<string> files = new List<string>();
                foreach (XmlElement page in document.SelectNodes("PAGE"))
                    files.Add(Path.Combine(Path.Combine(Path.Combine(Store.Folder, "blobs"), blob.ToString()), page.GetAttribute("file")));
                return files;
            });
            type = stored;
            return pages;
        }

        /// <summary>The image pages of a document: for a compound one, the files after its document list.</summary>
        private static List<string> Images(int connection, int blob)
        {
            int type;
            List<string> pages = Pages(connection, blob, out type);
            if (pages != null && (type & unchecked((int)BT_CONTAINER)) != 0 && pages.Count > 1)
                pages.RemoveAt(0);
            return pages;
        }

        private static int Copy(string from, string to)
        {
            try
            {
                File.Copy(from, to, true);
                return (int)Math.Min(new FileInfo(to).Length, int.MaxValue);
            }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException || e is ArgumentException)
            {
                return -1;
            }
        }

        public static int DbCSGetBLOBType(int connection, int blob)
        {
            int type;
            Pages(connection, blob, out type);
            return type;
        }

        /// <summary>Copies the document's first file to localName: its size, or -1.</summary>
        public static int DbCSGetBLOB(int connection, int blob, string localName)
        {
            int type;
            List<string> pages = Pages(connection, blob, out type);
            return pages == null || pages.Count == 0 ? -1 : Copy(pages[0], localName);
        }

        /// <summary>Entry pgNo (from 1) of a compound document, the first being its document list: its size, or -1.</summary>
        public static int DbCSGetContainerEntry(int connection, int blob, string localName, int pgNo)
        {
            int type;
            List<string> pages = Pages(connection, blob, out type);
            return pages == null || pgNo < 1 || pgNo > pages.Count ? -1 : Copy(pages[pgNo - 1], localName);
        }

        private static bool Convertible(string page, int type)
        {
            string ext = Path.GetExtension(page).ToUpperInvariant();
            if (type == 8)
                return ext == ".PDF";
            return (type == 2 || type == 6 || type == 7 || type == 11) && Array.IndexOf(new[] { ".TIF", ".TIFF", ".JPG", ".JPEG", ".PNG", ".BMP", ".GIF" }, ext) >= 0;
        }

        /// <summary>The number of pages the document gives as BLOB type "type" (2, 6, 7 TIFF, 11 JPEG, 8 PDF), or -1 when it cannot.</summary>
        public static int DbCSConvertBLOB(int connection, int blob, int type, int rotation)
        {
            List<string> images = Images(connection, blob);
            if (images == null || !images.TrueForAll(p => Convertible(p, type)))
                return -1;
            return images.Count;
        }

        /// <summary>Page pgno (from 1) as BLOB type pgyype, turned by the rotation the image asks for: its size, or -1.</summary>
        public static int DbCSGetConvertedBLOBPage(int connection, int blob, string localname, int pgno, int pgyype)
        {
            List<string> images = Images(connection, blob);
            if (images == null || pgno < 1 || pgno > images.Count || !Convertible(images[pgno - 1], pgyype))
                return -1;
            if (pgyype == 8)
                return Copy(images[pgno - 1], localname);
            try
            {
                using (Image image = Image.FromFile(images[pgno - 1]))
                    image.Save(localname, pgyype == 11 ? ImageFormat.Jpeg : ImageFormat.Tiff);
                return (int)Math.Min(new FileInfo(localname).Length, int.MaxValue);
            }
            catch (Exception e) when (e is IOException || e is OutOfMemoryException || e is ExternalException || e is ArgumentException)
            {
                return -1;
            }
        }
        #endregion

        #region MIME types
        private static List<BlobTypeDef> mimes = new List<BlobTypeDef>();

        private static int BlobTypeFromName(string name)
        {
            List<BlobTypeDef> blobTypes;
            Store.LoadTypes(out blobTypes);
            string bare = (name ?? "").Trim().TrimStart('.').ToUpperInvariant();
            BlobTypeDef found = blobTypes.Find(b => b.Name.ToUpperInvariant() == bare || b.Ext.TrimStart('.').ToUpperInvariant() == bare);
            return found == null ? 0 : found.Id;
        }

        /// <summary>The BLOB type of a name or file extension ("TIFF", ".TIF"), or 0 when none is registered.</summary>
        public static int DbCSGetBLOBTypeFromName(int connection, string BLOBTypeName, StringBuilder err)
        {
            if (Conn(connection) == null)
            {
                if (err != null)
                    err.Append("Not connected to the DbArchive server");
                return 0;
            }
            return BlobTypeFromName(BLOBTypeName);
        }

        /// <summary>Fetches the server's MIME table into the client: the number of entries, or -1 with the reason in err.</summary>
        public static int DbCSGetBLOBMimeArray(int connection, StringBuilder err)
        {
            if (LoggedOn(connection) == null)
            {
                if (err != null)
                    err.Append("Not logged on to the DbArchive server");
                return -1;
            }
            Store.LoadTypes(out mimes);
            return mimes.Count;
        }

        /// <summary>Writes the client's MIME table to a file, one "id\text\tMIME type" line an entry: 0, or -1 with the reason.</summary>
        public static int EWriteMimeArrayFile(string filename, StringBuilder err)
        {
            try
            {
                File.WriteAllLines(filename, mimes.ConvertAll(m => m.Id + "\t" + m.Ext + "\t" + m.Mime + "\t" + m.Name).ToArray());
                return 0;
            }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException || e is ArgumentException)
            {
                if (err != null)
                    err.Append(e.Message);
                return -1;
            }
        }

        /// <summary>Reads the client's MIME table from a file written by EWriteMimeArrayFile: the number of entries, or -1.</summary>
        public static int EReadMimeArrayFile(string filename)
        {
            try
            {
                List<BlobTypeDef> read = new List<BlobTypeDef>();
                foreach (string line in File.ReadAllLines(filename))
                {
                    string[] parts = line.Split('\t');
                    int id;
                    if (parts.Length != 4 || !int.TryParse(parts[0], out id))
                        return -1;
                    read.Add(new BlobTypeDef { Id = id, Ext = parts[1], Mime = parts[2], Name = parts[3] });
                }
                mimes = read;
                return mimes.Count;
            }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException || e is ArgumentException)
            {
                return -1;
            }
        }

        public static int GetBLOBMimeArrayCount()
        {
            return mimes.Count;
        }

        /// <summary>The extension of a BLOB type into extn: the entry's index in the MIME table, or -1.</summary>
        public static int GetExtnFromBLOBType(int type, StringBuilder extn)
        {
            int index = mimes.FindIndex(m => m.Id == (type & 0x7FFFFFFF));
            if (index >= 0 && extn != null)
            {
                extn.Length = 0;
                extn.Append(mimes[index].Ext);
            }
            return index;
        }

        /// <summary>The MIME type of entry index into name: its length, or -1.</summary>
        public static int GetBMSName(int index, StringBuilder name)
        {
            if (index < 0 || index >= mimes.Count || name == null)
                return -1;
            name.Length = 0;
            name.Append(mimes[index].Mime);
            return name.Length;
        }
        #endregion
    }
}
