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
        static readonly Dictionary<Type, Queue<Action<Form>>> steps = new Dictionary<Type, Queue<Action<Form>>>();
        static readonly HashSet<Form> done = new HashSet<Form>();

        static void On<T>(Action<T> step) where T : Form
        {
            if (steps.Count == 0) Application.Idle += Drive;
            if (!steps.ContainsKey(typeof(T))) steps[typeof(T)] = new Queue<Action<Form>>();
            steps[typeof(T)].Enqueue(f => step((T)f));
        }

        static void Drive(object sender, EventArgs e)
        {
            List<Form> forms = new List<Form>();
            foreach (Form open in Application.OpenForms) forms.Add(open);
            foreach (Form form in forms)
            {
                if (!form.Visible || done.Contains(form) || !steps.ContainsKey(form.GetType()) || steps[form.GetType()].Count == 0) continue;
                done.Add(form);
                steps[form.GetType()].Dequeue()(form);
                return;
            }
        }

        static T Field<T>(object owner, string name)
        {
            return (T)owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);
        }

        static void Set(Form form, string name, string text) { Field<Control>(form, name).Text = text; }

        static void Click(Form form, string name) { Field<Button>(form, name).PerformClick(); }

        static void Call(object owner, string method)
        {
            owner.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(owner, null);
        }

        static void Boxes(MessageBoxWatcher boxes)
        {
            foreach (KeyValuePair<string, string> box in boxes.Shown) Host.Print("box", box.Key);
        }

        static void PrintQueue()
        {
            int level = 0;
            string message = "";
            FaxQueue all = new FaxQueue(), shown = new FaxQueue();
            new FaxBC().ReadFaxQueue(SolviFenConstants.hServer, "Pp0123456789CxXfF+-EL=", ref level, ref message, ref all, "-", ref shown);
            foreach (Fax fax in all)
                Host.Print(fax.ControlId, fax.ToName + "/" + fax.Phone + "/" + fax.FaxSubject + "/" + fax.CoverFile);
        }

        public static void StartJob(string[] args)
        {
            using (MessageBoxWatcher boxes = new MessageBoxWatcher())
            {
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
                    Set(f, "txtName", "Bob"); Set(f, "txtFaxNo", "not a number"); Click(f, "btnAdd");
                    Set(f, "txtFaxNo", "555 0002"); Click(f, "btnAdd");
                    Set(f, "txtSubject", "Letter");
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
                view.RequestFileInput = "in.req";
                view.ShowDialog();
                Host.Print("console", view.FaxOK + "/" + FaxSendView.IsPdrvRaiseAdmin);

                int level = 0;
                string message = "";
                FaxQueue all = new FaxQueue(), shown = new FaxQueue();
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
                On<ContactView>(f => { Set(f, "txtNickName", "bob"); Set(f, "txtName", "Bob Smith"); Set(f, "txtFaxNo", "555 0002"); Click(f, "btnOK"); Host.Print("added", !f.Visible); if (f.Visible) Click(f, "btnCancel"); });
                On<ContactView>(f => { Set(f, "txtNickName", "bob"); Set(f, "txtFaxNo", "555 0009"); Click(f, "btnOK"); Host.Print("taken refused", f.Visible); Click(f, "btnCancel"); });
                SystemPhoneBookView system = new SystemPhoneBookView();
                system.Shown += delegate { Call(system, "NewContact"); Call(system, "NewContact"); system.Close(); };
                system.ShowDialog();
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
    }
}
