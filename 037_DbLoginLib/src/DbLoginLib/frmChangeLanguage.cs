/*
 * Shows a dialog where the user picks a display language from a list passed in through a
 * Hashtable, and can save it as the user's default. The constructor reads CurrLanguage to localize
 * the dialog itself. Load fills the combo from LanguageList and bolds the stored DefaultLanguage,
 * and ValueChanged keeps the OK button and default checkbox in step with the selection. On OK, the
 * choice is checked for Hindi font support, the default is written through DbLoginIf only when
 * IsChanged finds a difference, and then the new culture goes to the changeLanguage delegate and
 * to UIStrings and MessageStrings. Helpers also fetch a user's XML from DbLoginIf and parse its
 * USERDATA nodes.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Xml;
using System.Text;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using SyriRia;

using System.Globalization;

namespace DbLoginLib
{
	/// <summary>
	/// Dialog for choosing the display language.
	/// </summary>
	public class frmChangeLanguage : System.Windows.Forms.Form
	{
		private Infragistics.Win.Misc.UltraLabel ultraLabel1;
		private Infragistics.Win.UltraWinEditors.UltraComboEditor cbLanguage;
		private Infragistics.Win.Misc.UltraButton btnCancel;
		private Infragistics.Win.Misc.UltraButton btnOK;
		private System.ComponentModel.IContainer components = null;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkDefaultLanguage;
		/// <summary>
		/// Holds the caller's parameters; later code reads the keys CurrLanguage, UserName,
		/// EnvName, DefaultLanguage, LanguageList and AppName from it, so the keyed constructor
		/// must supply them.
		/// </summary>
		private System.Collections.Hashtable m_hasParam = new System.Collections.Hashtable();

		public frmChangeLanguage()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}
		
		public frmChangeLanguage(Hashtable hasParam)
		{
			InitializeComponent();

			UIStrings.Instance.AddForm(this);

			// Both string tables switch to the caller's current language before the form is shown,
			// so the dialog's own text is already localized.
			MessageStrings.Instance.ApplyCulture( new System.Globalization.CultureInfo( hasParam["CurrLanguage"].ToString() ));			
			UIStrings.Instance.ApplyCulture( new System.Globalization.CultureInfo( hasParam["CurrLanguage"].ToString() ));			

			//Use the icon of the entry executable for this window
			Assembly runningAssembly = System.Reflection.Assembly.GetEntryAssembly();
			// GetEntryAssembly is null when there is no managed entry point, such as under an
			// unmanaged host, so the icon from the resources is kept in that case.
			if(runningAssembly!=null)	
			{
				this.Icon = System.Drawing.Icon.ExtractAssociatedIcon(runningAssembly.Location);
			}			

			this.m_hasParam = hasParam;	
			// Guest users may switch language for now but cannot save a default.
			chkDefaultLanguage.Enabled = !Session.Instance().IsGuestUser();
		}

		private Util.ChangeLanguage changeLanguageHandler;
		/// <summary>
		/// The add and remove accessors are synchronized; the changeLanguage property below reads
		/// and replaces the same delegate directly.
		/// </summary>
		public event Util.ChangeLanguage m_changeLanguage
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { changeLanguageHandler += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { changeLanguageHandler -= value; }
		}
		public Util.ChangeLanguage changeLanguage { get{ return changeLanguageHandler; } set {changeLanguageHandler = value;}}	

		public bool AreExtendedFontsNeeded(string languageName)
		{
			//check if the Mangal font is installed for Hindi
			if (languageName.CompareTo("hi-IN") == 0)
			{
				// A missing registry value returns the "" default, which is read as the Mangal
				// font not being installed; every language other than hi-IN returns false.
				if (SyriRia.RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\Microsoft\Windows NT\CurrentVersion\Fonts", "Mangal (TrueType)", "") == "")
				{
					return true;
				}
			}

			return false;
		}

		private void frmChangeLanguage_HelpRequested(object sender, System.Windows.Forms.HelpEventArgs hlpevent)
		{
			MessageBox.Show(
"To install the extended language features of Windows, first open the \"Start\" menu, click \"Control Panel\" and select \"Regional and Language Options\".\r\n\r\nNext select the \"Languages\" tab and check \"Install files for complex script and right-to-left languages (including Thai)\" and click \"OK\".\r\n\r\nNote: you may need to restart your computer for this to take effect.", "Extended Language Help", MessageBoxButtons.OK, MessageBoxIcon.Information);		
		}


		private void btnOK_Click(object sender, System.EventArgs e)
		{
			try
			{
				//See if this language will require the user to install other aspects of Windows (currently for hindi fonts & support)
				bool bNeedExtendedLanguageSupport = AreExtendedFontsNeeded(cbLanguage.Value.ToString());
				// The box offers a Help button, and the form's HelpRequested handler shows the
				// install steps. Cancel leaves the dialog open with nothing saved.
				if (bNeedExtendedLanguageSupport == true)
				{
					DialogResult rcButton = MessageBox.Show("For this language to display properly, you will need to install extended language features of Windows. Click \"Help\" for details.", "Extended Language Selection", MessageBoxButtons.OKCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, 0, true);
					if (rcButton == DialogResult.Cancel)
					{
						return;
					}
				}
			
				//Store the user's default language if it changed
				SetUserAppSettingsXML(m_hasParam["UserName"].ToString(), cbLanguage.Value.ToString() );

				//Apply the selected language
				string newLang = cbLanguage.Value.ToString() == "UseWindowsDefault" ? "" : cbLanguage.Value.ToString();
				// A handler must be attached before OK is pressed; invoking a null delegate
				// throws, and the catch below shows that error. "UseWindowsDefault" becomes "",
				// which CultureInfo maps to the invariant culture.
				changeLanguage(newLang);
				UIStrings.Instance.ApplyCulture( new System.Globalization.CultureInfo( newLang ) );			
				MessageStrings.Instance.ApplyCulture( new System.Globalization.CultureInfo( newLang ) );			

				DialogResult = DialogResult.OK;
				Close();
			}
			catch(Exception ex)
			{
				// Any failure, including a failed default-language save, keeps the dialog open.
				// Because the save runs before the culture is applied, the UI stays unchanged
				// after a failure.
				MessageBox.Show(ex.Message,null,MessageBoxButtons.OK,MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// The result comes from IsChanged and the EnvName parameter. The method returns true, or
		/// throws with the converted error text when DbCSSetCurUserLanguage returns nonzero.
		/// </summary>
		public bool SetUserAppSettingsXML(string userName, string languageName)
		{
			int errorcode=-1;
			string newDefLang = string.Empty;
			bool changed = this.IsChanged(ref newDefLang);
			if(changed)
			{
				errorcode = SyriRia.DbLoginIf.DbCSSetCurUserLanguage(m_hasParam["EnvName"].ToString(), newDefLang);
				if(errorcode != 0)
				{
					throw new Exception(SyriRia.DbLoginIf.ConvertErrorToString(errorcode));
				}
			}
			return true;
		}

		private bool IsChanged(ref string newDefLang)
		{
			string oldDefLang = m_hasParam["DefaultLanguage"].ToString();
			string selectedLang = this.cbLanguage.Value.ToString();
			// Example: with the old default "de-DE" and "fr-FR" selected, checking the box gives
			// "fr-FR", which counts as changed. Leaving it unchecked gives "de-DE", which is not
			// changed. If "de-DE" is selected and the box is unchecked, the result is "", which
			// clears the stored default.
			newDefLang = chkDefaultLanguage.Checked ? selectedLang :
				(oldDefLang == selectedLang ? "" : oldDefLang);

			if(oldDefLang != newDefLang)
			{
				return true;
			}

			return false;
		}

		private string buildDefaultLanguage(string languageName)
		{
			return "<DefaultLanguage>" + languageName + "</DefaultLanguage>";
		}


		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}


		private void frmChangeLanguage_Load(object sender, System.EventArgs e)
		{
			BuildLanguageList();
			// An empty CurrLanguage means the Windows default, so the matching list entry is
			// selected.
			cbLanguage.Value = (m_hasParam["CurrLanguage"].ToString() == "") ? "UseWindowsDefault" : m_hasParam["CurrLanguage"].ToString();

			// OK stays disabled when nothing got selected or the list is empty.
			if( (cbLanguage.Text == "") || (cbLanguage.Items.Count == 0) )
				btnOK.Enabled = false;
			else
				btnOK.Enabled = true;
		}

		private void BuildLanguageList()
		{
			string strLanguageList = m_hasParam["LanguageList"].ToString();
			
			//Split the list which should be a csv list of languages codes.
			string[] arrLangCodes = strLanguageList.Split(',');
			cbLanguage.Items.Clear();

			foreach( string strLangCode in arrLangCodes )
			{
				//Format for list:    langCode^langName
				string[] arrLangVals = strLangCode.Split('^');	//langCode in index 0 and langName in index 1
					
				// Each entry has the form "code^name". Only the code is read; the display text is
				// looked up from MessageStrings by that code.
				ValueListItem vlistLanguage = new ValueListItem(arrLangVals[0], MessageStrings.GetString( arrLangVals[0] ));

				// An empty stored default is treated as "UseWindowsDefault", so exactly the entry
				// matching the saved default is shown in bold.
				if( (arrLangVals[0] == "UseWindowsDefault") && (m_hasParam["DefaultLanguage"].ToString() == "") )
					vlistLanguage.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True;
				else if( arrLangVals[0] == m_hasParam["DefaultLanguage"].ToString() )
					vlistLanguage.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True;
				cbLanguage.Items.Add( vlistLanguage );
			}
		}

		private bool ExistApplicationNameInEnvironmentNode(XmlNode envNode)
		{
			if (envNode.ChildNodes.Count == 0)
				return false;
			foreach (XmlNode csNode in envNode.ChildNodes)
			{
				// Child element names are compared with AppName without regard to case. A node
				// with no children returns false.
				if (csNode.Name.ToLower() == m_hasParam["AppName"].ToString().ToLower())
				{
					return true;
				}
			}

			return false;
		}

		public string DbCSGetUserXML(string userName)
		{
			int errorcode = -1;
			// Starts with a buffer of 32000 characters. valueLength passes the capacity in and
			// receives a length back.
			StringBuilder xmlInfo = new StringBuilder(32000);
			int valueLength = xmlInfo.Capacity;
			errorcode=SyriRia.DbLoginIf.DbCSGetUserXML(userName, xmlInfo, ref valueLength);
			// When the first call returns 13, it is retried once with a buffer sized to the
			// valueLength reported by that first call.
			if(errorcode == 13)
			{
				xmlInfo = new StringBuilder(valueLength);
				errorcode=SyriRia.DbLoginIf.DbCSGetUserXML(userName, xmlInfo, ref valueLength);
			}
			try
			{
				if(errorcode != 0)
				{
					throw new Exception(SyriRia.DbLoginIf.ConvertErrorToString(errorcode));
				}
			}
			catch(Exception)
			{
			}
			return xmlInfo.ToString();
		}

		public XmlNodeList GetUserXmlNodeByName(string name)
		{
			string dbID = string.Empty; 
			string encryptedLoginID = string.Empty; 
			string encryptedPassword = string.Empty;
			XmlNodeList nodelist = null;
			XmlDocument loginXmlDoc = new XmlDocument();
			try
			{
				encryptedLoginID = this.DbCSGetUserXML(name);
				loginXmlDoc.LoadXml(encryptedLoginID);
				// Selects the USERDATA children of the root element. If fetching or parsing fails,
				// null is returned instead of a list.
				nodelist = loginXmlDoc.DocumentElement.SelectNodes("USERDATA");
			}
			catch
			{
			}
			return nodelist;
		}

		private void cbEnvironment_ValueChanged(object sender, System.EventArgs e)
		{			
			if(cbLanguage.Text != "")
			{
				this.btnOK.Enabled=true;
				// Ticks the checkbox only when the selection equals the stored default, where an
				// empty default means "UseWindowsDefault".
				chkDefaultLanguage.Checked = ( cbLanguage.Value.ToString() == ( m_hasParam["DefaultLanguage"].ToString() == "" ? "UseWindowsDefault" : m_hasParam["DefaultLanguage"].ToString() ));
			}
			else
				this.btnOK.Enabled=false;
		}
		
		/// <summary>
		/// Releases the designer components container before base disposal.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmChangeLanguage));
			this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
			this.cbLanguage = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
			this.chkDefaultLanguage = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.btnCancel = new Infragistics.Win.Misc.UltraButton();
			this.btnOK = new Infragistics.Win.Misc.UltraButton();
			((System.ComponentModel.ISupportInitialize)(this.cbLanguage)).BeginInit();
			this.SuspendLayout();
			this.ultraLabel1.AutoSize = true;
			this.ultraLabel1.Location = new System.Drawing.Point(8, 21);
			this.ultraLabel1.Name = "ultraLabel1";
			this.ultraLabel1.Size = new System.Drawing.Size(95, 14);
			this.ultraLabel1.TabIndex = 0;
			this.ultraLabel1.Text = "Display Language";
			this.cbLanguage.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
			this.cbLanguage.Location = new System.Drawing.Point(133, 17);
			this.cbLanguage.Name = "cbLanguage";
			this.cbLanguage.Size = new System.Drawing.Size(164, 21);
			this.cbLanguage.TabIndex = 1;
			this.cbLanguage.ValueChanged += new System.EventHandler(this.cbEnvironment_ValueChanged);
			this.chkDefaultLanguage.Location = new System.Drawing.Point(132, 44);
			this.chkDefaultLanguage.Name = "chkDefaultLanguage";
			this.chkDefaultLanguage.Size = new System.Drawing.Size(191, 29);
			this.chkDefaultLanguage.TabIndex = 2;
			this.chkDefaultLanguage.Text = "Use as default language";
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Location = new System.Drawing.Point(164, 79);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(75, 23);
			this.btnCancel.TabIndex = 12;
			this.btnCancel.Text = "Cancel";
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			this.btnOK.Location = new System.Drawing.Point(83, 79);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(75, 23);
			this.btnOK.TabIndex = 11;
			this.btnOK.Text = "OK";
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			this.AcceptButton = this.btnOK;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnCancel;
			this.ClientSize = new System.Drawing.Size(323, 112);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.chkDefaultLanguage);
			this.Controls.Add(this.cbLanguage);
			this.Controls.Add(this.ultraLabel1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmChangeLanguage";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Change Language";
			this.Load += new System.EventHandler(this.frmChangeLanguage_Load);
			this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.frmChangeLanguage_HelpRequested);
			((System.ComponentModel.ISupportInitialize)(this.cbLanguage)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion

	}
}
