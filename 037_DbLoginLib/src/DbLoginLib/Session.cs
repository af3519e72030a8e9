/*
 * Manages one client session with a DbLogin server, from connecting through logon to logoff.
 * Connect must succeed first: it starts the interface, connects, registers the client ID, reads
 * the server version and loads string resources. GrantSession then tries an automatic logon, by
 * typed user name, by SID string or by the current Windows token. On success it checks through
 * IsExistedApp whether the user's XML grants the running application in an environment. When a GUI
 * is allowed and either step fails, it falls back to the LoginForm loop in
 * DbLIManualInterventionLogon. EndSession undoes the Connect steps in reverse.
 */
using System;
using System.Text;
using System.Resources;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using System.Collections;
using SyriRia;
using DbLoginLib.Util;

namespace DbLoginLib
{
	/// <summary>
	/// Summary description for Session.
	/// </summary>
	public class Session
	{

		/// <summary>
		/// Recorded only after Connect has both connected and set the client ID; nothing else in
		/// this class reads them back.
		/// </summary>
		private string m_server="";
		private string m_port="";
		/// <summary>
		/// Set only at the end of a successful Connect and cleared by EndSession; GrantSession
		/// refuses to run while it is false.
		/// </summary>
		private bool m_connected = false;
		/// <summary>
		/// True while the server holds a logon for this client; EndSession and the login dialog
		/// call DbCSLogoff only when it is set, so it must track every successful logon.
		/// </summary>
		public bool m_loggedon=false;

		/// <summary>
		/// The values 1, 2 and 4 double as bit flags in the allowed-types masks, so 7 means all
		/// three kinds. Every alias shares one of these values, so switching on the value treats,
		/// for example, ActiveDirectory exactly like WINDOWS.
		/// </summary>
		public enum LoginTypes : int{UNKNOWN=0, WINDOWS=1, INTERNAL=2, CURRENTWINDOWSUSER=4,
			// the names the programs use; each pair that turns Change Password off is WINDOWS and CURRENTWINDOWSUSER
			Unknown=UNKNOWN, Internal=INTERNAL, ActiveDirectory=WINDOWS, ActiveDirectoryUserNamePassword=WINDOWS, Windows=CURRENTWINDOWSUSER,
			DBL_ACTIVE_DIRECTORY=WINDOWS, DBL_BY_PASS=CURRENTWINDOWSUSER, DbLocal=WINDOWS, SolviFenLocal=CURRENTWINDOWSUSER, ApplicationLogin=WINDOWS,
			SSOLogin=CURRENTWINDOWSUSER, WindowsUser=WINDOWS, OSIntegrate=CURRENTWINDOWSUSER, GuestUser=WINDOWS, AdminToken=CURRENTWINDOWSUSER};
		/// <summary>
		/// GrantSession overwrites this for each route it takes, and the value left here becomes
		/// the type preselected when the login form opens.
		/// </summary>
		private LoginTypes m_defaultlogintype=LoginTypes.WINDOWS;

		/// <summary>
		/// Persists across GrantSession and the dialog; when the user cancels the form, it decides
		/// whether the result is -1 (an earlier attempt failed) or 1.
		/// </summary>
		private bool m_LoginFailed = false;

		/// <summary>
		/// Result of the manual logon: -1 for abort or failure, 0 for a server-side error, 1 for a
		/// cancel with no failure, otherwise the SID version from DbCSGetSID. Reset to 0 at the
		/// start of each logon.
		/// </summary>
		public int m_sid=0;

		/// <summary>
		/// Last user name attempted; GetUserName falls back to it whenever there is no connected,
		/// logged-on session.
		/// </summary>
		public string CurUserName = "";

		/// <summary>
		/// Filled only after a successful logon in the login dialog.
		/// </summary>
		public string CurPassword = string.Empty;

		/// <summary>
		/// Stays 1 unless Connect reads a server version; GetUserDataField uses the
		/// environment-aware call only when it is greater than 1.
		/// </summary>
		private int m_version = 1;

		/// <summary>
		/// Passed to the login, change-environment and change-password forms so that they open in
		/// this language.
		/// </summary>
		private string m_CurrLanguage = "";

		/// <summary>
		/// Cleared at the start of each IsExistedApp call and set to the environment the user may
		/// run the application in.
		/// </summary>
		private string m_strStartUpEnv = string.Empty;

		private static Session instance = null;

		public int Version
		{
			get {return m_version;}
		}

		public string CurrLanguage
		{
			get {return m_CurrLanguage;}
			set {m_CurrLanguage = value;}
		}

		public LoginTypes DefaultLoginType
		{
			get {return m_defaultlogintype;}
			set {m_defaultlogintype = value;}
		}

		#region Resources
		private System.Resources.ResourceManager m_uiresources;
		private System.Resources.ResourceManager m_messageresources;

		/// <summary>
		/// The setter also pushes the manager into the UIStrings singleton, so later UI string
		/// lookups use it.
		/// </summary>
		public System.Resources.ResourceManager UIResources
		{ 
			get {return m_uiresources;} 
			set 
			{
				m_uiresources = value;
				UIStrings.Instance.SetResource(m_uiresources);
			}
		}

		/// <summary>
		/// The setter also hands the manager to the MessageStrings singleton, which every message
		/// lookup in this class goes through.
		/// </summary>
		public System.Resources.ResourceManager MessageResources
		{ 
			get {return m_messageresources;} 
			set 
			{
				m_messageresources = value;
				MessageStrings.Instance.SetResource(m_messageresources);
			}
		}

		#region UpdateStatus
		// declare the event
		public event UpdateStatus m_updateStatus;

