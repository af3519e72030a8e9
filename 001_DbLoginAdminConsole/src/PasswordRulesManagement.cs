/*
 * Edits the password rules through SyriRia.DbLoginIf. On load, the current rules are read as one
 * string and split into four numeric editors; on OK, the editors are joined back into one string
 * and written. Each editor's NullText keeps its loaded value, so the Leave handlers can restore it
 * when the user clears the field. Before saving, a check makes sure the number of group types is
 * not greater than the minimum length.
 */
using System;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinToolTip;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;

namespace DbLogin.AdminConsole
{
    public partial class PasswordRulesManagement : FormBase
    {
        public PasswordRulesManagement()
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
        }
        private void btnOK_Click(object sender, EventArgs e)
        {
            if (!ValidateRule())
            {
                return;
            }

            // Builds a string of letter-prefixed values in the order a, g, m, r. For example,
            // aging 90, group types 3, minimum length 8 and remember 5 give "a90g3m8r5".
            StringBuilder tag = new StringBuilder();
            tag.Append("a");
            tag.Append(txtAgingDays.Value.ToString());
            tag.Append("g");
            tag.Append(txtMinGroupTypes.Value.ToString());
            tag.Append("m");
            tag.Append(txtMinLength.Value.ToString());
            tag.Append("r");
            tag.Append(txtRememberCount.Value.ToString());

            int iRet = SyriRia.DbLoginIf.DbCSSetPWRules(tag.ToString());
            // A nonzero return counts as failure: the error message is shown, but the dialog still
            // closes.
            if (iRet != 0)
            {
                MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("SAVEDATA_ERROR"));
            }

            Close();
        }
        /// <summary>
        /// Validate the MinGroupTypes can not greater than MinLength
        /// </summary>
        private bool ValidateRule()
        {
            // Clears any mark left by an earlier failed attempt, so a corrected value no longer
            // shows the error.
            errorProvider1.Clear();

            // Convert.ToInt32 turns a null value into 0. A minimum length of 2 with 3 group types
            // fails and marks the group-types editor, while equal values pass.
            int minLength = Convert.ToInt32(txtMinLength.Value);
            int minGroupTypes = Convert.ToInt32(txtMinGroupTypes.Value);

            if (minGroupTypes > minLength)
            {
                errorProvider1.SetError(txtMinGroupTypes, MessageFactory.GetString("PasswordRuleValidate"));
                return false;
            }

            return true;
        }
        private void PasswordRulesManagement_Load(object sender, EventArgs e)
        {
            // The buffer's capacity is passed by reference as the size the call may fill. On a
            // nonzero return, the editors keep their designer state.
            StringBuilder tag = new StringBuilder(32000);
            int capacity = tag.Capacity;
            int iRet = SyriRia.DbLoginIf.DbCSGetPWRules(tag, ref capacity);
            if (iRet == 0)
            {
                string str = tag.ToString();
                this.txtAgingDays.Value = SyriRia.DbLoginIf.GetPWAgingDays(str);
                // Copying the loaded value into NullText keeps it as the fallback that the Leave
                // handler restores.
                this.txtAgingDays.NullText = this.txtAgingDays.Value.ToString();

                this.txtMinLength.Value = SyriRia.DbLoginIf.GetPWMinLength(str);
                this.txtMinLength.NullText = this.txtMinLength.Value.ToString();

                this.txtRememberCount.Value = SyriRia.DbLoginIf.GetPWRememberCount(str);
                this.txtRememberCount.NullText = this.txtRememberCount.Value.ToString();

                this.txtMinGroupTypes.Value = SyriRia.DbLoginIf.GetPWMinGroupTypes(str);
                this.txtMinGroupTypes.NullText = this.txtMinGroupTypes.Value.ToString();
            }

            InitializeToolTipInfo();
        }
        /// <summary>
        /// Make the minimum group types tool tip
        /// </summary>
        private void InitializeToolTipInfo()
        {
            string sTitle = MessageFactory.GetString("MINGROUPTYPES_TITLE");
            string sText = MessageFactory.GetString("MINGROUPTYPES_TOOLTIP");
            // Turns each literal backslash-n pair in the resource text into a real line break; a
            // missing text becomes an empty string.
            sText = !string.IsNullOrEmpty(sText) ? sText.Replace(@"\n", Environment.NewLine) :
                        string.Empty;

            UltraToolTipInfo ultraToolTipInfo1 = new UltraToolTipInfo(sText,
                ToolTipImage.Info, sTitle, DefaultableBoolean.True);
            ultraToolTipInfo1.Appearance.BackColor = Color.White;
            ultraToolTipInfo1.Appearance.BackColor2 = Color.Chartreuse;
            ultraToolTipInfo1.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Circular;
            ultraToolTipInfo1.Appearance.ForeColor = Color.Black;

            // The same tooltip is attached to both the editor and its label.
            ultraToolTipManager1.SetUltraToolTip(this.txtMinGroupTypes, ultraToolTipInfo1);
            ultraToolTipManager1.SetUltraToolTip(this.lblMinGroupTypes, ultraToolTipInfo1);
        }
        private void txtMinLength_Leave(object sender, EventArgs e)
        {
            // A cleared field shows up here as an empty string, so the value loaded at startup,
            // kept in NullText, is put back into the editor.
            if (this.txtMinLength.Value.ToString() == "")
            {
                this.txtMinLength.Value = this.txtMinLength.NullText;
            }
        }
        private void txtMinGroupTypes_Leave(object sender, EventArgs e)
        {
            if (this.txtMinGroupTypes.Value.ToString() == "")
            {
                this.txtMinGroupTypes.Value = this.txtMinGroupTypes.NullText;
            }
        }
        private void txtRememberCount_Leave(object sender, EventArgs e)
        {
            if (this.txtRememberCount.Value.ToString() == "")
            {
                this.txtRememberCount.Value = this.txtRememberCount.NullText;
            }
        }
        private void txtAgingDays_Leave(object sender, EventArgs e)
        {
            // Same restore as the other three editors, applied to the expiry days.
            if (this.txtAgingDays.Value.ToString() == "")
            {
                this.txtAgingDays.Value = this.txtAgingDays.NullText;
            }
        }
    }
}
