using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;

namespace TestSupport
{
    /// <summary>
    /// Closes every message box that code under test shows (from the modal loop's idle time, as
    /// Mono runs it) and records its text and icon, so that a test never hangs on one.
    /// </summary>
    public sealed class MessageBoxWatcher : IDisposable
    {
        public readonly List<KeyValuePair<string, string>> Shown = new List<KeyValuePair<string, string>>();

        public MessageBoxWatcher() { Application.Idle += OnIdle; }

        private void OnIdle(object sender, EventArgs e)
        {
            foreach (Form form in Application.OpenForms)
            {
                if (form.GetType().Name != "MessageBoxForm") continue;
                Shown.Add(new KeyValuePair<string, string>(Field(form, "msgbox_text"), Field(form, "alert_type")));
                form.Close();
                return;
            }
        }

        private static string Field(Form form, string name)
        {
            FieldInfo field = form.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance);
            return field == null ? null : Convert.ToString(field.GetValue(form));
        }

        public void Dispose() { Application.Idle -= OnIdle; }
    }
}
