// Stand-in for the fax server's queue entries and its scheduler. A fax is queue/<id>/fax.txt (the
// 25 fields the queue report gives, one name=value a line), log.txt and docs/. With no modem, the
// scheduler takes one step for each fax whenever a client reads the queue: queued (C) when due ->
// converting (p) -> sending (P) -> sent (-); a missing document, cover or overlay fails the conversion (f);
// a modem that dbmodem.ini does not define fails the fax (+); a number the modem cannot dial (letters, or
// fewer than 3 digits) is retried (1, 2) and then failed (+).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Text;

namespace DbCSFax
{
    internal class QueuedFax
    {
        public static readonly string[] Fields = { "status", "id", "phone", "company", "to", "from", "contact", "subject", "date", "time",
            "priority", "group", "resolution", "merge", "mergefile", "cover", "coverfile", "mail", "user", "hardcopy", "printer",
            "pages", "faxtime", "unprotected", "controlid" };
        static readonly string[] textFields = { "company", "to", "from", "subject", "user" };

        public readonly int Id;
        public readonly Dictionary<string, string> Values = new Dictionary<string, string>();
        public readonly List<string> Attachments = new List<string>();
        public string Message = "", Overlay = "", Modem = "";

        public QueuedFax(int id)
        {
            Id = id;
            foreach (string field in Fields) Values[field] = "";
            Values["id"] = id.ToString();
        }

        public string this[string field] { get { return Values[field]; } set { Values[field] = value ?? ""; } }
        public string Folder { get { return Spool.Path("queue", Id.ToString("00000")); } }
        public string Docs { get { return Path.Combine(Folder, "docs"); } }

        public static QueuedFax Load(int id)
        {
            string file = Spool.Path("queue", id.ToString("00000"), "fax.txt");
            if (id <= 0 || !File.Exists(file)) return null;
            QueuedFax fax = new QueuedFax(id);
            foreach (string line in File.ReadAllLines(file))
            {
                int eq = line.IndexOf('=');
                if (eq < 0) continue;
                string name = line.Substring(0, eq), value = line.Substring(eq + 1);
                if (name == "attach") fax.Attachments.Add(value);
                else if (name == "message") fax.Message = value.Replace("^m^", Environment.NewLine);
                else if (name == "overlay") fax.Overlay = value;
                else if (name == "modem") fax.Modem = value;
                else fax.Values[name] = value;
            }
            return fax;
        }

        public static List<QueuedFax> All()
        {
            List<QueuedFax> list = new List<QueuedFax>();
            foreach (string dir in Directory.GetDirectories(Spool.Path("queue")))
            {
                int id;
                QueuedFax fax = int.TryParse(Path.GetFileName(dir), out id) ? Load(id) : null;
                if (fax != null) list.Add(fax);
            }
            list.Sort((a, b) => a.Id.CompareTo(b.Id));
            return list;
        }

        public static QueuedFax New()
        {
            int id = 0;
            foreach (QueuedFax fax in All()) id = Math.Max(id, fax.Id);
            QueuedFax created = new QueuedFax(id + 1);
            Directory.CreateDirectory(created.Docs);
            return created;
        }

        public void Save()
        {
            StringBuilder text = new StringBuilder();
            foreach (string field in Fields) text.Append(field).Append('=').Append(Values[field].Replace("\r", "").Replace("\n", " ")).AppendLine();
            foreach (string attachment in Attachments) text.Append("attach=").Append(attachment).AppendLine();
            text.Append("overlay=").Append(Overlay).AppendLine().Append("modem=").Append(Modem).AppendLine();
            text.Append("message=").Append(Message.Replace("\r\n", "^m^").Replace("\n", "^m^")).AppendLine();
            File.WriteAllText(Path.Combine(Folder, "fax.txt"), text.ToString());
        }

        public void Log(string text)
        {
            File.AppendAllText(Path.Combine(Folder, "log.txt"), DateTime.Now.ToString("dd/MM/yy HH:mm:ss") + "  " + text + Environment.NewLine);
            Spool.Log("Fax " + Id.ToString("00000") + ": " + text);
        }

        public void SetStatus(string status, string text)
        {
            this["status"] = status;
            Save();
            Log(text);
        }

