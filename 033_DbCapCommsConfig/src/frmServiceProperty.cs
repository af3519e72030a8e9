using System;
using System.Windows.Forms;

namespace DbCapCommsConfig
{
   /// <summary>
   /// The install and properties dialog of a DbCapComms service. The caller fills the values,
   /// shows the dialog and reads them back when OKClicked is set; it may show the dialog again
   /// with the user's entries after a failed apply. Service name and port can be edited only when
   /// a new service is created.
   /// </summary>
   public partial class frmServiceProperty : System.Windows.Forms.Form
   {
      public frmServiceProperty()
      {
         InitializeComponent();
      }

      public string ServiceName { get { return txtServiceName.Text; } set { txtServiceName.Text = value; } }
      public string DisplayName { get { return txtDisplayName.Text; } set { txtDisplayName.Text = value; } }
      public string Port        { get { return txtPort.Text; } set { txtPort.Text = value; } }
      public string Description { get { return txtDescription.Text; } set { txtDescription.Text = value; } }
      public bool   CreateNew   { get; set; }
      public bool   OKClicked   { get; set; }

      /// <summary>
      /// An empty logon name selects the local system account, which reads back as an empty name
      /// and password.
      /// </summary>
      public string LogOnName
      {
         get { return rbLocalSystem.Checked ? "" : txtLogOnName.Text; }
         set
         {
            txtLogOnName.Text = value;
            if( string.IsNullOrEmpty(value) ) rbLocalSystem.Checked = true;
            else rbThisAccount.Checked = true;
         }
      }

      public string Password
      {
         get { return rbLocalSystem.Checked ? "" : txtPassword.Text; }
         set { txtPassword.Text = value; }
      }

      public bool UseLocalSystemAccount { get { return rbLocalSystem.Checked; } }

      private void frmServiceProperty_Load(object sender, EventArgs e)
      {
         txtServiceName.ReadOnly = !CreateNew;
         txtPort.ReadOnly = !CreateNew;
         if( CreateNew ) this.Text = "Install DbCapComms service";
         else this.Text = "DbCapComms service properties";
         SetAccountControlsStatus();
      }

      void SetAccountControlsStatus()
      {
         txtLogOnName.Enabled = rbThisAccount.Checked;
         txtPassword.Enabled  = rbThisAccount.Checked;
      }

      private void rbThisAccount_CheckedChanged(object sender, EventArgs e)
      {
         SetAccountControlsStatus();
      }

      private void btnOK_Click(object sender, EventArgs e)
      {
         OKClicked = true;
         this.Close();
      }

      private void btnCancel_Click(object sender, EventArgs e)
      {
         OKClicked = false;
         this.Close();
      }
   }
}
