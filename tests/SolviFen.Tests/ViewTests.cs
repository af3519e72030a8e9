/*
 * Drives the client's real forms inside child processes started by Host.Run, with each job
 * printing name=value lines that its fact compares. Before a dialog opens, a job queues steps with
 * On<T>. Drive, hooked to Application.Idle, gives the next queued step to each visible form of
 * that type once. Meanwhile a MessageBoxWatcher closes message boxes and Boxes prints their texts.
 * Field, Set, Click, Press and Call reach private controls and methods by reflection. The steps
 * and done collections are static, so they last for the whole child process.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using SolviFen.BusinessEntities;
using SolviFen.BusinessEntities.Enum;
using SolviFen.BusinessLogic;
using SolviFen.Presentation;
using SolviFen.Presentation.Helpers;
using TestSupport;
using Xunit;

namespace SolviFen.Tests
{
    /// <summary>
    /// The jobs through the client's own screens, created as SolviFenViewHelper.Main creates them
    /// after its licence check. Each dialog is driven from Application.Idle: the first time a form
    /// of a type is shown, its step sets controls and clicks buttons; message boxes are printed and
    /// closed.
    /// </summary>
    public class ViewTests
    {
        /// <summary>
        /// Steps are kept per exact form type, in the order On queued them; the lookup uses
        /// GetType(), so a subclass of a view finds no entry.
        /// </summary>
        static readonly Dictionary<Type, Queue<Action<Form>>> steps = new Dictionary<Type, Queue<Action<Form>>>();
        /// <summary>
        /// Forms that have had their step. This stops Drive from handing a second queued step to a
        /// dialog that is still open; AdminJob's sign-in handler shares the set.
        /// </summary>
        static readonly HashSet<Form> done = new HashSet<Form>();

        static void On<T>(Action<T> step) where T : Form
        {
            // Drive is hooked only when the dictionary is still empty. Emptied queues stay in it,
            // so later On calls never hook Drive a second time.
            if (steps.Count == 0) Application.Idle += Drive;
            if (!steps.ContainsKey(typeof(T))) steps[typeof(T)] = new Queue<Action<Form>>();
            // The wrapper casts the form back to T, so each step is written against the concrete
            // view type.
            steps[typeof(T)].Enqueue(f => step((T)f));
        }

        static void Drive(object sender, EventArgs e)
        {
            // OpenForms is copied first, because a step can open or close forms while the
            // collection is being walked.
            List<Form> forms = new List<Form>();
            foreach (Form open in Application.OpenForms) forms.Add(open);
            foreach (Form form in forms)
            {
                // Hidden forms are skipped, so a dialog is driven once it is visible inside
                // ShowDialog's loop, not when it is constructed.
                if (!form.Visible || done.Contains(form) || !steps.ContainsKey(form.GetType()) || steps[form.GetType()].Count == 0) continue;
                done.Add(form);
                // The form is marked before its step runs, since the step can open a nested modal
                // loop whose idle events call Drive again. Only one step runs per idle event.
                steps[form.GetType()].Dequeue()(form);
                return;
            }
        }

        static T Field<T>(object owner, string name)
        {
            // GetField returns null for a name not declared on the exact type, so a misspelt
            // control name ends in a NullReferenceException here.
            return (T)owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);
        }

        static void Set(Form form, string name, string text) { Field<Control>(form, name).Text = text; }

        static void Click(Form form, string name) { Field<Button>(form, name).PerformClick(); }

        /// <summary>A button's click handler, for buttons that take no focus (PerformClick passes them by).</summary>
        static void Press(Form form, string handler)
        {
            // The handler gets a null sender and EventArgs.Empty, so the handlers called this way
            // must not rely on their sender.
            form.GetType().GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { null, EventArgs.Empty });
        }

        static void Call(object owner, string method)
        {
            // Invokes a private parameterless instance method by name, such as NewContact or
            // CancelFax, with no arguments.
            owner.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(owner, null);
        }

        static void Boxes(MessageBoxWatcher boxes)
        {
            // Only each box's text is printed, in the order the watcher closed the boxes.
            foreach (KeyValuePair<string, string> box in boxes.Shown) Host.Print("box", box.Key);
        }

        static void PrintQueue()
        {
            int level = 0;
            string message = "";
            FaxQueue all = new FaxQueue(), shown = new FaxQueue();
            // Only all is printed, so every fax read is listed, whatever filter "-" lets into
            // shown.
            new FaxBC().ReadFaxQueue(SolviFenConstants.hServer, "Pp0123456789CxXfF+-EL=", ref level, ref message, ref all, "-", ref shown);
            foreach (Fax fax in all)
                Host.Print(fax.ControlId, fax.ToName + "/" + fax.Phone + "/" + fax.FaxSubject + "/" + fax.CoverFile);
        }

        public static void StartJob(string[] args)
        {
            using (MessageBoxWatcher boxes = new MessageBoxWatcher())
            {
                // Main returns false when its licence check refuses; the fact expects two boxes,
                // file not found and then licence not valid.
                Host.Print("started", SolviFenViewHelper.Main(new string[0]));
                Boxes(boxes);
            }
        }

        [Fact]
        public void Start_RefusesWithTheLicenceMessage()
        {
            Assert.Equal(new[] { "started=False", "box=The licence file was not found.", "box=The licence is not valid for this application." },
                Host.Run("ViewTests.StartJob"));
        }

        /// <summary>
        /// A typed recipient with an attachment, the request file of RQ: in the operator console,
        /// then the first fax requeued.
        /// </summary>
        public static void SendJob(string[] args)
        {
            Host.Connect();
            File.WriteAllText("letter.txt", "Dear Bob");
            File.WriteAllText("in.req", "REQ:1.1\r\n:Console\r\ncCarol\r\nn555 0003\r\naInvoice\r\n-\r\ncDan\r\nn555 0004\r\n");
            using (MessageBoxWatcher boxes = new MessageBoxWatcher())
            {
                On<FaxSendView>(f =>
                {
                    // Adding with a non-numeric number stores no recipient; only Bob with 555 0002
                    // reaches the queue, as 0000001F0001.
                    Set(f, "txtName", "Bob"); Set(f, "txtFaxNo", "not a number"); Click(f, "btnAdd");
                    Set(f, "txtFaxNo", "555 0002"); Click(f, "btnAdd");
                    Set(f, "txtSubject", "Letter");
                    // The attachment is put straight into the list view's items with its full
                    // path, so no file dialog is opened.
                    Field<Infragistics.Win.UltraWinListView.UltraListView>(f, "lvAttachments").Items.Add("a", Path.GetFullPath("letter.txt"));
                    Click(f, "btnSend");
                });
                FaxSendView view = new FaxSendView();
                view.FaxSendMode = FaxSendMode.NEW;
                view.ShowDialog();
                Host.Print("new", view.FaxOK);

                On<FaxSendView>(f => Click(f, "btnSend"));
                view = new FaxSendView();
                view.FaxSendMode = FaxSendMode.OperatorConsole;
                // In OperatorConsole mode the recipients come from RequestFileInput: Carol and Dan
                // both get subject Invoice and no cover file, and IsPdrvRaiseAdmin reads true
                // afterwards.
                view.RequestFileInput = "in.req";
                view.ShowDialog();
                Host.Print("console", view.FaxOK + "/" + FaxSendView.IsPdrvRaiseAdmin);

                int level = 0;
                string message = "";
                FaxQueue all = new FaxQueue(), shown = new FaxQueue();
                // The queue is read again so that all[0], Bob's fax, can be handed to the requeue
                // view; it is queued as a third job with the same recipient, subject and cover.
                new FaxBC().ReadFaxQueue(SolviFenConstants.hServer, "Pp0123456789CxXfF+-EL=", ref level, ref message, ref all, "-", ref shown);
                On<FaxSendView>(f => Click(f, "btnSend"));
                view = new FaxSendView(new List<Fax> { all[0] });
                view.FaxSendMode = FaxSendMode.REQUEUE;
                view.ShowDialog();
                Host.Print("requeue", view.FaxOK);
                Boxes(boxes);
            }
            PrintQueue();
        }

        [Fact]
        public void SendView_SendsTypedRequestFileAndRequeuedFaxes()
        {
            List<string> lines = Host.Run("ViewTests.SendJob");
            Assert.Equal(new[] { "new=True", "console=True/True", "requeue=True" }, lines.GetRange(0, 3));
            // Each id is the job number, then F, then the recipient's number within the job: job 2
            // holds Carol as 0001 and Dan as 0002.
            Assert.Equal(new[] { "0000001F0001=Bob/555 0002/Letter/default", "0000002F0001=Carol/555 0003/Invoice/",
                "0000002F0002=Dan/555 0004/Invoice/", "0000003F0001=Bob/555 0002/Letter/default" }, lines.GetRange(3, lines.Count - 3));
        }

        /// <summary>
        /// A contact added to the system phone book through its screen, a taken nickname refused
        /// with the dialog kept open; then one added to a local group.
        /// </summary>
        public static void PhoneBookJob(string[] args)
        {
            Host.Connect();
            using (MessageBoxWatcher boxes = new MessageBoxWatcher())
            {
                // The first ContactView should close on OK. If it stays open, the step prints
                // added=False and cancels it so that the run can go on.
                On<ContactView>(f => { Set(f, "txtNickName", "bob"); Set(f, "txtName", "Bob Smith"); Set(f, "txtFaxNo", "555 0002"); Click(f, "btnOK"); Host.Print("added", !f.Visible); if (f.Visible) Click(f, "btnCancel"); });
                // The second view reuses nickname bob, so OK leaves it open with a box, and Cancel
                // closes it.
                On<ContactView>(f => { Set(f, "txtNickName", "bob"); Set(f, "txtFaxNo", "555 0009"); Click(f, "btnOK"); Host.Print("taken refused", f.Visible); Click(f, "btnCancel"); });
                SystemPhoneBookView system = new SystemPhoneBookView();
                // Each NewContact call opens one ContactView modally, so the two dialogs come in
                // turn and the window closes only after both return.
                system.Shown += delegate { Call(system, "NewContact"); Call(system, "NewContact"); system.Close(); };
                system.ShowDialog();
                // Only bob is listed, because the refused contact was never stored.
                foreach (AddressContact contact in new AddressContactBC().Search(""))
                    Host.Print("system", contact.NickName + ":" + contact.Name + ":" + contact.FaxNo);
                Boxes(boxes);
            }
        }

        [Fact]
        public void PhoneBookViews_AddContacts_RefuseATakenNickname()
        {
            Assert.Equal(new[] { "added=True", "taken refused=True", "system=bob:Bob Smith:555 0002", "box=A contact with the nickname bob already exists." },
                Host.Run("ViewTests.PhoneBookJob"));
        }
    

        /// <summary>The server's fax ini edited from the comms list's context menu and confirmed.</summary>
        public static void CommsJob(string[] args)
        {
            Host.Connect();
            new ServerBC().UpdateServerList(new List<Server> { new Server("localhost", SolviFenConstants.DEFAULT_PORT) });
            // Queued before the view opens; the step replaces the ini text shown in FaxMessageView
            // and confirms it through the OK handler.
            On<FaxMessageView>(f => { Field<RichTextBox>(f, "rtxtTextDisplay").Text = "[general]\nretries=3\n"; Press(f, "btnOK_Click"); });
            using (MessageBoxWatcher boxes = new MessageBoxWatcher())
            {
                CommsConfigView view = new CommsConfigView();
                // EditFaxIni opens the FaxMessageView modally, so Close runs only after the edited
                // text has been handled.
                view.Shown += delegate { Call(view, "EditFaxIni"); view.Close(); };
                view.ShowDialog();
                Boxes(boxes);
            }
            string file = "";
            // DbCSFaxGetIniFile puts a readable path to the ini in file; newlines become | so that
            // one printed line can be compared.
            new FaxSettingBC().DbCSFaxGetIniFile(SolviFenConstants.hServer, FaxSetting.FaxIniType, ref file);
            Host.Print("fax ini", File.ReadAllText(file).Trim().Replace("\n", "|"));
        }

        [Fact]
        public void CommsView_SavesTheEditedFaxIni()
        {
            Assert.Equal(new[] { "fax ini=[general]|retries=3" }, Host.Run("ViewTests.CommsJob"));
        }

        /// <summary>A letter above U+7FFF, as Hangul, typed into a name field.</summary>
        public static void KeyJob(string[] args)
        {
            // U+AC00 is the first Hangul syllable; Handled staying false means Name_KeyPress lets
            // the key through.
            KeyPressEventArgs e = new KeyPressEventArgs('\uAC00');
            ValidationHelper.Name_KeyPress(null, e);
            Host.Print("taken", !e.Handled);
        }

        [Fact]
        public void NameField_TakesAHangulLetter()
        {
            Assert.Equal(new[] { "taken=True" }, Host.Run("ViewTests.KeyJob"));
        }

        /// <summary>The overlays screen of an administrator with a graphics editor: Edit ticked, then unticked, each seen on reopening.</summary>
        public static void OverlayJob(string[] args)
        {
            Host.Connect();
            // The overlays folder sits under the server folder that Host.Run sets through
            // DBCSFAX_STORE, and one overlay file is placed in it.
            string folder = Path.Combine(Environment.GetEnvironmentVariable("DBCSFAX_STORE"), "overlays");
            Directory.CreateDirectory(folder);
            File.WriteAllText(Path.Combine(folder, "logo.tif"), "");
            SolviFenConstants.AdministrationMode = true;
            new FaxSettingBC().UpdateGraphicsEditorPath("editor");
            for (int i = 0; i < 3; i++)
            {
                OverlaysView view = OverlaysView.CreateInst;
                // The handler runs during ShowDialog, before the loop increments i, so each
                // round's handler reads its own value of the shared loop variable.
                view.Shown += delegate
                {
                    Infragistics.Win.UltraWinEditors.UltraCheckEditor edit = Field<Infragistics.Win.UltraWinEditors.UltraCheckEditor>(view, "chkEdit");
                    // Round 0 only ticks the box. Rounds 1 and 2 print what the round before left,
                    // True and then False, as set on the next line.
                    if (i > 0) Host.Print("edit", edit.Checked);
                    edit.Checked = i == 0;
                    view.Close();
                };
                view.ShowDialog();
            }
        }

        [Fact]
        public void OverlaysView_KeepsTheEditChoice()
        {
            Assert.Equal(new[] { "edit=True", "edit=False" }, Host.Run("ViewTests.OverlayJob"));
        }

        /// <summary>The arrange-columns dialog made from the column properties: OK numbers the displayed columns, then the available ones.</summary>
        public static void ArrangeJob(string[] args)
        {
            // To is visible and at key 1 among the displayed columns; Subject is only among the
            // available columns.
            ColumnProperty to = new ColumnProperty { Name = "To", Visible = true }, subject = new ColumnProperty { Name = "Subject" };
            SortedDictionary<int, ColumnProperty> shown = new SortedDictionary<int, ColumnProperty>();
            shown.Add(1, to);
            using (FaxColumnManageView view = new FaxColumnManageView(new[] { to, subject }, shown))
                Press(view, "btnOK_Click");
            foreach (ColumnProperty column in new[] { to, subject }) Host.Print(column.Name, column.Position + "/" + column.Visible);
        }

        [Fact]
        public void ArrangeColumns_OK_PositionsTheDisplayedThenTheAvailableColumns()
        {
            Assert.Equal(new[] { "To=1/True", "Subject=2/False" }, Host.Run("ViewTests.ArrangeJob"));
        }

        /// <summary>
        /// The command line as Main reads it: RQ:, FE: and TI: send the request file as the print
        /// driver's job (service mode); RQ: alone with a missing file reports it and opens the console.
        /// </summary>
        public static void CommandLineJob(string[] args)
        {
            Host.Connect();
            FaxSetting setting = new FaxSettingBC().Get();
            setting.PdrvRaiseAdmin = false;
            new FaxSettingBC().Update(setting);
            File.WriteAllText("in.req", "REQ:1.1\r\ncCarol\r\nn555 0003\r\naInvoice\r\n");
            // SetEnvironmentFromCMDLine is private and static, so it is reached by reflection; it
            // takes the arguments as one string array, and LoadFaxSend then acts on what it set.
            MethodInfo parse = typeof(SolviFenViewHelper).GetMethod("SetEnvironmentFromCMDLine", BindingFlags.NonPublic | BindingFlags.Static);
            using (MessageBoxWatcher boxes = new MessageBoxWatcher())
            {
                // The send view opened for the request file is in Service mode and shows the TI:
                // title as its caption; Send then gives FaxOK true.
                On<FaxSendView>(f => { Click(f, "btnSend"); Host.Print("service", f.Text + "/" + (f.FaxSendMode == FaxSendMode.Service) + "/" + f.FaxOK); });
                // FE:0000042F becomes the job id, as the queued fax reads 0000042F0001.
                parse.Invoke(null, new object[] { new[] { "RQ:in.req", "FE:0000042F", "TI:Prices" } });
                SolviFenViewHelper.LoadFaxSend();
                On<FaxSendView>(f => { Host.Print("console", f.FaxSendMode == FaxSendMode.OperatorConsole); f.Close(); });
                // With RQ: alone naming a missing file, LoadFaxSend shows the not-found box and
                // opens the console view, which the step closes at once.
                parse.Invoke(null, new object[] { new[] { "RQ:gone.req" } });
                SolviFenViewHelper.LoadFaxSend();
                Boxes(boxes);
            }
            PrintQueue();
        }

        [Fact]
        public void CommandLine_RequestFileWithIdAndTitleIsSent_AMissingOneIsReported()
        {
            Assert.Equal(new[] { "service=Prices/True/True", "console=True", "box=The request file gone.req was not found.",
                "0000042F0001=Carol/555 0003/Invoice/" }, Host.Run("ViewTests.CommandLineJob"));
        }

        /// <summary>
        /// The admin window as Main opens it after the licence check: sign-in, the first-run server
        /// and options dialogs, then a queued fax under each filter, cancelled and resent from the grid
        /// with the scheduler stopped, and on its way once the scheduler starts again; then a modem added
        /// to the server's modem file, which runs the modem set-up and shows the modems' status.
        /// </summary>
        public static void AdminJob(string[] args)
        {
            // Puts the application in environment Live for admin so the sign-in accepts it; no
            // Host.Connect is needed, since the first-run dialog picks the server.
            Host.AddApplication();
            using (MessageBoxWatcher boxes = new MessageBoxWatcher())
            {
                // The sign-in dialog (DbLoginLib's own form) takes admin/admin.
                Application.Idle += delegate
                {
                    // The sign-in form is found by type name, and done.Add skips one already
                    // handled. BeginInvoke fills and submits it after this idle handler has
                    // returned.
                    foreach (Form f in Application.OpenForms)
                        if (f.GetType().Name == "LoginForm" && f.Visible && done.Add(f))
                        {
                            Form login = f;
                            f.BeginInvoke((Action)(() => { Set(login, "txtUsername", "admin"); Set(login, "txtPassword", "admin"); Click(login, "btnOK"); }));
                            return;
                        }
                };
                // On first run, the server dialog is given localhost and the options dialog is
                // accepted unchanged.
                On<ConfigurationView>(f => { Set(f, "cbServerName", "localhost"); Click(f, "btnOK"); });
                On<OptionsView>(f => { Click(f, "btnOK"); Host.Print("options closed", !f.Visible); });
                // mainView is read before LoadFaxAdmin, so the Shown handler is attached to the
                // window that LoadFaxAdmin later shows.
                FaxAdminView view = SolviFenViewHelper.mainView;
                Infragistics.Win.UltraWinGrid.UltraGrid grid = Field<Infragistics.Win.UltraWinGrid.UltraGrid>(view, "gv_FaxQueue");
                Action<string> show = step => { foreach (Infragistics.Win.UltraWinGrid.UltraGridRow row in grid.Rows) Host.Print(step, ((Fax)row.ListObject).ToName + "/" + ((Fax)row.ListObject).FaxStatus); };
                view.Shown += delegate
                {
                    Host.Print("node", SolviFenConstants.NodeIdentify + "/" + SolviFenConstants.DefaultServer.ServerName + "/" + SolviFenConstants.AdministrationMode);
                    // With the scheduler stopped, the fax stays Queued while the filters, cancel
                    // and resend are checked; starting it again shows the fax as Converting.
                    Call(view, "StopSchedulerMaintenance");
                    File.WriteAllText(Path.Combine(SolviFenConstants.WorkDir, "00000001.REQ"), "REQ:1.1\r\n:Report\r\ncAlice\r\nn555 0001\r\n");
                    new FaxBC().FaxSendRequest(SolviFenConstants.hServer, SolviFenConstants.WorkDir, "00000001");
                    // ViewOtherClientFax prints no line, since the one fax comes from this node.
                    foreach (string filter in new[] { "ViewMyFax", "ViewOtherClientFax", "ViewAllFaxes" }) { Call(view, filter); show(filter); }
                    // Each command acts on the selected grid row, so the first row is selected
                    // again before RetryFax.
                    grid.Selected.Rows.Add(grid.Rows[0]);
                    Call(view, "CancelFax"); show("cancelled");
                    grid.Selected.Rows.Add(grid.Rows[0]);
                    Call(view, "RetryFax"); show("resent");
                    Call(view, "StartSchedulerMaintenance"); show("started");
                    // These three steps are queued before EditFaxConfigurationMaintenance opens
                    // the dialogs in turn. They pick the third list entry, append a fax1 section
                    // to the modem file and tick the option to view modem status.
                    On<FaxConfigurationView>(f => { Field<ComboBox>(f, "cbList").SelectedIndex = 2; Press(f, "btnOK_Click"); });
                    On<FaxMessageView>(f => { Field<RichTextBox>(f, "rtxtTextDisplay").Text += "\n[fax1]\nport=/dev/ttyS0\n"; Press(f, "btnOK_Click"); });
                    On<OptionMessageBoxView>(f => { Field<CheckBox>(f, "chkViewModemStatus").Checked = true; Press(f, "btnOK_Click"); });
                    Call(view, "EditFaxConfigurationMaintenance");
                    // fax1 is read back among the available modem names after the section was
                    // added.
                    Host.Print("modems", string.Join(",", new FaxSettingBC().GetAvailableModemNames()));
                    // The modem status log stays open after the set-up, so it is found among the
                    // open forms and its text printed.
                    foreach (Form f in Application.OpenForms)
                        if (f is FaxLogView) Host.Print("log", Field<RichTextBox>(f, "rtxtFaxLog").Text.Trim());
                    view.Close();
                };
                SolviFenViewHelper.LoadFaxAdmin();
                Boxes(boxes);
            }
        }

        [Fact]
        public void AdminView_SignsIn_ListsAQueuedFaxByFilter_CancelsResendsRunsTheSchedulerAndSetsUpAModem()
        {
            // options closed=True comes first because the sign-in and server dialogs print
            // nothing.
            Assert.Equal(new[] { "options closed=True", "node=000/localhost/True", "ViewMyFax=Alice/Queued", "ViewAllFaxes=Alice/Queued",
                "cancelled=Alice/Cancelled", "resent=Alice/Queued", "started=Alice/Converting",
                "modems=fax1", "log=fax1: idle" }, Host.Run("ViewTests.AdminJob"));
        }
    }
}
