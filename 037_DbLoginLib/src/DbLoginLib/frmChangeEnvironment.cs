/*
 * Dialog that lets the user pick an environment for the running application and optionally make it
 * their default. The constructor's Hashtable supplies CurrLanguage, UserName, DefaultEnv and
 * CurrEnv, which are read throughout. On load the combo is filled from the user's XML data,
 * keeping only environments whose nodes list this application. On OK the stored default is written
 * only when it changes, then the current environment is set, the changeEnvironment handler gets
 * the chosen name, and the dialog closes with OK. Guest sessions read data under "guest" and get a
 * disabled default checkbox.
 */
using System;
using System.Text;
using System.Windows.Forms;
using Infragistics.Win;
using System.Collections;
using System.Xml;
using DbLoginLib.Util;
using SyriRia;


namespace DbLoginLib
{
    public partial class frmChangeEnvironment : Form
    {
        #region parameters

        /// <summary>
        /// Replaced by the Hashtable passed to the constructor; its keys are read by load, OK and
        /// the combo handler.
        /// </summary>
        private Hashtable m_hasParam = new Hashtable();
        /// <summary>
        /// Backing delegate shared by the m_changeEnvironment event and the changeEnvironment
        /// property; btnOK_Click invokes it.
        /// </summary>
        private ChangeEnvironment m_changeEnvironmentHandler;
        #endregion


        public frmChangeEnvironment()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Registers the form for translation before applying the language, so ApplyCulture can
        /// retranslate it; registration only takes effect if UI resources were already loaded.
        /// </summary>
        public frmChangeEnvironment(Hashtable hasParam)
        {
            InitializeComponent();
            UIStrings.Instance.AddForm(this);

            //change language
            MessageStrings.Instance.ApplyCulture(new System.Globalization.CultureInfo(hasParam["CurrLanguage"].ToString()));
            UIStrings.Instance.ApplyCulture(new System.Globalization.CultureInfo(hasParam["CurrLanguage"].ToString()));

            // GetEntryAssembly can be null when the process was not started from a managed entry
            // point, and then the designer icon stays; otherwise the executable's icon replaces
            // it.
            System.Reflection.Assembly assembly = System.Reflection.Assembly.GetEntryAssembly();
            if (null != assembly)
            {
                this.Icon = System.Drawing.Icon.ExtractAssociatedIcon(assembly.Location);
            }

            m_hasParam = hasParam;

            this.chkDefaultEnvironment.Enabled = !(Session.Instance().IsGuestUser());
        }

