using System.Windows.Forms;

namespace DbDeposit
{
    /// <summary>
    /// Base of the program's main window; it uses nothing from it beyond Form.
    /// </summary>
    public class BaseForm : Form
    {
    }
}
