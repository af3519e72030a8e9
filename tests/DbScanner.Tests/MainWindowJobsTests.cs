using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;
using Microsoft.Win32;
using Xunit;

namespace DbScanner.Tests
{
    /// <summary>
    /// Main window jobs as a user does them from the program's start: each runs in the test host
    /// (a child program, see Host) on a fresh sign-in store, with the Kofax and TWAIN scanners'
    /// feeder holding four sheets, and prints what the batch folder then holds.
    /// </summary>
    public class MainWindowJobsTests
    {
        private static List<string> Run(params string[] jobs)
        {
            string self = typeof(Host).Assembly.Location;
            string store = Path.Combine(Path.GetTempPath(), "DbScannerJobs" + Guid.NewGuid().ToString("N"));
            string batches = Path.Combine(store, "Batches"), feeder = Path.Combine(store, "Feeder");
            Directory.CreateDirectory(batches);
            Directory.CreateDirectory(feeder);
            // Sheets with a block of noise, so that none is taken for a blank page.
            for (int i = 0; i < 4; i++)
                using (Bitmap sheet = new Bitmap(300, 400))
                {
                    using (Graphics g = Graphics.FromImage(sheet))
                    {
                        g.Clear(Color.White);
                        Random random = new Random(i);
                        for (int n = 0; n < 2000; n++)
                            g.FillRectangle(Brushes.Black, 20 + random.Next(250), 100 + random.Next(250), 2, 2);
                    }
                    sheet.Save(Path.Combine(feeder, "sheet" + i + ".png"), ImageFormat.Png);
                }
            string source = Path.Combine(store, "Version One Shared", "ScanSources", "Kofax"), err = "";
            Directory.CreateDirectory(source);
            new DbAcqCommon.AcqSource { Name = "Scanner", AcquistionType = DbAcqCommon.Types.AcquisitionType.ACQ_KOFAX, KofaxChannelName = "Simulated Scanner" }.SaveXML(Path.Combine(source, "ScanSource.xml"), ref err);
            source = Path.Combine(store, "Version One Shared", "ScanSources", "Twain");
            Directory.CreateDirectory(source);
            new DbAcqCommon.AcqSource { Name = "Duplex", AcquistionType = DbAcqCommon.Types.AcquisitionType.ACQ_TWAIN }.SaveXML(Path.Combine(source, "ScanSource.xml"), ref err);
            new DbAcqCommon.TWAINProps { DeviceDriverName = TwainLib.Twain.SourceName, DefaultDuplex = true, DeleteBackPageEnabled = false }.SaveXML(Path.Combine(source, "DbTWAIN.xml"), ref err);
            // admin also has the archive, whose document types the scanned documents take.
            string was = Environment.GetEnvironmentVariable("DBLOGIN_STORE");
            Environment.SetEnvironmentVariable("DBLOGIN_STORE", store);
            SyriRia.DbLoginIf.ConnectToDbLoginServer("localhost", "32000");
            SyriRia.DbLoginIf.DbCSInternalLogon("admin", "admin");
            SyriRia.DbLoginIf.DbCSAddApplicationToEnvironment("Live", "DbArchive");
            SyriRia.DbLoginIf.DbCSSetUserAppSettingsXML("admin", "Live", "DbArchive", "<DbArchive />");
            Environment.SetEnvironmentVariable("DBLOGIN_STORE", was);
            bool mono = Type.GetType("Mono.Runtime") != null;
            ProcessStartInfo psi = new ProcessStartInfo(mono ? "mono" : self);
            psi.UseShellExecute = false;
            psi.RedirectStandardOutput = true;
            // The scan sources lie under the working folder where there is no common program files folder.
            psi.WorkingDirectory = store;
            psi.EnvironmentVariables["DBLOGIN_STORE"] = store;
            psi.EnvironmentVariables["KOFAX_SCAN_FOLDER"] = feeder;
            psi.EnvironmentVariables["TWAINLIB_SCANNER_DIR"] = feeder;
            psi.EnvironmentVariables["DBARCHIVE_STORE"] = Path.Combine(store, "archive");
            psi.EnvironmentVariables["XDG_CONFIG_HOME"] = Path.Combine(store, "config");
            // The archive server is set up, as the first run's setup and close leave it (the version
            // that run saved lets the start group the grid), for the run only.
            RegistryKey settings = Registry.CurrentUser.CreateSubKey(@"Software\ExampleVendor\DbScanner");
            Dictionary<string, object> saved = new Dictionary<string, object>();
            foreach (string[] value in new[] { new[] { "DbArchiveServer", "localhost" }, new[] { "DbArchivePort", "31417" }, new[] { "FirstTimeInvoked", "1" }, new[] { "BatchExportToDbArchiveFolder", "" }, new[] { "Release2", "1" }, new[] { "ProductVersion", typeof(Host).Assembly.GetName().Version.ToString() } })
            {
                saved[value[0]] = settings.GetValue(value[0]);
                settings.SetValue(value[0], value[1]);
            }
            settings.Flush();
            try
            {
                // Each job a start of its own on the same store and settings, as the program is started again.
                List<string> lines = new List<string>();
                foreach (string job in jobs)
                {
                    psi.Arguments = (mono ? "\"" + self + "\" " : "") + job + " admin,admin \"" + batches + "\"";
                    lines.AddRange(StartTests.Read(psi));
                }
                return lines;
            }
            finally
            {
                foreach (KeyValuePair<string, object> value in saved)
                    if (value.Value == null) settings.DeleteValue(value.Key, false);
                    else settings.SetValue(value.Key, value.Value);
                settings.Close();
                Directory.Delete(store, true);
            }
        }

