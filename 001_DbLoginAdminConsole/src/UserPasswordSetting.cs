/*
 * OnLoad fetches one settings record per user through UserBC, and ShowSetting turns each flag into
 * a box state. btnOK_Click hands each box state to SaveSetting, which writes it to every user
 * through DbLoginIf. The form closes with DialogResult.OK only when every write returned zero;
 * otherwise it stays open and shows the error text from ServerBC.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using DbLogin.BusinessEntities;
using DbLogin.BusinessLogic;
using DbLogin.CommonUtils;
using SyriRia;
using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common.Exceptions;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;

namespace DbLogin.AdminConsole
{
    /// <summary>
    /// Password settings (never expires, must change, cannot change) of the selected internal
    /// users. Where the users differ, the box shows the mixed state and OK leaves that setting
    /// as each user has it.
    /// </summary>
    public partial class UserPasswordSetting : FormBase
    {
        private Constants Constants = new Constants();
        /// <summary>
        /// The caller's list is kept as given. OnLoad and btnOK_Click both read it, and an empty
        /// list leaves OK disabled.
        /// </summary>
        private List<string> _userNames;

        public UserPasswordSetting(List<string> userNames)
        {
            _userNames = userNames;
            InitializeComponent();
        }

        protected override void OnLoad(EventArgs e)
        {
            txtUsers.Text = string.Join(Environment.NewLine, _userNames.ToArray());
            btnOK.Enabled = _userNames.Count > 0;
            // The whole loop sits in one try, so a single failed lookup leaves all three boxes
            // unset by this method, though the form is still registered and base.OnLoad still
            // runs.
            try
            {
                List<UserInfo> settings = new List<UserInfo>();
                UserBC bc = new UserBC();
                foreach (string userName in _userNames)
                {
                    settings.Add(bc.GetUserPasswordSettingsByUserName(userName));
                }
                ShowSetting(chkNeverExpires, settings.ConvertAll(u => u.NeverExpires));
                ShowSetting(chkMustChange, settings.ConvertAll(u => u.MustChange));
                ShowSetting(chkCannotChange, settings.ConvertAll(u => u.CannotChange));
            }
            catch (Exception ex)
            {
                ExceptionHelper.ProcessException(ex, "Presentation");
                MessageBoxEx.ShowErrorMessage(Constants.DATALOADING_ERROR);
            }
            UIFactory.Instance.AddForm(this);
            base.OnLoad(e);
        }

        private static void ShowSetting(CheckBox box, List<bool> values)
        {
            // An empty list never calls the predicate, so it counts as not mixed and the next
            // line's Count check gives Unchecked; for example true,false,true is mixed and shows
            // Indeterminate.
            bool mixed = values.Exists(v => v != values[0]);
            box.ThreeState = mixed;
            box.CheckState = mixed ? CheckState.Indeterminate : (values.Count > 0 && values[0] ? CheckState.Checked : CheckState.Unchecked);
        }

        /// <summary>
        /// Writes one setting to each user's Live/DbLogin Passwords branch, where the server and
        /// UserBC read it; a box in the mixed state is left out. Returns the first error code.
        /// </summary>
        private static int SaveSetting(List<string> userNames, string name, CheckState state)
        {
            if (state == CheckState.Indeterminate)
                return 0;
            // For MustChange checked this builds <MustChange>1</MustChange>, which is written
            // under Passwords\MustChange.
            string xml = string.Format("<{0}>{1}</{0}>", name, state == CheckState.Checked ? 1 : 0);
            int result = 0;
            foreach (string userName in userNames)
            {
                int ret = DbLoginIf.DbCSSetUserAppBranchXML(userName, "Live", "DbLogin", @"Passwords\" + name, 1, xml);
                // Every user is written even after a failure; result keeps the first nonzero code,
                // so codes 0, 5, 7 give 5.
                if (result == 0)
                    result = ret;
            }
            return result;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            int result = SaveSetting(_userNames, "NeverExpires", chkNeverExpires.CheckState);
            int ret = SaveSetting(_userNames, "MustChange", chkMustChange.CheckState);
            // All three settings are saved even if an earlier one failed, and the first nonzero
            // code among them is the one reported; writes that succeeded are not undone.
            result = result != 0 ? result : ret;
            ret = SaveSetting(_userNames, "CannotChange", chkCannotChange.CheckState);
            result = result != 0 ? result : ret;
            if (result != 0)
            {
                MessageBoxEx.ShowErrorMessage(Constants.SAVEDATA_ERROR + Environment.NewLine + new ServerBC().ConvertErrorCodeToString(result));
                return;
            }
            DialogResult = DialogResult.OK;
            Close();
        }

        private void UserPasswordSetting_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.F1)
            {
                HelpFile.GetHelp(this, "18", "", e.KeyCode.ToString());
                e.Handled = true;
            }
        }
    }
}
