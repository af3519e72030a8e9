/*
 * Sits between callers and the user data-access object: some methods pass straight through, while
 * the rest fetch user records as XML, parse each USER element into a user object with nested
 * environment and application lists, filter them with XPath expressions built from string
 * fragments, and write edited XML back. Write paths read the user's current USER node, change it
 * in memory, serialize it, and turn a nonzero result code into an exception whose text comes from
 * ServerBC. Stored passwords are eight-digit uppercase hex hashes. The MustChange flag lives in a
 * separate per-user application-settings branch, not in the USER record.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Security;

using DbLogin.DataAccess;
using DbLogin.BusinessEntities;
using ZALBEREN.Infrastructure.Common.Exceptions;
using DbLogin.CommonUtils;

namespace DbLogin.BusinessLogic
{
	public class UserBC
	{
		/// <summary>
		/// Data-access object behind almost every method here; each UserBC instance creates its
		/// own.
		/// </summary>
		private UserDAC _dac = new UserDAC();
		private ServerDAC _serverDac = new ServerDAC();

		public UserBC()
		{
		}

		public int GetAll()
		{
			return _dac.DbCSGetAllUsers();
		}

		public int GetUserCount()
		{
			return _dac.GetUserCount();
		}

		public uint GetUserNHandle(int n)
		{
			return _dac.GetUserNHandle(n);
		}

		public string GetUserUserName(int userHandle)
		{
			return _dac.GetUserUserName(userHandle);
		}

		public string GetUserGroupList(int userHandle)
		{
			return _dac.GetUserGroupList(userHandle);
		}

		public uint AddUser(string userName)
		{
			return _dac.AddUser(userName);
		}

		/// <summary>
		/// Assigning InnerText and reading InnerXml back makes the XML writer escape markup
		/// characters, so "a&lt;b&amp;c" comes back as "a&amp;lt;b&amp;amp;c". The temporary
		/// document is discarded.
		/// </summary>
		public string XmlEscape(string unescaped)
		{
			XmlDocument doc = new XmlDocument();
			XmlElement node = doc.CreateElement("root");
			node.InnerText = unescaped;
			return node.InnerXml;
		}

		/// <summary>
		/// Creates the user record, then stores its full USER XML. userObj.Password is replaced
		/// with the hash, so the caller's object holds the hex string afterwards.
		/// </summary>
		public bool AddUser(UserInfo userObj)
		{
			int res = -1;

			// Positional placeholders. Their order must match the argument order of the
			// string.Format call that fills them.
			string xmlString = "<USER><USERNAME>{0}</USERNAME><PASSWORD>{1}</PASSWORD><FORENAME>{2}</FORENAME><SURNAME>{3}</SURNAME><EMAIL>{4}</EMAIL><LEVEL>{5}</LEVEL><ADUSER>{6}</ADUSER><USERDATA>{7}</USERDATA></USER>";

			// GeneratePasswordHash's result is stored as eight uppercase hex digits. For
			// example, a value of 255 becomes "000000FF". Hex needs no XML escaping, unlike the name
			// fields below.
			userObj.Password = _dac.GeneratePasswordHash(userObj.Password).ToString("X8");
			
			// Get the default user's data to use as the basis for a new user
			XmlNode currentUserNode = UserExists("default_user") > 0 ? GetUserXmlNode("default_user") : null;
			// If default_user does not exist, or has no USERDATA element, the new user gets an
			// empty USERDATA element.
			string userDataString = string.Empty;
			if (currentUserNode != null)
			{
				XmlNode userDataNode = currentUserNode.SelectSingleNode("USERDATA");
				if (userDataNode != null)
				{
					userDataString = userDataNode.InnerXml;
				}
			}

			// Free-text fields go through SecurityElement.Escape so characters such as < or &
			// cannot break the element structure. The level and account type are numbers.
			// userDataString is inserted unescaped because it is already XML markup copied from
			// default_user.
			string userXmlString = string.Format(xmlString, 
				SecurityElement.Escape(userObj.UserName), 
				userObj.Password, 
				SecurityElement.Escape(userObj.ForeName), 
				SecurityElement.Escape(userObj.SurName), 
				SecurityElement.Escape(userObj.Email), 
				userObj.UserLevel, 
				userObj.AccountType, 
				userDataString);

			res = (int)_dac.AddUser(userObj.UserName);
			// A nonzero code from storing the XML is turned into message text by ServerBC and
			// thrown. In that case the MustChange setting below is not written.
			res = _dac.DbCSSetUserXML(userObj.UserName, userXmlString);

			if (res != 0)
			{
				throw new Exception(new ServerBC().ConvertErrorCodeToString(res));
			}
			
			// now write the must change setting
			string mustChangeSetting = userObj.MustChange ? "<MustChange>1</MustChange>" : "<MustChange>0</MustChange>";
			// Writes the flag as a one-element fragment under Passwords\MustChange in the
			// "Live"/"DbLogin" settings branch. GetUserPasswordSettingsByUserName reads the same
			// flag back from DbLogin/Passwords.
			SyriRia.DbLoginIf.DbCSSetUserAppBranchXML(userObj.UserName, "Live", "DbLogin", @"Passwords\MustChange", 1, mustChangeSetting );

			return true;
		}

		// Reset the password of an existing user
		public bool ResetPassword(string userName, string password, bool mustChange)
		{
			// encrypt / hash the password
			string userPassword = _dac.GeneratePasswordHash(password).ToString("X8");
			// Retrieve the user details from the database
			XmlNode userNode = GetUserXmlNode(userName);

			// GetUserXmlNode rethrows load failures itself; this check covers a document that
			// loaded but had no child node.
			if (userNode == null)
			{
				throw new Exception("Can not get user data to reset password");
			}
			
			// The password is hashed with the same eight-hex-digit scheme as AddUser, so stored
			// values stay comparable. UpdateXmlNode adds a PASSWORD element if the record lacks
			// one. The whole USER node is then written back, and the MustChange flag is written
			// only after that write succeeds.
			UpdateXmlNode(userNode, "PASSWORD", userPassword);
			
			int res = _dac.DbCSSetUserDetailsXML(userName, userNode.OuterXml);
			if (res != 0)
			{
				throw new Exception(new ServerBC().ConvertErrorCodeToString(res));
			}

			// Reset the mustChange flag
			string mustChangeSetting = mustChange ? "<MustChange>1</MustChange>" : "<MustChange>0</MustChange>";
			SyriRia.DbLoginIf.DbCSSetUserAppBranchXML(userName, "Live", "DbLogin", @"Passwords\MustChange", 1, mustChangeSetting );
			
			return true;
		}

		/// <summary>
		/// Overwrites six fields of the stored record with the caller's values and writes the whole
		/// USER node back. Password is stored exactly as given, with no hashing here, so the caller
		/// must supply the stored hex form, for example the value returned by GetUserPassword.
		/// </summary>
		public bool UpdateUser(UserInfo userObj)
		{
			int ret = -1;

			// Retrieve the user details from the database
			XmlNode userNode = GetUserXmlNode(userObj.UserName);

			if (userNode == null)
			{
				throw new Exception("Can not get user data to reset password");
			}
			
			UpdateXmlNode(userNode, "FORENAME", userObj.ForeName);
			UpdateXmlNode(userNode, "SURNAME", userObj.SurName);
			UpdateXmlNode(userNode, "EMAIL", userObj.Email);
			UpdateXmlNode(userNode, "LEVEL", userObj.UserLevel.ToString());
			// Concatenating with string.Empty turns the numeric account type into text, so 1
			// becomes "1", the form ParseUserFromXmlNode recognises.
			UpdateXmlNode(userNode, "ADUSER", userObj.AccountType + string.Empty);
			UpdateXmlNode(userNode, "PASSWORD", userObj.Password);

			ret = _dac.DbCSSetUserDetailsXML(userObj.UserName, userNode.OuterXml);
			if (ret != 0)
			{
				throw new Exception(new ServerBC().ConvertErrorCodeToString(ret));
			}
			
			return true;
		}

		/// <summary>
		/// userNode[nodeName] returns the first child element with that name. Callers rely on the
		/// element existing after this method runs.
		/// </summary>
		private void UpdateXmlNode(XmlNode userNode, string nodeName, string innerText)
		{
			// Check that the node to be modified exists, if not, we will add  a new one
			if (userNode[nodeName] == null)
			{
				// A missing element is created empty and appended as the last child of the USER
				// node.
				XmlNode newNode = userNode.OwnerDocument.CreateElement(nodeName);
				userNode.AppendChild(newNode);
			}
			
			// check that the data is changing to preserve any offline sections if not

			if (userNode[nodeName].InnerText != innerText)
			{
				// Setting InnerText replaces all of the element's children with a single text
				// node. The inequality test above therefore leaves an unchanged element, including
				// any nested markup, untouched.
				userNode[nodeName].InnerText = innerText;
			}
		}


		public int GetLastErrorCode()
		{
			return _dac.GetLastErrorCode();
		}

		public bool RemoveUser(string userName)
		{
			return _dac.RemoveUser(userName);
		}

		public uint GetUserHandleFromName(string userName)
		{
			return _dac.GetUserHandleFromName(userName);
		}
		
		public string GetUserForeName(int userHandle)
		{
			return _dac.GetUserForeName(userHandle);
		}

		public string GetUserSurName(int userHandle)
		{
			return _dac.GetUserSurName(userHandle);
		}

		public string GetUserEmail(int userHandle)
		{
			return _dac.GetUserEmail(userHandle);
		}
		public int SetUserForeName(int userHandle, string s)
		{
			return _dac.SetUserForeName(userHandle, s);
		}

		public int SetUserSurName(int userHandle, string s)
		{
			return _dac.SetUserSurName(userHandle, s);
		}

		public int SetUserEmail(int userHandle, string s)
		{
			return _dac.SetUserEmail(userHandle, s);
		}

		public int SetUserPassword(string useName, string s)
		{
			return _dac.SetUserPassword(useName, s);
		}

		public List<UserInfo> GetADAllUsers(string filter)
		{
			return ADUtilsUser.GetADAllUsers(filter);
		}

        public List<UserInfo> Search(string samaccountname, List<UserInfo> list)
        {
            return ADUtilsUser.Search(samaccountname, list);
        }

		public int UserExists(string userName)
		{
			return _dac.UserExists(userName);
		}

		/// <summary>
		/// If ExceptionHelper.ProcessException returns true the exception is rethrown. Otherwise it
		/// is swallowed and an empty string is returned.
		/// </summary>
		public string LoadUserSchema()
		{
			string ret = string.Empty;
			try
			{
				ret = _dac.DbCSGetUsersXML();
			}
			catch (Exception ex)
			{
				if (ExceptionHelper.ProcessException(ex, "BusinessLogic"))
				{
					throw ex;
				}
			}

			return ret;
		}

		/// <summary>
		/// The path "USERS/USER" is relative to the document, so the root element must be USERS.
		/// XmlResolver is set to null so external references in the XML are not resolved.
		/// </summary>
		public List<UserInfo> GetAllUsers()
		{
			List<UserInfo> ret = new List<UserInfo>();
			string xmlString = _dac.DbCSGetUsersXML();
			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.XmlResolver = null;
			xmlDoc.LoadXml(xmlString);
			XmlNodeList userNodeList = xmlDoc.SelectNodes("USERS/USER");

			foreach (XmlNode userNode in userNodeList)
			{
				UserInfo user = ParseUserFromXmlNode(userNode);
				if (user != null) ret.Add(user);
			}
			
			return ret;
		}

		/// <summary>
		/// A userType of -1 returns every user. Any other value must equal AccountType, which
		/// ParseUserFromXmlNode sets to 0 or 1 only when ADUSER text is exactly "0" or "1". So
		/// GetUsers(1) yields records whose ADUSER reads "1".
		/// </summary>
		public List<UserInfo> GetUsers(int userType)
		{
			string xmlString = string.Empty;
			xmlString = _dac.DbCSGetUsersXML();
			List<UserInfo> ret = new List<UserInfo>();
			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.XmlResolver = null;
			xmlDoc.LoadXml(xmlString);
			XmlNodeList userNodeList = xmlDoc.SelectNodes("USERS/USER");

			foreach (XmlNode userNode in userNodeList)
			{
				UserInfo user = ParseUserFromXmlNode(userNode);
				if (user != null)
				{
					if (userType == -1)
					{
						ret.Add(user);
					}
					else if (userType == user.AccountType)
					{
						ret.Add(user);
					}
				}
			}
			
			return ret;
		}

        /// <summary>
        /// A missing child element leaves the matching field as an empty string, not null. Only the
        /// first child element of each name is read.
        /// </summary>
        public UserDataInfo ParseUserFromXmlNode(XmlNode node)
        {
			UserDataInfo user = new UserDataInfo();
            user.UID = node["UID"] != null ? node["UID"].InnerText : string.Empty;
            user.UserName = node["USERNAME"] != null ? node["USERNAME"].InnerText : string.Empty;
            user.ForeName = node["FORENAME"] != null ? node["FORENAME"].InnerText : string.Empty;
            user.Email = node["EMAIL"] != null ? node["EMAIL"].InnerText : string.Empty;
            user.SurName = node["SURNAME"] != null ? node["SURNAME"].InnerText : string.Empty;
            user.Password = node["PASSWORD"] != null ? node["PASSWORD"].InnerText : string.Empty;
            
			// ADUSER text other than exactly "0" or "1", such as "2" or " 1", leaves AccountType
			// at whatever UserDataInfo initialises it to.
			if ( node["ADUSER"] != null )
			{
              if (node["ADUSER"].InnerText == "0")
              {
                  user.AccountType = 0;
              }
              else if (node["ADUSER"].InnerText == "1")
              {
                  user.AccountType = 1;
              }
			}

			int userLevel = 0;
			// TryParse sets userLevel to 0 when it fails, so "3" gives 3, while "abc" or a missing
			// LEVEL gives 0.
			if ( node["LEVEL"] != null )
				int.TryParse( node["LEVEL"].InnerText, out userLevel);
			user.UserLevel = userLevel;

			
            return user;
        }

		/// <summary>
		/// Get user xml document
		/// </summary>
		/// <returns></returns>
		public XmlDocument GetUserXml() 
		{ 
			// Returns the whole users document in parsed form. FilterUser takes a document like
			// this as input.
			string xmlString = _dac.DbCSGetUsersXML();
			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.XmlResolver = null;
			xmlDoc.LoadXml(xmlString);
			return xmlDoc;
		}

		/// <summary>
		/// Return the user's data that satisfy the environment condition
		/// and applciation condition and not be null
		/// </summary>
		/// <param name="envCons"></param>
		/// <param name="appCons"></param>
		/// <returns></returns>
		public UserDataInfoList FilterUserData(List<string> envs, List<string> apps)
		{
			UserDataInfoList ret = new UserDataInfoList();

			string condition = string.Empty;
			string xmlString = _dac.DbCSGetUsersXML();
			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.XmlResolver = null;
			xmlDoc.LoadXml(xmlString);

			XmlNodeList nodeList = xmlDoc.SelectNodes("USERDATA");
			return ret;
		}

		public int EditUserDetails(string userName, string xml)
		{
			return _dac.DbCSSetUserDetailsXML(userName, xml);
		}

		public void AddUsers(List<UserInfo> selectedUsers)
		{
		}

		/// <summary>
		/// -------------------------------UserBC.GetUserXMLNode-----------------------------
		/// GetUserXMLNode gets a single complete <USER></USER> type xml fragment from the server as a string,
		/// turns it into an XMLNode, and returns that node. It can do this for either environment based users
		/// (i.e. those users who have environment settings in their user data), or for normal users.
		/// Throws an exception if there are any problems - such as unable to get the user data from the server
		/// formatting problems or corruption...
		/// -------------------------------------------------------------------------------
		/// </summary>
		/// <param name="userName"></param>
		/// <returns></returns>
		public XmlNode GetUserXmlNode(string userName)
		{
			// The first child of the loaded document is returned as the user node. The string from
			// the data layer must therefore begin with the USER element itself, since a leading
			// declaration or comment would be returned instead. Errors are passed to
			// ExceptionHelper and rethrown regardless of its result.
			string xmlString = string.Empty;
			string condition = string.Empty;
			XmlNode userNode = null;

			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.XmlResolver = null;
			try
			{
				xmlString = _dac.DbCSGetUserXML(userName);
				xmlDoc.LoadXml(xmlString);
				if (xmlDoc.ChildNodes.Count > 0)
				{
					userNode = xmlDoc.ChildNodes[0];
				}
			}
			catch (Exception ex)
			{
				ExceptionHelper.ProcessException(ex, "BusinessLogic");
				throw ex;
			}

			return userNode;
		}


        /// <summary>
        /// -------------------------------UserBC.GetUserXmlNodeByName-----------------------------
        /// GetUserXMLNodeByName gets a List of <USER></USER> type xml fragments from the server as a string,
        /// turns them into an XMLNodeList, and returns that list. It can do this for either environment based users
        /// (i.e. those users who have environment settings in their user data), or for normal users.
        /// Throws an exception if there are any problems - such as unable to get the user data from the server
        /// formatting problems or corruption...
        /// -------------------------------------------------------------------------------
        /// </summary>
        /// <param name="userName"></param>
        /// <returns></returns>
        public XmlNodeList GetUserXmlNodeByName(List<string> names)
        {
            // Loads the full users document and selects users by name with one XPath predicate
            // evaluated against the root element. For names ["al","bo"], the expression is
            // USER[USERNAME="al" or USERNAME="bo"].
            string xmlString = string.Empty;
            string condition = string.Empty;
            string userNames = string.Empty;
            XmlNodeList userNodeList = null;

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.XmlResolver = null;
            try
            {
                xmlString = _dac.DbCSGetUsersXML();

                // Names "0" and "-1" are dropped. If nothing is left, the expression becomes
                // USER[], which SelectNodes rejects with an exception that is rethrown below.
                userNames = BuildOrConditionString("USERNAME=\"{0}\"", names);
                xmlDoc.LoadXml(xmlString);
                userNames = string.Format("USER[{0}]", userNames);

                userNodeList = xmlDoc.DocumentElement.SelectNodes(userNames);
            }
            catch (Exception ex)
            {
                ExceptionHelper.ProcessException(ex, "BusinessLogic");
                throw ex;
            }

            return userNodeList;
        }

        /// <summary>
        /// Joins one formatted clause per name with " or ". With format count(USERDATA/{0})!=0 and
        /// names ["Live","0","Test"], the result is count(USERDATA/Live)!=0 or
        /// count(USERDATA/Test)!=0. The values "0" and "-1" act as sentinels and produce no clause.
        /// </summary>
        private string BuildOrConditionString(string format, List<string> names)
        {
            string res = string.Empty;
            string orSignal = " or ";

            for (int i = 0; i < names.Count; i++)
            {
                if (names[i] == "0" || names[i] == "-1")
                {
                    continue;
                }
                res += string.Format(format, names[i]) + orSignal;
            }

            // Strips the trailing " or " left by the loop. When every name was skipped, res is
            // empty and is returned unchanged.
            if (res.Length > orSignal.Length)
            {
                res = res.Substring(0, res.Length - orSignal.Length);
            }

            return res;
        }

		/// <summary>
		/// An empty name list returns an empty result without touching the data layer. Otherwise
		/// the selected USER nodes are expanded with descriptions and cached versions.
		/// </summary>
		public UserDataInfoList GetFullUserDataFromUserList(List<string> userNames)
		{
			string condition = string.Empty;
			UserDataInfoList finalResult = new UserDataInfoList();

			XmlNodeList nodes = null;
			try
			{
				if (userNames.Count == 0)
				{
					return finalResult;
				}
				nodes = GetUserXmlNodeByName(userNames);
				if (nodes != null)
				{
					finalResult = GetFullUserDataFromNodes(nodes);
				}
			}
			catch (Exception ex)
			{
				ExceptionHelper.ProcessException(ex, "BusinessLogic");
				throw ex;
			}

			return finalResult;
		}

		/// <summary>
		/// Same selection as GetFullUserDataFromUserList, but built with GetUserDataFromNodes, so
		/// no description or version lookups are made.
		/// </summary>
		public UserDataInfoList GetUserOptions(List<string> userNames)
		{
			string condition = string.Empty;
			UserDataInfoList finalResult = new UserDataInfoList();

			XmlNodeList nodes = null;
			try
			{
				if (userNames.Count == 0)
				{
					return finalResult;
				}
				nodes = GetUserXmlNodeByName(userNames);
				if (nodes != null)
				{
					finalResult = GetUserDataFromNodes(nodes);
				}
			}
			catch (Exception ex)
			{
				ExceptionHelper.ProcessException(ex, "BusinessLogic");
				throw ex;
			}

			return finalResult;
		}

		/// <summary>
		/// Looks up one user and returns that user's full data when exactly one record matches.
		/// Otherwise the freshly constructed UserDataInfo is returned.
		/// </summary>
		public UserDataInfo GetUserOptionToCopyFromAnotherUser(string userName, EnvironmentInfo envToAdd)
		{
			string condition = string.Empty;
			UserDataInfo userCopy = new UserDataInfo();

			XmlNodeList nodes = null;
			try
			{
				nodes = GetUserXmlNodeByName(new List<string>() {userName});
				if (nodes != null)
				{
					UserDataInfoList users = GetFullUserDataFromNodes(nodes);
					if (users != null && users.Count == 1)
					{
						userCopy = users[0];
						foreach (EnvironmentInfo env in userCopy.Environments)
						{
							foreach (ApplicationInfo app in env.Applications)
							{
								if (envToAdd.Applications.Exists(
									delegate(ApplicationInfo obj) {return obj.Name.ToLower() == app.Name.ToLower() && obj.Version == app.Version; }
									))
								{
									break;
								}
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				ExceptionHelper.ProcessException(ex, "BusinessLogic");
				throw ex;
			}

			return userCopy;
		}
	
		/// <summary>
		/// get information about users from nodes including applicaiton related
		/// information
		/// </summary>
		/// <param name="userNodes"></param>
		/// <returns></returns>
		public UserDataInfoList GetFullUserDataFromNodes(XmlNodeList userNodes)
		{
			// Each input node is first walked up to its USER element, so callers may pass USER or
			// USERDATA nodes. Every child of USERDATA is treated as an environment named by its
			// element name. Every grandchild is treated as an application, whose version and the
			// environment's description come from ServerBC caches. This variant creates a new
			// ServerBC for each lookup.
			UserDataInfoList finalResult = new UserDataInfoList();
			UserDataInfo user = null;

			foreach (XmlNode userNode in userNodes)
			{
				XmlNode actualUserNode = GetUserNode(userNode);
				if (actualUserNode != null)
				{
					user = ParseUserFromXmlNode(actualUserNode);
					XmlNode userDataNode = actualUserNode.SelectSingleNode("USERDATA");
					if (userDataNode != null && userDataNode.ChildNodes.Count > 0)
					{
						foreach (XmlNode envNode in userDataNode.ChildNodes)
						{
							EnvironmentInfo envObj = new EnvironmentInfo();
							envObj.Name = envNode.Name;
							envObj.Description = new ServerBC().GetEnvironmentDescriptionFromCache(envObj.Name);
							foreach (XmlNode appNode in envNode.ChildNodes)
							{
								ApplicationInfo appObj = new ApplicationInfo();
								appObj.Name = appNode.Name;
								appObj.Version = new ServerBC().GetApplicationVersionFromCache(envObj.Name, appObj.Name);
								// An application element with no child nodes gets no options. Any
								// children, including a bare text node, are parsed into the
								// Options dictionary.
								if (appNode.ChildNodes.Count == 0)
								{
									envObj.Applications.Add(appObj);
								}
								else
								{
									Dictionary<string, string> options = ParseForOptionFromXmlNode(appNode);
									appObj.Options = options;
									envObj.Applications.Add(appObj);
								}
							}
							user.Environments.Add(envObj);
						}
					}
					finalResult.Add(user);
				}
			} // end foreach (user node)

			return finalResult;
		}

		/// <summary>
		/// Builds the same structure as GetFullUserDataFromNodes but reuses one ServerBC for all
		/// cache lookups.
		/// </summary>
		public UserDataInfoList GetFullUserDataFromNodesNew(XmlNodeList userNodes)
		{
			UserDataInfoList finalResult = new UserDataInfoList();
			UserDataInfo user = null;
			ServerBC serverBC = new ServerBC();

			foreach (XmlNode userNode in userNodes)
			{
				XmlNode actualUserNode = GetUserNode(userNode);
				if (actualUserNode != null)
				{
					user = ParseUserFromXmlNode(actualUserNode);
					XmlNode userDataNode = actualUserNode.SelectSingleNode("USERDATA");
					if (userDataNode != null && userDataNode.ChildNodes.Count > 0)
					{
						foreach (XmlNode envNode in userDataNode.ChildNodes)
						{
							EnvironmentInfo envObj = new EnvironmentInfo();
							envObj.Name = envNode.Name;
							envObj.Description = serverBC.GetEnvironmentDescriptionFromCache(envNode.Name);
							foreach (XmlNode appNode in envNode.ChildNodes)
							{
								ApplicationInfo appObj = new ApplicationInfo();
								appObj.Name = appNode.Name;
								appObj.Version = serverBC.GetApplicationVersionFromCache(envObj.Name, appObj.Name);
								if (appNode.ChildNodes.Count == 0)
								{
									envObj.Applications.Add(appObj);
								}
								else
								{
									Dictionary<string, string> options = ParseForOptionFromXmlNode(appNode);
									appObj.Options = options;
									envObj.Applications.Add(appObj);
								}
							}
							user.Environments.Add(envObj);
						}
					}
					finalResult.Add(user);
				}
			} // end foreach (user node)

			return finalResult;
		}

		/// <summary>
		/// Same traversal as GetFullUserDataFromNodes, minus the environment description and
		/// application version lookups. Objects carry names and options only.
		/// </summary>
		public UserDataInfoList GetUserDataFromNodes(XmlNodeList userNodes)
		{
			UserDataInfoList finalResult = new UserDataInfoList();
			UserDataInfo user = null;

			foreach (XmlNode userNode in userNodes)
			{
				XmlNode actualUserNode = GetUserNode(userNode);
				if (actualUserNode != null)
				{
					user = ParseUserFromXmlNode(actualUserNode);
					XmlNode userDataNode = actualUserNode.SelectSingleNode("USERDATA");
					if (userDataNode != null && userDataNode.ChildNodes.Count > 0)
					{
						foreach (XmlNode envNode in userDataNode.ChildNodes)
						{
							EnvironmentInfo envObj = new EnvironmentInfo();
							envObj.Name = envNode.Name;
							foreach (XmlNode appNode in envNode.ChildNodes)
							{
								ApplicationInfo appObj = new ApplicationInfo();
								appObj.Name = appNode.Name;
								if (appNode.ChildNodes.Count == 0)
								{
									envObj.Applications.Add(appObj);
								}
								else
								{
									Dictionary<string, string> options = ParseForOptionFromXmlNode(appNode);
									appObj.Options = options;
									envObj.Applications.Add(appObj);
								}
							}
							user.Environments.Add(envObj);
						}
					}
					finalResult.Add(user);
				}
			} // end foreach (user node)

			return finalResult;
		}

		/// <summary>
		/// Same traversal and result as GetUserDataFromNodes, returned as a plain
		/// List&lt;UserDataInfo&gt;.
		/// </summary>
		public List<UserDataInfo> GetUserDataFromNodesWithFilter(XmlNodeList userNodes, List<string> envs, List<string> apps)
		{
			List<UserDataInfo> finalResult = new List<UserDataInfo>();
			UserDataInfo user = null;

			foreach (XmlNode userNode in userNodes)
			{
				XmlNode actualUserNode = GetUserNode(userNode);
				if (actualUserNode != null)
				{
					user = ParseUserFromXmlNode(actualUserNode);
					XmlNode userDataNode = actualUserNode.SelectSingleNode("USERDATA");
					if (userDataNode != null && userDataNode.ChildNodes.Count > 0)
					{
						foreach (XmlNode envNode in userDataNode.ChildNodes)
						{
							EnvironmentInfo envObj = new EnvironmentInfo();
							envObj.Name = envNode.Name;
							foreach (XmlNode appNode in envNode.ChildNodes)
							{
								ApplicationInfo appObj = new ApplicationInfo();
								appObj.Name = appNode.Name;
								if (appNode.ChildNodes.Count == 0)
								{
									envObj.Applications.Add(appObj);
								}
								else
								{
									Dictionary<string, string> options = ParseForOptionFromXmlNode(appNode);
									appObj.Options = options;
									envObj.Applications.Add(appObj);
								}
							}
							user.Environments.Add(envObj);
						}
					}
					finalResult.Add(user);
				}
			} // end foreach (user node)
		
			return finalResult;
		}

		/// <summary>
		/// Climbs ParentNode recursively until it reaches an element named USER. The input must be
		/// a USER element or lie inside one. Otherwise the climb reaches the document, whose
		/// ParentNode is null, and reading Name on it throws.
		/// </summary>
		private XmlNode GetUserNode(XmlNode userNode)
		{
			if (userNode.Name == "USER")
			{
				return userNode;
			}
			else
			{
				return GetUserNode(userNode.ParentNode);
			}
		}

		/// <summary>
		/// Find all environments and applications that contained on all users
		/// </summary>
		/// <param name="users"></param>
		/// <returns></returns>
		public UserDataInfo GetCommonUserInformation(UserDataInfoList users)
		{
			// "Multiple Users"
			// UID=0
			UserDataInfo ret = null;

			// With one user, the result starts from a UserDataInfo built from that user. With zero
			// or several users, it starts as a placeholder named "Multiple Users" with UID "0".
			// Environments and applications are then added only when every other listed user has
			// them too.
			int cnt = users.Count;
			if (users.Count == 1)
			{
				ret = new UserDataInfo(users[0]);
			}
			else
			{
				ret = new UserDataInfo();
				ret.UserName = "Multiple Users";
				ret.UID = "0";
			}

			foreach (UserDataInfo user in users)
			{
				foreach (EnvironmentInfo env in user.Environments)
				{
					// Example: A has Live{X,Y} and B has Live{X}. Live is common to both and so is
					// X, but Y is not, so the result holds Live{X}.
					if (CheckEnvironmentExistedInAllUser(user.UserName, env.Name, users))
					{
						if (ret.Environments == null)
						{
							ret.Environments = new EnvironmentInfoList();
						}
						if (ret.Environments[env.Name] == null)
						{
							EnvironmentInfo copyEnv = new EnvironmentInfo();
							copyEnv.UID = user.UserName + "_" + env.Name;
							copyEnv.Name = env.Name;
							copyEnv.Description = new ServerBC().GetEnvironmentDescriptionFromCache(copyEnv.Name);
							ret.Environments.Add(copyEnv);
						}

						foreach (ApplicationInfo app in env.Applications)
						{
							if (CheckApplicationExistedInAllUser(user.UserName, app.Name, env.Name, users))
							{
								// The version is written onto the application object from the
								// input list, and that same object is what gets added to the
								// result.
								app.Version = new ServerBC().GetApplicationVersionFromCache(env.Name, app.Name);
								if (ret.Environments[env.Name].Applications == null)
								{
									ret.Environments[env.Name].Applications = new ApplicationInfoList();
								}
								if (ret.Environments[env.Name].Applications[app.Name] == null)
								{
									ret.Environments[env.Name].Applications.Add(app);
								}
							}
						}
					}
				}
			}
			return ret;
		}

		/// <summary>
		/// Returns false only when another user has the environment but lacks the application.
		/// Users are told apart by UserName, so an entry sharing the given name is skipped as if it
		/// were the same user.
		/// </summary>
		private bool CheckApplicationExistedInAllUser(string userName, string appName, string envName, List<UserDataInfo> users)
		{
			bool flag = true;

			foreach (UserDataInfo user in users)
			{
				if (!user.UserName.Equals(userName) && user.Environments[envName] != null && user.Environments[envName].Applications[appName] == null)
				{
					flag = false;
					break;
				}
			}

			return flag;
		}

		/// <summary>
		/// True when every user with a different UserName has an environment of this name. With a
		/// single user, the loop finds no other user and returns true.
		/// </summary>
		private bool CheckEnvironmentExistedInAllUser(string userName, string envName, List<UserDataInfo> users)
		{
			bool flag = true;

			foreach (UserDataInfo user in users)
			{
				if (!user.UserName.Equals(userName) && user.Environments[envName] == null)
				{
					flag = false;
					break;
				}
			}
			return flag;
		}

		/// <summary>
		/// Maps each child node's name to its value. A CDATA section contributes its raw text under
		/// the key "#cdata-section". Any other node contributes its InnerXml, so an element holding
		/// a&amp;amp;b keeps the escaped form. A repeated name keeps the last value.
		/// </summary>
		private Dictionary<string, string> ParseForOptionFromXmlNode(XmlNode appNode)
		{
			Dictionary<string, string> options = new Dictionary<string, string>();

			string value = string.Empty;

			foreach (XmlNode child in appNode.ChildNodes)
			{
				value = string.Empty;
				if (child is XmlCDataSection)
				{
					// if a cdata section exists parse the value correctly
					XmlCDataSection cdata = child as XmlCDataSection;
					value = cdata.Value;
				}
				else
				{
					value = child.InnerXml;
				}
				options[child.Name] = value;
			}

			return options;
		}

		/// <summary>
		/// Turns environment filter values into a USER predicate. "-1" matches every USER with any
		/// child element. A lone "0" matches users with no environments under USERDATA, including
		/// users with no USERDATA at all. An empty list yields an empty string.
		/// </summary>
		private string BuildEnvironmentFilterString(List<string> envFilters)
		{
			string res = string.Empty;
			string environmentFilter = string.Empty;
			string applicationFilter = string.Empty;

			if (envFilters.Count > 0)
			{
				if (envFilters.Contains("-1"))
				{
					res = "count(*)!=0";
				}
				else if (envFilters.Contains("0"))
				{
					if ( envFilters.Count == 1 )
					{
						res = "count(USERDATA/*)=0";
					}
					else
					{
						res = "count(USERDATA/*)= 0 or " + BuildOrConditionString("count(USERDATA/{0})!=0", envFilters);
					}
				}
				else
				{
					res = BuildOrConditionString("count(USERDATA/{0})!=0", envFilters);
				}
			}

			if (!string.IsNullOrEmpty(res))
			{
				res = string.Format("USER[{0}]", res);
			}

			return res;
		}

		private string BuildFilterString1(List<string> envFilters, List<string> appFilters)
		{
			string res = string.Empty;
			string environmentFilter = string.Empty;
			string applicationFilter = string.Empty;

			string appFilterStr = BuildOrSignalForApplication(appFilters);

			if (string.IsNullOrEmpty(appFilterStr))
			{
				applicationFilter = string.Empty;
			}
			else
			{
				applicationFilter = string.Empty;
			}

			if (envFilters.Count > 0 && !envFilters.Contains("-1"))
			{
				if (envFilters.Contains("0"))
				{
					if (envFilters.Count == 1)
					{
						res = "count(USERDATA)=0";
					}
					else
					{
						res = "count(USERDATA)= 0 or " + BuildOrConditionString("count(USERDATA/{0})!=0", envFilters);
					}
				}
				else
				{
					if (appFilters.Count <= 0)
					{
						res = BuildOrConditionString("count(USERDATA/{0})!=0", envFilters);
					}
				}
			}

			if (!string.IsNullOrEmpty(res))
			{
				res = string.Format("USER[{0}]", res);
			}

			return res;
		}

		/// <summary>
		/// -------------------------------UserBC.FilterUser-----------------------------
		/// FilterUser filters users based on criteria. These criteria are the applications to filter
		/// on which are in the form appliccation/[version] assume|logdevtracker/2_30_10
		/// Users come in the form of a full node, where the user node contains zero or more environments,
		/// which contains zero or more applications - thus UserData object is a 3 dimensional structure
		/// that combines these 3 data types. The whole is then added to the data structures in the presenter.
		/// -------------------------------------------------------------------------------
		/// </summary>
		/// <param name="xmlDoc"></param>
		/// <param name="envCons"></param>
		/// <param name="appCons"></param>
		/// <param name="isNonCondition"></param>
		/// <returns></returns>
		public UserDataInfoList FilterUser(XmlDocument xmlDoc, List<string> envFilters, List<string> appFilters)
		{
			// Filtering runs in two stages: an XPath environment filter on the document, then an
			// in-memory application filter on the parsed users.
			UserDataInfoList ret = new UserDataInfoList();
			UserDataInfoList final = new UserDataInfoList();

			string res = string.Empty;
			XmlNodeList nodes = null;
			try
			{
				// An empty environment filter list produces no expression, and the method returns
				// an empty list instead of every user.
				res = BuildEnvironmentFilterString(envFilters);
				if (string.IsNullOrEmpty(res))
				{
					return ret;
				}
				nodes = xmlDoc.DocumentElement.SelectNodes(res);


				ret = GetUserDataFromNodes(nodes);

				// "-1" or an empty application filter means no application filtering, so the
				// environment-filtered users are returned as they are.
				if (appFilters.Contains("-1") || appFilters.Count == 0)
				{
					return ret;
				}

				// A user is kept when one of these holds: it has no environments and "0" is
				// requested; one of its environments has no applications and "0" is requested; or
				// one of its applications has a name in the filter list. Applications in any
				// environment count, not only environments named in envFilters. The breaks stop a
				// user from being added twice.
				foreach (UserDataInfo user in ret)
				{
					if (user.Environments.Count == 0 && appFilters.Contains("0"))
					{
						final.Add(user);
					}
					foreach (EnvironmentInfo env in user.Environments)
					{
						if (appFilters.Contains("0") && env.Applications.Count == 0)
						{
							final.Add(user);
							break;
						}
						bool flag = false;
						foreach (ApplicationInfo app in env.Applications)
						{
							// Compares the application name exactly and case-sensitively against
							// the filter strings; versions are not compared.
							if (appFilters.Exists(
								delegate(string appName) {return appName == app.Name; }
								))
							{
								flag = true;
								break;
							}
						}

						if (flag)
						{
							final.Add(user);
							break;
						}
					}
				}

				return final;
			}
			catch (Exception ex)
			{
				ExceptionHelper.ProcessException(ex, "BusinessLogic");
				throw ex;
			}
		}

		/// <summary>
		/// Selects USER elements that have no USERDATA child at all and parses them without cache
		/// lookups.
		/// </summary>
		private UserDataInfoList GetUserDataWithNonCondition(XmlDocument xmlDoc)
		{
			UserDataInfoList ret = new UserDataInfoList();

			XmlNodeList nodes = xmlDoc.DocumentElement.SelectNodes("USER[count(USERDATA)=0]");
			ret = GetUserDataFromNodes(nodes);

			return ret;
		}

		/// <summary>
		/// Joins names with "|", drops "0", and prefixes "/". ["a","0","b"] becomes "/a|b". If
		/// every name is dropped, an empty string is returned.
		/// </summary>
		private string BuildOrSignalForApplication(List<string> names)
		{
			string ret = string.Empty;

			string orSignal = "|";

			for (int i = 0; i < names.Count; i++)
			{
				if ( names[i] == "0" )
				{
					continue;
				}

				ret += names[i] + orSignal;
			}

			if (ret.Length > orSignal.Length)
			{
				ret = "/" + ret.Substring(0, ret.Length - orSignal.Length);
			}

			return ret;
		}

		/// <summary>
		/// Finds users who have any application of envToAdd in any environment, then drops users
		/// whose names appear in userNames. The name match is exact and case-sensitive.
		/// </summary>
		public UserDataInfoList GetUserExpectSelectedList(List<string> userNames, EnvironmentInfo envToAdd)
		{
			UserDataInfoList ret = new UserDataInfoList();

			string xmlString = _dac.DbCSGetUsersXML();
			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.XmlResolver = null;
			xmlDoc.LoadXml(xmlString);

			string app = string.Empty;
			app = GetApplicaitonLimiter(envToAdd);
			if (string.IsNullOrEmpty(app))
			{
				return ret;
			}

			XmlNodeList nodes = xmlDoc.DocumentElement.SelectNodes("USER/USERDATA[" + app + "]");
			UserDataInfoList full = GetFullUserDataFromNodes(nodes);

			foreach (UserDataInfo user in full)
			{
				if (!userNames.Exists(
					delegate(string name){ return name == user.UserName; }
					))
				{
					ret.Add(user);
				}
			}
			
			return ret;
		}

		/// <summary>
		/// Same selection as GetUserExpectSelectedList, parsed with the shared-ServerBC variant.
		/// </summary>
		public UserDataInfoList GetUserExpectSelectedListNew(List<string> userNames, EnvironmentInfo envToAdd)
		{
			UserDataInfoList ret = new UserDataInfoList();

			string xmlString = _dac.DbCSGetUsersXML();
			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.XmlResolver = null;
			xmlDoc.LoadXml(xmlString);

			string app = string.Empty;
			app = GetApplicaitonLimiter(envToAdd);
			if (string.IsNullOrEmpty(app))
			{
				return ret;
			}

			XmlNodeList nodes = xmlDoc.DocumentElement.SelectNodes("USER/USERDATA[" + app + "]");
			UserDataInfoList full = GetFullUserDataFromNodesNew(nodes);

			foreach (UserDataInfo user in full)
			{
				if (!userNames.Exists(
					delegate(string name) { return name == user.UserName; }
					))
				{
					ret.Add(user);
				}
			}

			return ret;
		}

		/// <summary>
		/// An environment with no applications gives an empty string, and callers then return an
		/// empty list.
		/// </summary>
		private string GetApplicaitonLimiter(EnvironmentInfo envToAdd)
		{
			StringBuilder res = new StringBuilder() ;
			foreach (ApplicationInfo app in envToAdd.Applications)
			{
                res.Append(string.Format("count(*/{0})!=0", app.Name) + " or ");
			}

			if (res.Length > 0)
			{
				// Removes the final " or ", which is 4 characters long, appended after the last
				// clause.
				return res.ToString().Substring(0, res.Length - 4);
			}
			else
			{
				return string.Empty;
			}
		}

		/// <summary>
		/// -------------------------------UserBC.GetUserFromExistingEnvironmentName--------------
		/// 
		/// -------------------------------------------------------------------------------
		/// </summary>
		/// <param name="selectedEnv"></param>
		/// <returns></returns>
		public List<UserInfo> GetUserFromExistingEnvironmentName(string selectedEnv, string selectedApp)
		{
			// Returns users whose USERDATA holds the named application under the named
			// environment. Both names go into the XPath as element names. UserDataInfo objects are
			// added to a List<UserInfo>.
			List<UserInfo> ret = new List<UserInfo>();

			string xmlString = _dac.DbCSGetUsersXML();
			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.XmlResolver = null;
			xmlDoc.LoadXml(xmlString);
			XmlNodeList list = xmlDoc.DocumentElement.SelectNodes(string.Format("USER/USERDATA[count({0}/{1})!=0]", selectedEnv, selectedApp)); 
			List<UserDataInfo> full = GetUserDataFromNodes(list);

			foreach (UserDataInfo user in full)
			{
				ret.Add(user);
			}
			return ret;
		}

		/// <summary>
		/// -------------------------------UserBC.GetAllEnvironmentFromExistingUser-----------------
		/// GetAllEnvironmentFromExistingUser takes a list of complete UserData 3 dimensional structures
		/// and further gets a list of environments from these data. This list is then returned.
		/// -------------------------------------------------------------------------------
		/// </summary>
		/// <param name="users"></param>
		/// <returns></returns>
		public EnvironmentInfoList GetAllEnvironmentFromExistingUser(List<UserDataInfo> users)
		{
			UserDataInfo progess = new UserDataInfo();
			// Collects the distinct environment names across the users. Names are compared
			// case-sensitively, and each result object carries only Name.
			Dictionary<string, EnvironmentInfo> total = new Dictionary<string, EnvironmentInfo>();

			foreach (UserDataInfo user in users)
			{
				foreach (EnvironmentInfo env in user.Environments)
				{
					if (!total.ContainsKey(env.Name))
					{
						total[env.Name] = new EnvironmentInfo();
						total[env.Name].Name = env.Name;
					}
				}
			}

			EnvironmentInfoList ret = new EnvironmentInfoList();
			foreach (string key in total.Keys)
			{
				EnvironmentInfo info = total[key];
				ret.Add(info);
			}

			return ret;
		}

		/// <summary>
		/// -------------------------------UserBC.GetEnvironmentByApplications------------
		/// 
		/// -------------------------------------------------------------------------------
		/// </summary>
		/// <param name="condition"></param>
		/// <returns></returns>
		public EnvironmentInfoList GetEnvironmentByApplications(string applicationName, string appVersion)
		{
			EnvironmentInfoList final = new EnvironmentInfoList();

			// The XPath narrows the search to users who have the application in some environment.
			// Each environment is then checked for a matching cached version, and added to the
			// result once by name.
			string condition = string.Format("count(USERDATA/*/{0})!=0", applicationName);
			string xmlString = _dac.DbCSGetUsersXML();

			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.XmlResolver = null;
			xmlDoc.LoadXml(xmlString);
			XmlNodeList userNodes = xmlDoc.DocumentElement.SelectNodes(string.Format("USER[{0}]", condition));

			foreach (XmlNode node in userNodes)
			{
				XmlNodeList envNodeList = node.SelectNodes("USERDATA/*");
				foreach (XmlNode envNode in envNodeList)
				{
					if (ExistApplicationNameInEnvironmentNode(envNode, applicationName, appVersion))
					{
						if (!final.Exists( 
							delegate(EnvironmentInfo info) {return info.Name == envNode.Name; }
							))
						{
							// Reloads the users XML for this environment and application pair. The
							// environment is added only when that query returns at least one user.
							List<UserInfo> users = GetUserFromExistingEnvironmentName(envNode.Name, applicationName);
							if (users.Count > 0)
							{
								EnvironmentInfo env = new EnvironmentInfo();
								env.Name = envNode.Name;
								final.Add(env);
							}
						}
					}
				}
			}
			return final;
		}

		/// <summary>
		/// Matches a child element with exactly this name whose cached version equals
		/// sourceAppVersion as a string. A new ServerBC is created for each child examined.
		/// </summary>
		private bool ExistApplicationNameInEnvironmentNode(XmlNode envNode, string applicationName, string sourceAppVersion)
		{
			if (envNode.ChildNodes.Count == 0)
			{
				return false;
			}

			foreach (XmlNode node in envNode.ChildNodes)
			{
				string appVersion = new ServerBC().GetApplicationVersionFromCache(envNode.Name, node.Name);
				if (applicationName.Equals(node.Name) && appVersion == sourceAppVersion)
				{
					return true;
				}
			}

			return false;
		}

		/// <summary>
		/// -------------------------------UserBC.GetEnvironmentByUser----------------
		/// 
		/// -------------------------------------------------------------------------------
		/// </summary>
		/// <param name="condition"></param>
		/// <returns></returns>
		public EnvironmentInfoList GetEnvironmentByUser(string selectedUser)
		{
			// Returns the environment list of the single matching user. If the lookup does not
			// yield exactly one user, a new empty list is returned.
			EnvironmentInfoList emptyList = new EnvironmentInfoList();

			XmlNodeList nodes = GetUserXmlNodeByName(new List<string>() {selectedUser});
			if (nodes != null)
			{
				if (nodes != null)
				{
					UserDataInfoList users = new UserBC().GetFullUserDataFromNodes(nodes);
					if (users != null && users.Count == 1)
					{
						UserDataInfo user = users[0];
						return user.Environments;
					}
				}
			}

			return emptyList;
		}

		/// <summary>
		/// Same as GetEnvironmentByUser, but parses with the shared-ServerBC variant.
		/// </summary>
		public EnvironmentInfoList GetEnvironmentByUserNew(string selectedUser)
		{
			EnvironmentInfoList emptyList = new EnvironmentInfoList();

			XmlNodeList nodes = GetUserXmlNodeByName(new List<string>() { selectedUser });
			if (nodes != null)
			{
				if (nodes != null)
				{
					UserDataInfoList users = new UserBC().GetFullUserDataFromNodesNew(nodes);
					if (users != null && users.Count == 1)
					{
						UserDataInfo user = users[0];
						return user.Environments;
					}
				}
			}

			return emptyList;
		}

		public int SetUserAppSettingsXML(string userName, string envName, string appName, string xml)
		{
			return _dac.SetUserAppSettingsXML(userName, envName, appName, xml);
		}

		/// <summary>
		/// Returns the application's own Options dictionary when it exists and is non-empty. A
		/// missing user, environment or application, or no options, gives a new empty dictionary.
		/// </summary>
		public Dictionary<string, string> GetOptions(string userName, string envName, string appName)
		{
			Dictionary<string, string> options = new Dictionary<string,string>();

			UserDataInfoList users = GetUserOptions(new List<string>() { userName });

			if (users.Count >= 1 && users[0].Environments[envName] != null)
			{
				ApplicationInfo app = users[0].Environments[envName].Applications[appName];
				if (app != null)
				{
					if (app.Options != null && app.Options.Count > 0)
					{
						options = app.Options;
					}
				}
			}

			return options;
		}

		/// <summary>
		/// Delete all user option related with the application name. For example, user has an application called
		/// "Logdev", and then if this method is called, this user won't contain an application called "Logdev"
		/// any more.
		/// </summary>
		/// <param name="userName"></param>
		/// <param name="envName"></param>
		/// <param name="appName"></param>
		public void DeleteApplicationFromEnvironment(string userName, string envName, string appName)
		{
			// The environment and application names become element names in the XPath. Callers
			// must pass names that form valid XPath steps.
			XmlNode userNode = GetUserXmlNode(userName);
			if (userNode == null)
			{
				throw new Exception("Can not find user");
			}

			string newXmlString = string.Empty;
			string xpath = string.Format("USERDATA/{0}/{1}", envName, appName);
			XmlNode appNode = userNode.SelectSingleNode(xpath);
			XmlNode envNode = userNode.SelectSingleNode(string.Format("USERDATA/{0}", envName));

			// remove if exists
			if (envNode != null && appNode != null)
			{
				userNode.SelectSingleNode(string.Format("USERDATA/{0}", envName)).RemoveChild(appNode);
			}
			
			// The USERDATA element is written back even when nothing was removed. A record without
			// USERDATA makes SelectSingleNode return null, and the OuterXml read then throws.
			newXmlString = userNode.SelectSingleNode("USERDATA").OuterXml;

			// save with new value
			SyriRia.DbLoginIf.DbCSSetUserOptionsXML(userName, newXmlString);
		}

		/// <summary>
		/// Removes the environment element from USERDATA. Nothing is written unless the environment
		/// existed.
		/// </summary>
		public void DeleteEnvironmentFromUser(string userName, string envName)
		{
			XmlNode userNode = GetUserXmlNode(userName);
			if (userNode == null)
			{
				throw new Exception("Can not find user");
			}

			string newXmlString = string.Empty;
			string xpath = string.Format("USERDATA/{0}", envName);
			XmlNode envNode = userNode.SelectSingleNode(xpath);

			// remove if exists
			if (envNode != null)
			{
				userNode.SelectSingleNode(string.Format("USERDATA")).RemoveChild(envNode);
				newXmlString = userNode.SelectSingleNode("USERDATA").OuterXml;

				// save with new value
				SyriRia.DbLoginIf.DbCSSetUserOptionsXML(userName, newXmlString);
			}
		}


		/// <summary>
		/// gets every user that has the application version 
		/// </summary>
		/// <param name="app"></param>
		/// <returns></returns>
		public UserDataInfoList GetUserThatContainApplicationVersion(ApplicationInfo app)
		{
			// The XPath narrows the search by application name. ApplicationInfoList.IsExisted then
			// decides, environment by environment, whether the user qualifies, and a qualifying
			// user is added once.
			UserDataInfoList ret = new UserDataInfoList();

			string xmlString = string.Empty;
			string condition = string.Empty;
			XmlNodeList nodes = null;
			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.XmlResolver = null;
			bool hasVersionFlag = false;

			try
			{
				xmlString = _dac.DbCSGetUsersXML();
				xmlDoc.LoadXml(xmlString);

				condition = string.Format("USER/USERDATA[count(*/{0})!=0]", app.Name);
				nodes = xmlDoc.DocumentElement.SelectNodes(condition);
				UserDataInfoList fullData = GetFullUserDataFromNodes(nodes);

				foreach (UserDataInfo user in fullData)
				{
					hasVersionFlag = false;
					foreach (EnvironmentInfo env in user.Environments)
					{
						if (env.Applications.IsExisted(app))
						{
							hasVersionFlag = true;
							break;
						}
					}
					if (hasVersionFlag)
					{
						ret.Add(user);
					}
				}

				return ret;
			}
			catch (Exception ex)
			{
				ExceptionHelper.ProcessException(ex, "BusinessLogic");
				throw ex;
			}
		}

		/// <summary>
		/// get the password for a user, using the xml and not the object.
		/// </summary>
		/// <param name="userName"></param>
		/// <returns></returns>
		public string GetUserPassword(string userName)
		{
			// Returns the stored PASSWORD text. For users created or reset by this class, that is
			// the eight-digit hex hash, not the plain password.
			string userPassword = string.Empty;
			try
			{
				XmlNode userNode = GetUserXmlNode(userName);
				UserInfo user = ParseUserFromXmlNode(userNode);
				userPassword = user.Password;
			}
			catch (Exception ex)
			{
				ExceptionHelper.ProcessException(ex, "BusinessLogic");
				throw ex;
			}

			return userPassword;
		}


		/// <summary>
		/// Reads the record through a 32000-character buffer. If the call reports
		/// ERROR_PASSWORD_INADEQUATE_SIZE, a buffer of the length it wrote back is allocated and
		/// the call is made once more.
		/// </summary>
		public UserDataInfo GetUserByUserName(string userName)
		{
			XmlNode node = null;
			string condition = string.Empty;
			StringBuilder xmlString = new StringBuilder(32000);
			string xmlStr = string.Empty;
			string xmlStr2 = string.Empty;
			UserDataInfo result = null;
			int length = xmlString.Capacity, returnCode = 0;
			returnCode = SyriRia.DbLoginIf.DbCSGetUserXML(userName, xmlString, ref length);
			if (returnCode == (int)ServerResultCode.ERROR_PASSWORD_INADEQUATE_SIZE)
			{
				xmlString = new StringBuilder(length);
				returnCode = SyriRia.DbLoginIf.DbCSGetUserXML(userName, xmlString, ref length);
			}

			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.XmlResolver = null;
			xmlDoc.LoadXml(xmlString.ToString());
			// The root element must be named USER, since a different root makes SelectSingleNode
			// return null for the parse.
			node = xmlDoc.SelectSingleNode("USER");
			result = ParseUserFromXmlNode(node);

			return result;
		}

		/// <summary>
		/// Reads the user's "Live"/"DbLogin" application settings, with the same
		/// buffer-resize-and-retry as GetUserByUserName. Empty settings leave the three flags at
		/// their UserInfo defaults.
		/// </summary>
		public UserInfo GetUserPasswordSettingsByUserName(string userName)
		{
			UserInfo userInfo = new UserInfo();
			userInfo.UserName = userName;

			StringBuilder xmlString = new StringBuilder(32000);
			int length = xmlString.Capacity, returnCode = 0;
			returnCode = SyriRia.DbLoginIf.DbCSGetUserAppSettingsXML(userName, "Live", "DbLogin", xmlString, ref length);
			if (returnCode == (int)ServerResultCode.ERROR_PASSWORD_INADEQUATE_SIZE)
			{
				xmlString = new StringBuilder(length);
				returnCode = SyriRia.DbLoginIf.DbCSGetUserAppSettingsXML(userName, "Live", "DbLogin", xmlString, ref length);
			}

			if (xmlString != null && !string.IsNullOrEmpty(xmlString.ToString()))
			{
				XmlDocument xmlDoc = new XmlDocument();
				xmlDoc.XmlResolver = null;
				xmlDoc.LoadXml(xmlString.ToString());
				XmlNodeList nodeList = xmlDoc.SelectNodes("DbLogin/Passwords");
				foreach (XmlNode node in nodeList)
				{
					// Each flag is true only when its element exists with text exactly "1". If
					// several Passwords nodes exist, the last one processed sets the values.
					userInfo.NeverExpires = node["NeverExpires"] != null && node["NeverExpires"].InnerText == "1" ? true : false;
					userInfo.MustChange = node["MustChange"] != null && node["MustChange"].InnerText == "1" ? true : false;
					userInfo.CannotChange = node["CannotChange"] != null && node["CannotChange"].InnerText == "1" ? true : false;
				}
			}

			return userInfo;
		}
	}
}
