/*
 * Asks which process to run after editing a configuration file, and whether to view the modem
 * status. OK raises OnUpdateDbModemOptions with the chosen option and the checkbox state, then
 * closes; Cancel closes without raising it. Option positions 0, 1 and 2 map to ModemAndRestart,
 * Modem and Nothing, so the item order set in the designer must match GetModemOption.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using SolviFen.Presentation.Helpers;

using SolviFen.BusinessEntities;
using SolviFen.BusinessEntities.Enum;
using Infragistics.Win.UltraWinEditors;
using ZALBEREN.Globalization;

namespace SolviFen.Presentation
{
    public partial class OptionMessageBoxView : BaseForm
	{
        #region Constructor Region
        public OptionMessageBoxView()
		{
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
            rdoProcess.CheckedIndex = 0;
            //For ModemOption.ModemAndRestart
		}

        #endregion

        #region Events

        public event UpdateDbModemOptionsDelegate OnUpdateDbModemOptions;
        #endregion

        #region Events Handler

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            if (OnUpdateDbModemOptions != null)
            {
                // If no handler is attached, OK only closes the dialog.
                OnUpdateDbModemOptions(GetModemOption(), chkViewModemStatus.Checked);
            }
            Close();
        }

        /// <summary>
        /// Choosing "Nothing" at index 2 disables the status checkbox; any other choice enables it
        /// again.
        /// </summary>
        private void rdoProcess_ValueChanged(object sender, EventArgs e)
        {
            //"Nothing"
            if (rdoProcess.CheckedIndex == 2)
            {
                //modem and modem service will not run, view modem status is not applicable
                this.chkViewModemStatus.Enabled = false;
            }
            else
            {
                this.chkViewModemStatus.Enabled = true;
            }
        }
        #endregion

        #region Supporting method

        /// <summary>
        /// Any index other than 0 or 1, including -1 when nothing is checked, yields Nothing.
        /// </summary>
        private ModemConfigureType GetModemOption()
        {
            if (rdoProcess.CheckedIndex == 0)
            {
                return ModemConfigureType.ModemAndRestart;
            }
            else if (rdoProcess.CheckedIndex == 1)
            {
                return ModemConfigureType.Modem;
            }
            else //Nothing
            {   
                return ModemConfigureType.Nothing;
            }
        }

        #endregion

	}
}