		// delegate of event
		public UpdateStatus updateStatus
		{
			// Exposes the event's backing delegate; the login loop invokes it inside try/catch, so
			// having no subscriber is tolerated.
			get {return m_updateStatus;}
			set {m_updateStatus = value;}
		}
		#endregion
		#endregion

		#region constructors
		/// <summary>
		/// Each constructed Session replaces the object that Instance() returns.
		/// </summary>
		public Session()
		{
			instance = this;
		}

		/// <summary>
		/// Configures the string singletons directly but leaves m_uiresources and
		/// m_messageresources unset, so the UIResources and MessageResources getters return null
		/// until those properties are assigned.
		/// </summary>
		public Session(System.Resources.ResourceManager uiresources, System.Resources.ResourceManager messageresources)
		{
			//initialize the myspace resource managers
			MessageStrings.Instance.SetResource(messageresources);
			UIStrings.Instance.SetResource(uiresources);
			instance = this;
		}
		#endregion

		/// <summary>
		/// Lazily creates a default Session when none has been built yet; otherwise it returns the
		/// most recently constructed one.
		/// </summary>
		public static Session Instance()
		{
			if(instance==null)
				instance = new Session();
			return instance;
		}

		/// <summary>
		/// Returns a fixed success text for 0, localized messages (with English fallbacks) for the
		/// handful of codes tested here, and DbLoginIf.ConvertErrorToString for any other nonzero
		/// code.
		/// </summary>
		private string GetErrorMessage(int nret)
		{
			string ret = "Successful authentication status";

			if(nret!=0)
			{
				if(nret==19)
					ret = MessageStrings.GetString("ParamNotFound","DbLogin reported data error, error code " + nret + ", contact administrator");
				else if(nret==4)
					ret = MessageStrings.GetString("ErrorCommunication","Communications error, contact administrator");
				else if(nret==1)
					ret = MessageStrings.GetString("OutOfMemory","Out of memory error, contact administrator");
				else if(nret==38)
					ret = MessageStrings.GetString("LoginLib_NotLicensed","You are not licensed to run application");
				else if(nret==37)
					ret = MessageStrings.GetString("LoginLib_NoLicensesAvailable","There are currently no application licenses available");
				else if(nret==28)
					ret = MessageStrings.GetString("ErrorConfiguration","DbLogin configuration error, authentication type not allowed, contact administrator");
				else
					ret = DbLoginIf.ConvertErrorToString(nret);

			}

			return ret;

		}

		//Loads UIStrings and MessageStrings if they don't exist
		private void InitailizeResources()
		{
			// Only fills a string table that has no manager yet, so managers supplied earlier
			// through the constructor or properties are kept; Connect calls this as its last step.
			System.Resources.ResourceManager resourcemanager = null;

			resourcemanager = UIStrings.Instance.GetResource();
			if(resourcemanager==null)
			{
				UIStrings.Instance.SetResource();
				m_uiresources = UIStrings.Instance.GetResource();
			}

			resourcemanager = MessageStrings.Instance.GetResource();
			if(resourcemanager==null)
			{
				MessageStrings.Instance.SetResource();
				m_messageresources = MessageStrings.Instance.GetResource();
			}

		}

