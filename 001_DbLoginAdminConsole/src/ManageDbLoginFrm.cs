/*
 * Edits the login-type flags held in the DbLogin server's application XML for one fixed
 * environment and application code. When the form is shown, it fetches the whole XML into appXML
 * and maps the Authentication node's children onto five checkboxes. On OK, it rebuilds that node's
 * children from the checkboxes and sends the entire document back, closing only if the server
 * reports success. appXML is the only state shared between loading and saving. When it is empty,
 * the display update, the XML rebuild and the save all do nothing.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using SyriRia;
using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using ZALBEREN.Infrastructure.Common;

namespace DbLogin.AdminConsole
{
    public class ManageDbLoginFrm : Form
    {
        private const string DBLOGIN_ENVIROVMENT = "Live";
        private const string DBLOGIN_APPCODE = "DbLogin";

        private IContainer components;
        private UltraCheckEditor uceAllowADUP;
        private UltraCheckEditor uceAllowADUser;
        private UltraCheckEditor uceAllowInternal;
        private UltraCheckEditor uceAllowGuest;
        private UltraCheckEditor uceInsecureAD;
        private UltraButton btnCancel;
        private UltraButton btnOK;
        private UltraLabel rebootLabel;

        /// <summary>
        /// Holds the complete application XML between the fetch on Shown and the save on OK. It
        /// stays empty if the fetch failed.
        /// </summary>
        string appXML = "";

        public ManageDbLoginFrm()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.uceAllowADUP = new UltraCheckEditor();
            this.uceAllowADUser = new UltraCheckEditor();
            this.uceAllowInternal = new UltraCheckEditor();
            this.uceAllowGuest = new UltraCheckEditor();
            this.uceInsecureAD = new UltraCheckEditor();
            this.btnCancel = new UltraButton();
            this.btnOK = new UltraButton();
            this.rebootLabel = new UltraLabel();
            this.SuspendLayout();
            // 
            // uceAllowADUP
            // 
            this.uceAllowADUP.Location = new Point(12, 12);
            this.uceAllowADUP.Name = "uceAllowADUP";
            this.uceAllowADUP.Size = new Size(360, 20);
            this.uceAllowADUP.TabIndex = 0;
            this.uceAllowADUP.Text = "Allow active directory authentication";
            // 
            // uceAllowADUser
            // 
            this.uceAllowADUser.Location = new Point(12, 38);
            this.uceAllowADUser.Name = "uceAllowADUser";
            this.uceAllowADUser.Size = new Size(360, 20);
            this.uceAllowADUser.TabIndex = 1;
            this.uceAllowADUser.Text = "Allow current windows user login";
            // 
            // uceAllowInternal
            // 
            this.uceAllowInternal.Location = new Point(12, 64);
            this.uceAllowInternal.Name = "uceAllowInternal";
            this.uceAllowInternal.Size = new Size(360, 20);
            this.uceAllowInternal.TabIndex = 2;
            this.uceAllowInternal.Text = "Allow internal user login";
            // 
            // uceAllowGuest
            // 
            this.uceAllowGuest.Location = new Point(12, 90);
            this.uceAllowGuest.Name = "uceAllowGuest";
            this.uceAllowGuest.Size = new Size(360, 20);
            this.uceAllowGuest.TabIndex = 3;
            this.uceAllowGuest.Text = "Allow guest login";
            // 
            // uceInsecureAD
            // 
            this.uceInsecureAD.Location = new Point(12, 116);
            this.uceInsecureAD.Name = "uceInsecureAD";
            this.uceInsecureAD.Size = new Size(360, 20);
            this.uceInsecureAD.TabIndex = 4;
            this.uceInsecureAD.Text = "Use insecure AD Authentication";
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point(195, 163);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(75, 23);
            this.btnCancel.TabIndex = 11;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            // 
            // btnOK
            // 
            this.btnOK.Location = new Point(114, 163);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new Size(75, 23);
            this.btnOK.TabIndex = 10;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            // 
            // rebootLabel
            // 
            this.rebootLabel.Location = new Point(12, 119);
            this.rebootLabel.Name = "rebootLabel";
            this.rebootLabel.Size = new Size(360, 23);
            this.rebootLabel.TabIndex = 12;
            this.rebootLabel.Text = "You must restart the DbLogin server for changes to take effect";
            // 
            // ManageDbLoginFrm
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleMode = AutoScaleMode.Inherit;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(384, 198);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.uceInsecureAD);
            this.Controls.Add(this.uceAllowGuest);
            this.Controls.Add(this.uceAllowInternal);
            this.Controls.Add(this.uceAllowADUser);
            this.Controls.Add(this.uceAllowADUP);
            this.Controls.Add(this.rebootLabel);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "ManageDbLoginFrm";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Setup Login Types";
            this.Shown += new EventHandler(this.ManageDbLoginFrm_Shown);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Starts with a 32768-character buffer whose capacity goes in by reference. If the server
        /// answers ERR_NOT_ENOUGH_BFR_SPACE, it retries once with a new buffer of whatever size
        /// buffsize holds after the first call. Any other failure shows an error and returns an
        /// empty string, which makes the rest of the form inert.
        /// </summary>
        private string GetDbLoginAppXML()
        {
            int ret;
            StringBuilder appxmlbuff = new StringBuilder(32768);
            int buffsize = appxmlbuff.Capacity;

            ret = DbLoginIf.DbCSGetEnvAppXML(DBLOGIN_ENVIROVMENT, DBLOGIN_APPCODE, appxmlbuff, ref buffsize);
            if (ret == DbErrCodes.ERR_NOT_ENOUGH_BFR_SPACE)
            {
                appxmlbuff = new StringBuilder(buffsize);
                ret = DbLoginIf.DbCSGetEnvAppXML(DBLOGIN_ENVIROVMENT, DBLOGIN_APPCODE, appxmlbuff, ref buffsize);
            }
            if (ret != DbErrCodes.ERR_SUCCESS)
            {
                MessageBoxEx.ShowErrorMessage(string.Format(MessageFactory.GetString("ERR_GETTING_XML", "Error {0} getting XML from DbLogin server"), ret));
                return "";
            }

            return appxmlbuff.ToString();
        }

        /// <summary>
        /// A missing child element or empty text gives defaultValue. Otherwise any nonzero integer
        /// counts as true: "0" gives false, while "1" or "2" gives true. This matches the 1/0
        /// values that UpdateXMLFromDisplay writes.
        /// </summary>
        private bool XMLNodeToBool(XmlNode node, string childName, bool defaultValue)
        {
            if (node[childName] == null)
            {
                return defaultValue;
            }
            string val = node[childName].InnerText;
            if (string.IsNullOrEmpty(val))
            {
                return defaultValue;
            }
            else
            {
                if (CommonHelper.ToInt32(val) == 0)
                    return false;
                else
                    return true;
            }
        }

        private void UpdateDisplayFromXML()
        {
            if (string.IsNullOrEmpty(appXML))
            {
                return;
            }

            XmlDocument xmlDoc = new XmlDocument();
            // With no resolver, LoadXml does not fetch external DTDs or entities referenced by the
            // server's XML.
            xmlDoc.XmlResolver = null;
            try
            {
                xmlDoc.LoadXml(appXML);
                XmlNode node = xmlDoc.DocumentElement.SelectSingleNode("/DbLogin/CONFIGURATION/Authentication");
                // With no Authentication node, every option is shown unchecked rather than keeping
                // earlier state.
                if (node == null)
                {
                    uceAllowADUP.Checked = false;
                    uceAllowADUser.Checked = false;
                    uceAllowGuest.Checked = false;
                    uceAllowInternal.Checked = false;
                    uceInsecureAD.Checked = false;
                    return;
                }

                uceAllowADUP.Checked = XMLNodeToBool(node, "AllowADUPLogin", false);
                uceAllowADUser.Checked = XMLNodeToBool(node, "AllowADUserLogin", false);
                uceAllowGuest.Checked = XMLNodeToBool(node, "AllowGuestLogin", false);
                uceAllowInternal.Checked = XMLNodeToBool(node, "AllowInternalLogin", false);
                uceInsecureAD.Checked = XMLNodeToBool(node, "InsecureADAuthentication", false);
            }
            catch (Exception e)
            {
                // On a parse failure, the checkboxes keep their previous state and appXML is left
                // as fetched.
                MessageBox.Show(e.Message + Environment.NewLine + e.StackTrace);
            }
        }

        /// <summary>
        /// Replaces all children of the Authentication node, so any other elements stored there are
        /// dropped. AllowADTokenLogin is always written as 1. If the node is absent, appXML is left
        /// untouched, and OK still sends the original XML.
        /// </summary>
        private void UpdateXMLFromDisplay()
        {
            if (string.IsNullOrEmpty(appXML))
            {
                return;
            }

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.XmlResolver = null;
            try
            {
                xmlDoc.LoadXml(appXML);
                XmlNode node = xmlDoc.DocumentElement.SelectSingleNode("/DbLogin/CONFIGURATION/Authentication");
                if (node != null)
                {
                    string newVals = "";
                    if (uceAllowADUP.Checked)
                    {
                        newVals += "<AllowADUPLogin>1</AllowADUPLogin>" + Environment.NewLine;
                    }
                    else
                    {
                        newVals += "<AllowADUPLogin>0</AllowADUPLogin>" + Environment.NewLine;
                    }

                    if (uceAllowADUser.Checked)
                    {
                        newVals += "<AllowADUserLogin>1</AllowADUserLogin>" + Environment.NewLine;
                    }
                    else
                    {
                        newVals += "<AllowADUserLogin>0</AllowADUserLogin>" + Environment.NewLine;
                    }

                    if (uceAllowGuest.Checked)
                    {
                        newVals += "<AllowGuestLogin>1</AllowGuestLogin>" + Environment.NewLine;
                    }
                    else
                    {
                        newVals += "<AllowGuestLogin>0</AllowGuestLogin>" + Environment.NewLine;
                    }

                    if (uceAllowInternal.Checked)
                    {
                        newVals += "<AllowInternalLogin>1</AllowInternalLogin>" + Environment.NewLine;
                    }
                    else
                    {
                        newVals += "<AllowInternalLogin>0</AllowInternalLogin>" + Environment.NewLine;
                    }

                    if (uceInsecureAD.Checked)
                    {
                        newVals += "<InsecureADAuthentication>1</InsecureADAuthentication>" + Environment.NewLine;
                    }
                    else
                    {
                        newVals += "<InsecureADAuthentication>0</InsecureADAuthentication>" + Environment.NewLine;
                    }
                    //this item is always written as enabled
                    newVals += "<AllowADTokenLogin>1</AllowADTokenLogin>";

                    // Assigning InnerXml parses the fragment, so the built string must stay
                    // well-formed. Each value is a fixed literal here.
                    node.InnerXml = newVals;
                    // appXML changes only after the rebuild succeeds. After an exception, the
                    // unmodified fetched text is what btnOK_Click sends.
                    appXML = xmlDoc.OuterXml;
                }
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message + Environment.NewLine + e.StackTrace);
            }
        }

        private void ManageDbLoginFrm_Shown(object sender, EventArgs e)
        {
            UIFactory.Instance.AddForm(this);
            // Servers below version 7 get the restart notice in place of the insecure-AD checkbox,
            // which sits at nearly the same position. The hidden checkbox's state is still written
            // on save.
            rebootLabel.Visible = DbLoginIf.DbCSGetServerVer() < 7;
            uceInsecureAD.Visible = !rebootLabel.Visible;
            uceInsecureAD.Enabled = !rebootLabel.Visible;
            // The fetch must run before UpdateDisplayFromXML, which reads appXML.
            appXML = GetDbLoginAppXML();
            UpdateDisplayFromXML();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            UpdateXMLFromDisplay();

            // An empty appXML means the fetch failed and its error was already shown. The form
            // then stays open without sending anything.
            if (!string.IsNullOrEmpty(appXML))
            {
                int ret = DbLoginIf.DbCSSetEnvAppXML(DBLOGIN_ENVIROVMENT, DBLOGIN_APPCODE, appXML);
                if (ret == DbErrCodes.ERR_SUCCESS)
                {
                    this.Close();
                }
                else
                {
                    // On failure the dialog stays open, so the user can retry OK or cancel.
                    MessageBoxEx.ShowErrorMessage(string.Format(MessageFactory.GetString("ERR_GETTING_XML", "Error {0} setting XML on DbLogin server"), ret));
                }
            }
        }
    }
}
