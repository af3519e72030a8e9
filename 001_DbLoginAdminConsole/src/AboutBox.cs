using System;
using System.Reflection;
using System.Windows.Forms;
using ZALBEREN.Globalization;

namespace DbLogin.AdminConsole
{
    /// <summary>
    /// Shows the product, its version and the version of the DbLogin server it is connected to.
    /// </summary>
    public partial class AboutBox : FormBase
    {
        public AboutBox()
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
            lblProductName.Text = Application.ProductName;
            lblVersion.Text = string.Format("Version {0}", Assembly.GetExecutingAssembly().GetName().Version);
            object[] copyright = Assembly.GetExecutingAssembly().GetCustomAttributes(typeof(AssemblyCopyrightAttribute), false);
            lblCopyright.Text = copyright.Length > 0 ? ((AssemblyCopyrightAttribute)copyright[0]).Copyright : string.Empty;
            lblServerVersion.Text = string.Format("DbLogin server version {0}", SyriRia.DbLoginIf.DbCSGetServerVer());
        }
    }
}
