using System;
using System.Reflection;
using System.Windows.Forms;
using ZALBEREN.Globalization;

namespace DbScanner
{
    /// <summary>
    /// Shows the program's name, version and copyright as the assembly declares them.
    /// </summary>
    public partial class frmAboutBox : BaseForm
    {
        public frmAboutBox()
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);

            Assembly assembly = Assembly.GetExecutingAssembly();
            this.Text = "About " + Application.ProductName;
            lblProductName.Text = Application.ProductName;
            lblVersion.Text = String.Format("Version {0}", Application.ProductVersion);
            lblCopyright.Text = AssemblyAttribute<AssemblyCopyrightAttribute>(assembly, a => a.Copyright);
            txtDescription.Text = AssemblyAttribute<AssemblyDescriptionAttribute>(assembly, a => a.Description);
            // An empty description, including one that is missing altogether, hides the box
            // instead of leaving an empty frame.
            txtDescription.Visible = txtDescription.Text != "";
        }

        private static string AssemblyAttribute<T>(Assembly assembly, Func<T, string> value) where T : Attribute
        {
            object[] attributes = assembly.GetCustomAttributes(typeof(T), false);
            // Returns an empty string when the attribute is absent; when several are found, only
            // the first is read.
            return attributes.Length == 0 ? "" : value((T)attributes[0]);
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            this.Close();
        }
    }
}