		/// <summary>
		/// Chooses its logon route by input: a non-empty username wins over sid, and with neither
		/// it tries the Windows token. Returns true when the user is logged on and allowed to run
		/// the application; when it returns false, strerrmsg holds the reason. Requires a
		/// successful Connect.
		/// </summary>
		public bool GrantSession(string username, string password, string sid, bool usegui, ref string strerrmsg)
		{
			//initial all so we dont have to check for logon type all the time.
			int nDbCSLogon=0;

			int i=0;
			
			int nSidVersion =0;

			int nSidLength = 0;

			int nAllowTypes = 0;
			string domain="";
			string args="";

			string sidstr = sid;

			string user = username;

			string pw = password;

			m_sid = 0;
			int l;


			// Recorded before the connection check so that GetUserName reports the attempted name
			// even when this method fails.
			CurUserName = user;

			if(!m_connected)
			{
				strerrmsg = MessageStrings.GetString("LoginLib_NoConnection","Unable to authenticate, no connection established");
				return false;
			}
			
			if(!String.IsNullOrEmpty(user))
			{
				i = user.LastIndexOf("\\");
				if(i<0)
					args = user;
				else 
				{
					domain = user.Substring(0,i);
					args = user.Substring(i+1);
				}

				if(String.IsNullOrEmpty(domain))
				{//Input internal login
					// On success the mask is 7, so any later dialog offers every login type; on
					// failure the server's allowed types decide which ones it offers.
					nDbCSLogon=DbLoginIf.DbCSInternalLogon(user,pw);
					if(nDbCSLogon==0)
						nAllowTypes = 7;
					else
						nAllowTypes = GetAllowTypes();

					m_defaultlogintype=LoginTypes.INTERNAL;
				}
				else if(domain.Equals("."))
				{//Input local names;(dot).
					// A "." prefix is stripped, and only the bare name goes to the Active
					// Directory user/password logon.
					user = args;
					//Input AD username and password
					nDbCSLogon = DbLoginIf.DbCSADUPLogon(user,pw);
					if(nDbCSLogon==0)
						nAllowTypes = 7;
					else
						nAllowTypes = GetAllowTypes();

					m_defaultlogintype=LoginTypes.WINDOWS;
				}
				else
				{//Windows credentials usename.
					// Any other domain keeps the full "domain\\name" string and still goes through
					// the internal logon.
					nDbCSLogon = DbLoginIf.DbCSInternalLogon(user,pw);
					if(nDbCSLogon==0)
						nAllowTypes = 7;
					else
						nAllowTypes = GetAllowTypes();
					m_defaultlogintype=LoginTypes.INTERNAL;
				}

				// Code 28 stops here before any dialog is opened, even when usegui is true.
				if(nDbCSLogon==28)
				{
					strerrmsg = "DbLogin configuration error, authentication type not allowed, contact administrator";
					return false;
				}

			}
			else if(!String.IsNullOrEmpty(sidstr))
			{
				nDbCSLogon=DbLoginIf.DbCSSIDStrLogon(sidstr);
				if(nDbCSLogon==0)
					nAllowTypes = 7;
				else
					nAllowTypes = GetAllowTypes();

				// Picks the dialog's default type: with bit 1 (WINDOWS) the name comes from the
				// library, otherwise bit 2 selects INTERNAL. After a success the mask is 7, so the
				// WINDOWS branch wins.
				if((nAllowTypes & 1)>0)
				{
					user =DbLoginFcnWrap.GetUserName();
					m_defaultlogintype=LoginTypes.WINDOWS;
				}
				else if((nAllowTypes & 2)>0)
				{
					m_defaultlogintype=LoginTypes.INTERNAL;
				}
			}
			else //nSidLength==0||nSidVersion==0 we will asume that it will be either kerberose or internal cred or form login
			{
				nDbCSLogon = DbLoginIf.DbCSADTokenLogon();
				if(nDbCSLogon==0)
					nAllowTypes = 7;
				else
					nAllowTypes = GetAllowTypes();

				// After a token failure, INTERNAL is preferred over WINDOWS when both are allowed:
				// a mask of 3 selects INTERNAL.
				if(nDbCSLogon==0)
				{
					user = System.Environment.UserName;
					m_defaultlogintype=LoginTypes.WINDOWS;
				}
				else if((nAllowTypes & 2)>0)
					m_defaultlogintype=LoginTypes.INTERNAL;
				else if((nAllowTypes & 1)>0)
				{
					user =System.Environment.UserName;
					m_defaultlogintype=LoginTypes.WINDOWS;
				}

				// A zero mask can only follow a failed logon, because success sets it to 7; it
				// means none of the three mapped types is allowed.
				if(nAllowTypes==0)
				{
					strerrmsg = MessageStrings.GetString("ErrorConfiguration","DbLogin configuration error, authentication type not allowed, contact administrator");
					return false;
				}
			}


			if(nDbCSLogon==0)
			{
				m_LoginFailed = false;
				m_loggedon = true;

				// A guest session is checked under the name "guest"; exceptions from IsExistedApp
				// are not caught here and reach the caller.
				l = IsExistedApp(IsGuestUser()?"guest":user,usegui);
				//'If user can access current environment, the log out code return 1 ;
				//'If user can NOT access current environment and access only one environment, the code return 0 and change  default environment
				//'If user can NOT access current environment and access many environment, the code return 0 or 1, and the user shouble change default environment
				//'If user can NOT access any environment, the log out code return -1
				if(!usegui)
				{
					// Without a GUI, only 1 counts as success. 0 means no environment grants the
					// application, and -1 means the current environment does not.
					if(l==1)
					{
						return true;
					}
					else
					{
						m_LoginFailed = true;
						if(l==0)
							strerrmsg = MessageStrings.GetString("LoginLib_NotLicensed","You are not authorised to run this application. Please contact your System Administrator");
						else if(l==-1)
							strerrmsg = MessageStrings.GetString("NotAuthoriseToRunApplication", "You are not authorised to run this application in the {0} environment", "default");

						return false;
					}
				}
				else
				{
					// With a GUI, a 0 result shows a message before the dialog, while -1 (the user
					// declined or cancelled the environment choice) goes straight to the dialog.
					if(l==1)
					{
						return true;
					}
					else
					{
						m_LoginFailed = true;
						if(l==0)
						{
							strerrmsg = MessageStrings.GetString("LoginLib_NotLicensed","You are not authorised to run this application. Please contact your System Administrator");
							MessageBox.Show(strerrmsg, MessageStrings.GetString("LoginLib_AuthenticateFail_Title","DbLogin Authenticate"),MessageBoxButtons.OK,  MessageBoxIcon.Exclamation);
						}

						// The dialog starts from the user name already resolved, with an empty
						// password and the allowed mask; any result from -1 to 1, including a
						// clean cancel, counts as failure.
						nDbCSLogon = DbLIManualInterventionLogon(user,"",nAllowTypes, ref nSidVersion, ref nSidLength, ref strerrmsg);

						if(nDbCSLogon>=-1 && nDbCSLogon<=1)
						{
							//if it failed here because of something like incorrect password we will log off
							if(m_loggedon)
							{
								// The automatic logon from above is still open unless the dialog
								// replaced it, so it is closed before reporting failure.
								DbLoginIf.DbCSLogoff();
								m_loggedon=false;
							}

							return false;
						}
						return true;
					}
				}

			}
			else
			{
				// Without a GUI the mapped message is returned. With a GUI it is discarded and the
				// dialog opens with the mask found above.
				strerrmsg = GetErrorMessage(nDbCSLogon);
				if(!usegui)
					return false;
				strerrmsg = "";
				nDbCSLogon = DbLIManualInterventionLogon(user,"",nAllowTypes, ref nSidVersion, ref nSidLength, ref strerrmsg);
				if(nDbCSLogon>=-1 && nDbCSLogon<=1)
				{
					return false;
				}
			}

			// Reached only after a dialog result outside the range -1 to 1.
			return true;

		}

