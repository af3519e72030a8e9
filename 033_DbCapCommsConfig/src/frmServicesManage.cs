/*
 * Shows the copies of one service program found in a single directory, and lets the user install,
 * remove, start, stop, restart and edit them. The constructor restores the window size and the
 * services directory from the registry. A timer started when the form is first shown then builds
 * the list view columns and scans the directory, and offers an install if nothing is found.
 * m_services and the list view rows are kept in the same order, so every action maps the selected
 * row's index straight into m_services. Each action hands its work to ServiceManager, shows the
 * error text on failure and otherwise reloads the list; column widths and window size are saved
 * back to the registry when the form closes.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.IO;
using System.ComponentModel;
using System.Diagnostics;
using System.Reflection;

using DbCapCommon;

namespace DbCapCommsConfig
{
   public partial class frmServicesManage : System.Windows.Forms.Form
   {
      /// <summary>
      /// Sets up state in a fixed order: fields first, then the designer controls, then the saved
      /// window size, which needs the built form. The services directory defaults to the
      /// executable's folder, and a non-empty ServicesDir registry value overrides it.
      /// </summary>
      public frmServicesManage()
      {
         components = null;

         m_servicesdirectory = "";
         // m_assemblyname is the assembly name a file must report to count as a service copy. It
         // is also the base name of the master executable and config that new copies are made
         // from.
         m_assemblyname = "DbCapComms";
         m_services = new System.Collections.Generic.List<DbCapCommsService>();

         InitializeComponent();
         // Mono sizes the top tool strip panel for one row: it holds the menu and the toolbar.
         toolStripContainer1.TopToolStripPanel.AutoSize = false;
         toolStripContainer1.TopToolStripPanel.Height = menuStrip1.Height + toolStrip1.Height;

         // Applies the stored Width, Height and WindowState to the form built above.
         GetWindowSettings();

         string appfile = Application.ExecutablePath;
         m_servicesdirectory = Path.GetDirectoryName(appfile);

         // The ServicesDir value is read from the per-user settings key; an empty or absent value
         // leaves the executable's folder in place.
         string strdir = QuaneRo.RegEdit.GetSetting(@"HKEY_CURRENT_USER\Software\Version One\DbCapComms\Settings", "ServicesDir", "");
         if (!string.IsNullOrEmpty(strdir)) m_servicesdirectory = strdir;

         // Every toolbar button stays disabled until FormShownHandler has loaded the list.
         SetControlsStatus(false);
         // Every later path is built by plain concatenation, such as directory + name + ".exe", so
         // the directory must end with a separator.
         Globals.AppendTrailingDirSeparators(ref m_servicesdirectory);
         // The separator appended is '\'; the service programs started from these paths need this system's own.
         m_servicesdirectory = m_servicesdirectory.Replace('\\', Path.DirectorySeparatorChar);
      }

      /// <summary>
      /// Status bar texts. Each action shows one of these while it runs and puts DEFAULT_PROMPT_MSG
      /// back afterwards.
      /// </summary>
      const string DEFAULT_PROMPT_MSG         = "ready";
      const string REFRESH_SERVICE_RETRIEVE_MSG = "Refresh DbCapComms services";
      const string ONLOAD_SERVICE_RETRIEVE_MSG  = "Retrieving DbCapComms services";
      const string SERVICE_START_MSG            = "DbCapComms service start process";
      const string SERVICE_STOP_MSG             = "DbCapComms service stop process";
      const string SERVICE_RESTART_MSG          = "DbCapComms service restart process";
      const string SERVICE_PROPERTIES_MSG       = "DbCapComms service properties";
      const string SERVICE_REMOVE_MSG           = "Remove DbCapComms service process";
      const string SERVICE_INSTALL_MSG          = "Install DbCapComms service process";

      System.ComponentModel.IContainer components;

      /// <summary>
      /// Folder that is scanned for service copies and receives new copies; after the constructor
      /// it always ends with a separator.
      /// </summary>
      string m_servicesdirectory;
      string m_assemblyname;
      /// <summary>
      /// Entry i matches list view row i, because LoadListView adds rows in list order. Every
      /// action reads the selected row's Index and uses it to pick the entry from this list.
      /// </summary>
      System.Collections.Generic.List<DbCapCommsService> m_services;


      /// <summary>
      /// Rebuilds the seven columns. Each width is read from the registry value "&lt;key&gt;_Width"
      /// under LineColumns, with a built-in default when the value is absent; for example
      /// "Name_Width" falls back to 110. The key is stored in the header's Tag, so
      /// SaveListViewColumnSizes writes back to the same value names. Column order must match the
      /// sub-item order in LoadListView: name, display name, description, state, startup type,
      /// port, log on as.
      /// </summary>
      void LoadColumns()
      {
         int nwidt = 0;

         string strrootreg = @"HKEY_CURRENT_USER\Software\Version One\DbCapComms\MainForm\LineColumns\";
         string strreg = "";
         string strkey = "";

         //  
         //  add columns etc...
         //  
         lvServices.Columns.Clear();

         strkey = "Name";
         strreg = strkey + "_Width";
         nwidt = QuaneRo.RegEdit.GetSetting(strrootreg, strreg, 110);
         ColumnHeader hdr1 = lvServices.Columns.Add("Service Name", nwidt, HorizontalAlignment.Left);
         hdr1.Tag = strkey;

         strkey = "DisplayName";
         strreg = strkey + "_Width";
         nwidt = QuaneRo.RegEdit.GetSetting(strrootreg, strreg, 185);
         ColumnHeader hdr2 = lvServices.Columns.Add("Display Name", nwidt, HorizontalAlignment.Left);
         hdr2.Tag = strkey;

         strkey = "Description";
         strreg = strkey + "_Width";
         nwidt = QuaneRo.RegEdit.GetSetting(strrootreg, strreg, 265);
         ColumnHeader hdr3 = lvServices.Columns.Add("Description", nwidt, HorizontalAlignment.Left);
         hdr3.Tag = strkey;

         strkey = "State";
         strreg = strkey + "_Width";
         nwidt = QuaneRo.RegEdit.GetSetting(strrootreg, strreg, 80);
         ColumnHeader hdr4 = lvServices.Columns.Add("State", nwidt, HorizontalAlignment.Left);
         hdr4.Tag = strkey;

         strkey = "StartupType";
         strreg = strkey + "_Width";
         nwidt = QuaneRo.RegEdit.GetSetting(strrootreg, strreg, 78);
         ColumnHeader hdr5 = lvServices.Columns.Add("Startup Type", nwidt, HorizontalAlignment.Left);
         hdr5.Tag = strkey;

         strkey = "Port";
         strreg = strkey + "_Width";
         nwidt = QuaneRo.RegEdit.GetSetting(strrootreg, strreg, 78);
         ColumnHeader hdr6 = lvServices.Columns.Add("Port", nwidt, HorizontalAlignment.Left);
         hdr6.Tag = strkey;

         strkey = "LogOnAs";
         strreg = strkey + "_Width";
         nwidt = QuaneRo.RegEdit.GetSetting(strrootreg, strreg, 150);
         ColumnHeader hdr7 = lvServices.Columns.Add("Log On As", nwidt, HorizontalAlignment.Left);
         hdr7.Tag = strkey;
      }

      /// <summary>
      /// Shown only starts the timer. The slow directory scan and any message box then run on the
      /// first tick, after the form has appeared.
      /// </summary>
      private void frmServicesManage_Shown(object sender, EventArgs e) { timer1.Enabled = true; }

      /// <summary>
      /// Enables or disables all seven toolbar buttons together; menu items are left alone.
      /// </summary>
      void SetControlsStatus(bool benabled) 
	  { 
		tbbtnInstall.Enabled    = benabled;
		tbtnProperties.Enabled  = benabled;
		tbtnRefresh.Enabled     = benabled;
        tbtnRemove.Enabled      = benabled;
        tbtnRestart.Enabled     = benabled;
        tbtnStart.Enabled       = benabled;
        tbtnStop.Enabled        = benabled;
      }

      /// <summary>
      /// Runs once, from the first timer tick. DoEvents lets the status label repaint before the
      /// blocking scan. After loading, it selects the first row and enables the toolbar. If the
      /// scan found no services, it offers to run the install dialog straight away.
      /// </summary>
      void FormShownHandler()
      {
         lvServices.View = View.Details;
         LoadColumns();
         StatusMessage(ONLOAD_SERVICE_RETRIEVE_MSG);

         Application.DoEvents();

         LoadServiceData();

         if( lvServices.Items.Count > 0 ) 
			 lvServices.Items[0].Selected = true; 

		 SetControlsStatus(true); 
         // Runs after SetControlsStatus(true) so that Start, Stop and Restart follow the selected
         // service's state instead of all being left enabled.
         SetToolbarControlsStatus(); 

         // Tests m_services rather than the rows. The list is empty both when the directory holds
         // no copies and when the scan failed.
         if( m_services.Count == 0 )
         {
            DialogResult res = MessageBox.Show("There are currently no DbCapComms services.\r\n" + "Do you wish to install service?", 
               "DbCapComms Services", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);

            if( res == DialogResult.Yes )
            {
               StatusMessage(SERVICE_INSTALL_MSG);
               InstallService();
            }
         }

         StatusMessage(DEFAULT_PROMPT_MSG);
      }

      /// <summary>
      /// Rescans the directory into m_services, rebuilds the rows and tries to keep the selection
      /// at the same index. For example, if row 3 was selected and the rescan yields two services,
      /// the last row (index 1) is selected; if nothing was selected, row 0 is selected.
      /// </summary>
      void LoadServiceData()
      {
         string strerr = "";
         bool bres = false;

         WaitCursorEnabled(true);
         bres = GetSevices(ref m_services, ref strerr);
         WaitCursorEnabled(false);

         // On failure the list view is reloaded from whatever m_services now holds, so rows and
         // list entries stay in step.
         if( !bres )
         {
            MessageBox.Show(strerr, "DbCapComms Services", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            LoadListView();
         }
         else
         {
            // The index is read before LoadListView, because clearing the items also drops the
            // selection.
            int nidx = -1;

            if( lvServices.SelectedItems.Count > 0 ) 
               nidx = lvServices.SelectedItems[0].Index;
            
            LoadListView();

            if( lvServices.Items.Count > 0 )
            {
               // An old index past the new end means services disappeared, so the last remaining
               // row is chosen.
               if( nidx > lvServices.Items.Count-1 )
               {
                  lvServices.Items[lvServices.Items.Count-1].Selected = true;
               }
               else
               {
                  if( nidx == -1 ) lvServices.Items[0].Selected = true;
                  else lvServices.Items[nidx].Selected = true;
               }
            }
         }
      }

      /// <summary>
      /// Clears and rebuilds every row from m_services in list order. Each row's Tag holds the
      /// service name. Rows are collected first and then added with a single AddRange.
      /// </summary>
      void LoadListView()
      {
         lvServices.Items.Clear();

         System.Collections.Generic.List<ListViewItem> lvitems = new System.Collections.Generic.List<ListViewItem>();
         lvitems.Clear();

         foreach( DbCapCommsService service in m_services )
         {
            ListViewItem lvi = new ListViewItem();
            lvitems.Add(lvi);

            lvi.Text = service.Name;
            lvi.Tag = service.Name;

            lvi.SubItems.Add(service.DisplayName);
            lvi.SubItems.Add(service.Description);
            lvi.SubItems.Add(service.State);
            lvi.SubItems.Add(service.StartupType);
            lvi.SubItems.Add(service.Port);
            lvi.SubItems.Add(service.LogOnAs);
         }

         lvServices.Items.AddRange(lvitems.ToArray());
      }

      /// <summary>
      /// Exceptions from setting the active control are swallowed, so a failed focus change never
      /// interrupts the action that called this.
      /// </summary>
      void SetFocus(Control actl)
      {
         try
         {
            this.ActiveControl = actl;
         }
         catch {}
      }

      /// <summary>
      /// Counts upward from 31450 and returns the first port that no entry in the list uses. For
      /// example, with services on 31450 and 31451 the result is 31452. Entries whose Port text
      /// PortFromString cannot parse never block a port.
      /// </summary>
      int NextPort(System.Collections.Generic.List<DbCapCommsService> services)
      {
         int port = 31450;

         while( true )
         {
            DbCapCommsService matchservice = FindServiceUsingPort(port, services);
            if( matchservice == null ) break;

            ++port;
         }

         return port;
      }

      /// <summary>
      /// Convenience overload that discards the position.
      /// </summary>
      DbCapCommsService FindServiceUsingName(string name, System.Collections.Generic.List<DbCapCommsService> services)
      {
         int serviceidx = 0;
         return FindServiceUsingName(name, services, out serviceidx);
      }

      /// <summary>
      /// Matches names case-insensitively by upper-casing both sides and returns the first match.
      /// serviceidx is the match's position in the list, which equals the list view row index when
      /// the list is m_services. On a miss it returns null and serviceidx ends equal to
      /// services.Count.
      /// </summary>
      DbCapCommsService FindServiceUsingName(string name, System.Collections.Generic.List<DbCapCommsService> services, out int serviceidx)
      {
         serviceidx = 0;

         foreach( DbCapCommsService service in services )
         {
            if( service.Name.ToUpper() == name.ToUpper() ) return service;
            ++serviceidx;
         }

         return null;
      }

      /// <summary>
      /// Compares the numeric port parsed from each entry's Port text, so "31450@any" matches
      /// 31450. The first match in list order is returned, or null if none matches.
      /// </summary>
      DbCapCommsService FindServiceUsingPort(int nport, System.Collections.Generic.List<DbCapCommsService> services)
      {
         int tmpport = 0;

         foreach( DbCapCommsService service in services )
         {
            if( PortFromString(service.Port, out tmpport) )
            {
               if( nport == tmpport ) return service;
            }
         }

         return null;
      }

      /// <summary>
      /// Removes the selected service through ServiceManager, passing its executable path and the
      /// registry timeout. The list is reloaded only on success; on failure the error text is shown
      /// and the rows stay as they were.
      /// </summary>
      void RemoveService()
      {
         int nidx = -1;
         string strerrmsg = "";
         bool bsuccess = false;

         if( lvServices.SelectedItems.Count == 0 )
         {
            MessageBox.Show("No service currently selected.", "DbCapComms Services", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            return;
         }

         nidx = lvServices.SelectedItems[0].Index;
         DbCapCommsService service = m_services[nidx];

         WaitCursorEnabled(true);
         // Blocks the UI thread for up to the configured timeout; the wait cursor is the only
         // feedback.
         bsuccess = ServiceManager.RemoveService(service.Name, service.ExecutablePath, GetTimeoutMilliSec(), ref strerrmsg);
         WaitCursorEnabled(false);

         if( !bsuccess )
         {
            MessageBox.Show(strerrmsg, "DbCapComms Services", MessageBoxButtons.OK, MessageBoxIcon.Warning);
         }
         else
         {
            LoadServiceData();
         }
      }

      /// <summary>
      /// Edits the selected service in the property dialog, reopening the dialog after each failed
      /// save. Before each showing it copies the current field values, and after OK it compares
      /// them with the dialog. The change flags only go from false to true, so an edit made before
      /// a failed attempt is still sent on the retry. If nothing changed, it leaves without calling
      /// ServiceManager. If the account changed and the service is running, it offers a restart.
      /// </summary>
      void Properties()
      {
         int nidx = -1;
         string strerrmsg = "";
         bool bsuccess = false;
         bool bchangedisplayname = false;
         bool bchangedescription = false;
         bool bchangeaccount = false;

         string logonname = "";
         string password = "";
         string displayname = "";
         string description = "";
         bool uselocalsystem = false;

         if( lvServices.SelectedItems.Count == 0 )
         {
            MessageBox.Show("No service currently selected.", "DbCapComms Services", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            return;
         }

         nidx = lvServices.SelectedItems[0].Index;
         DbCapCommsService service = m_services[nidx];
         frmServiceProperty frm = new frmServiceProperty();
         frm.ServiceName = service.Name;
         frm.DisplayName = service.DisplayName;
         frm.Port = service.Port;
         frm.Description = service.Description;
         // A "LocalSystem" account, in any letter case, is shown as an empty log-on name.
         if( service.LogOnAs.ToUpper() == "LOCALSYSTEM" ) 
             frm.LogOnName = "";
         else 
             frm.LogOnName = service.LogOnAs;

         frm.Password = "";
         frm.CreateNew = false;

         //   
         //   restart form if wrong login and password entered
         //   
         while( true )
         {
            // The copies are taken on every pass, because the reopened dialog keeps the user's
            // earlier edits; each comparison therefore only sees edits made in that showing.
            displayname = frm.DisplayName;
            description = frm.Description;
            logonname = frm.LogOnName;
            password = frm.Password;
            uselocalsystem = frm.UseLocalSystemAccount;

            frm.ShowDialog();
            if( !frm.OKClicked ) return;
            if( !bchangedisplayname    ) bchangedisplayname = (frm.DisplayName != displayname);
            if( !bchangedescription    ) bchangedescription = (frm.Description != description);
				
            if( !bchangeaccount )
            {
               if( uselocalsystem != frm.UseLocalSystemAccount ) bchangeaccount = true;
               else if( logonname != frm.LogOnName             ) bchangeaccount = true;
               else if( password  != frm.Password              ) bchangeaccount = true;
            }

            if( bchangedisplayname || bchangedescription || bchangeaccount )
            {
               WaitCursorEnabled(true);
               bsuccess = ServiceManager.ChangeServiceSettings(bchangedisplayname, bchangedescription, bchangeaccount, service.Name, 
                  frm.DisplayName, frm.Description, frm.LogOnName, frm.Password, ref strerrmsg);
               WaitCursorEnabled(false);

               if( bsuccess ) break;

               MessageBox.Show(strerrmsg, "DbCapComms Services", MessageBoxButtons.OK, MessageBoxIcon.Warning);
               // Clears the flag so that a true left over from this attempt is not read as OK
               // after the dialog is reopened.
               frm.OKClicked = false;
            }
            else break;
         }

         // Reloads on both exits from the loop, whether settings were saved or nothing changed.
         LoadServiceData();

         if( bchangeaccount )
         {
            // Asks ServiceManager for fresh state by name. RestartService acts on the selected
            // row, which LoadServiceData kept at the same index.
            DbCapCommsService jservice = ServiceManager.GetService(frm.ServiceName);

            if( jservice != null )
            {
               if( jservice.State.ToUpper() == "RUNNING" )
               {
                  DialogResult res = MessageBox.Show("You need to restart service for changes to take effect.\r\n" + 
                     "Do you wish to restart the service?", "DbCapComms Services",
                     MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);

                  if( res == DialogResult.Yes )
                  {
                     StatusMessage(SERVICE_RESTART_MSG);
                     Application.DoEvents();

                     RestartService();

                     StatusMessage(DEFAULT_PROMPT_MSG);
                     SetFocus(lvServices);
                  }
               }
            }
         }
      }

      /// <summary>
      /// Installs a new copy of the service program. The master executable and config must both
      /// exist in the services directory. A fresh scan into a local list sets the defaults: the
      /// next free port, and the bare assembly name if no service has it, otherwise assembly name
      /// plus port. For example, if that name is taken and ports 31450 and 31451 are in use, the
      /// defaults are name and display name m_assemblyname + "31452", port "31452@any". The dialog
      /// is reopened after each failure, and on success the list is reloaded and the new service
      /// selected.
      /// </summary>
      void InstallService()
      {
         string strerrmsg = "";
         string displayname = "";
         string servicename = "";
         string servicefilename = "";
         string serviceconfigname = "";
         bool bsuccess = false;

         System.Collections.Generic.List<DbCapCommsService> services = new System.Collections.Generic.List<DbCapCommsService>();
         
         string servicepath = m_servicesdirectory + m_assemblyname + ".exe";
         string serviceconfigpath = m_servicesdirectory + m_assemblyname + ".exe.config";

         if( !File.Exists(servicepath) )
         {
            MessageBox.Show("Missing DbCapComms executable", "DbCapComms Services", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            return;
         }
         if( !File.Exists(serviceconfigpath) )
         {
            MessageBox.Show("Missing DbCapComms configuration", "DbCapComms Services", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            return;
         }

         // Scans into a local list so that m_services and the rows stay unchanged if the user
         // cancels.
         bsuccess = GetSevices(ref services, ref strerrmsg);
         if( !bsuccess )
         {
            MessageBox.Show(strerrmsg, "DbCapComms Services", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            return;
         }

         int nport = NextPort(services);

         if( FindServiceUsingName(m_assemblyname, services) == null ) servicename = m_assemblyname;
         else servicename = m_assemblyname + nport.ToString();

         displayname = m_assemblyname + nport.ToString();

         frmServiceProperty frm = new frmServiceProperty();
         frm.ServiceName = servicename;
         frm.DisplayName = displayname;
         frm.Port = nport.ToString() + "@any";
         frm.LogOnName = "";
         frm.Password = "";
         frm.Description = "DbCapComms connectivity on port " + nport.ToString();
         frm.CreateNew = true;

         while( true )
         {
            frm.ShowDialog();
            if( !frm.OKClicked ) 
            { 
               return;
            }

            // A service named after the assembly itself runs the master files; any other name gets
            // its own "<name>.exe" and "<name>.exe.config" in the same folder.
            if( frm.ServiceName.ToUpper() == m_assemblyname.ToUpper() )
            {
               servicefilename = servicepath;
               serviceconfigname = serviceconfigpath;
            }
            else
            {
               servicefilename = m_servicesdirectory + frm.ServiceName + ".exe";
               serviceconfigname = m_servicesdirectory + frm.ServiceName + ".exe.config";
            }

            // An existing executable is reused as it is. When it is missing, both files are copied
            // from the master, overwriting any config already there. A copied executable keeps the
            // master's assembly name, which is how GetSevices later finds it.
            if( !File.Exists(servicefilename) )
            {
               try
               {
                  File.Copy(servicepath, servicefilename, true);
                  File.Copy(serviceconfigpath, serviceconfigname, true);
               }
               catch( System.Exception )
               {
                  MessageBox.Show("Unable to create files requires by service instance", "DbCapComms Services", 
                     MessageBoxButtons.OK, MessageBoxIcon.Warning);

                  // Reopens the dialog with the user's values instead of giving up.
                  frm.OKClicked = false;
                  continue;
               }
            }

            displayname = frm.DisplayName;
            // An empty log-on name passes null for both name and password instead of empty
            // strings.
            string logonname = null;
            string logonpassword = null;
            if( !string.IsNullOrEmpty(frm.LogOnName) )
            {
               logonname = frm.LogOnName;
               logonpassword = frm.Password;
            }

            WaitCursorEnabled(true);
            bsuccess = ServiceManager.InstallService(frm.DisplayName, frm.Port, logonname, logonpassword, servicefilename, frm.Description, ref strerrmsg);
            WaitCursorEnabled(false);

            if( !bsuccess )
            {
               MessageBox.Show(strerrmsg, "DbCapComms Services", MessageBoxButtons.OK, MessageBoxIcon.Warning);
               // Clears the flag so the reopened dialog must be confirmed again before another
               // install attempt.
               frm.OKClicked = false;
            }
            else break;
         }
 
         LoadServiceData();

         int serviceidx = 0;
         // After the reload, the found index is both the list position and the row index, so the
         // new service's row can be selected directly.
         if( FindServiceUsingName(frm.ServiceName, m_services, out serviceidx) != null ) lvServices.Items[serviceidx].Selected = true;
      }

      void StatusMessage(string message)
      {
         toolStripStatusLabel1.Text = message;
      }

      bool PortFromString(string strin, out int value)
      {
         int nidx = 0;
         string strvalue = "";

         value = 0;

         if( string.IsNullOrEmpty(strin) ) return false;
         
         nidx = strin.ToUpper().IndexOf("@ANY", 0);
         if( nidx >= 0 ) strvalue = strin.Substring(0, strin.Length-4);
         else            strvalue = strin;

         if( !int.TryParse(strvalue, out value) ) return false;

         return true;
      }

      /// <summary>
      /// Clears the list, then looks at every file in the services directory. A file counts when
      /// its assembly name equals m_assemblyname, ignoring case; files that are not assemblies,
      /// such as the .exe.config files, give null and are skipped. The service name is the file
      /// name without its extension, and only files for which ServiceManager.GetService returns a
      /// service are added. Any exception ends the scan with false and the full exception text in
      /// strerrmsg, leaving the list with whatever was added before the exception.
      /// </summary>
      bool GetSevices(ref System.Collections.Generic.List<DbCapCommsService> services, ref string strerrmsg)
      {
         string strsrvassemblyname = "";
         services.Clear();

         try
         {
            string[] files = Directory.GetFiles(m_servicesdirectory, "*.*");

            foreach( string file in files )
            {
               strsrvassemblyname = GetAssemblyName(file);
               if( string.IsNullOrEmpty(strsrvassemblyname) ) continue;
               if( strsrvassemblyname.ToUpper() != m_assemblyname.ToUpper() ) continue;
         
               string servicename = Path.GetFileNameWithoutExtension(file);
               DbCapCommsService service = ServiceManager.GetService(servicename);
               if( service != null ) services.Add(service);
            }

            return true;
         }
         catch( System.Exception e )
         {
            strerrmsg = e.ToString();
            return false;
         }
      }

      /// <summary>
      /// Reads the assembly identity from the file with AssemblyName.GetAssemblyName, which does
      /// not load the assembly into this process. For the three caught exception types it writes a
      /// console line and returns null. Any other exception reaches the catch in GetSevices.
      /// </summary>
      string GetAssemblyName(string filename)
      {
         try
         {
            AssemblyName name = AssemblyName.GetAssemblyName(filename);
            return name.Name;
         }
         catch (System.IO.FileNotFoundException) 
         {
            Console.WriteLine("The file cannot be found.");
         }
         catch (System.BadImageFormatException) 
         {
            Console.WriteLine("The file is not an assembly.");
         }
         catch (System.IO.FileLoadException) 
         {
            Console.WriteLine("The assembly has already been loaded."); 
         }

         return null;
      }

      private void frmServicesManage_KeyUp(object sender, KeyEventArgs e)
      {
      }

      /// <summary>
      /// Sets the form's cursor. Callers pair true and false around each blocking ServiceManager
      /// call.
      /// </summary>
      void WaitCursorEnabled(bool enabled)
      {
         if( enabled ) Cursor = Cursors.WaitCursor;
         else          Cursor = Cursors.Default;
      }

      /// <summary>
      /// Starts the selected service. VersionCompatibility runs first, so an older copy's files are
      /// refreshed from the master before the start. The list is reloaded only when the start
      /// succeeds.
      /// </summary>
      public void StartService()
      {
         int nidx = -1;
         bool bsuccess = false;
         string strerrmsg = "";

         if( lvServices.SelectedItems.Count == 0 )
         {
            MessageBox.Show("No service currently selected.", "DbCapComms Services", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            return;
         }

         nidx = lvServices.SelectedItems[0].Index;
         DbCapCommsService service = m_services[nidx];

         VersionCompatibility(service.Name);

         WaitCursorEnabled(true);
         bsuccess = ServiceManager.StartService(service.Name, GetTimeoutMilliSec(), ref strerrmsg);
         WaitCursorEnabled(false);

         if( !bsuccess )
         {
            MessageBox.Show(strerrmsg, "DbCapComms Services", MessageBoxButtons.OK, MessageBoxIcon.Warning);
         }
         else
         {
            LoadServiceData();
         }
      }

      /// <summary>
      /// Keeps a copy's files up to date with the master. It returns at once for the master itself,
      /// because its paths would be copied onto themselves. It reads the file versions of the
      /// master executable and the copy's executable. When ValidVersion finds the copy older, it
      /// overwrites the copy's executable and config with the master's. Errors while reading
      /// versions or copying are swallowed, so the start goes ahead either way.
      /// </summary>
      void VersionCompatibility(string strdbcapcomms)
      {
         string strFilenameOriginal     = m_servicesdirectory + m_assemblyname + ".exe";
         string strconfigFilenameOriginal = m_servicesdirectory + m_assemblyname + ".exe.config";

         string strFilenameThis         = m_servicesdirectory + strdbcapcomms + ".exe";
         string strconfigFilenameThis     = m_servicesdirectory + strdbcapcomms + ".exe.config";

         int myFileMajorPart = 0;
         int myFileMinorPart = 0;
         int myFileBuildPart = 0;
         int myFilePrivatePart = 0;
         int impFileMajorPart = 0;
         int impFileMinorPart = 0;
         int impFileBuildPart = 0;
         int impFilePrivatePart = 0;

         if( strdbcapcomms.ToUpper() == m_assemblyname.ToUpper() ) return;

         try
         {
            FileVersionInfo myFileVersionInfo = FileVersionInfo.GetVersionInfo(strFilenameOriginal);
            FileVersionInfo impFileVersionInfo = FileVersionInfo.GetVersionInfo(strFilenameThis);
         
            myFileMajorPart = myFileVersionInfo.FileMajorPart; // major
            myFileMinorPart = myFileVersionInfo.FileMinorPart; // minor
            myFileBuildPart = myFileVersionInfo.FileBuildPart; // build
            myFilePrivatePart = myFileVersionInfo.FilePrivatePart;

            impFileMajorPart = impFileVersionInfo.FileMajorPart; // major
            impFileMinorPart = impFileVersionInfo.FileMinorPart; // minor
            impFileBuildPart = impFileVersionInfo.FileBuildPart; // build
            impFilePrivatePart = impFileVersionInfo.FilePrivatePart;
         }
         catch
         {
            return;
         }

         // The first four arguments are the master's version and the last four are the copy's.
         if( ValidVersion(myFileMajorPart, myFileMinorPart, myFileBuildPart, myFilePrivatePart,
            impFileMajorPart, impFileMinorPart, impFileBuildPart, impFilePrivatePart) ) return;

         try
         {
            File.Copy(strFilenameOriginal, strFilenameThis, true);
            File.Copy(strconfigFilenameOriginal, strconfigFilenameThis, true);
         }
         catch( System.Exception )
         {
         }
      }

      /// <summary>
      /// Compares major, then minor, then build, and reports whether the copy (last four arguments)
      /// is at least the master (first four). For example, master 2.1.5 against copy 2.1.4 gives
      /// false and the copy is refreshed; copy 2.2.0 or an equal version gives true.
      /// </summary>
      bool ValidVersion(int stampmaj, int stampmin, int stampbuild, int stampprivate, int major, int minor, int build, int fileprivate)
      {
         if( major < stampmaj ) return false;
         if( major == stampmaj && minor < stampmin) return false;
         if( major == stampmaj && minor == stampmin && build < stampbuild ) return false;
         if( major == stampmaj && minor == stampmin && build < stampbuild && stampprivate == fileprivate ) return false;

         return true;
      }

      /// <summary>
      /// Reads the timeout in seconds from the ServiceTimeout value under the machine-wide settings
      /// key. An empty or non-integer value keeps the default; for example "30" gives 30000 ms.
      /// </summary>
      static int GetTimeoutMilliSec()
      {
         int nres = 0;
         int ntimeoutsec = 10; // default of 10 seconds
         string strres = QuaneRo.RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\Version One\DbCapComms\Settings", "ServiceTimeout", "");

         if( !string.IsNullOrEmpty(strres) )
         {
            if( int.TryParse(strres, out nres) ) ntimeoutsec = nres;
         }

         return ntimeoutsec * 1000; // convert to milli seconds
      }

      /// <summary>
      /// Stops the selected service within the registry timeout, and reloads the list only on
      /// success.
      /// </summary>
      public void StopService()
      {
         int nidx = -1;
         string strerrmsg = "";
         bool bsuccess = false;

         if( lvServices.SelectedItems.Count == 0 )
         {
            MessageBox.Show("No service currently selected.", "DbCapComms Services", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            return;
         }

         nidx = lvServices.SelectedItems[0].Index;
         DbCapCommsService service = m_services[nidx];

         WaitCursorEnabled(true);
         bsuccess = ServiceManager.StopService(service.Name, GetTimeoutMilliSec(), ref strerrmsg);
         WaitCursorEnabled(false);

         if( !bsuccess )
         {
            MessageBox.Show(strerrmsg, "DbCapComms Services", MessageBoxButtons.OK, MessageBoxIcon.Warning);
         }
         else
         {
            LoadServiceData();
         }
      }

      /// <summary>
      /// Restarts the selected service within the registry timeout, and reloads the list only on
      /// success. Properties also calls it after an account change.
      /// </summary>
      public void RestartService()
      {
         int nidx = -1;
         bool bsuccess = false;
         string strerrmsg = "";

         if( lvServices.SelectedItems.Count == 0 )
         {
            MessageBox.Show("No service currently selected.", "DbCapComms Services", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            return;
         }

         nidx = lvServices.SelectedItems[0].Index;
         DbCapCommsService service = m_services[nidx];

         WaitCursorEnabled(true);
         bsuccess = ServiceManager.RestartService(service.Name, GetTimeoutMilliSec(), ref strerrmsg);
         WaitCursorEnabled(false);

         if( !bsuccess )
         {
            MessageBox.Show(strerrmsg, "DbCapComms Services", MessageBoxButtons.OK, MessageBoxIcon.Warning);
         }
         else
         {
            LoadServiceData();
         }
      }

      /// <summary>
      /// With no selection, every toolbar button except Install and Refresh is disabled. With a
      /// selection, Properties and Remove are enabled. A state of "RUNNING", in any letter case,
      /// disables Start; "STOPPED" disables Stop and Restart. Any other state text leaves all three
      /// enabled.
      /// </summary>
      void SetToolbarControlsStatus()
      {
         bool bstartenabled   = true;
         bool bstopenabled    = true;
         bool brestartenabled = true;
         int  nidx = -1;

         if( lvServices.SelectedItems.Count == 0 )
         {
            tbtnStart.Enabled     = false;
            tbtnStop.Enabled      = false;
            tbtnRestart.Enabled   = false;
            tbtnProperties.Enabled= false;
            tbtnRemove.Enabled    = false;
         }
         else
         {
            tbtnProperties.Enabled = true;
            tbtnRemove.Enabled     = true;
         
            nidx = lvServices.SelectedItems[0].Index;
            DbCapCommsService service = m_services[nidx];

            if( service.State.ToUpper() == "RUNNING" )  bstartenabled            = false;
            if( service.State.ToUpper() == "STOPPED" ) 
            {
               bstopenabled    = false;
               brestartenabled = false;
            }

            tbtnStart.Enabled   = bstartenabled;
            tbtnStop.Enabled    = bstopenabled;
            tbtnRestart.Enabled = brestartenabled;
         }
      }

      /// <summary>
      /// Applies the same rules as the toolbar to the main menu items. It runs each time the
      /// Actions menu opens, because list selection changes only update the toolbar.
      /// </summary>
      void SetMenuControlsStatus()
      {
         bool bstartenabled = true;
         bool bstopenabled = true;
         bool brestartenabled = true;
         int nidx = -1;

         if( lvServices.SelectedItems.Count == 0 )
         {
            mnuStart.Enabled      = false;
            mnuStop.Enabled       = false;
            mnuRestart.Enabled    = false;
            mnuRemove.Enabled     = false;
            mnuProperties.Enabled = false;
         }
         else
         {
            mnuProperties.Enabled = true;
            mnuRemove.Enabled     = true;

            nidx = lvServices.SelectedItems[0].Index;
            DbCapCommsService service = m_services[nidx];

            if( service.State.ToUpper() == "RUNNING" )  bstartenabled            = false;
            if( service.State.ToUpper() == "STOPPED" ) 
            {
               bstopenabled    = false;
               brestartenabled = false;
            }

            mnuStart.Enabled   = bstartenabled;
            mnuStop.Enabled    = bstopenabled;
            mnuRestart.Enabled = brestartenabled;
         }
      }

      /// <summary>
      /// Updates only the Start, Stop and Restart items of the context menu. When it is reached
      /// from contextMenuStrip1_Opening, a selection always exists, because that handler cancels
      /// first.
      /// </summary>
      void SetContextMenuControlsStatus()
      {
         bool bstartenabled   = true;
         bool bstopenabled    = true;
         bool brestartenabled = true;
         int  nidx = -1;

         if( lvServices.SelectedItems.Count == 0 )
         {
            MessageBox.Show("No service currently selected.", "DbCapComms Services", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            return;
         }
         
         nidx = lvServices.SelectedItems[0].Index;
         DbCapCommsService service = m_services[nidx];
         if( service.State.ToUpper() == "RUNNING" )  bstartenabled            = false;
         if( service.State.ToUpper() == "STOPPED") 
         {
            bstopenabled    = false;
            brestartenabled = false;
         }

         mnurcStart.Enabled   = bstartenabled;
         mnurcStop.Enabled    = bstopenabled;
         mnurcRestart.Enabled = brestartenabled;
      }

      /// <summary>
      /// Each action handler follows the same pattern: set the status text, pump messages so the
      /// label repaints before the blocking call, run the action, restore the prompt and return
      /// focus to the list.
      /// </summary>
      private void mnurcStart_Click(object sender, EventArgs e)
      {
         StatusMessage(SERVICE_START_MSG);
         Application.DoEvents();

         StartService();

         StatusMessage(DEFAULT_PROMPT_MSG);
         SetFocus(lvServices);
      }

      private void mnurcStop_Click(object sender, EventArgs e)
      {
         StatusMessage(SERVICE_STOP_MSG);
         Application.DoEvents();

         StopService();

         StatusMessage(DEFAULT_PROMPT_MSG);
         SetFocus(lvServices);
      }

      private void mnurcRestart_Click(object sender, EventArgs e)
      {
         StatusMessage(SERVICE_RESTART_MSG);
         Application.DoEvents();

         RestartService();

         StatusMessage(DEFAULT_PROMPT_MSG);
         SetFocus(lvServices);
      }

      /// <summary>
      /// Properties shows a modal dialog, so the status text stays visible while it is open.
      /// </summary>
      private void mnurcProperties_Click(object sender, EventArgs e)
      {
         StatusMessage(SERVICE_PROPERTIES_MSG);

         this.Properties();

         StatusMessage(DEFAULT_PROMPT_MSG);
         SetFocus(lvServices);
      }

      private void mnurcRemove_Click(object sender, EventArgs e)
      {
         StatusMessage(SERVICE_REMOVE_MSG);
         Application.DoEvents();

         RemoveService();

         SetFocus(lvServices);
         StatusMessage(DEFAULT_PROMPT_MSG);
      }

      /// <summary>
      /// Cancelling when nothing is selected stops the menu from opening at all.
      /// </summary>
      private void contextMenuStrip1_Opening(object sender, CancelEventArgs e)
      {
         if( lvServices.SelectedItems.Count == 0 )
         {
            e.Cancel = true;
            return;
         }

         SetContextMenuControlsStatus();
      }

      private void mnuExit_Click(object sender, EventArgs e)
      {
         this.Close();
      }

      private void mnuActions_DropDownOpening(object sender, EventArgs e)
      {
         SetMenuControlsStatus();
      }

      private void mnuStart_Click(object sender, EventArgs e)
      {
         StatusMessage(SERVICE_START_MSG);
         Application.DoEvents();

         StartService();

         StatusMessage(DEFAULT_PROMPT_MSG);
         SetFocus(lvServices);
      }

      private void mnuStop_Click(object sender, EventArgs e)
      {
         StatusMessage(SERVICE_STOP_MSG);
         Application.DoEvents();

         StopService();

         StatusMessage(DEFAULT_PROMPT_MSG);
         SetFocus(lvServices);
      }

      private void mnuRestart_Click(object sender, EventArgs e)
      {
         StatusMessage(SERVICE_RESTART_MSG);
         Application.DoEvents();

         RestartService();

         StatusMessage(DEFAULT_PROMPT_MSG);
         SetFocus(lvServices);
      }

      private void mnuRemove_Click(object sender, EventArgs e)
      {
         StatusMessage("DbCapComms service remove process");
         Application.DoEvents();

         RemoveService();

         StatusMessage(DEFAULT_PROMPT_MSG);
         SetFocus(lvServices);
      }

      private void mnuProperties_Click(object sender, EventArgs e)
      {
         StatusMessage(SERVICE_PROPERTIES_MSG);
         this.Properties();

         StatusMessage(DEFAULT_PROMPT_MSG);
         SetFocus(lvServices);
      }

      /// <summary>
      /// InstallService reloads and selects the new service itself on success.
      /// </summary>
      private void mnuInstall_Click(object sender, EventArgs e)
      {
         StatusMessage(SERVICE_INSTALL_MSG);

         InstallService();

         StatusMessage(DEFAULT_PROMPT_MSG);
         SetFocus(lvServices);
      }

      private void tbtnProperties_Click(object sender, EventArgs e)
      {
         StatusMessage(SERVICE_PROPERTIES_MSG);
         this.Properties();

         StatusMessage(DEFAULT_PROMPT_MSG);
         SetFocus(lvServices);
      }

      private void tbbtnInstall_Click(object sender, EventArgs e)
      {
         StatusMessage(SERVICE_INSTALL_MSG);

         InstallService();

         StatusMessage(DEFAULT_PROMPT_MSG);
         SetFocus(lvServices);
      }

      private void tbtnRemove_Click(object sender, EventArgs e)
      {
         StatusMessage(SERVICE_REMOVE_MSG);
         Application.DoEvents();

         RemoveService();

         StatusMessage(DEFAULT_PROMPT_MSG);
         SetFocus(lvServices);
      }

      private void tbtnStart_Click(object sender, EventArgs e)
      {
         StatusMessage(SERVICE_START_MSG);
         Application.DoEvents();

         StartService();

         StatusMessage(DEFAULT_PROMPT_MSG);
         SetFocus(lvServices);
      }

      private void tbtnStop_Click(object sender, EventArgs e)
      {
         StatusMessage(SERVICE_STOP_MSG);
         Application.DoEvents();

         StopService();

         StatusMessage(DEFAULT_PROMPT_MSG);
         SetFocus(lvServices);
      }

      private void tbtnRestart_Click(object sender, EventArgs e)
      {
         StatusMessage(SERVICE_RESTART_MSG);
         Application.DoEvents();

         RestartService();

         StatusMessage(DEFAULT_PROMPT_MSG);
         SetFocus(lvServices);
      }

      /// <summary>
      /// Rescans the directory and keeps the selection at the same index where possible.
      /// </summary>
      private void mnuRefresh_Click(object sender, EventArgs e)
      {
         StatusMessage(REFRESH_SERVICE_RETRIEVE_MSG);
         Application.DoEvents();

         LoadServiceData();

         StatusMessage(DEFAULT_PROMPT_MSG);
         SetFocus(lvServices);
      }

      private void tbtnRefresh_Click(object sender, EventArgs e)
      {
         StatusMessage(REFRESH_SERVICE_RETRIEVE_MSG);
         Application.DoEvents();

         LoadServiceData();

         StatusMessage(DEFAULT_PROMPT_MSG);
         SetFocus(lvServices);
      }

      private void lvServices_Click(object sender, EventArgs e)
      {
      }

      /// <summary>
      /// Only the toolbar follows the selection; the menus update themselves when they open.
      /// </summary>
      private void lvServices_SelectedIndexChanged(object sender, EventArgs e)
      {
         SetToolbarControlsStatus();
      }

      /// <summary>
      /// The timer is disabled before the handler runs, because FormShownHandler pumps messages
      /// through DoEvents and message boxes, and a timer left enabled could tick into it again.
      /// </summary>
      private void timer1_Tick(object sender, EventArgs e)
      {
         timer1.Enabled = false;
         FormShownHandler();
      }
      /// <summary>
      /// Writes each column's current width to "&lt;Tag&gt;_Width", the same value names
      /// LoadColumns reads.
      /// </summary>
      void SaveListViewColumnSizes()
      {
         string strrootreg = @"HKEY_CURRENT_USER\Software\Version One\DbCapComms\MainForm\LineColumns\";

         foreach( ColumnHeader hdr in lvServices.Columns )
         {
            string strkey = hdr.Tag.ToString();
            string strreg = strkey + "_Width";

            QuaneRo.RegEdit.SaveSetting(strrootreg, strreg, hdr.Width);
         }
      }

      /// <summary>
      /// Column widths and window placement are saved on every close, whatever the close reason.
      /// </summary>
      private void frmServicesManage_FormClosing(object sender, FormClosingEventArgs e)
      {
         SaveListViewColumnSizes();
         SaveWindowSettings();
      }

      /// <summary>
      /// Width and height are saved only in the Normal state, so a maximized or minimized size
      /// never replaces the normal size. The state is always saved, as its integer value.
      /// </summary>
      void SaveWindowSettings()
      {
         if( WindowState == FormWindowState.Normal )
         {
            QuaneRo.RegEdit.SaveSetting(@"HKEY_CURRENT_USER\Software\Version One\DbCapComms\MainForm", "Width", this.Width);
            QuaneRo.RegEdit.SaveSetting(@"HKEY_CURRENT_USER\Software\Version One\DbCapComms\MainForm", "Height", this.Height);
         }

         QuaneRo.RegEdit.SaveSetting(@"HKEY_CURRENT_USER\Software\Version One\DbCapComms\MainForm", "State", (int)WindowState);
      }

      /// <summary>
      /// Defaults are 960 by 406 and the form's current state. The stored integer is cast straight
      /// back to FormWindowState, so a form closed while maximized opens maximized.
      /// </summary>
      void GetWindowSettings()
      {
         this.Width = QuaneRo.RegEdit.GetSetting(@"HKEY_CURRENT_USER\Software\Version One\DbCapComms\MainForm", "Width", 960);
         this.Height = QuaneRo.RegEdit.GetSetting(@"HKEY_CURRENT_USER\Software\Version One\DbCapComms\MainForm", "Height", 406);
         int state = QuaneRo.RegEdit.GetSetting(@"HKEY_CURRENT_USER\Software\Version One\DbCapComms\MainForm", "State", (int)WindowState);
         WindowState = (FormWindowState)state;
      }

      private void menuStrip1_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
      {

      }
   }    
}
