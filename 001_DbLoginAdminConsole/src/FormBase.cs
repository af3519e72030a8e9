/*
 * Base form for the console: it loads an icon whose path comes from configuration, and gives
 * subclasses LoadFormState and SaveFormState hooks. These run when the form loads and when it
 * starts to close.
 */
using System;
using System.Windows.Forms;
using System.Configuration;
using System.IO;
using System.Drawing;

namespace DbLogin.AdminConsole
{
    public class FormBase : Form
    {
        public FormBase(): base()
        {   
            // change application icon
            try
            {
                // If the icon path is missing, the file does not exist or it cannot be loaded, the
                // default icon stays.
                string applicationIconFile = ConfigurationManager.AppSettings["ApplicationIcon"];
                if (File.Exists(applicationIconFile))
                {
                    this.Icon = new Icon(applicationIconFile);
                }
            }
            catch
            {
            }
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            // State is restored after base.OnLoad, so Load event handlers run first.
            this.LoadFormState();
        }
        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            // State is saved before the FormClosing event, so it is saved even when a handler
            // cancels the close.
            this.SaveFormState();
            base.OnFormClosing(e);
        }

        protected virtual void SaveFormState()
        {
        }
        protected virtual void LoadFormState()
        {
        }
    }
}
