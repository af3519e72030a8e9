/*
 * Runs one message loop over two forms. The loop starts on the second constructor form; when a
 * FaxSendView closes with IsPdrvRaiseAdmin set, the first form becomes MainForm and is shown
 * instead of the loop ending.
 */
using System;
using System.Windows.Forms;

namespace SolviFen.Presentation.Helpers
{
    public class SolviFenAppContext : ApplicationContext
    {
        private Form mainForm;

        public SolviFenAppContext(Form mainForm, Form subForm)
            : base(subForm)
        {
            this.mainForm = mainForm;
            // Hooked by hand because the first form is not MainForm at first. Its close still
            // reaches the override, and a sender that is not a flagged send view ends the loop.
            mainForm.FormClosed += new FormClosedEventHandler(mainForm_FormClosed);
        }

        private void mainForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            OnMainFormClosed(sender, null);
        }

        protected override void OnMainFormClosed(object sender, EventArgs e)
        {
            if (sender is FaxSendView && FaxSendView.IsPdrvRaiseAdmin)
            {
                // Pdrv 'Admin' button pressed. Close 'FaxSend' dialog and enable 'FaxAdmin' dialog
                MainForm = mainForm;
                MainForm.Show();
            }
            else
            {
                base.OnMainFormClosed(sender, e);
            }
        }
    }
}
