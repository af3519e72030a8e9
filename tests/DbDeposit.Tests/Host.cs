using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;

// The name the login library grants through the user's DbArchive application, as DbDeposit's own.
[assembly: AssemblyProduct("DbDeposit Client")]

namespace DbDeposit.Tests
{
    /// <summary>
    /// Test host: starts DbDeposit's Program.Main with the switches given and prints "exit=" with the exit
    /// code it leaves. Message boxes are printed ("box=") and answered Yes (or OK); a main window that opens is
    /// printed ("window=") and closed. With first switches "--drop=FILE --fill=NAME=value|...;NAME=value|...", the
    /// file is dropped on the window (the server asked for is localhost), and for each ';' part the values are typed
    /// into the grid and Archive is clicked, printing the status text ("status=") after each click. With first switch
    /// "--reload=FILE", the archive's document types are replaced by FILE, the window changes to the Test environment,
    /// the first type of the list is picked and the type it connects is printed ("doctype="); "--server=FILE" does
    /// the same through Settings, switching between localhost and 127.0.0.1. A first switch "--click=ROW:INDEX" before
    /// "--drop=" clicks that grid row and picks that type after the drop. With first switch "--text=TEXT", TEXT is
    /// dropped as plain text. With first switch "--keep=FILE", FILE is dropped, the window is closed and the exit
    /// answered No, and "session=" prints whether the sign-in session is still open.
    /// </summary>
    public static class Host
    {
        [STAThread]
        public static int Main(string[] args)
        {
            if (args.Length > 0 && args[0].StartsWith("--click="))
            {
                click = Array.ConvertAll(args[0].Substring(8).Split(':'), int.Parse);
                args = new List<string>(args).GetRange(1, args.Length - 1).ToArray();
            }
            if (args.Length > 1 && args[0].StartsWith("--drop="))
            {
                drop = args[0].Substring(7);
                fills = args[1].Substring(7).Split(';');
                args = new List<string>(args).GetRange(2, args.Length - 2).ToArray();
            }
            else if (args.Length > 0 && (args[0].StartsWith("--reload=") || args[0].StartsWith("--server=")))
            {
                settings = args[0].StartsWith("--server=");
                reload = args[0].Substring(9);
                args = new List<string>(args).GetRange(1, args.Length - 1).ToArray();
            }
            else if (args.Length > 0 && (args[0].StartsWith("--text=") || args[0].StartsWith("--keep=")))
            {
                if (args[0].StartsWith("--text="))
                    text = args[0].Substring(7);
                else
                    keep = args[0].Substring(7);
                args = new List<string>(args).GetRange(1, args.Length - 1).ToArray();
            }
            Application.Idle += Drive;
            typeof(Form1).Assembly.GetType("DbDeposit.Program").GetMethod("Main", BindingFlags.Static | BindingFlags.NonPublic).Invoke(null, new object[] { args });
            Console.WriteLine("exit=" + Environment.ExitCode);
            return 0;
        }

        private static T Field<T>(Form form, string name)
        {
            return (T)form.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
        }

        private static bool seen;
        private static string drop;
        private static string[] fills;
        private static string reload;
        private static bool settings;
        private static string server = "localhost";
        private static int[] click;
        private static string text;
        private static string keep;
        private static bool no;

        private static void Call(Form form, string name, params object[] args)
        {
            form.GetType().GetMethod(name, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, args);
        }