        // In the host: main window members, the Kofax source and a one-click profile scanning from it.
        private static object Call(Form main, string method, params object[] args)
        {
            return main.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public).Invoke(main, args);
        }

        /// <summary>The item's row made the grid's active and selected row, and the item the one acted on.</summary>
        private static void Select(Form main, object item)
        {
            Call(main, "SetFocusTo", item);
            main.GetType().GetField("m_SelectedObject", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(main, item);
        }

        /// <summary>The item's row right-clicked, and the command of its context menu chosen.</summary>
        private static void Menu(Form main, object item, string command)
        {
            Select(main, item);
            Infragistics.Win.UltraWinGrid.UltraGrid grid = Host.Get<Infragistics.Win.UltraWinGrid.UltraGrid>(main, "gridMain");
            Call(main, "gridMain_MouseDown", grid, new MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0));
            List<MenuItem> items = new List<MenuItem>();
            foreach (MenuItem menu in grid.ContextMenu.MenuItems)
            {
                items.Add(menu);
                foreach (MenuItem sub in menu.MenuItems)
                    items.Add(sub);
            }
            items.Find(m => command.Equals(m.Tag)).PerformClick();
        }

        /// <summary>The start (sign-in, settings, batches) run: it ends with the grid bound to the batches.</summary>
        private static void Started(Form main)
        {
            for (DateTime end = DateTime.Now.AddSeconds(30); Host.Get<Control>(main, "gridMain").Visible == false || ((Infragistics.Win.UltraWinGrid.UltraGrid)Host.Get<Control>(main, "gridMain")).DataSource == null; )
            {
                Application.DoEvents();
                if (DateTime.Now > end) break;
            }
        }