        /// <summary>
        /// Synchronized makes add and remove lock on this form, so concurrent subscriptions do not
        /// lose handlers.
        /// </summary>
        public event ChangeEnvironment m_changeEnvironment
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                m_changeEnvironmentHandler += value;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                m_changeEnvironmentHandler -= value;
            }
        }

        /// <summary>
        /// Shares the event's delegate; assigning replaces every handler subscribed through the
        /// event.
        /// </summary>
        public ChangeEnvironment changeEnvironment
        {
            get
            {
                return m_changeEnvironmentHandler;
            }
            set
            {
                m_changeEnvironmentHandler = value;
            }
        }

        /// <summary>
        /// Settings are written before the handler runs; if any step throws, its message is shown,
        /// later steps are skipped and the dialog stays open.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            try
            {
                string strUserName = Session.Instance().IsGuestUser() ? "guest" : m_hasParam["UserName"].ToString();

                SetUserAppSettingsXML(strUserName, this.cbEnvironment.Text);

                changeEnvironment(this.cbEnvironment.Text);

                this.DialogResult = DialogResult.OK;

                Close();
            }
            catch (System.Exception ext)
            {
                MessageBox.Show(ext.Message, "DbAuthorise", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Writes the default only when IsChanged reports a new value, then always sets the current
        /// environment; any nonzero return code becomes an exception carrying the library's message
        /// text.
        /// </summary>
        public bool SetUserAppSettingsXML(string userName, string envName)
        {
            #region set new application setting of current user.
            int nRet = -1;

            string strNewDeaultEnv = string.Empty;

            if (IsChanged(ref strNewDeaultEnv) == true)
            {
                nRet = DbLoginIf.DbCSSetCurUserDefaultEnvironment(strNewDeaultEnv);

                if (nRet != 0)
                {
                    throw new System.Exception(DbLoginIf.ConvertErrorToString(nRet));
                }
            }
            nRet = DbLoginIf.DbCSSetCurEnvironment(envName);

            if (nRet != 0)
            {
                throw new System.Exception(DbLoginIf.ConvertErrorToString(nRet));
            }
            #endregion

            return true;
        }

        /// <summary>
        /// Works out the default to store. Checked: the selected environment. Unchecked: "Live" if
        /// the selection was the default, else the old default. E.g. old "Test", selected "Test",
        /// unchecked gives "Live" and true; old "Test", selected "Prod", unchecked gives "Test" and
        /// false.
        /// </summary>
        private bool IsChanged(ref string newDefEnv)
        {
            string oldDeaultEnv = m_hasParam["DefaultEnv"].ToString();

            string strNewDefaultEnv = this.cbEnvironment.Text;

            if (this.chkDefaultEnvironment.Checked)
            {
                newDefEnv = strNewDefaultEnv;
            }
            else
            {
                if (oldDeaultEnv == strNewDefaultEnv)
                {
                    newDefEnv = "Live"; //default environment for new user
                }
                else
                {
                    newDefEnv = oldDeaultEnv;
                }
            }

            if (oldDeaultEnv != newDefEnv)
            {
                return true;
            }

            return false;

        }

        /// <summary>
        /// E.g. "Live" becomes &lt;DefaultEnvironment&gt;Live&lt;/DefaultEnvironment&gt;.
        /// </summary>
        private string buildDefaultEvn(string envName)
        {
            return string.Format("<DefaultEnvironment>{0}</DefaultEnvironment>", envName);
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void frmChangeEnvironment_Load(object sender, EventArgs e)
        {
            #region load environment list
            BuildEvironmentList();
            #endregion

            // OK starts disabled when nothing is selected or the list is empty.
            cbEnvironment.Text = m_hasParam["CurrEnv"].ToString();

            if (this.cbEnvironment.Text == "" || this.cbEnvironment.Items.Count == 0)
                this.btnOK.Enabled = false;
            else
                this.btnOK.Enabled = true;
        }

        private void BuildEvironmentList()
        {
            XmlNodeList nodeList = null;

            // Guest sessions read the data stored under "guest" instead of the caller's user name.
            string strUserName = Session.Instance().IsGuestUser() ? "guest" : m_hasParam["UserName"].ToString();

            nodeList = GetUserXmlNodeByName(strUserName);

            if (null != nodeList)
            {
                foreach (XmlNode noda in nodeList)
                {
                    // Cleared once per USERDATA node, so only the last node's environments remain
                    // in the list.
                    this.cbEnvironment.Items.Clear();
                    foreach (XmlNode node in noda.ChildNodes)
                    {
                        if (true == ExistApplicationNameInEnvironmentNode(node))
                        {
                            // Each child element name of USERDATA is shown as an environment, with
                            // the stored default in bold.
                            ValueListItem valueItem = new ValueListItem(node.Name);
                            if (node.Name == m_hasParam["DefaultEnv"].ToString())
                                valueItem.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True;
                            this.cbEnvironment.Items.Add(valueItem);
                        }
                    }
                }
            }

        }

        /// <summary>
        /// Matches an environment node's child element names against Application.ProductName after
        /// lower-casing both. Nodes without children never match, and two listed console names
        /// accept any other node. Several listed product names share one child name, and any
        /// product not listed matches a child named like itself.
        /// </summary>
        private bool ExistApplicationNameInEnvironmentNode(XmlNode envNode)
        {
            #region
            if (envNode.ChildNodes.Count == 0) return false;
            if (Application.ProductName.ToLower() == "dblogin admin console"
                || Application.ProductName.ToLower() == "green meter console") return true;

            foreach (XmlNode subNode in envNode.ChildNodes)
            {
                if (Application.ProductName.ToLower() == "blob type manager"
                    || Application.ProductName.ToLower() == "dbquery"
                    || Application.ProductName.ToLower() == "failed entry manager"
                    || Application.ProductName.ToLower() == "dbarchive index manager"
                    || Application.ProductName.ToLower() == "dbdeposit client"
                    || Application.ProductName.ToLower() == "dbarchive export")
                {
                    if (subNode.Name.ToLower() == "dbarchive")
                        return true;
                }
                else if (Application.ProductName.ToLower() == "dbauthorise"
                    || Application.ProductName.ToLower() == "dbwebauth")
                {
                    if (subNode.Name.ToLower() == "dbauthorise")
                        return true;
                }
                else if (Application.ProductName.ToLower() == "dbcapture admin"
                    || Application.ProductName.ToLower() == "dbcapture export"
                    || Application.ProductName.ToLower() == "dbcapture client")
                {
                    if (subNode.Name.ToLower() == "dbcapture")
                        return true;
                }
                else if (Application.ProductName.ToLower() == "dbmailadmin")
                {
                    if (subNode.Name.ToLower() == "dbmail")
                        return true;
                }
                else if (subNode.Name.ToLower() == Application.ProductName.ToLower())
                {
                    return true;
                }
            }

            return false;
            #endregion
        }


        #region DbLogin xml files operating API

        #region DbCSGetUserXML 获取USER.XML文件中相应USERNAME的USERDATA节点的IX XML
        /** DbCSGetUserXML 获取USER.XML文件中相应USERNAME的USERDATA节点的IX XML--输出自己分配的buffer：
 @param UserName (in)：将与USER的属性USERNAME进行比较的字符串
 @param Result (out)： 输出自己分配的 buffer
否则
重新分配合适的IX XML大小的BUFFER,并设置BufSize为合适的大小

 @return
 @date 2006-08-12
  */
        public string DbCSGetUserXML(string userName)
        {
            int nRet = -1;

            // Starts with a 32000-character buffer; nBufferlen is passed by ref so the call can
            // report the size needed for the single retry below.
            StringBuilder stbUserInfo = new StringBuilder(32000);
            int nBufferlen = stbUserInfo.Capacity;
            nRet = DbLoginIf.DbCSGetUserXML(userName, stbUserInfo, ref nBufferlen);
            if (nRet == 13)
            {
                // get correct length and re-allocate buffer
                stbUserInfo = new StringBuilder(nBufferlen);
                nRet = DbLoginIf.DbCSGetUserXML(userName, stbUserInfo, ref nBufferlen);
            }

            try
            {
                if (nRet != 0)
                {
                    throw new System.Exception(DbLoginIf.ConvertErrorToString(nRet));
                }
            }
            catch
            {
            }

            return stbUserInfo.ToString();
        }
        #endregion DbCSGetUserXML 获取USER.XML文件中相应USERNAME的USERDATA节点的IX XML


        #region GetUserXmlNodeByName 获取USER.XML文件中相应USERNAME的USERDATA节点列表
        /** GetUserXmlNodeByName 获取USER.XML文件中相应USERNAME的USERDATA节点列表
 \param name (in)：用户名

 \return USERDATA节点列表, 失败时返回 null
 \date 2008-06-25
  */
        public XmlNodeList GetUserXmlNodeByName(string name)
        {
            string userName = string.Empty;
            string xmlUserInfo = string.Empty;
            XmlNodeList userInfoNodas = null;

            //IN string name
            userName = name;

            XmlDocument xmlDoc = new XmlDocument();
            // With no resolver, LoadXml does not fetch external resources such as DTDs.
            xmlDoc.XmlResolver = null;
            try
            {
                xmlUserInfo = this.DbCSGetUserXML(userName);

                xmlDoc.LoadXml(xmlUserInfo);
                // Any failure, including malformed or empty XML, leaves the result null, which
                // BuildEvironmentList treats as no environments.
                userInfoNodas = xmlDoc.DocumentElement.SelectNodes("USERDATA");
            }
            catch (System.Exception)
            {
            }
            return userInfoNodas;
        }
        #endregion GetUserXmlNodeByName 获取USER.XML文件中相应USERNAME的USERDATA节点列表

        #endregion DbLogin xml files operating API


        #region cbEnvironment ValueChange event
        private void cbEnvironment_ValueChanged(object sender, EventArgs e)
        {
            if (cbEnvironment.Text != "")
            {
                this.btnOK.Enabled = true;
                // Ticks the box whenever the selection is the stored default, so IsChanged sees no
                // change unless the user alters it.
                this.chkDefaultEnvironment.Checked = cbEnvironment.Text == m_hasParam["DefaultEnv"].ToString();
            }
            else
                this.btnOK.Enabled = false;
        }
        #endregion
    }
}