		public bool IsGuestUser()
		{
			// Only a return of 1 from the library means guest; any other value is treated as not
			// guest.
			int iIsGuestUser = DbLoginFcnWrap.IsGuestUser();
			if(iIsGuestUser == 1)
				return true;
			return false;
		}

		private bool IsUserExisted(string username)
		{
			bool res=false;
			int nRetCode=-1;
			// Starts with a 32000-character buffer and retries once at the size the library
			// reports. Any exception or nonzero code yields false.
			StringBuilder xmldata = new StringBuilder(32000);
			int bufsize =xmldata.Capacity;

			try
			{
				nRetCode =DbLoginIf.DbCSGetUserXML(username, xmldata, ref bufsize);
				if (nRetCode == 13) //DBL_L_BUFFER_NOT_LARGE
				{
					xmldata = new StringBuilder(bufsize);
					nRetCode = DbLoginIf.DbCSGetUserXML(username, xmldata, ref bufsize);
				}

				if(nRetCode==0)
				{//UserName does exist in db of DbLogin service
					res= true;
				}
			}
			catch
			{
			}
			return res;
		}

		public string GetSID()
		{
			return DbLoginFcnWrap.GetSID();
		}

		public string GetUserDataField(string name)
		{
			// Requests up to 64 characters by default.
			return GetUserDataField(name, 64);
		}

		public string GetUserDataField(string name, int nlen)
		{
			return DbLoginFcnWrap.GetUserDataField(name,nlen);
		}

		public string GetUserDataField(string envname, string appname, string name)
		{
			return GetUserDataField(envname, appname, name, 64);
		}

		public string GetUserDataField(string envname, string appname, string name, int nlen)
		{
			string ret = string.Empty;
			// On version 1 servers, envname and appname are ignored and the plain field lookup is
			// used.
			if(m_version>1)
				ret=DbLoginFcnWrap.GetUserDataField(envname, appname,name,nlen);
			else	
				ret=DbLoginFcnWrap.GetUserDataField(name,nlen);
			return ret;
		}


		public string GetUserName()
		{
			// Both flags must be set before the library is asked for the name; otherwise the last
			// attempted name is returned.
			if(m_connected&&m_loggedon)
				return DbLoginFcnWrap.GetUserName();
			else
				return CurUserName;
		}

		public void EndSession()
		{
			// Each step has its own try, so a failure in one does not skip the next. A flag is
			// cleared only when its call returns without throwing, and errors are written to the
			// console.
			try
			{
				if(m_loggedon)
				{
					DbLoginIf.DbCSLogoff();
					m_loggedon = false;
				}

			}
			catch(Exception e)
			{
				System.Console.Write("dblogin logging off "+ e.ToString());
			}
				
			try
			{
				if(m_connected)
				{
					DbLoginIf.DisconnectFromDbLoginServer();
					m_connected = false;
				}
			}
			catch(Exception e)
			{
				System.Console.Write("dblogin disconnect "+ e.ToString());
			}

			try 
			{
				DbLoginIf.StopIF();
			}
			catch(Exception e)
			{
				System.Console.Write("dblogin stop "+ e.ToString());
			}

		}

		#region connect
		/// <summary>
		/// Runs in a fixed order: validate the inputs, StartIF, connect, SetClientID(cal, key),
		/// then record the state. Any failure returns false with strerrmsg set and leaves
		/// m_connected false.
		/// </summary>
		public bool Connect(string servername, string port, uint cal, uint key,ref string strerrmsg)
		{
			int nret, nSetClientIDRet;

			/* Start dblogin connection */
			if(String.IsNullOrEmpty(servername) || String.IsNullOrEmpty(port))
			{
				strerrmsg = MessageStrings.GetString("LoginLib_IncompleteServerDetails","Incomplete DbLogin server details provided");
				return false;
			}

			try
			{
				DbLoginIf.StartIF(); 
			}
			catch (Exception e) 
			{
				strerrmsg = "DbLogin StartIF Failed. " + e.Message;
				return false;
			}
		
			nret = DbLoginIf.ConnectToDbLoginServer (servername, port);
			if(nret!=0)
			{//get error:
				strerrmsg = MessageStrings.GetString("LoginLib_UnableToConnectToServer","Unable to connect to DbLogin server {0}:{1}, contact administrator", servername, port);
				return false;
			}


			nSetClientIDRet = DbLoginIf.SetClientID(cal,key); 
			if(nSetClientIDRet!=0)
			{
				strerrmsg = MessageStrings.GetString("ErrorSetClientID","Client side DbLogin set client ID failed");
				return false;
			}

			m_server = servername;
			m_port = port;
			m_connected = true;

			try
			{
				// If this throws, m_version keeps its previous value, 1 on a first connect.
				m_version = DbLoginIf.DbCSGetServerVer();
			}
			catch
			{
			}

			InitailizeResources();

			return true;
		}
		#endregion

		#region DbLI
		/// <summary>
		/// Public entry point that offers all three login types (mask 7).
		/// </summary>
		public int DbLIManualInterventionLogon(string username, string password, ref int sidversion, ref int sidlength, ref string strerrmsg)
		{
			int availabletypes = 7;
			return DbLIManualInterventionLogon(username,password,availabletypes,ref sidversion,ref sidlength,ref strerrmsg);
		}

