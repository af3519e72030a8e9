// Stand-in for Jacksonsoft WaitWindow: runs a worker on a background thread while a small modal
// "please wait" window shows the message; returns when the worker ends and rethrows its exception.
using System;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;

namespace Jacksonsoft
{
    public class WaitWindowEventArgs : EventArgs
    {
        public WaitWindowEventArgs(WaitWindow window, object[] arguments) { Window = window; Arguments = arguments; }
        public WaitWindow Window { get; private set; }
        public object[] Arguments { get; private set; }
        public object Result { get; set; }
    }

    public class WaitWindow
    {
        private readonly EventHandler<WaitWindowEventArgs> _work;
        private Label _label;

        private WaitWindow(EventHandler<WaitWindowEventArgs> work) { _work = work; }

        public string Message
        {
            get { return _label == null ? null : _label.Text; }
            set { if (_label != null) _label.BeginInvoke((MethodInvoker)delegate { _label.Text = value; }); }
        }

        public static object Show(EventHandler<WaitWindowEventArgs> workerMethod) { return Show(workerMethod, "Please wait..."); }

        public static object Show(EventHandler<WaitWindowEventArgs> workerMethod, string message, params object[] args)
        {
            return new WaitWindow(workerMethod).Run(message, args);
        }

        private object Run(string message, object[] args)
        {
            WaitWindowEventArgs e = new WaitWindowEventArgs(this, args);
            Exception error = null;
            using (Form form = new Form())
            {
                form.FormBorderStyle = FormBorderStyle.FixedSingle;
                form.ControlBox = false;
                form.ShowInTaskbar = false;
                form.StartPosition = FormStartPosition.CenterScreen;
                form.ClientSize = new Size(260, 60);
                _label = new Label { Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter, Text = message };
                form.Controls.Add(_label);
                form.Shown += delegate
                {
                    Thread worker = new Thread(delegate()
                    {
                        try { _work(this, e); }
                        catch (Exception ex) { error = ex; }
                        form.BeginInvoke((MethodInvoker)form.Close);
                    });
                    worker.IsBackground = true;
                    worker.Start();
                };
                form.ShowDialog();
            }
            if (error != null) throw error;
            return e.Result;
        }
    }
}
