/*
 * GetCommon builds one UserDataInfo holding the environments and applications that the list's
 * users share. With one user, the identity comes from that user; otherwise a placeholder named
 * "Multiple Users" with UID "0" is used. The two private checks compare each user's environments
 * and applications against every other user, and matching entries are added once, keyed by name.
 */
using System;
using System.Collections.Generic;

namespace DbLogin.BusinessEntities
{
	public class UserDataInfoList:List<UserDataInfo>
	{
		public UserDataInfoList()
		{

		}

		/// <summary>
		/// Only other users that have a non-deleted environment named envName can fail this check,
		/// so users lacking the environment do not stop an application from being kept. Users are
		/// skipped by exact, case-sensitive UserName equality.
		/// </summary>
		private bool CheckApplicationExistedInAllUser(string userName, string appName, string envName)
		{
			bool retVal = true;
			foreach (UserDataInfo item in this)
			{
				if (!item.UserName.Equals(userName))
				{
					if (item.Environments[envName] != null && !item.Environments[envName].IsDeleted)
					{
						if (item.Environments[envName].Applications[appName] == null)
						{
							retVal = false;
							break;
						}
					}
				}
			}
			return retVal;
		}
		/// <summary>
		/// Unlike the application check, a deleted environment still counts as present here,
		/// because only a null lookup fails.
		/// </summary>
		private bool CheckEnvironmentExistedInAllUser(string userName, string envName)
		{
			bool retVal = true;
			foreach (UserDataInfo item in this)
			{
				if (!item.UserName.Equals(userName))
				{
					if (item.Environments[envName] == null)
					{
						retVal = false;
						break;
					}
				}
			}
			return retVal;
		}
		public UserDataInfo GetCommon()
		{
			UserDataInfo retVal=null;

			// With a single user there is nobody else to compare against, so every environment and
			// application of that user passes both checks. With an empty list the placeholder is
			// returned with no environments.
			if (Count == 1)
			{
				retVal = new UserDataInfo(this[0]);
			}
			else
			{
				retVal = new UserDataInfo();
				retVal.UserName = "Multiple Users";
				retVal.UID = "0";

			}

			foreach (UserDataInfo user in this)
			{
				foreach (EnvironmentInfo env in user.Environments)
				{
					if (CheckEnvironmentExistedInAllUser(user.UserName, env.Name))
					{
						if (retVal.Environments == null)
						{
							retVal.Environments = new EnvironmentInfoList();
						}
						if (retVal.Environments[env.Name] == null)
						{
							EnvironmentInfo newEnv = new EnvironmentInfo();
							// The UID is taken from the first user found with this environment,
							// for example "alice_Dev".
							newEnv.UID = user.UserName + "_" + env.Name;
							newEnv.Name = env.Name;
							retVal.Environments.Add(newEnv);
						}

						foreach (ApplicationInfo app in env.Applications)
						{
							if (CheckApplicationExistedInAllUser(user.UserName, app.Name, env.Name))
							{
								if (retVal.Environments[env.Name].Applications == null)
								{
									retVal.Environments[env.Name].Applications = new ApplicationInfoList();
								}
								if (retVal.Environments[env.Name].Applications[app.Name] == null)
								{
									// The source user's ApplicationInfo instance is added, not a
									// copy, so changes to it also change that user's data.
									retVal.Environments[env.Name].Applications.Add(app);
								}
							}
						}
					}
				}
			}
			
			return retVal;
		}
	}
}