		/// <summary>
		/// Loops on LoginForm until a logon succeeds, the user cancels, or five failures are
		/// counted. It returns -1 on abort, 0 on server errors, 1 on a cancel with no failure, or
		/// the SID version on success.
		/// </summary>
		private int DbLIManualInterventionLogon(string username, string password, int availabletypes, ref int sidversion, ref int sidlength, ref string strerrmsg)
		{
			m_sid = 0;

			LoginForm loginform = new LoginForm();
			loginform.LoginType = m_defaultlogintype;
			loginform.LoginTypesAvailable = availabletypes;

			loginform.UserName = username;
			loginform.CurrLanguage = m_CurrLanguage;
			CurUserName = username;

			int nCounter = 0;
			int MaxAttempts = 5;
			int lResult = 0;
			bool bAppNotAllowed=false;

			strerrmsg = "";

			while (true)
			{
				// From the second showing on, a generic failure box appears, unless the previous
				// failure was an application-access refusal that already showed its own message.
				if(nCounter>0)
				{
					if(!bAppNotAllowed)
						MessageBox.Show(MessageStrings.GetString("LoginLib_FailMessageBox_AuthenticationFailed","User name/password authentication failed."), MessageStrings.GetString("LoginLib_AuthenticateFail_Title","DbLogin Authenticate"),MessageBoxButtons.OK,  MessageBoxIcon.Exclamation);
					bAppNotAllowed = false;
				}
                
				//show the login form and return values into strings
				loginform.ShowDialog();

				if(loginform.OKProcess)
				{
					//if already locally logged in, make sure that the database knows by logging out
					if(m_loggedon)
					{
						lResult =DbLoginIf.DbCSLogoff();
						m_loggedon=false;
					}
					
					//get values from form
					username = loginform.UserName;
					password = loginform.Password;
					loginform.Password="";	// so you cant grab it from memory

					CurUserName = username;

					m_defaultlogintype = loginform.LoginType;

					// The switch compares values, so aliases route with their base type. INTERNAL,
					// UNKNOWN and any other value fall to the internal logon.
					switch(m_defaultlogintype)
					{
						case LoginTypes.WINDOWS:
							lResult = DbLoginIf.DbCSADUPLogon(username,password);
							break;
						case LoginTypes.CURRENTWINDOWSUSER:
							lResult = DbLoginIf.DbCSADTokenLogon();
							// The token logon takes no credentials, so the OS account name
							// replaces the typed one for the application check.
							username = System.Environment.UserName;
							break;
						default:
							switch (lResult = DbLoginIf.DbCSInternalLogon(username,password)) 
							{
								// After a successful password change, lResult is set to 0 and the
								// attempt continues as a successful logon; DbCSInternalLogon is
								// not called again here.
								case 46:	// we will change it here, than log back in with new pass
									MessageBox.Show(MessageStrings.GetString("InvalidPassword"), MessageStrings.GetString("LoginLib_AuthenticateFail_Title","DbLogin Authenticate"),MessageBoxButtons.OK,  MessageBoxIcon.Exclamation);
									if(!ChangePassword(username))
									{
										m_sid=-1;
										return m_sid;
									}
									lResult = 0;
									break;
								case 44:
									// Cancelling this prompt, or failing to change the password,
									// aborts the whole dialog with -1.
									DialogResult dr = MessageBox.Show(MessageStrings.GetString("MustChangePassword"), MessageStrings.GetString("LoginLib_AuthenticateFail_Title","DbLogin Authenticate"),MessageBoxButtons.OKCancel,  MessageBoxIcon.Exclamation);
									if(dr==DialogResult.OK)
									{
										if(!ChangePassword(username))
										{
											m_sid=-1;
											return m_sid;
										}
										lResult = 0;
									}
									else
									{
										// user cant continue
										m_sid=-1;
										return m_sid;
									}
									break;
								case 45:
									// Ends the dialog at once with -1 and gives no retry.
									strerrmsg = MessageStrings.GetString("ErrorAccountLocked");
									m_sid=-1;
									return m_sid;
							}
							break;
					}

					// These codes end the loop without a retry and return 0, which GrantSession
					// treats as failure.
					if(lResult==19)
					{
						strerrmsg = MessageStrings.GetString("ParamNotFound","DbLogin reported data error, error code " + lResult + ", contact administrator");
						return 0;
					}
					if(lResult==4)
					{
						strerrmsg = MessageStrings.GetString("ErrorCommunication","Communications error, contact administrator");
						return 0;
					}
					if(lResult==1)
					{
						strerrmsg = MessageStrings.GetString("OutOfMemory","Out of memory error, contact administrator");
						return 0;
					}
					if(lResult==38)
					{
						strerrmsg = MessageStrings.GetString("LoginLib_NotLicensed","You are not licensed to run application");
						return 0;
					}
					if(lResult==37)
					{
						strerrmsg = MessageStrings.GetString("TokenLimitReached","There are currently no application licenses available");
						return 0;
					}
			
					if(lResult==28)
					{
						strerrmsg = MessageStrings.GetString("ErrorConfiguration","DbLogin configuration error, authentication type not allowed, contact administrator");
						// Code 28 aborts with -1 rather than 0.
						return -1;
					}
					else if(lResult==0)					
					{
						CurPassword = password;
						m_loggedon=true;
						m_LoginFailed = false;

						//'If user can access current environment, the log out code return 1 ;
						//'If user can NOT access current environment and access only one environment, the code return 0 and change  default environment
						//'If user can NOT access current environment and access many environment, the code return 0 or 1, and the user shouble change default environment
						//'If user can NOT access any environment, the log out code return -1
						int r = IsExistedApp(IsGuestUser()?"guest":username,true);
						// An application-access refusal counts as a failed attempt and reshows the
						// form. m_loggedon stays true, so the next OK logs off first.
						if(r!=1)
						{
							if(r==0)
								MessageBox.Show(MessageStrings.GetString("LoginLib_NotLicensed","You are not authorised to run this application. Please contact your System Administrator"), MessageStrings.GetString("LoginLib_AuthenticateFail_Title","DbLogin Authenticate"),MessageBoxButtons.OK,  MessageBoxIcon.Exclamation);
							bAppNotAllowed = true;
							m_LoginFailed = true;

							loginform.OKProcess=false;
							// else show max login attempts exceeded message and close app
							nCounter++;
							// nCounter is 5 after the fifth counted failure, so this returns -1
							// then.
							if(nCounter==MaxAttempts)
							{
								m_sid = -1;
								strerrmsg = MessageStrings.GetString("LoginLib_MaxReAttemptsExceeded","Authentication failed, maximum number of re-attempts exceeded");
								return m_sid;
							}
							loginform.TrySetActiveControl();
							try
							{
								updateStatus(MessageStrings.GetString("NotLoggedIn"));
							}
							catch{}
							continue;
						}


						int nSIDVersion=0;
						int nMaxSize=64;
						// Reads the SID into a buffer of at most 64; sidversion and sidlength go
						// back through ref, and nSIDVersion becomes m_sid.
						lResult = DbLoginIf.DbCSGetSID(ref sidversion, ref sidlength, ref nSIDVersion, nMaxSize);
						if(lResult!=0)
						{
							strerrmsg = MessageStrings.GetString("ErrorAccessSID","DbLogin error accessing SID, error code " + lResult);
							return 0;
						}

						m_sid = nSIDVersion;
						break;
					}	

					//re-login counter 
					m_LoginFailed = true;

					// Any other nonzero code, such as a rejected password, is a counted failure.
					loginform.OKProcess=false;
					// else show max login attempts exceeded message and close app
					nCounter++;
					if(nCounter==MaxAttempts)
					{
						m_sid = -1;
						strerrmsg = MessageStrings.GetString("LoginLib_MaxReAttemptsExceeded","Authentication failed, maximum number of re-attempts exceeded");
						return m_sid;

					}
					loginform.TrySetActiveControl();
					try
					{
						updateStatus(MessageStrings.GetString("NotLoggedIn","Not Logged In"));
					}
					catch{}

				} //if Okprocess
				else 
				{
					// m_LoginFailed may still be set from GrantSession, so cancelling after an
					// earlier refusal yields -1, not 1.
					if(m_LoginFailed)
						m_sid = -1;
					else
						m_sid = 1;
                    break;
				} 
		
			} // while(true)

            // Reached only through the break statements; the early returns above leave the form
            // open.
            loginform.Close();
	
			return m_sid;
		}
		#endregion

