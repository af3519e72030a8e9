using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using DbLogin.AdminConsole;
using Infragistics.Win.UltraWinToolbars;
using SyriRia;
using ZALBEREN.Infrastructure.Common.RegistryUtils;

// The console's product name, which the sign-in checks.
[assembly: AssemblyProduct("DbLogin Admin Console")]

namespace DbLoginAdminConsole.Tests
{
    /// <summary>
    /// Test host: runs one job ("Class.Method", a public static method taking the remaining
    /// arguments) and prints what it saw as "name=value" lines. A job lists, in order, the forms it
    /// expects and what to do with each (On); the host does it from Application.Idle when that
    /// form is the one on top. Message boxes are printed as "box=text" and answered BoxAnswer
    /// ("Yes" where the box has it, else "OK").
    /// </summary>
    public static class Host
    {
        private static readonly Queue<KeyValuePair<string, Action<Form>>> steps = new Queue<KeyValuePair<string, Action<Form>>>();
        private static readonly List<Form> acted = new List<Form>();
        public static string BoxAnswer = "Yes";

        [STAThread]
        public static int Main(string[] args)
        {
            Application.Idle += Drive;
            // An error the forms do not catch ends the job instead of waiting on its dialog.
            Application.ThreadException += delegate (object sender, System.Threading.ThreadExceptionEventArgs e)
            {
                Print("error", e.Exception.Message);
                Environment.Exit(1);
            };
            string[] job = args[0].Split('.');
            string[] rest = new string[args.Length - 1];
            Array.Copy(args, 1, rest, 0, rest.Length);
            typeof(Host).Assembly.GetType("DbLoginAdminConsole.Tests." + job[0]).GetMethod(job[1]).Invoke(null, new object[] { rest });
            return 0;
        }

        /// <summary>What to do with the next form of this type that comes on top.</summary>
        public static void On(string formType, Action<Form> act)
        {
            steps.Enqueue(new KeyValuePair<string, Action<Form>>(formType, act));
        }

        /// <summary>Changes the sign-in store as the administrator's tools do, before the console starts.</summary>
        public static void Seed(Action change)
        {
            DbLoginIf.StartIF();
            DbLoginIf.ConnectToDbLoginServer("localhost", "32000");
            change();
            DbLoginIf.DisconnectFromDbLoginServer();
        }

        /// <summary>
        /// Runs the console on this machine's server: the sign-in dialog is answered with user and
        /// password, then the steps queued before this call run against it.
        /// </summary>
        public static void RunConsole(string user, string password)
        {
            RegistryHelper.SaveSetting(string.Empty, RegKey.RK_SERVERNAME, "localhost");
            RegistryHelper.SaveSetting(string.Empty, RegKey.RK_SERVERPORT, "32000");
            List<KeyValuePair<string, Action<Form>>> later = new List<KeyValuePair<string, Action<Form>>>(steps);
            steps.Clear();
            Login(user, password);
            foreach (KeyValuePair<string, Action<Form>> step in later)
                steps.Enqueue(step);
            StartProgram();
        }

        /// <summary>Starts the console as its exe does (Program.Main), on this thread.</summary>
        public static void StartProgram()
        {
            typeof(MainForm).Assembly.EntryPoint.Invoke(null, null);
        }

        /// <summary>Queues the answer to the sign-in dialog.</summary>
        public static void Login(string user, string password)
        {
            On("LoginForm", f => { Set(f, "txtUsername", user); Set(f, "txtPassword", password); Click(f, "btnOK"); });
        }

        public static void Print(string name, object value)
        {
            Console.WriteLine(name + "=" + value);
        }

        public static T Get<T>(object owner, string field)
        {
            for (Type t = owner.GetType(); t != null; t = t.BaseType)
            {
                FieldInfo f = t.GetField(field, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance);
                if (f != null)
                    return (T)f.GetValue(owner);
            }
            throw new MissingFieldException(owner.GetType().Name, field);
        }

        public static void Set(Form form, string control, string text)
        {
            Get<Control>(form, control).Text = text;
        }

        public static void Click(Form form, string button)
        {
            Get<Button>(form, button).PerformClick();
        }

        /// <summary>Calls a private method of a form, as its event handlers do.</summary>
        public static object Call(object owner, string method, params object[] args)
        {
            return owner.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).Invoke(owner, args);
        }

        /// <summary>Clicks the main form's menu or toolbar tool with this key.</summary>
        public static void Tool(Form main, string key)
        {
            Tool(main, "utmMainMenu", key);
        }

        /// <summary>Clicks the tool with this key of a form's toolbars manager.</summary>
        public static void Tool(Form form, string manager, string key)
        {
            UltraToolbarsManager tools = Get<UltraToolbarsManager>(form, manager);
            Call(form, manager + "_ToolClick", tools, new ToolClickEventArgs(tools.Tools[key], null));
        }

        private static void Drive(object sender, EventArgs e)
        {
            Form form = null;
            foreach (Form f in Application.OpenForms)
                if (f.Visible)
                    form = f;
            if (form == null || acted.Contains(form))
                return;
            if (form.GetType().Name == "MessageBoxForm")
            {
                acted.Add(form);
                Print("box", Get<string>(form, "msgbox_text"));
                foreach (string answer in new[] { BoxAnswer, "OK" })
                    foreach (Control c in form.Controls)
                        if (c is Button && c.Text == answer)
                        {
                            ((Button)c).PerformClick();
                            return;
                        }
                return;
            }
            if (steps.Count == 0 || steps.Peek().Key != form.GetType().Name)
                return;
            acted.Add(form);
            form.FormClosed += delegate { acted.Remove(form); };
            steps.Dequeue().Value(form);
        }
    }
}