        /// <summary>Drops the file, then types each part's values into the grid as a user does and clicks Archive.</summary>
        private static void Deposit(Form1 main)
        {
            Call(main, "txtFile_DragDrop", main, new DragEventArgs(new DataObject(DataFormats.FileDrop, new[] { drop }), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy));
            UltraGrid grid = Field<UltraGrid>(main, "dataGridFields");
            if (click != null)
            {
                grid.ActiveRow = grid.Rows[click[0]];
                Call(main, "dataGridFields_ClickCell", grid, new ClickCellEventArgs(grid.ActiveRow.Cells[1]));
                Field<Infragistics.Win.UltraWinEditors.UltraComboEditor>(main, "cbDocTypes").SelectedIndex = click[1];
            }
            UltraToolbarsManager toolbar = Field<UltraToolbarsManager>(main, "tbMgr");
            foreach (string fill in fills)
            {
                foreach (string pair in fill.Split(new[] { '|' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    grid.ActiveRow = grid.Rows[Field<List<string>>(main, "m_tagnames").IndexOf(pair.Substring(0, pair.IndexOf('=')))];
                    grid.ActiveRow.Cells[1].Value = pair.Substring(pair.IndexOf('=') + 1);
                    Call(main, "dataGridFields_AfterExitEditMode", grid, EventArgs.Empty);
                }
                Call(main, "tbMgr_ToolClick", toolbar, new ToolClickEventArgs(toolbar.Tools["tbbtnSave"], null));
                Console.WriteLine("status=" + Field<Control>(main, "txtStatus").Text.Replace("\r\n", " ").Trim());
            }
        }

        /// <summary>Changes the archive's types, then the environment (as its dialog does), and picks the first type listed.</summary>
        private static void Reload(Form1 main)
        {
            System.IO.File.Copy(reload, System.IO.Path.Combine(Environment.GetEnvironmentVariable("DBARCHIVE_STORE"), "DbArchiveTypes.xml"), true);
            if (settings)
            {
                server = Field<DbArchiveLib.DbDeposit>(main, "m_objdbarchive").Servername == "localhost" ? "127.0.0.1" : "localhost";
                Call(main, "ConfigureSettings");
            }
            else
                Call(main, "ChangeEnvironment", "Test");
            Field<Infragistics.Win.UltraWinEditors.UltraComboEditor>(main, "cbDocTypes").SelectedIndex = 0;
            Console.WriteLine("doctype=" + Field<DbArchiveLib.DbDeposit>(main, "m_objdbarchive").SelectedDocumentType.Name);
        }

        private static void Drive(object sender, EventArgs e)
        {
            Form1 main = null;
            foreach (Form form in Application.OpenForms)
            {
                if (!form.Visible)
                    continue;
                if (form.GetType().Name == "MessageBoxForm")
                {
                    Console.WriteLine("box=" + form.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form));
                    form.DialogResult = no ? DialogResult.No : DialogResult.Yes;
                    return;
                }
                if (form.GetType().Name == "LoginForm")
                {
                    Field<Control>(form, "txtUsername").Text = "admin";
                    Field<Control>(form, "txtPassword").Text = "admin";
                    Field<Button>(form, "btnOK").PerformClick();
                    return;
                }
                if (form is frmInput)
                {
                    ((frmInput)form).Value1 = server;    // the server settings asked at the first start, or in Settings
                    Field<Button>(form, "btnOK").PerformClick();
                    return;
                }
                if (form is Form1)
                    main = (Form1)form;
            }
            if (main != null && !seen)
            {
                if ((drop != null || reload != null || text != null || keep != null) && (Field<UltraGrid>(main, "dataGridFields").Rows.Count == 0 || Field<bool>(main, "m_bformshownexecuted")))
                    return;
                seen = true;
                Console.WriteLine("window=" + main.Text);
                if (drop != null)
                    Deposit(main);
                if (reload != null)
                    Reload(main);
                if (text != null)
                    Call(main, "txtFile_DragDrop", main, new DragEventArgs(new DataObject(DataFormats.Text, text), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy));
                if (keep != null)
                {
                    Call(main, "txtFile_DragDrop", main, new DragEventArgs(new DataObject(DataFormats.FileDrop, new[] { keep }), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy));
                    no = true;
                    main.Close();
                    no = false;
                    Console.WriteLine("session=" + (Field<DbLoginLib.Session>(main, "m_dblilogon").GetSID() != "" ? "open" : "ended"));
                }
                main.BeginInvoke(new MethodInvoker(main.Close));
            }
        }
    }
}