		public string GetCurDefaultEnv()
		{
			// Falls back to "Live" on any error; the returned value is trimmed.
			string evnName = "Live";
			try
			{
				int nRetCode=-1;
				StringBuilder xmldata = new StringBuilder(32000);
				int bufsize =xmldata.Capacity;

				nRetCode = DbLoginIf.DbCSGetCurUserDefaultEnvironment(xmldata, ref bufsize);
				if (nRetCode == 13) //DBL_L_BUFFER_NOT_LARGE
				{
					xmldata = new StringBuilder(bufsize);
					nRetCode = DbLoginIf.DbCSGetCurUserDefaultEnvironment(xmldata, ref bufsize);
				}

				if(nRetCode!=0)
				{//get error:
					throw(new Exception(DbLoginIf.ConvertErrorToString(nRetCode)));
				}
				evnName = xmldata.ToString();
			}
			catch(Exception)
			{
				;
			}

			return evnName.Trim();
		}

		public string GetCurEvn()
		{
			// Uses the same "Live" fallback; IsExistedApp and GetCurLanguage compare environment
			// names against this result.
			string evnName = "Live";
			try
			{
				int nRetCode=-1;
				StringBuilder xmldata = new StringBuilder(32000);
				int bufsize =xmldata.Capacity;

				nRetCode = DbLoginIf.DbCSGetCurEnvironment(xmldata, ref bufsize);
				if (nRetCode == 13) //DBL_L_BUFFER_NOT_LARGE
				{
					xmldata = new StringBuilder(bufsize);
					nRetCode = DbLoginIf.DbCSGetCurEnvironment(xmldata, ref bufsize);
				}

				if(nRetCode!=0)
				{//get error:
					throw(new Exception(DbLoginIf.ConvertErrorToString(nRetCode)));
				}
				evnName = xmldata.ToString();
			}
			catch(Exception)
			{
				;
			}

			return evnName.Trim();
		}

		public string GetCurLanguage(string evnName)
		{
			string curlanguage = "";
			try
			{
				int nRetCode=-1;
				StringBuilder xmldata = new StringBuilder(32000);
				int bufsize =xmldata.Capacity;

				nRetCode = DbLoginIf.DbCSGetCurUserLanguage(evnName,xmldata, ref bufsize);
				if (nRetCode == 13) //DBL_L_BUFFER_NOT_LARGE
				{
					xmldata = new StringBuilder(bufsize);
					nRetCode = DbLoginIf.DbCSGetCurUserLanguage(evnName,xmldata, ref bufsize);
				}
				
				
				if(nRetCode!=0)
				{//get error:
					throw(new Exception(DbLoginIf.ConvertErrorToString(nRetCode)));
				}
				curlanguage = xmldata.ToString();
			}
			catch(Exception)
			{
				;
			}

			//compare the op env name with evnName, if they are equal and the language is not null, then we report this language
			//if the evnName are not equal or the language returned is null, we should use Culture instead
			if(curlanguage=="" || curlanguage =="UseWindowsDefault")
				curlanguage = "";
			else
			{
				if(GetCurEvn()!=evnName && curlanguage!=Thread.CurrentThread.CurrentUICulture.Name)
					curlanguage = Thread.CurrentThread.CurrentUICulture.Name;
			}

			return curlanguage.Trim();
		}

