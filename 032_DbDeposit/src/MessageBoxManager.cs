// Stand-in for the MessageBoxManager helper (a user32 hook that relabels message box buttons): once
// registered, the Yes and No buttons of every message box the program shows take the captions given.
using System.Windows.Forms;

namespace DbDeposit
{
    public static class MessageBoxManager
    {
        public static string Yes = "&Yes";
        public static string No = "&No";
        private static bool registered;

        public static void Register()
        {
            if (registered)
                return;
            registered = true;
            Application.Idle += Relabel;
        }

        private static void Relabel(object sender, System.EventArgs e)
        {
            foreach (Form form in Application.OpenForms)
                if (form.GetType().Name == "MessageBoxForm")
                    foreach (Control control in form.Controls)
                    {
                        Button button = control as Button;
                        if (button != null && button.DialogResult == DialogResult.Yes && button.Text != Yes)
                            button.Text = Yes;
                        if (button != null && button.DialogResult == DialogResult.No && button.Text != No)
                            button.Text = No;
                    }
        }
    }
}
