// Stands in for Microsoft.VisualBasic.Compatibility.VB6.DriveListBox and DirListBox (the VB6
// drive and folder lists of the .NET Framework's compatibility library, absent from Mono).
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace Microsoft.VisualBasic.Compatibility.VB6
{
    /// <summary>A drop-down list of the machine's drives; Drive is the selected drive's root.</summary>
    public class DriveListBox : ComboBox
    {
        public DriveListBox()
        {
            DropDownStyle = ComboBoxStyle.DropDownList;
            Items.AddRange(Environment.GetLogicalDrives());
        }

        /// <summary>Setting a path selects the drive that holds it (the longest matching root).</summary>
        public string Drive
        {
            get { return SelectedItem as string ?? (Items.Count > 0 ? (string)Items[0] : ""); }
            set
            {
                string full = Path.GetFullPath(DirListBox.Native(value));
                string root = Items.Cast<string>().Where(d => full.StartsWith(d, StringComparison.OrdinalIgnoreCase))
                                   .OrderByDescending(d => d.Length).FirstOrDefault();
                if (root == null)
                    throw new IOException("Device unavailable: " + value);
                SelectedItem = root;
            }
        }
    }

    /// <summary>The folders above and below Path, indented; double-click opens one. Change is raised when Path changes.</summary>
    public class DirListBox : ListBox
    {
        private string _path = Directory.GetCurrentDirectory();

        public event EventHandler Change;

        public DirListBox()
        {
            Fill();
        }

        internal static string Native(string path)
        {
            return System.IO.Path.DirectorySeparatorChar == '\\' ? path : path.Replace('\\', '/');
        }

        /// <summary>A missing folder throws; "\" is the root of the current drive.</summary>
        public string Path
        {
            get { return _path; }
            set
            {
                string p = Native(value);
                if (p == "/" || p == "\\") p = System.IO.Path.GetPathRoot(_path);
                p = System.IO.Path.GetFullPath(p);
                if (!Directory.Exists(p))
                    throw new DirectoryNotFoundException(value);
                if (p.Length > 1 && p != System.IO.Path.GetPathRoot(p))
                    p = p.TrimEnd(System.IO.Path.DirectorySeparatorChar);
                if (p == _path) return;
                _path = p;
                Fill();
                Change?.Invoke(this, EventArgs.Empty);
            }
        }

        private void Fill()
        {
            BeginUpdate();
            Items.Clear();
            var chain = new System.Collections.Generic.List<string>();
            for (var d = new DirectoryInfo(_path); d != null; d = d.Parent) chain.Insert(0, d.FullName);
            for (int i = 0; i < chain.Count; i++) Items.Add(new Entry(chain[i], i));
            SelectedIndex = Items.Count - 1;
            try
            {
                foreach (var sub in Directory.GetDirectories(_path).OrderBy(s => s))
                    Items.Add(new Entry(sub, chain.Count));
            }
            catch (UnauthorizedAccessException) { }
            EndUpdate();
        }

        protected override void OnDoubleClick(EventArgs e)
        {
            base.OnDoubleClick(e);
            if (SelectedItem is Entry entry) Path = entry.FullName;
        }

        private class Entry
        {
            public readonly string FullName;
            private readonly int _depth;
            public Entry(string fullName, int depth) { FullName = fullName; _depth = depth; }
            public override string ToString()
            {
                string name = System.IO.Path.GetFileName(FullName.TrimEnd(System.IO.Path.DirectorySeparatorChar));
                return new string(' ', _depth * 2) + (name.Length == 0 ? FullName : name);
            }
        }
    }
}