		public string GetLanguageName(string language, string arrLanguage)
		{
			string[] arrTemp;
			string[] arrObject;
			char[] splitter = {','};
			// Expects comma-separated "code^name" pairs: "en-GB^English,fr-FR^Francais" with
			// "fr-FR" gives "Francais". No match gives "", while a matching entry with no '^'
			// makes arrObject[1] throw IndexOutOfRangeException.
			arrTemp= arrLanguage.Split(splitter);
			foreach(string strTemp in arrTemp)
			{
				char[] splitter2 = {'^'};
				arrObject = strTemp.Split(splitter2);
				if(arrObject[0] == language)
					return arrObject[1].Trim();

			}

			return "";
		}

		public string GetStartupEnvironment()
		{
			return m_strStartUpEnv;
		}

		private int IsExistedApp(string userName, bool busegui)
		{
			// Returns 1 with m_strStartUpEnv set when the application is usable, 0 when no
			// environment grants it, and -1 when the user cannot or will not switch. Library and
			// XML errors are thrown.
			m_strStartUpEnv = string.Empty;
			XmlNodeList elementNode= null; //Declare a XmlElement object to store UserData node
			string curEvn;
			string s = string.Empty;
			int nReturnCode = -1;
			XmlDocument m_xmldoc = new XmlDocument();
			// With no resolver, LoadXml fetches no external resources.
			m_xmldoc.XmlResolver = null;

			int nRetCode=-1;
			StringBuilder xmldata = new StringBuilder(32000);
			int bufsize =xmldata.Capacity;

			nRetCode = DbLoginIf.DbCSGetUserXML(userName, xmldata, ref bufsize);
			if (nRetCode == 13) //DBL_L_BUFFER_NOT_LARGE
			{
				xmldata = new StringBuilder(bufsize);
				nRetCode = DbLoginIf.DbCSGetUserXML(userName, xmldata, ref bufsize);
			}

			if(nRetCode!=0)
			{//get error:
				throw(new Exception(DbLoginIf.ConvertErrorToString(nRetCode)));
			}

			//load user restrictions XML into xmldocument
			s = xmldata.ToString();
			m_xmldoc.LoadXml(s);

			//get current environment
			curEvn	= GetCurEvn();

			//create an arrayList for containing all the valid Application Names
			System.Collections.Generic.List<string> alEnv = new System.Collections.Generic.List<string>(); 

			//Iterate through XML and look for Application Name in each Environment
			//Add the Envs that have the Application Name to arraylist
			elementNode = m_xmldoc.DocumentElement.SelectNodes("USERDATA"); 
			// Each child of a USERDATA element is treated as an environment: its element name is
			// recorded when one of its own children matches the running application.
			if(elementNode != null)
			{
				foreach (XmlNode envNode in elementNode) 
				{
					foreach (XmlNode appNode in envNode)
					{
						if(ExistApplicationNameInEnvironmentNode(appNode))
						{
							alEnv.Add(appNode.Name);
						}
					}
				}
			} //End of iterating each environment

			if(alEnv.Count==0)
			{//if empty return 0;
				nReturnCode=0;
			}
			else
			{
				//if the current Env contains the App Name, return 1;
				if(alEnv.Contains(curEvn))
				{//If the default Env contians the valid app name, return 1;
					m_strStartUpEnv = curEvn;
					nReturnCode = 1;				
				}
				else
				{
					//if user can access the only environment,then return 0 and set the environment in that environment as default env.
					//if user can not access only environment, the user have to select from the list
					if(!busegui)
					{
						return -1;
					}
					else
					{
						// With exactly one usable environment, OK makes it the server's current
						// environment and the startup environment; a server error is thrown.
						if(alEnv.Count==1)
						{
							DialogResult dl = MessageBox.Show(String.Format(MessageStrings.GetString("NotAuthoriseToRunApplication1"), alEnv[0]), MessageStrings.GetString("LoginLib_AuthenticateFail_Title","DbLogin Authenticate"),MessageBoxButtons.OKCancel,  MessageBoxIcon.Exclamation);
							if(dl==DialogResult.OK)
							{
								nRetCode = DbLoginIf.DbCSSetCurEnvironment(alEnv[0]);
								if(nRetCode!=0)
								{//get error:
									throw(new Exception(DbLoginIf.ConvertErrorToString(nRetCode)));
								}
								ChangeEnvironment(alEnv[0]);
								nReturnCode = 1;
							}
							else
								nReturnCode=-1;
						}
						else
						{	
							//AlertBox
							MessageBox.Show(String.Format(MessageStrings.GetString("NotAuthoriseToRunApplication"), curEvn), MessageStrings.GetString("LoginLib_AuthenticateFail_Title","DbLogin Authenticate"),MessageBoxButtons.OK,  MessageBoxIcon.Exclamation);

							frmChangeEnvironment frmChange;
							Hashtable ht = new Hashtable();

							ht.Add("UserName", userName);
							ht.Add("CurrEnv",alEnv[0]);
							ht.Add("DefaultEnv", curEvn);
							ht.Add("AppName", Application.ProductName);
							ht.Add("CurrLanguage", m_CurrLanguage);

							// With several environments, the form receives them through the
							// hashtable, and its event updates m_strStartUpEnv through
							// ChangeEnvironment; only OK counts as success.
							frmChange = new frmChangeEnvironment(ht);
							frmChange.changeEnvironment +=new Util.ChangeEnvironment(ChangeEnvironment);
							frmChange.ShowDialog();

							if(frmChange.DialogResult==DialogResult.OK)
							{
								nReturnCode = 1;
							}
							else
								nReturnCode=-1;
						}
					}
				}
			}

			return nReturnCode;
		}

