using System.Windows.Forms;

namespace DbScanner
{
    /// <summary>
    /// Base of the program's dialogs: they open centred on the window that shows them and stay
    /// out of the taskbar.
    /// </summary>
    public class BaseForm : Form
    {
        public BaseForm()
        {
            this.StartPosition = FormStartPosition.CenterParent;
            this.ShowInTaskbar = false;
        }
    }
}