        /// <summary>One line of the queue report; with escape, the free-text fields carry \\ and \Q for \ and ".</summary>
        public string QueueLine(bool escape)
        {
            StringBuilder line = new StringBuilder(this["status"] + "," + Id + ",");
            for (int i = 2; i < Fields.Length; i++)
            {
                string value = Values[Fields[i]];
                value = escape && Array.IndexOf(textFields, Fields[i]) >= 0 ? value.Replace("\\", "\\\\").Replace("\"", "\\Q") : value.Replace("\"", "'");
                line.Append('"').Append(value).Append('"').Append(i < Fields.Length - 1 ? "," : "");
            }
            return line.ToString();
        }

        public string[] Documents()
        {
            string[] files = Directory.Exists(Docs) ? Directory.GetFiles(Docs) : new string[0];
            Array.Sort(files, StringComparer.Ordinal);
            return files;
        }

        bool Due()
        {
            DateTime when;
            return !DateTime.TryParseExact(this["date"] + " " + this["time"], "dd/MM/yy HH:mm", CultureInfo.InvariantCulture, DateTimeStyles.None, out when) || when <= DateTime.Now;
        }

        static bool Dialable(string phone)
        {
            int digits = 0;
            foreach (char c in phone ?? "")
                if (char.IsDigit(c)) digits++;
                else if (" +-().".IndexOf(c) < 0) return false;
            return digits >= 3;
        }

        static int PageCount(string file)
        {
            try { using (Image image = Image.FromFile(file)) return image.GetFrameCount(FrameDimension.Page); }
            catch (Exception) { return 1; }
        }

        /// <summary>One scheduler step for this fax.</summary>
        public void Step()
        {
            string status = this["status"];
            int tries = 0;
            if (status == "C" && Due())
                SetStatus("p", "Converting " + (Attachments.Count + Documents().Length) + " document(s)");
            else if (status == "p")
            {
                if (this["cover"] == "1")
                {
                    string layout = Spool.Entry("covers", this["coverfile"]);
                    if (!File.Exists(layout)) { SetStatus("f", "Cover " + this["coverfile"] + " not found"); return; }
                    File.WriteAllText(Path.Combine(Docs, "0cover.txt"), File.ReadAllText(layout) + Environment.NewLine + "To: " + this["to"] + "  " + this["company"]
                        + Environment.NewLine + "Fax: " + this["phone"] + Environment.NewLine + "From: " + this["from"] + Environment.NewLine
                        + "Subject: " + this["subject"] + Environment.NewLine + Environment.NewLine + Message);
                }
                for (int i = 0; i < Attachments.Count; i++)
                {
                    string source = Spool.Local(Attachments[i]);
                    if (!File.Exists(source)) { SetStatus("f", "Document " + Attachments[i] + " not found"); return; }
                    File.Copy(source, Path.Combine(Docs, (i + 2) + "_" + Path.GetFileName(source)), true);
                }
                if (Overlay.Length > 0 && !File.Exists(Spool.Entry("overlays", Overlay))) { SetStatus("f", "Overlay " + Overlay + " not found"); return; }
                Attachments.Clear();
                int pages = 0;
                foreach (string doc in Documents()) pages += PageCount(doc);
                this["pages"] = pages.ToString();
                if (Overlay.Length > 0) Log("Overlay " + Overlay + " laid over " + pages + " page(s)");
                SetStatus("P", "Dialling " + this["phone"] + (Modem.Length > 0 ? " on modem " + Modem : ""));
            }
            else if (status == "P" || (int.TryParse(status, out tries) && tries >= 0))
            {
                // "default (G)" (or none) lets the server take any modem.
                if (Modem.Length > 0 && !Modem.StartsWith("default") && !DbCSFaxDll.Modems().Contains(Modem))
                    SetStatus("+", "Modem " + Modem + " not defined");
                else if (Dialable(this["phone"]))
                {
                    long bytes = 0;
                    foreach (string doc in Documents()) bytes += new FileInfo(doc).Length;
                    this["faxtime"] = Math.Max(1, bytes * 8 / 14400).ToString();
                    SetStatus("-", "Sent OK, " + this["pages"] + " page(s) in " + this["faxtime"] + " seconds");
                }
                else if (++tries < 3)
                    SetStatus(tries.ToString(), "No answer from " + this["phone"] + ", retry " + tries);
                else
                    SetStatus("+", "Failed after " + tries + " attempts");
            }
        }
    }
}
