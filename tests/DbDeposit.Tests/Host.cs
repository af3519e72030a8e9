using System;
using System.Reflection;
using System.Windows.Forms;

// The name the login library grants through the user's DbArchive application, as DbDeposit's own.
[assembly: AssemblyProduct("DbDeposit Client")]

namespace DbDeposit.Tests
{
    /// <summary>
    /// Test host: starts DbDeposit's Program.Main with the switches given and prints "exit=" with the exit
    /// code it leaves. Message boxes are printed ("box=") and answered Yes (or OK); a main window that opens is
    /// printed ("window=") and closed.
    /// </summary>
    public static class Host
    {
        [STAThread]
        public static int Main(string[] args)
        {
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
                    form.DialogResult = DialogResult.Yes;
                    return;
                }
                if (form.GetType().Name == "LoginForm")
                {
                    Field<Control>(form, "txtUsername").Text = "admin";
                    Field<Control>(form, "txtPassword").Text = "admin";
                    Field<Button>(form, "btnOK").PerformClick();
                    return;
                }
                if (form is Form1)
                    main = (Form1)form;
            }
            if (main != null && !seen)
            {
                seen = true;
                Console.WriteLine("window=" + main.Text);
                main.BeginInvoke(new MethodInvoker(main.Close));
            }
        }
    }
}