		private void ChangeEnvironment(string EvnName)
		{
			m_strStartUpEnv = EvnName;
		} //ChangeEnvironment

		private bool ExistApplicationNameInEnvironmentNode(XmlNode envNode)
		{//Check node Application Name exist in the Environments nodes

			// An environment with no children never matches, even for the bypass names below.
			if(envNode.ChildNodes.Count == 0)
			{
				return false;
			}

			// Comparisons are case-insensitive on Application.ProductName. Two console names match
			// any non-empty environment, several product names share one child element name, and
			// every other product must match a child's name exactly.
			if(Application.ProductName.ToLower() == "dblogin admin console" ||
				Application.ProductName.ToLower() == "green meter console")
				return true;

			foreach(XmlNode e in envNode.ChildNodes)
			{
				if(Application.ProductName.ToLower() == "blob type manager" ||
					(Application.ProductName.ToLower() == "dbquery") ||
					(Application.ProductName.ToLower() == "failed entry manager") ||
					(Application.ProductName.ToLower() == "dbarchive index manager") ||
					(Application.ProductName.ToLower() == "dbdeposit client") ||
					(Application.ProductName.ToLower() == "dbarchive export"))
				{
					if(e.Name.ToLower() == "dbarchive")
						return true;
				}
				else if(Application.ProductName.ToLower() == "dbauthorise" ||
					Application.ProductName.ToLower() == "dbwebauth")
				{
					if(e.Name.ToLower() == "dbauthorise")
						return true;
				}
				else if(Application.ProductName.ToLower() == "dbcapture admin" ||
					(Application.ProductName.ToLower() == "dbcapture export") ||
					(Application.ProductName.ToLower() == "dbcapture client"))
				{
					if(e.Name.ToLower() == "dbcapture")
						return true;
				}
				else if(Application.ProductName.ToLower() == "dbmailadmin")
				{
					if(e.Name.ToLower() == "dbmail")
						return true;
				}
				else if(e.Name.ToLower() == Application.ProductName.ToLower())
				{
					return true;
				}
			}
			return false;
		}

		public Hashtable GetUserSettingsByUserName(string userName)
		{
			Hashtable htUserSettings = new Hashtable();

			int nRetCode=-1;
			StringBuilder xmldata = new StringBuilder(32000);
			int bufsize =xmldata.Capacity;

			// Always reads the "Live" environment and the "DbLogin" application settings. A
			// nonzero code leaves the table empty.
			nRetCode = DbLoginIf.DbCSGetUserAppSettingsXML(userName, "Live", "DbLogin", xmldata, ref bufsize);
			if (nRetCode == 13) //DBL_L_BUFFER_NOT_LARGE
			{
				xmldata = new StringBuilder(bufsize);
				nRetCode = DbLoginIf.DbCSGetUserAppSettingsXML(userName, "Live", "DbLogin", xmldata, ref bufsize);
			}
			if(nRetCode==0)
			{//UserName does exist in db of DbLogin service

					if(xmldata!=null && !String.IsNullOrEmpty(xmldata.ToString()))
					{
						XmlDocument xmldoc = new XmlDocument();
						xmldoc.XmlResolver = null;
						xmldoc.LoadXml(xmldata.ToString());

						XmlNodeList xmlNodeList = xmldoc.SelectNodes("DbLogin/Passwords");
						// Each flag is true only when its text is exactly "1". A second Passwords
						// node would make Hashtable.Add throw on the duplicate keys.
						foreach(XmlNode node in xmlNodeList)
						{
							htUserSettings.Add("NeverExpires", (node["NeverExpires"]!=null && node["NeverExpires"].InnerText=="1")?true:false);
							htUserSettings.Add("MustChange", (node["MustChange"]!=null && node["MustChange"].InnerText=="1")?true:false);
							htUserSettings.Add("CannotChange", (node["CannotChange"]!=null && node["CannotChange"].InnerText=="1")?true:false);
							htUserSettings.Add("Date", (node["Date"]!=null)?node["Date"].InnerText:"");
						}

					}
			}

			return htUserSettings;

		}

		public bool ChangePassword(string username)
		{
			// The form receives the user name and language; only a DialogResult of OK counts as
			// changed.
			Hashtable htSettings = new Hashtable();
			htSettings.Add("UserName", username);
			htSettings.Add("CurrLanguage", m_CurrLanguage);

			frmChangePassword frmChangePassword = new frmChangePassword(htSettings);
			frmChangePassword.ShowDialog();

			if(frmChangePassword.DialogResult!=DialogResult.OK)
				return false;

			return true;
		}

		public int GetAllowTypes()
		{
			// Translates the server's connection-type bits into LoginTypes flags: 8 adds WINDOWS
			// (1), 4 adds CURRENTWINDOWSUSER (4) only together with 8, and 16 adds INTERNAL (2).
			// Server value 28 gives 7, and 4 alone gives 0.
			int iAllowTypes = 31;

			int iAllowTypes2 = 0;
			iAllowTypes = DbLoginIf.GetAllowedConnectionTypes();
			if((iAllowTypes & 8)>0)
			{
				iAllowTypes2 = iAllowTypes2 + 1;
			}

			if((iAllowTypes & 4) >0 &&	(iAllowTypes & 8)>0)
			{
				iAllowTypes2 = iAllowTypes2 + 4;
			}

			if((iAllowTypes & 16)>0)
			{
				iAllowTypes2 = iAllowTypes2 + 2;
			}

			return iAllowTypes2;
		}
	}
}
