using System;
using System.Reflection;
using System.Windows.Forms;
using DbWebQViewer;

namespace DbWebQViewerHost
{
    /// <summary>
    /// Example host of the viewer control, in place of the DbWebQ web page that embeds it: each
    /// argument "name=value" sets the control's string property of that name (DbWebQHostURL,
    /// DbWebQURL, SIDValue, DocIdValue, BLOBValue, BLOBTypeValue, MaxNumSides, TagsFileName,
    /// PermsFileName, LinksFileName, DbQCmdValue, TagNames, TagValues, ...), then the control is
    /// shown and loads the document.
    /// </summary>
    public static class Program
    {
        public static Form CreateHost(string[] args)
        {
            uctlViewer viewer = new uctlViewer();
            viewer.Dock = DockStyle.Fill;
            foreach (string arg in args)
            {
                int at = arg.IndexOf('=');
                PropertyInfo property = at > 0 ? typeof(uctlViewer).GetProperty(arg.Substring(0, at), BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase) : null;
                if (property == null || property.PropertyType != typeof(string))
                    throw new ArgumentException("Not a viewer property: " + arg);
                property.SetValue(viewer, arg.Substring(at + 1), null);
            }
            Form host = new Form();
            host.Text = "DbWebQ Viewer";
            host.ClientSize = new System.Drawing.Size(1000, 700);
            host.Controls.Add(viewer);
            return host;
        }

        [STAThread]
        public static int Main(string[] args)
        {
            Application.EnableVisualStyles();
            Form host;
            try
            {
                host = CreateHost(args);
            }
            catch (ArgumentException e)
            {
                Console.Error.WriteLine(e.Message);
                Console.Error.WriteLine("Usage: DbWebQViewerHost name=value ... (the viewer's properties)");
                return 2;
            }
            Application.Run(host);
            return 0;
        }
    }
}
