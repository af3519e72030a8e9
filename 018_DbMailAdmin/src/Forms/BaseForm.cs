using System.Windows.Forms;

namespace DbMailAdmin.Forms
{
	/// <summary>
	/// Base of the program's windows and dialogs; they use nothing from it beyond Form.
	/// </summary>
	public class BaseForm : Form
	{
	}

	/// <summary>
	/// Start-up window of MainForm.DoSplash.
	/// </summary>
	public class Splash : BaseForm
	{
	}
}
