/*
 * Shows a fixed-size About dialog with the product name, version, contact labels, a read-only
 * description box and a logo. The constructor builds the controls. It then tries to load a logo
 * bitmap from a folder built from two per-user registry values and an app-settings file name, and
 * registers the form for localization. Any failure in that step is swallowed and the logo stays
 * empty. On Load, the product-name label gets a localized string and the version label gets the
 * application's product version; OK closes the form.
 */
using System;
using System.Configuration;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;
using Microsoft.Win32;
using ZALBEREN.Globalization;

namespace DbMailAdmin.Forms
{
	/// <summary>
	/// Summary description for AboutForm.
	/// </summary>
	public class AboutForm : DbMailAdmin.Forms.BaseForm
	{
		private Infragistics.Win.Misc.UltraLabel lblProductName;
		private Infragistics.Win.Misc.UltraLabel lblCopyright;
		private Infragistics.Win.Misc.UltraLabel lblEmail;
		private Infragistics.Win.Misc.UltraLabel lblWeb;
		private Infragistics.Win.Misc.UltraButton btnOk;
		private Infragistics.Win.UltraWinEditors.UltraPictureBox picLogo;
		private Infragistics.Win.Misc.UltraLabel lblVersion;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor lblDescription;
 


		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if ( components != null )
					components.Dispose();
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AboutForm));
            this.lblProductName = new Infragistics.Win.Misc.UltraLabel();
            this.lblCopyright = new Infragistics.Win.Misc.UltraLabel();
            this.lblEmail = new Infragistics.Win.Misc.UltraLabel();
            this.lblWeb = new Infragistics.Win.Misc.UltraLabel();
            this.btnOk = new Infragistics.Win.Misc.UltraButton();
            this.picLogo = new Infragistics.Win.UltraWinEditors.UltraPictureBox();
            this.lblVersion = new Infragistics.Win.Misc.UltraLabel();
            this.lblDescription = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            ((System.ComponentModel.ISupportInitialize)(this.lblDescription)).BeginInit();
            this.SuspendLayout();
            // 
            // lblProductName
            // 
            this.lblProductName.Location = new System.Drawing.Point(27, 222);
            this.lblProductName.Name = "lblProductName";
            this.lblProductName.Size = new System.Drawing.Size(426, 18);
            this.lblProductName.TabIndex = 0;
            this.lblProductName.Text = "DbMailAdmin";
            // 
            // lblCopyright
            // 
            this.lblCopyright.Location = new System.Drawing.Point(27, 263);
            this.lblCopyright.Name = "lblCopyright";
            this.lblCopyright.Size = new System.Drawing.Size(426, 18);
            this.lblCopyright.TabIndex = 1;
            this.lblCopyright.Text = "Copyright";
            // 
            // lblEmail
            // 
            this.lblEmail.Location = new System.Drawing.Point(27, 285);
            this.lblEmail.Name = "lblEmail";
            this.lblEmail.Size = new System.Drawing.Size(426, 15);
            this.lblEmail.TabIndex = 2;
            this.lblEmail.Text = "Email: hello@vendor.example";
            // 
            // lblWeb
            // 
            this.lblWeb.Location = new System.Drawing.Point(27, 307);
            this.lblWeb.Name = "lblWeb";
            this.lblWeb.Size = new System.Drawing.Size(426, 15);
            this.lblWeb.TabIndex = 3;
            this.lblWeb.Text = "Web: www.vendor.example";
            // 
            // btnOk
            // 
            this.btnOk.Location = new System.Drawing.Point(378, 383);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(75, 23);
            this.btnOk.TabIndex = 0;
            this.btnOk.Text = "&OK";
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // picLogo
            // 
            this.picLogo.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.picLogo.BorderShadowColor = System.Drawing.Color.Empty;
            this.picLogo.Location = new System.Drawing.Point(8, 7);
            this.picLogo.Name = "picLogo";
            this.picLogo.Size = new System.Drawing.Size(450, 205);
            this.picLogo.TabIndex = 7;
            // 
            // lblVersion
            // 
            this.lblVersion.Location = new System.Drawing.Point(27, 242);
            this.lblVersion.Name = "lblVersion";
            this.lblVersion.Size = new System.Drawing.Size(427, 18);
            this.lblVersion.TabIndex = 8;
            this.lblVersion.Text = "Version";
            // 
            // lblDescription
            // 
            this.lblDescription.AlwaysInEditMode = true;
            this.lblDescription.Location = new System.Drawing.Point(27, 328);
            this.lblDescription.Multiline = true;
            this.lblDescription.Name = "lblDescription";
            this.lblDescription.ReadOnly = true;
            this.lblDescription.Scrollbars = System.Windows.Forms.ScrollBars.Both;
            this.lblDescription.Size = new System.Drawing.Size(426, 49);
            this.lblDescription.TabIndex = 9;
            this.lblDescription.Text = "Description:";
            // 
            // AboutForm
            // 
            this.AcceptButton = this.btnOk;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(466, 415);
            this.Controls.Add(this.lblDescription);
            this.Controls.Add(this.lblVersion);
            this.Controls.Add(this.picLogo);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.lblWeb);
            this.Controls.Add(this.lblEmail);
            this.Controls.Add(this.lblCopyright);
            this.Controls.Add(this.lblProductName);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AboutForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "About DbMailAdmin";
            this.Load += new System.EventHandler(this.AboutForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.lblDescription)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
		#endregion

 
		/// <summary>
		/// The designer code here never assigns this, so it stays null and Dispose skips it.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		public AboutForm()
		{
			// Required for Designer Support
			InitializeComponent();

			// Find and load logo from branch style sheet. There is no OOB branch logo for DbMail
			try
			{
				// CreateSubKey opens the key, creating it if absent, so a first run gets an empty
				// key rather than null.
				RegistryKey key = Registry.CurrentUser.CreateSubKey( @"SOFTWARE\ElviRa\Style\" );

				// Appending string.Empty turns a missing registry value (null) into an empty
				// string, so Path.Combine never gets null from these two values.
				string style_path = key.GetValue( "StylePath" ) + string.Empty;
				string style = key.GetValue( "Style" ) + string.Empty;
				style_path = Path.Combine( style_path, style );
			
				// Get the branch level logo
				string logo_file_name = ConfigurationManager.AppSettings[ "BranchLogo" ];
				// A missing BranchLogo setting or logo file throws here. Because both calls share
				// the same try, this also skips the AddForm call below.
				Bitmap image = new Bitmap( Path.Combine( style_path, logo_file_name ) );
				picLogo.Image = image;

				ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);
			}
			catch( Exception )
			{
			}
		}

		#region Event Handlers
		// control events ///////////////////////////////////////////////////////

		/// <summary>
		/// Close down.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void btnOk_Click(object sender, System.EventArgs e)
		{
			Close();
		}

		#endregion

		private void AboutForm_Load(object sender, EventArgs e)
		{
			// Load runs after the constructor, so this replaces the designer text with the
			// localized title.
			lblProductName.Text = MessageFactory.GetString("TitleMainFormDefault");
			lblVersion.Text = Application.ProductVersion;
		}

	}
}