        private static ScanProfile ScanFromKofax(Form main, TagValidationType validation = TagValidationType.Manual, bool grouped = true)
        {
            if (grouped) Started(main);
            // The Kofax runtime is found through the registration of its two controls.
            string runtime = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Kofax.dll");
            foreach (string clsid in new[] { "{84BCAF04-5BB5-11CF-96D7-00AA004A32FB}", "{FACE0300-0008-11CF-AFBE-00AA006B77CB}" })
                using (RegistryKey key = Registry.ClassesRoot.CreateSubKey(@"CLSID\" + clsid + @"\InprocServer32"))
                    key.SetValue("", runtime);
            ScanProfile profile = new ScanProfile { ProfileId = Guid.NewGuid().ToString(), ProfileName = "Kofax", DefaultScanSource = "Scanner", ToolbarOneClick = true, TagValidation = validation,
                Destination = DestinationType.DbArchive, SelectedTable = "INVOICE",
                Tables = new List<DestinationTable> { new DestinationTable { TableName = "INVOICE", DisplayName = "INVOICE", Fields = new List<DestinationField>() } } };
            DbScannerHelper.AddScanProfile(profile);
            Call(main, "OneClickScan", profile.ProfileId);
            return profile;
        }

        /// <summary>Each batch of the batch folder, read back from its file: name, then each document's name and page count.</summary>
        private static void PrintBatches()
        {
            foreach (Batch b in DbScannerHelper.Batches)
            {
                Batch read = new Batch { Name = b.Name, Path = b.Path };
                string err = "", line = b.Name.Substring(0, 3);
                read.Get(Path.Combine(b.Path, b.Name), false, ref err);
                line += " " + read.State;
                foreach (Document d in read.Documents)
                    line += " " + d.Name + ":" + d.Pages.Count;
                Host.Print("batch", line);
            }
        }

        /// <summary>The one-click profile scanning both sides from the TWAIN source, to a destination chosen later.</summary>
        private static void ScanFromTwain(Form main)
        {
            ScanProfile profile = new ScanProfile { ProfileId = Guid.NewGuid().ToString(), ProfileName = "Twain", DefaultScanSource = "Duplex", ToolbarOneClick = true, DuplexByDefault = true,
                Destination = DestinationType.Indeterminate, SelectedTable = "INVOICE", Tables = new List<DestinationTable> { new DestinationTable { TableName = "INVOICE", DisplayName = "INVOICE", Fields = new List<DestinationField>() } } };
            DbScannerHelper.AddScanProfile(profile);
            Call(main, "OneClickScan", profile.ProfileId);
        }

        public static void Scan(Form main)
        {
            ScanFromKofax(main);
            ScanFromTwain(main);
            PrintBatches();
        }

        public static void Pages(Form main)
        {
            ScanFromKofax(main);
            // Yes to each question, a new name in each input box.
            Queue<string> names = new Queue<string>(new[] { "Letters", "Contracts", "Receipts" });
            Func<Form, bool> named = form =>
            {
                if (Yes(form)) return true;
                if (form.GetType().Name != "frmInputBox") return false;
                foreach (Control c in form.Controls)
                    if (c is TextBox) c.Text = names.Dequeue();
                form.DialogResult = DialogResult.OK;
                return true;
            };
            Host.Answer = named;
            // The batches are read again after each change.
            Menu(main, DbScannerHelper.Batches[0].Documents[0].Pages[2], "cmiConvertToDocument");
            PrintBatches();
            Menu(main, DbScannerHelper.Batches[0].Documents[1].Pages[1], "cmiDeletePage");
            PrintBatches();
            Menu(main, DbScannerHelper.Batches[0].Documents[1], "cmiRelegateToPreviousDocument");
            PrintBatches();
            Menu(main, DbScannerHelper.Batches[0].Documents[0], "cmiAddPage");
            PrintBatches();
            Menu(main, DbScannerHelper.Batches[0].Documents[0], "cmiRenameDocument");
            PrintBatches();
            Menu(main, DbScannerHelper.Batches[0], "cmiGroupByProfile");
            DataRowView group = (DataRowView)Host.Get<Infragistics.Win.UltraWinGrid.UltraGrid>(main, "gridMain").Rows[0].ListObject;
            Host.Print("group", group["Name"]);
            // A duplex batch to a destination chosen later: a page's back side deleted, the document sent to contracts.
            ScanFromTwain(main);
            Batch twain = DbScannerHelper.Batches.Find(b => b.ProfileName == "Twain");
            // Both sides shown, which offers deleting one.
            ((Infragistics.Win.UltraWinToolbars.StateButtonTool)Host.Get<Infragistics.Win.UltraWinToolbars.UltraToolbarsManager>(main, "tbmMainToolbar").Tools["tbiOnlyDisplayFrontPage"]).Checked = true;
            Call(main, "ExecuteCommand", "tbiOnlyDisplayFrontPage");
            Menu(main, twain.Documents[0].Pages[0], "cmiDeleteSide");
            Host.Answer = form =>
            {
                if (form.GetType().Name != "frmSelectTable") return named(form);
                Infragistics.Win.UltraWinEditors.UltraComboEditor table = Host.Get<Infragistics.Win.UltraWinEditors.UltraComboEditor>(form, "cboTable");
                table.SelectedIndex = table.Items.IndexOf(table.Items.All.First(i => i.DataValue.ToString() == "CONTRACT"));
                Host.Click(form, "btnOK");
                return true;
            };
            Menu(main, DbScannerHelper.Batches.Find(b => b.ProfileName == "Twain").Documents[0], "cmiChangeDestination");
            Batch read = new Batch { Name = twain.Name, Path = twain.Path };
            string err = "";
            read.Get(Path.Combine(twain.Path, twain.Name), false, ref err);
            Host.Print("twain", read.Documents[0].DestinationName + " sides " + read.Documents[0].Pages.Sum(pg => pg.Sides));
            // Grouped by destination, then by batch; a page dragged from the grid onto the duplex document;
            // a page made a batch header; a page viewed, then rescanned; large thumbnails shown, then none.
            Infragistics.Win.UltraWinGrid.UltraGrid grid = Host.Get<Infragistics.Win.UltraWinGrid.UltraGrid>(main, "gridMain");
            foreach (string by in new[] { "cmiGroupByDestination", "cmiGroupByBatch" })
            {
                Menu(main, DbScannerHelper.Batches[0], by);
                Host.Print("group", ((DataRowView)grid.Rows[0].ListObject)["Name"] + " " + grid.Rows.Count);
            }
            Func<string, Document> first = profile => DbScannerHelper.Batches.Find(b => b.ProfileName == profile).Documents[0];
            Drag(main, first("Kofax").Pages[0], first("Twain"));
            PrintBatches();
            Menu(main, first("Kofax").Pages[2], "cmiConvertToBatchHeader");
            PrintBatches();
            Menu(main, first("Kofax").Pages[1], "cmiViewImage");
            string file = Path.Combine(first("Kofax").ParentBatch.Path, first("Kofax").Pages[1].ScanImage.FrontFileName);
            DateTime scanned = File.GetLastWriteTimeUtc(file);
            Menu(main, first("Kofax").Pages[1], "cmiRescanPage");
            Host.Print("rescanned", File.GetLastWriteTimeUtc(file) > scanned);
            Infragistics.Win.UltraWinListView.UltraListView thumbnails = Host.Get<Infragistics.Win.UltraWinListView.UltraListView>(main, "lvwDetail");
            Infragistics.Win.UltraWinToolbars.UltraToolbarsManager toolbars = Host.Get<Infragistics.Win.UltraWinToolbars.UltraToolbarsManager>(main, "tbmMainToolbar");
            Select(main, first("Twain"));
            Call(main, "FillThumbnailImagesData", Host.Get<object>(main, "m_ViewMode"));
            ((Infragistics.Win.UltraWinToolbars.ComboBoxTool)toolbars.Tools["cboThumbnailSize"]).SelectedIndex = 2;
            Host.Print("thumbs", thumbnails.Visible + " " + thumbnails.Items.Count + " " + thumbnails.View + " " + thumbnails.ViewSettingsIcons.ImageSize.Width);
            ((Infragistics.Win.UltraWinToolbars.StateButtonTool)toolbars.Tools["tbiThumbnailImages"]).Checked = false;
            Call(main, "ExecuteCommand", "tbiThumbnailImages");
            Host.Print("thumbs", thumbnails.Visible);
        }

        /// <summary>The item's row dragged onto the target's row: the grid's drop handlers given the data its SelectionDrag puts in DoDragDrop.</summary>
        private static void Drag(Form main, object item, object target)
        {
            Infragistics.Win.UltraWinGrid.UltraGrid grid = Host.Get<Infragistics.Win.UltraWinGrid.UltraGrid>(main, "gridMain");
            // Their batches' and documents' rows expanded, as a user opens them.
            foreach (object shown in new[] { target, item })
            {
                Select(main, shown);
                for (Infragistics.Win.UltraWinGrid.UltraGridRow row = grid.ActiveRow.ParentRow; row != null; row = row.ParentRow)
                    row.Expanded = true;
            }
            Point at = Point.Empty;
            for (int y = 0; y < grid.Height && at == Point.Empty; y += 4)
            {
                Infragistics.Win.UltraWinGrid.UltraGridRow row = grid.DisplayLayout.UIElement.ElementFromPoint(new Point(40, y)).GetContext(typeof(Infragistics.Win.UltraWinGrid.UltraGridRow), true) as Infragistics.Win.UltraWinGrid.UltraGridRow;
                if (row != null && ((DataRowView)row.ListObject)["ReferObject"] == target) at = grid.PointToScreen(new Point(40, y));
            }
            DataObject data = new DataObject(grid.Selected.Rows);
            foreach (string handler in new[] { "OnDragOver", "OnDragDrop" })
            {
                DragEventArgs e = new DragEventArgs(data, 0, at.X, at.Y, DragDropEffects.Move, DragDropEffects.None);
                typeof(Control).GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(grid, new object[] { e });
                if (handler == "OnDragOver") Host.Print("effect", e.Effect);
            }
        }

        private static bool Yes(Form form)
        {
            if (form.GetType().Name != "MessageBoxForm") return false;
            Host.Print("box", Host.Get<string>(form, "msgbox_text"));
            form.DialogResult = DialogResult.Yes;
            return true;
        }

        public static void ConvertThenBatchMenu(Form main)
        {
            ScanFromKofax(main);
            // The input box's name taken as it is offered.
            Host.Answer = form =>
            {
                if (form.GetType().Name != "frmInputBox") return false;
                form.DialogResult = DialogResult.OK;
                return true;
            };
            Batch batch = DbScannerHelper.Batches[0];
            Menu(main, batch.Documents[0].Pages[2], "cmiConvertToDocument");
            // Then the batch's row right-clicked on its name, where the grid's current cell is.
            Infragistics.Win.UltraWinGrid.UltraGrid grid = Host.Get<Infragistics.Win.UltraWinGrid.UltraGrid>(main, "gridMain");
            DataGridView view = grid.Controls.OfType<DataGridView>().First();
            Rectangle cell = view.GetCellDisplayRectangle(view.CurrentCell.ColumnIndex, view.CurrentCell.RowIndex, false);
            typeof(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(view, new object[] { new MouseEventArgs(MouseButtons.Right, 1, cell.X + 5, cell.Y + 5, 0) });
            Host.Print("row", ((DataRowView)grid.ActiveRow.ListObject)["Name"]);
            Host.Print("menu", string.Join(",", grid.ContextMenu.MenuItems.Cast<MenuItem>().Select(m => m.Tag).Where(t => t != null).Take(3)));
            PrintBatches();
        }

        public static void Export(Form main)
        {
            // The export folder set (File Locations); the scanned batch, with nothing to check, is
            // validated at once and offered for export: exported, and the export form closed.
            DbScannerHelper.BatchExportToDbArchiveFolder = Path.Combine(Path.GetDirectoryName(DbScannerHelper.BatchScanningFolder), "Export");
            Directory.CreateDirectory(DbScannerHelper.BatchExportToDbArchiveFolder);
            Host.Answer = form =>
            {
                if (form.GetType().Name != "frmExportForm") return false;
                Host.Get<Infragistics.Win.Misc.UltraButton>(form, "btnExport").PerformClick();
                Host.Get<Infragistics.Win.Misc.UltraButton>(form, "btnClose").PerformClick();
                return true;
            };
            ScanFromKofax(main, TagValidationType.None);
            Host.Print("rows", Host.Get<Infragistics.Win.UltraWinGrid.UltraGrid>(main, "gridMain").Rows.Count);
            PrintBatches();
        }

        public static void Locks(Form main)
        {
            ScanFromKofax(main);
            // A lock left by an edit of a session that ended.
            Batch batch = DbScannerHelper.Batches[0];
            DbScannerHelper.LockBatch(batch, "Edit");
            LockFile lockFile = new LockFile();
            lockFile.SetLockBatchId(DbScannerHelper.DbScannerSetting, batch.Name);
            Host.Print("locked", lockFile.IsPresent());
            Host.Answer = Yes;
            Call(main, "ExecuteCommand", "mniDeleteStaleLocks");
            Host.Print("locked", lockFile.IsPresent());
        }

        public static void Profiles(Form main)
        {
            bool answered = false;
            Host.Answer = form =>
            {
                if (Yes(form)) return true;
                // The dialog is answered once, though it is met again when the box over it closes.
                if (form.GetType().Name != "frmConfigScanProfiles" || answered) return form.GetType().Name == "frmConfigScanProfiles";
                answered = true;
                // The first has a one-click button, which each later save and the delete build again.
                foreach (string name in new[] { "One click", "Day scans", "Night scans" })
                {
                    Host.Click(form, "btnNew");
                    Host.Get<Control>(form, "txtProfileName").Text = name;
                    Host.Get<Control>(form, "cboTable").Text = "INVOICE";
                    Host.Get<CheckBox>(form, "chkToolbarOneClick").Checked = name == "One click";
                    Host.Click(form, "btnSave");
                }
                Host.Click(form, "btnDelete");
                Host.Click(form, "btnClose");
                return true;
            };
            Call(main, "ExecuteCommand", "mniAddEditLocalScanProfile");
            foreach (ScanProfile profile in Host.Get<ScanProfiles>(main, "m_ProfileList"))
                Host.Print("profile", profile.ProfileName);
            Host.Print("saved", DbScannerHelper.LoadScanProfiles(false).Count);
            Host.Print("oneClick", Host.Get<Infragistics.Win.UltraWinToolbars.UltraToolbarsManager>(main, "tbmMainToolbar").Toolbars["tbmOneClickToolbar"].Tools.Count);
        }

        /// <summary>Source 1 the Kofax scanner and source 2 the TWAIN one, a profile for each; then source 2 and its profile chosen to scan with.</summary>
        public static void ChooseSource(Form main)
        {
            Started(main);
            foreach (string[] p in new[] { new[] { "Kofax", "Scanner" }, new[] { "Twain", "Duplex" } })
                DbScannerHelper.AddScanProfile(new ScanProfile { ProfileId = Guid.NewGuid().ToString(), ProfileName = p[0], DefaultScanSource = p[1], Destination = DestinationType.Indeterminate,
                    SelectedTable = "INVOICE", Tables = new List<DestinationTable> { new DestinationTable { TableName = "INVOICE", DisplayName = "INVOICE", Fields = new List<DestinationField>() } } });
            // As the profiles dialog leaves the main window after a save.
            Call(main, "ReloadScanScanWizard", DbScannerHelper.LoadScanProfiles(false));
            Queue<string> sources = new Queue<string>(new[] { "Scanner", "Duplex" }), profiles = new Queue<string>(new[] { "Kofax", "Twain" });
            Host.Answer = form =>
            {
                Infragistics.Win.UltraWinEditors.UltraComboEditor combo;
                if (form.GetType().Name == "frmSelectScanSource")
                {
                    combo = Host.Get<Infragistics.Win.UltraWinEditors.UltraComboEditor>(form, "cboSource");
                    string source = sources.Dequeue();
                    combo.SelectedIndex = combo.Items.IndexOf(combo.Items.All.First(i => i.DataValue.ToString() == source));
                }
                else if (form.GetType().Name == "frmScanProfileSelection")
                {
                    Host.Get<Infragistics.Win.UltraWinEditors.UltraComboEditor>(form, "cboScanSource").SelectedIndex = 2 - profiles.Count;
                    combo = Host.Get<Infragistics.Win.UltraWinEditors.UltraComboEditor>(form, "cboProfile");
                    string profile = profiles.Dequeue();
                    combo.SelectedIndex = combo.Items.IndexOf(combo.Items.All.First(i => i.DisplayText == profile));
                }
                else
                    return false;
                Host.Click(form, "btnOK");
                return true;
            };
            Call(main, "ExecuteCommand", "mniDefineSource1");
            Call(main, "ExecuteCommand", "mniDefineSource2");
            // Source 1 with its profile, then source 2 with its own, which stays the active one.
            Call(main, "ExecuteCommand", "mniSelectScanSourceAndProfile");
            Call(main, "ExecuteCommand", "mniSelectScanSourceAndProfile");
        }

        /// <summary>The source a scan takes after the program is started again, and the batch it makes.</summary>
        public static void ScanAfterRestart(Form main)
        {
            // A question is printed and answered No.
            Host.Answer = form =>
            {
                if (form.GetType().Name != "MessageBoxForm") return false;
                Host.Print("box", Host.Get<string>(form, "msgbox_text"));
                form.DialogResult = DialogResult.No;
                return true;
            };
            Started(main);
            Host.Print("source", DbScannerHelper.ActiveScanSource);
            Call(main, "ExecuteCommand", "tbiScanImage");
            PrintBatches();
        }

        /// <summary>A page's delete asked from the review of a scan and declined, the review left, an export folder set in File Locations, then File > Exit.</summary>
        public static void Locations(Form main)
        {
            string folder = Path.Combine(Path.GetDirectoryName(DbScannerHelper.BatchScanningFolder), "Export");
            Directory.CreateDirectory(folder);
            bool reviewed = false;
            Host.Answer = form =>
            {
                // The review is answered once, though it is met again when the box over it closes.
                if (form.GetType().Name == "frmViewBatch" && !reviewed)
                {
                    reviewed = true;
                    Infragistics.Win.UltraWinToolbars.UltraToolbarsManager tools = Host.Get<Infragistics.Win.UltraWinToolbars.UltraToolbarsManager>(form, "tbmMain");
                    typeof(Infragistics.Win.UltraWinToolbars.UltraToolbarsManager).GetMethod("OnToolClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(tools, new object[] { tools.Tools["tbiDelete"] });
                    form.Close();
                }
                else if (form.GetType().Name == "MessageBoxForm")
                {
                    Host.Print("box", Host.Get<string>(form, "msgbox_text"));
                    form.DialogResult = DialogResult.No;
                }
                else if (form.GetType().Name == "frmConfigureFileLocations")
                {
                    Host.Get<Control>(form, "txtBatchExportToDbArchiveFolder").Text = folder;
                    Host.Get<Infragistics.Win.Misc.UltraButton>(form, "bntOK").PerformClick();
                }
                else
                    return false;
                return true;
            };
            ScanFromKofax(main);
            Call(main, "ExecuteCommand", "mniFileLocations");
            Call(main, "ExecuteCommand", "mniExit");
        }

        public static void LocationsAfterRestart(Form main)
        {
            Started(main);
            Host.Print("export", Path.GetFileName(DbScannerHelper.BatchExportToDbArchiveFolder));
        }

        [Fact]
        public void ExportFolderSetInFileLocations_AfterAReviewWithItsMessage_IsKeptByExitForTheNextStart()
        {
            List<string> lines = Run("Locations", "LocationsAfterRestart");
            Assert.Equal("export=Export", lines[lines.Count - 1]);
        }

        [Fact]
        public void OneClickKofaxAndTwainScans_MakeABatchEachOfTheFeedersSheets_AndOpenTheirReview()
        {
            List<string> lines = Run("Scan");
            // The TWAIN profile's destination is chosen later, so its review finds nothing to validate.
            Assert.Equal(new[] { "dialog=frmViewBatch", "box=There is nothing to validate: all documents are valid or indeterminate.", "batch=ODC Unchecked Doc1:4", "batch=ODC Unchecked Doc1:4" }, lines);
        }

        [Fact]
        public void ClosingTheExportForm_LeavesTheExportedBatchOutOfTheList()
        {
            List<string> lines = Run("Export");
            Assert.Equal(new[] { "rows=0" }, lines);
        }

        [Fact]
        public void DeleteStaleLocks_FindsAndRemovesTheLockOfAnEdit()
        {
            List<string> lines = Run("Locks");
            Assert.Equal("locked=True", lines[1]);
            Assert.StartsWith("box=", lines[2]);
            Assert.Equal("locked=False", lines[3]);
        }

        [Fact]
        public void LocalProfiles_AddedAndDeletedInTheirDialog_AreTheMainWindowsProfiles()
        {
            List<string> lines = Run("Profiles");
            Assert.Equal(5, lines.Count);
            Assert.StartsWith("box=Are you sure you want to delete", lines[0]);
            Assert.Equal(new[] { "profile=One click", "profile=Day scans", "saved=2", "oneClick=1" }, lines.GetRange(1, 4));
        }

        [Fact]
        public void ScanSource2ChosenWithItsProfile_IsTheSourceScannedFromAfterARestart()
        {
            List<string> lines = Run("ChooseSource", "ScanAfterRestart");
            // The TWAIN source's profile makes a batch of the feeder's four sheets.
            Assert.Equal(new[] { "source=Duplex", "batch=ODC Unchecked Doc1:4" }, lines);
        }

        [Fact]
        public void ConvertToDocument_ThenTheBatchRowRightClicked_OffersTheBatchMenu()
        {
            List<string> lines = Run("ConvertThenBatchMenu");
            Assert.Equal(new[] { "dialog=frmViewBatch", "row=ODC 0", "menu=GroupBy,cmiRenameBatch,cmiDeleteBatch", "batch=ODC Unchecked Doc1:2 Doc2:2" }, lines);
        }

        [Fact]
        public void PageOperations_FromTheGridsContextMenu_AreWrittenToTheScannedBatchsFile()
        {
            List<string> lines = Run("Pages");
            // From the grid's context menu: a page made a document, a page deleted, a document relegated
            // to the one before, the feeder's four sheets added to it, it renamed; then the batches
            // grouped by their profile; of a duplex batch to a destination chosen later, a side deleted and
            // the document sent to contracts; the grid grouped by destination and by batch; a page dragged
            // to the duplex document; the third page on made a batch of its own; a page viewed and rescanned;
            // the thumbnails made large and hidden.
            Assert.Equal(new[] { "dialog=frmViewBatch", "batch=ODC Unchecked Doc1:2 Letters:2",
                "box=Are you sure you want to delete this page?", "batch=ODC Unchecked Doc1:2 Letters:1",
                "batch=ODC Unchecked Doc1:3", "batch=ODC Unchecked Doc1:7", "batch=ODC Unchecked Contracts:7", "group=Kofax",
                "box=There is nothing to validate: all documents are valid or indeterminate.", "box=Are you sure you want to delete this side?", "twain=CONTRACT sides 7",
                "group=CONTRACT 2", "group=ODC 0 2", "effect=Move", "batch=ODC Unchecked Contracts:6", "batch=ODC Unchecked Doc1:5",
                "batch=ODC Unchecked Contracts:2", "batch=ODC Unchecked Doc1:5", "batch=Rec Unchecked Doc1:4",
                "dialog=frmViewBatch", "dialog=frmViewBatch", "rescanned=True", "thumbs=True 8 Icons 140", "thumbs=False" }, lines);
        }

        /// <summary>The scanned batch made two documents, both selected and sent to tag validation.</summary>
        public static void ValidateTwo(Form main)
        {
            ScanFromKofax(main);
            Host.Answer = form =>
            {
                if (form.GetType().Name == "frmInputBox")
                    form.DialogResult = DialogResult.OK;
                else if (form is frmViewBatch)
                {
                    Host.Print("review", string.Join(" ", ((frmViewBatch)form).batches.Select(b => b.Documents.Count + " of " + b.Name.Substring(0, 3))));
                    form.Close();
                }
                else
                    return false;
                return true;
            };
            Menu(main, DbScannerHelper.Batches[0].Documents[0].Pages[2], "cmiConvertToDocument");
            List<object> selected = Host.Get<List<object>>(main, "m_SelectedObjects");
            selected.Clear();
            selected.AddRange(DbScannerHelper.Batches[0].Documents);
            Call(main, "ValidateImages");
            // Ended here, as a review that failed would leave the program running.
            Environment.Exit(0);
        }

        /// <summary>Before a first start: its server setup names an archive server that does not answer.</summary>
        public static void FirstStartBefore()
        {
            int port = SyriRia.RegEdit.GetSetting(DbScannerHelper.DbScannerSetting, "DbCapturePort", 0);
            AppDomain.CurrentDomain.ProcessExit += delegate { SyriRia.RegEdit.SaveSetting(DbScannerHelper.DbScannerSetting, "DbCapturePort", port); };
            AppDomain.CurrentDomain.UnhandledException += (sender, e) => Host.Print("error", e.ExceptionObject.GetType().Name);
            SyriRia.RegEdit.SaveSetting(DbScannerHelper.DbScannerSetting, "FirstTimeInvoked", 0);
            Host.Answer = form =>
            {
                if (form.GetType().Name != "frmConfigureServerSetUp") return false;
                Host.Get<Control>(form, "txtArchiveServer").Text = "archive.invalid";
                Host.Click(form, "btnOK");
                return true;
            };
        }

        /// <summary>Reached only when the main window comes up: said, and the program ended.</summary>
        public static void FirstStart(Form main)
        {
            Host.Print("main", "shown");
            Environment.Exit(0);
        }

        /// <summary>Before a start with no profile yet, whose saved layouts are of another version: the start groups no batches.</summary>
        public static void RefreshUngroupedBefore()
        {
            SyriRia.RegEdit.SaveSetting(DbScannerHelper.DbScannerSetting, "ProductVersion", "0.9");
        }

        /// <summary>A one-click scan, then File > Scan Batches Update.</summary>
        public static void RefreshUngrouped(Form main)
        {
            ScanFromKofax(main, TagValidationType.Manual, false);
            try
            {
                Call(main, "ExecuteCommand", "mniRefreshBatches");
            }
            catch (TargetInvocationException e)
            {
                Host.Print("error", e.InnerException.Message);
            }
            Host.Print("rows", Host.Get<Infragistics.Win.UltraWinGrid.UltraGrid>(main, "gridMain").Rows.Count);
        }

        [Fact]
        public void ScanBatchesUpdate_AfterAScanOfAStartThatGroupedNothing_ListsTheBatchOnce()
        {
            Assert.Equal(new[] { "rows=1" }, Run("RefreshUngrouped"));
        }

        [Fact]
        public void TwoDocumentsOfABatch_SentTogetherToTagValidation_AreBothReviewed()
        {
            List<string> lines = Run("ValidateTwo");
            Assert.Equal("review=2 of ODC", lines[lines.Count - 1]);
        }

        [Fact]
        public void FirstStart_WhoseArchiveServerDoesNotAnswer_EndsAfterItsMessage()
        {
            Assert.Equal(new[] { "box=Unable to connect to the DbArchive server." }, Run("FirstStart"));
        }

        /// <summary>The scan wizard reloaded with no profile list, as a profile load that could not be read gives it; then a one-click profile saved.</summary>
        public static void ReloadWithoutProfiles(Form main)
        {
            Started(main);
            try
            {
                Call(main, "ReloadScanScanWizard", new object[] { null });
            }
            catch (TargetInvocationException e)
            {
                Host.Print("error", e.InnerException.GetType().Name);
            }
            Infragistics.Win.UltraWinToolbars.UltraToolbarsManager toolbars = Host.Get<Infragistics.Win.UltraWinToolbars.UltraToolbarsManager>(main, "tbmMainToolbar");
            Host.Print("sources", ((Infragistics.Win.UltraWinToolbars.ComboBoxTool)toolbars.Tools["cboScanSources1"]).ValueList.ValueListItems.Count);
            DbScannerHelper.AddScanProfile(new ScanProfile { ProfileId = Guid.NewGuid().ToString(), ProfileName = "Kofax", DefaultScanSource = "Scanner", ToolbarOneClick = true, Destination = DestinationType.Indeterminate,
                SelectedTable = "INVOICE", Tables = new List<DestinationTable> { new DestinationTable { TableName = "INVOICE", DisplayName = "INVOICE", Fields = new List<DestinationField>() } } });
            Call(main, "ReloadScanScanWizard", DbScannerHelper.LoadScanProfiles(false));
            Host.Print("oneClick", toolbars.Toolbars["tbmOneClickToolbar"].Tools.Count);
        }

        [Fact]
        public void ScanWizard_ReloadedWithNoProfileList_OffersNoProfileAndBuildsTheOneClickButtonOfTheNextSave()
        {
            Assert.Equal(new[] { "sources=1", "oneClick=1" }, Run("ReloadWithoutProfiles"));
        }

        /// <summary>A scanned batch's row selected, then its document's row added to the selection, as a Ctrl+click does.</summary>
        public static void TagsOfBatchAndDocument(Form main)
        {
            ScanFromKofax(main);
            Infragistics.Win.UltraWinGrid.UltraGrid grid = Host.Get<Infragistics.Win.UltraWinGrid.UltraGrid>(main, "gridMain");
            Batch batch = DbScannerHelper.Batches[0];
            Select(main, batch.Documents[0]);
            Infragistics.Win.UltraWinGrid.UltraGridRow document = grid.ActiveRow;
            Select(main, batch);
            try
            {
                grid.Selected.Rows.Add(document);
            }
            catch (InvalidCastException e)
            {
                Host.Print("error", e.GetType().Name);
            }
            Infragistics.Win.UltraWinListView.UltraListView tags = Host.Get<Infragistics.Win.UltraWinListView.UltraListView>(main, "lvTagData");
            Host.Print("tags", tags.Items.Count > 0 ? tags.Items[0].Text.Replace(batch.Name, "B") + ", " + tags.Items[1].Text.Trim() : "none");
        }

        [Fact]
        public void TagData_OfABatchAndItsDocumentSelectedTogether_ListsTheBatch()
        {
            Assert.Equal(new[] { "dialog=frmViewBatch", "tags=Batch: B, Document: Doc1" }, Run("TagsOfBatchAndDocument"));
        }
    }
}
