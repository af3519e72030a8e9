// Stand-in for the DbArchive server's database: archive.xml (logon tokens, documents with their tag values,
// failed-entry log) and blobs/<document>/<page> files in the folder that the DBARCHIVE_STORE environment
// variable names, else <local application data>/DbArchive. Every call takes a lock on archive.lock, so all
// programs on the machine see the same archive. Document types and BLOB types come from DbArchiveTypes.xml:
// the store's own copy when there is one, else the file shipped beside this assembly.
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
using System.Xml;

namespace DbCSArchive
{
    internal class FieldDef
    {
        public string Name, Display, Comment, Min, Max;
        public int Type, MaxLen, Flags;
    }

    internal class LinkDef
    {
        public string Description, DestTable, DestFieldName;
        public int SrcField;
    }

    internal class TypeDef
    {
        public string Name, Display;
        public int Flags;
        public List<FieldDef> Fields = new List<FieldDef>();
        public List<LinkDef> Links = new List<LinkDef>();

        public FieldDef Field(string name)
        {
            return Fields.Find(f => string.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase));
        }
    }

    internal class BlobTypeDef
    {
        public int Id;
        public string Name, Ext, Mime;
    }

    internal static class Store
    {
        public const int FF_SYSTEM = 1, FF_HIDDEN = 2, FF_REQUIRED = 4, FF_USE_MINMAX = 8, FF_LOOKUP = 0x10;
        public const int DF_HIDDEN = 2, DF_VERIFY_WITH_DEF = 4;

        private static readonly string[] typeNames = { "unknown", "integer", "int32", "int16", "int8", "byte", "word", "dword",
            "float", "string", "date", "time", "blob", "currency", "ascii", "utf8" };
        private static readonly object sync = new object();

        public static string Folder
        {
            get
            {
                string folder = Environment.GetEnvironmentVariable("DBARCHIVE_STORE");
                if (string.IsNullOrEmpty(folder))
                    folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "DbArchive");
                return folder;
            }
        }

        /// <summary>The folder this assembly was loaded from (not a shadow copy's).</summary>
        public static string Home
        {
            get { return Path.GetDirectoryName(new Uri(typeof(Store).Assembly.CodeBase).LocalPath); }
        }

        public static string ShippedDefinitions
        {
            get { return Path.Combine(Home, "DbArchiveTypes.xml"); }
        }

        public static string Definitions
        {
            get
            {
                string own = Path.Combine(Folder, "DbArchiveTypes.xml");
                return File.Exists(own) ? own : ShippedDefinitions;
            }
        }

        /// <summary>Loads the archive under the machine-wide lock, runs work on it and saves it when write is set.</summary>
        public static T Use<T>(bool write, Func<XmlDocument, T> work)
        {
            lock (sync)
            {
                Directory.CreateDirectory(Folder);
                string path = Path.Combine(Folder, "archive.xml");
                using (FileStream lockFile = new FileStream(Path.Combine(Folder, "archive.lock"), FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite))
                {
                    for (int i = 0; ; i++)
                    {
                        try { lockFile.Lock(0, 1); break; }
                        catch (IOException) { if (i > 1000) throw; Thread.Sleep(10); }
                    }
                    try
                    {
                        XmlDocument doc = new XmlDocument();
                        doc.XmlResolver = null;
                        bool fresh = !File.Exists(path);
                        if (fresh)
                            doc.LoadXml("<DBARCHIVESTORE><SETTINGS><NEXTDOC>1</NEXTDOC></SETTINGS><SESSIONS /><DOCUMENTS /><LOG /></DBARCHIVESTORE>");
                        else
                            doc.Load(path);
                        T result = work(doc);
                        if (write || fresh)
                        {
                            string temp = path + ".tmp";
                            doc.Save(temp);
                            if (File.Exists(path))
                                File.Delete(path);
                            File.Move(temp, path);
                        }
                        return result;
                    }
                    finally
                    {
                        lockFile.Unlock(0, 1);
                    }
                }
            }
        }

        public static XmlElement Part(XmlDocument doc, string name)
        {
            return (XmlElement)doc.DocumentElement.SelectSingleNode(name);
        }

        public static int Next(XmlDocument doc, string counter)
        {
            XmlNode node = Part(doc, "SETTINGS").SelectSingleNode(counter);
            int value = int.Parse(node.InnerText);
            node.InnerText = (value + 1).ToString();
            return value;
        }

        /// <summary>The document types and BLOB types of the definition file; a broken file gives none.</summary>
        public static List<TypeDef> LoadTypes(out List<BlobTypeDef> blobTypes)
        {
            List<TypeDef> types = new List<TypeDef>();
            blobTypes = new List<BlobTypeDef>();
            XmlDocument def = new XmlDocument();
            def.XmlResolver = null;
            try
            {
                def.Load(Definitions);
            }
            catch (Exception e) when (e is IOException || e is XmlException || e is UnauthorizedAccessException)
            {
                return types;
            }
            foreach (XmlElement b in def.SelectNodes("/DBARCHIVE/BLOBTYPES/BLOBTYPE"))
                blobTypes.Add(new BlobTypeDef { Id = Int(b, "id"), Name = b.GetAttribute("name"), Ext = b.GetAttribute("ext"), Mime = b.GetAttribute("mime") });
            foreach (XmlElement t in def.SelectNodes("/DBARCHIVE/DOCUMENTTYPE"))
            {
                TypeDef type = new TypeDef { Name = t.GetAttribute("name"), Display = t.GetAttribute("display") };
                type.Flags = (Int(t, "verify") != 0 ? DF_VERIFY_WITH_DEF : 0) | (Int(t, "hidden") != 0 ? DF_HIDDEN : 0);
                foreach (XmlElement f in t.SelectNodes("FIELD"))
                {
                    FieldDef field = new FieldDef { Name = f.GetAttribute("name"), Display = f.GetAttribute("display"), Comment = f.GetAttribute("comment"),
                        Type = Math.Max(0, Array.IndexOf(typeNames, f.GetAttribute("type").ToLowerInvariant())), MaxLen = Int(f, "max"),
                        Min = f.GetAttribute("min"), Max = f.GetAttribute("max") };
                    field.Flags = (Int(f, "required") != 0 ? FF_REQUIRED : 0) | (Int(f, "hidden") != 0 ? FF_HIDDEN : 0)
                        | (Int(f, "lookup") != 0 ? FF_LOOKUP : 0) | (f.HasAttribute("min") ? FF_USE_MINMAX : 0)
                        | (field.Name.StartsWith("ARCH_") || field.Name == "BLOB" ? FF_SYSTEM : 0);
                    if (field.Type != 9 && field.Type != 14 && field.Type != 15)
                        field.MaxLen = field.Type == 10 || field.Type == 11 ? 10 : 20;
                    if (field.Display == "")
                        field.Display = field.Name;
                    type.Fields.Add(field);
                }
                foreach (XmlElement l in t.SelectNodes("LINK"))
                    type.Links.Add(new LinkDef { Description = l.GetAttribute("description"), DestTable = l.GetAttribute("to"),
                        DestFieldName = l.GetAttribute("tofield"), SrcField = type.Fields.FindIndex(f => f.Name == l.GetAttribute("field")) });
                types.Add(type);
            }
            return types;
        }

        private static int Int(XmlElement e, string name)
        {
            int value;
            return int.TryParse(e.GetAttribute(name), out value) ? value : 0;
        }
    }
}
