// Stand-in for the DbLogin sign-in server's database: one XML file (dblogin.xml) in the folder that the
// DBLOGIN_STORE environment variable names, else <local application data>/DbLogin. Every call takes a
// lock on dblogin.lock, so all programs on the machine see the same users, environments and sessions.
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using System.Xml;

namespace SyriRia
{
    internal static class Store
    {
        public const string AdminName = "admin";
        public const string AdminPassword = "admin";

        private static readonly object sync = new object();

        /// <summary>Set by a read-only call that changed the document (a session's LASTUSED) so that it is saved.</summary>
        [ThreadStatic] public static bool Dirty;

        public static string Folder
        {
            get
            {
                string folder = Environment.GetEnvironmentVariable("DBLOGIN_STORE");
                if (string.IsNullOrEmpty(folder))
                    folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "DbLogin");
                return folder;
            }
        }

        /// <summary>Loads the store under the machine-wide lock, runs work on it and saves it when write is set.</summary>
        public static T Use<T>(bool write, Func<XmlDocument, T> work)
        {
            lock (sync)
            {
                Directory.CreateDirectory(Folder);
                string path = Path.Combine(Folder, "dblogin.xml");
                using (FileStream lockFile = new FileStream(Path.Combine(Folder, "dblogin.lock"), FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite))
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
                        doc.PreserveWhitespace = true;
                        bool fresh = !File.Exists(path);
                        if (fresh)
                            Seed(doc);
                        else
                            doc.Load(path);
                        Dirty = false;
                        T result = work(doc);
                        if (write || fresh || Dirty)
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

        /// <summary>First use: one administrator, the Live environment with the DbLogin application.</summary>
        private static void Seed(XmlDocument doc)
        {
            string today = DateTime.Today.ToString("yyyy-MM-dd");
            doc.LoadXml(
                "<DBLOGINSTORE>" +
                "<SETTINGS><PWRULES>a0g1m4r1</PWRULES><LOCKAFTER>0</LOCKAFTER><NEXTUID>2</NEXTUID><NEXTSESSION>4096</NEXTSESSION></SETTINGS>" +
                "<ENVIRONMENTS><Live><DESCRIPTION>Live environment</DESCRIPTION><APPLICATIONS><DbLogin /></APPLICATIONS></Live></ENVIRONMENTS>" +
                "<ENVAPPS><ENVAPP env=\"Live\" app=\"DbLogin\"><DbLogin><SchemaVersion>1.0</SchemaVersion><CONFIGURATION><Authentication>" +
                "<AllowADUPLogin>0</AllowADUPLogin><AllowADUserLogin>0</AllowADUserLogin><AllowGuestLogin>0</AllowGuestLogin>" +
                "<AllowInternalLogin>1</AllowInternalLogin><InsecureADAuthentication>0</InsecureADAuthentication><AllowADTokenLogin>1</AllowADTokenLogin>" +
                "</Authentication></CONFIGURATION></DbLogin></ENVAPP></ENVAPPS>" +
                "<SCHEMAS /><GROUPS><VERSION>2</VERSION></GROUPS>" +
                "<ACCOUNTS><ACCOUNT defaultenv=\"Live\" failures=\"0\"><USER><UID>1</UID><USERNAME>" + AdminName + "</USERNAME>" +
                "<PASSWORD>" + DbLoginIf.GeneratePasswordHash(AdminPassword).ToString("X8") + "</PASSWORD>" +
                "<FORENAME>DbLogin</FORENAME><SURNAME>Administrator</SURNAME><EMAIL /><LEVEL>32768</LEVEL><ADUSER>0</ADUSER>" +
                "<USERDATA><Live><DbLogin><Passwords><NeverExpires>1</NeverExpires><MustChange>0</MustChange><CannotChange>0</CannotChange>" +
                "<Date>" + today + "</Date></Passwords></DbLogin></Live></USERDATA></USER></ACCOUNT></ACCOUNTS>" +
                "<SESSIONS />" +
                "</DBLOGINSTORE>");
        }

        public static XmlElement Part(XmlDocument doc, string name)
        {
            return (XmlElement)doc.DocumentElement.SelectSingleNode(name);
        }

        /// <summary>The child element of that name, ignoring case (environment and application names).</summary>
        public static XmlElement Child(XmlNode parent, string name)
        {
            if (parent == null || name == null)
                return null;
            foreach (XmlNode node in parent.ChildNodes)
                if (node is XmlElement && string.Equals(node.Name, name, StringComparison.OrdinalIgnoreCase))
                    return (XmlElement)node;
            return null;
        }

        /// <summary>The child element of that name, made when missing; null when the name is no XML name.</summary>
        public static XmlElement Make(XmlNode parent, string name)
        {
            if (parent == null)
                return null;
            XmlElement child = Child(parent, name);
            if (child == null)
            {
                try { name = XmlConvert.VerifyName(name); }
                catch (XmlException) { return null; }
                child = (parent.OwnerDocument ?? (XmlDocument)parent).CreateElement(name);
                parent.AppendChild(child);
            }
            return child;
        }

        /// <summary>A snapshot of the nodes selected, so that they can be removed while walking them.</summary>
        public static System.Collections.Generic.List<XmlElement> All(XmlNode parent, string xpath)
        {
            System.Collections.Generic.List<XmlElement> list = new System.Collections.Generic.List<XmlElement>();
            foreach (XmlNode node in parent.SelectNodes(xpath))
                list.Add((XmlElement)node);
            return list;
        }

        public static string Text(XmlNode parent, string name)
        {
            XmlElement child = Child(parent, name);
            return child == null ? "" : child.InnerText;
        }

        public static void SetText(XmlNode parent, string name, string value)
        {
            Make(parent, name).InnerText = value ?? "";
        }

        public static uint Next(XmlDocument doc, string counter)
        {
            XmlElement settings = Part(doc, "SETTINGS");
            uint value;
            uint.TryParse(Text(settings, counter), out value);
            if (value == 0)
                value = 1;
            SetText(settings, counter, (value + 1).ToString());
            return value;
        }

        /// <summary>Parses an XML fragment into a node of doc; null when it is no well-formed element.</summary>
        public static XmlElement Import(XmlDocument doc, string xml)
        {
            try
            {
                XmlDocument part = new XmlDocument();
                part.XmlResolver = null;
                part.PreserveWhitespace = true;
                part.LoadXml(xml);
                return (XmlElement)doc.ImportNode(part.DocumentElement, true);
            }
            catch (XmlException)
            {
                return null;
            }
            catch (ArgumentNullException)
            {
                return null;
            }
        }

        public static string NewSid()
        {
            byte[] bytes = new byte[16];
            using (RandomNumberGenerator rng = RandomNumberGenerator.Create())
                rng.GetBytes(bytes);
            StringBuilder sid = new StringBuilder();
            foreach (byte b in bytes)
                sid.Append(b.ToString("X2"));
            return sid.ToString();
        }
    }
}
