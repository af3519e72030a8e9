using System;
using System.Windows.Forms;
using ZALBEREN.Globalization;

namespace DbLogin.AdminConsole
{
    /// <summary>
    /// Shows an option value that may hold binary data as a hex dump, read only.
    /// </summary>
    public partial class OpaqueSettingView : FormBase
    {
        public char[] Content { get; set; }
        public string SettingName { get; set; }

        public OpaqueSettingView()
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
        }

        protected override void OnLoad(EventArgs e)
        {
            lblSetting.Text = SettingName;
            txtContent.Text = CommonViewHelper.HexDump(new string(Content ?? new char[0]), 16);
            base.OnLoad(e);
        }
    }
}
