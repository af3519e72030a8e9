/*
 * A fixed dialog that shows five values from the hashtable beside their captions, with the two
 * language codes turned into display names. The constructor applies the running language to the
 * string tables before it fills the labels. Each of the five keys must be present, since a missing
 * one makes ToString throw.
 */
using System;
using System.Collections;
using System.Reflection;
using System.Windows.Forms;
using Infragistics.Win.Misc;

namespace DbLoginLib
{
	/// <summary>
	/// Shows the logged-on user with the running and default environment and the running and
	/// default language. hasParam holds "UserName", "CurEnvName", "DefaultEnvName",
	/// "CurrLanguage" and "DefaultLanguage".
	/// </summary>
	public class frmCurrentStatus : System.Windows.Forms.Form
	{
		private UltraLabel ultraLabel1;
		private UltraLabel ultraLabel2;
		private UltraLabel ultraLabel3;
		private UltraLabel ultraLabel4;
		private UltraLabel ultraLabel5;
		private UltraLabel lblUserName;
		private UltraLabel lblCurEnvironment;
		private UltraLabel lblDefaultEnvironment;
		private UltraLabel lblCurLanguage;
		private UltraLabel lblDefaultLanguage;
		private UltraButton btnOK;

		public frmCurrentStatus(Hashtable hasParam)
		{
			InitializeComponent();

			UIStrings.Instance.AddForm(this);
			MessageStrings.Instance.ApplyCulture(new System.Globalization.CultureInfo(hasParam["CurrLanguage"].ToString()));
			UIStrings.Instance.ApplyCulture(new System.Globalization.CultureInfo(hasParam["CurrLanguage"].ToString()));

			Assembly runningAssembly = Assembly.GetEntryAssembly();
			// GetEntryAssembly is null when the process was not started from a managed program,
			// and the form then keeps its default icon.
			if(runningAssembly!=null)
				this.Icon = System.Drawing.Icon.ExtractAssociatedIcon(runningAssembly.Location);

			lblUserName.Text = hasParam["UserName"].ToString();
			lblCurEnvironment.Text = hasParam["CurEnvName"].ToString();
			lblDefaultEnvironment.Text = hasParam["DefaultEnvName"].ToString();
			lblCurLanguage.Text = LanguageName(hasParam["CurrLanguage"].ToString());
			lblDefaultLanguage.Text = LanguageName(hasParam["DefaultLanguage"].ToString());
		}

		// An empty language is the Windows default, as in frmChangeLanguage.
		private string LanguageName(string code)
		{
			// Example: "" is looked up as UseWindowsDefault and "de-DE" as itself, with the code
			// also passed as the second argument.
			if(code == "")
				code = "UseWindowsDefault";
			return MessageStrings.GetString(code, code);
		}

		private void btnOK_Click(object sender, System.EventArgs e)
		{
			this.DialogResult = DialogResult.OK;
			Close();
		}

		/// <summary>
		/// Rows are 24 pixels apart, with captions at x 12 and values at x 138. The single OK
		/// button is both the accept and the cancel button, so Enter and Escape both close the
		/// dialog with OK.
		/// </summary>
		private void InitializeComponent()
		{
			this.ultraLabel1 = new UltraLabel();
			this.ultraLabel2 = new UltraLabel();
			this.ultraLabel3 = new UltraLabel();
			this.ultraLabel4 = new UltraLabel();
			this.ultraLabel5 = new UltraLabel();
			this.lblUserName = new UltraLabel();
			this.lblCurEnvironment = new UltraLabel();
			this.lblDefaultEnvironment = new UltraLabel();
			this.lblCurLanguage = new UltraLabel();
			this.lblDefaultLanguage = new UltraLabel();
			this.btnOK = new UltraButton();
			this.SuspendLayout();
			UltraLabel[] captions = { ultraLabel1, ultraLabel2, ultraLabel3, ultraLabel4, ultraLabel5 };
			UltraLabel[] values = { lblUserName, lblCurEnvironment, lblDefaultEnvironment, lblCurLanguage, lblDefaultLanguage };
			string[] names = { "ultraLabel1", "ultraLabel2", "ultraLabel3", "ultraLabel4", "ultraLabel5" };
			string[] texts = { "User name", "Environment", "Default environment", "Display Language", "Default language" };
			string[] valueNames = { "lblUserName", "lblCurEnvironment", "lblDefaultEnvironment", "lblCurLanguage", "lblDefaultLanguage" };
			for(int i = 0; i < captions.Length; i++)
			{
				captions[i].Location = new System.Drawing.Point(12, 15 + i * 24);
				captions[i].Name = names[i];
				captions[i].Size = new System.Drawing.Size(120, 18);
				captions[i].Text = texts[i];
				values[i].Location = new System.Drawing.Point(138, 15 + i * 24);
				values[i].Name = valueNames[i];
				values[i].Size = new System.Drawing.Size(180, 18);
				this.Controls.Add(captions[i]);
				this.Controls.Add(values[i]);
			}
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.Location = new System.Drawing.Point(243, 138);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(75, 23);
			this.btnOK.TabIndex = 0;
			this.btnOK.Text = "OK";
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			this.AcceptButton = this.btnOK;
			this.CancelButton = this.btnOK;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(330, 172);
			this.Controls.Add(this.btnOK);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmCurrentStatus";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Current Status";
			this.ResumeLayout(false);
		}
	}
}
