/*
 * Wraps the native DbLogin user calls on DbLoginIf, turning buffer-filling calls into strings and
 * passing handles and codes through. A user is addressed by a numeric handle, taken from
 * GetUserNHandle or GetUserHandleFromName and then passed to the field getters and setters. The
 * single-field getters fill a fixed-size StringBuilder and return an empty string on any nonzero
 * result. The XML getters retry once with a larger buffer, and several XML methods throw an
 * Exception holding the converted error text on a non-OK code.
 */
using System;
using System.Text;
using ZALBEREN.Infrastructure.Common.Exceptions;

using SyriRia;

namespace DbLogin.DataAccess
{
	/// <summary>
	/// Summary description for UserDAC.
	/// </summary>
	public class UserDAC
	{
		
		public int DbCSGetAllUsers()
		{
			return DbLoginIf.DbCSGetAllUsers();
		}
		
		public int GetUserCount()
		{
			return DbLoginIf.DbCSGetUserCount();
		}
		
		public uint GetUserNHandle(int n)
		{
			return DbLoginIf.DbCSGetUserNHandle(n);
		}

		
		public string GetUserUserName(int userHandle)
		{
			string userName = null;
			// The buffer's capacity, 128, is passed as its size, so a longer name is bounded by
			// what the native call writes into it.
			StringBuilder username = new StringBuilder(128);
			int length = username.Capacity;

			int iResult=0;
			
			iResult = DbLoginIf.GetUserUserName(userHandle, username, username.Capacity);
			// Zero is success here, compared with the literal 0 rather than Errors.DBLOGIN_S_OK;
			// any other code yields an empty string, so a caller cannot tell a failed lookup from
			// an empty name.
			if (iResult==0)
			{
				userName = username.ToString();
			}
			else
			{
				userName = "";
			}
			
			return userName;
		}
		
		public string GetUserGroupList(int userHandle)
		{
			string GroupList = null;
			// Group lists get a larger 2048-character buffer than the 128 used for single name
			// fields.
			StringBuilder strGroupList = new StringBuilder(2048);
			int length = strGroupList.Capacity;

			int iResult=0;
			
			iResult = DbLoginIf.GetUserGroupList(userHandle, strGroupList, strGroupList.Capacity);
			if (iResult==0)
			{
				GroupList = strGroupList.ToString();
			}
			else
			{
				GroupList = "";
			}
			
			return GroupList;
		}

		
		public uint AddUser(string userName)
		{
			uint result = 0;
			
			result = DbLoginIf.DbCSAddUser(userName);
			
			return result;
		}
		
		public int GetLastErrorCode()
		{
			int result = 0;
			result = DbLoginIf.GetLastErrorCode();

			return result;
		}
		
		public bool RemoveUser(string userName)
		{
		    bool rc = false;
			uint userHandle = 0;
			// The uint from DbCSDeleteUser is read as a status: 0 gives true, any other value
			// false.
			userHandle = DbLoginIf.DbCSDeleteUser(userName);

			if (userHandle == 0)
			{
				rc = true;
			}
			else
			{
				rc = false;
			}
			
			return rc;
		}
		
		public uint GetUserHandleFromName(string userName)
		{
			return DbLoginIf.DbCSGetNamedUser(userName);
		}

		
		public string GetUserForeName(int userHandle)
		{
			string retValue = null;
			StringBuilder ForeName = new StringBuilder(128);
			int length = ForeName.Capacity;
			int iResult=0;
			
			// Same pattern as GetUserUserName: capacity as size, nonzero result gives an empty
			// string.
			iResult = DbLoginIf.GetUserForeName(userHandle, ForeName, length);
			if (iResult==0)
			{
				retValue = ForeName.ToString();
			}
			else
			{
				retValue = "";
			}

			return retValue;
		}

		public string GetUserSurName(int userHandle)
		{
			string retValue = null;
			StringBuilder SurName = new StringBuilder(128);
			int length = SurName.Capacity;
			int iResult=0;
			
			// The native call is named GetUserSirName and feeds the surname getter.
			iResult = DbLoginIf.GetUserSirName(userHandle, SurName, length);
			if (iResult==0)
			{
				retValue = SurName.ToString();
			}
			else
			{
				retValue = "";
			}

			return retValue;
		}

		public string GetUserEmail(int userHandle)
		{
			string retValue = null;
			StringBuilder Email = new StringBuilder(128);
			int length = Email.Capacity;
			int iResult=0;
			
			iResult = DbLoginIf.GetUserEmail(userHandle, Email, length);
			if (iResult==0)
			{
				retValue = Email.ToString();
			}
			else
			{
				retValue = "";
			}

			return retValue;
		}

		public int SetUserForeName(int userHandle, string value)
		{
			return DbLoginIf.SetUserForeName(userHandle, value);
		}

		public int SetUserSurName(int userHandle, string value)
		{
			return DbLoginIf.SetUserSirName( userHandle, value);
		}

		public int SetUserEmail(int userHandle, string value)
		{
			return DbLoginIf.SetUserEmail(userHandle, value);
		}

		public int SetUserPassword(string userName, string value)
		{
			return DbLoginIf.DbCSSetUserPassword(userName, value);
		}

		public int UpdateUser(int userHandle)
		{
			return DbLoginIf.DbCSUpdateUser(userHandle);
		}

		public int UserExists(string userName)
		{
			return DbLoginIf.UserExists(userName);
		}
		
        public string DbCSGetUsersXML()
        {
            int ret = -1;
            StringBuilder scratchPad = new StringBuilder(32000);
            int length = scratchPad.Capacity;
            ret = DbLoginIf.DbCSGetUsersXML(scratchPad, ref length);
            // The first call updates length through ref, and that value sizes a new buffer for one
            // retry; for example, if 32000 is short and length comes back as 50000, the second
            // call gets a 50000-capacity buffer. A failure on the retry falls through to the throw
            // below.
            if (ret == Errors.DBLOGIN_S_BUFFER_TOO_SMALL)
            {
                scratchPad = new StringBuilder(length);
                ret = DbLoginIf.DbCSGetUsersXML(scratchPad, ref length);
            }
            if (ret != Errors.DBLOGIN_S_OK)
            {
                throw new Exception(DbLoginIf.ConvertErrorToString(ret));
            }

            return scratchPad.ToString();
        }

        public string DbCSGetUserXML(string userName)
        {
            int ret = -1;
            StringBuilder scratchPad = new StringBuilder(32000);
            int length = scratchPad.Capacity;

            ret = DbLoginIf.DbCSGetUserXML(userName, scratchPad, ref length);
            // Same one-retry sizing as DbCSGetUsersXML, with the user name passed on both calls.
            if (ret == Errors.DBLOGIN_S_BUFFER_TOO_SMALL)
            {
                scratchPad = new StringBuilder(length);
                ret = DbLoginIf.DbCSGetUserXML(userName, scratchPad, ref length);
            }
            if (ret != Errors.DBLOGIN_S_OK)
            {
                throw new Exception(DbLoginIf.ConvertErrorToString(ret));
            }

            return scratchPad.ToString();
        }

        public int DbCSSetUserXML(string userName, string xml)
        {
            int result = DbLoginIf.DbCSSetUserXML(userName, xml);

            // Any non-OK code throws, so when this method returns, the result is always
            // DBLOGIN_S_OK.
            if (result != Errors.DBLOGIN_S_OK)
            {
                throw new Exception(DbLoginIf.ConvertErrorToString(result));
            }

            return result;
        }

        public int DbCSSetUserDetailsXML(string userName, string xml)
        {
            int result = DbLoginIf.DbCSSetUserDetailsXML(userName, xml);

            // As in DbCSSetUserXML, a normal return always carries DBLOGIN_S_OK.
            if (result != Errors.DBLOGIN_S_OK)
            {
                throw new Exception(DbLoginIf.ConvertErrorToString(result));
            }

            return result;
        }


        public int SetUserAppSettingsXML(string userName, string envName, string appName, string xml)
        {
            // Unlike the two XML setters above, a non-OK code is returned to the caller instead of
            // thrown.
            return DbLoginIf.DbCSSetUserAppSettingsXML(userName, envName, appName, xml);
        }


		/// <summary>
		/// Generates a hash from a password
		/// </summary>
		/// <param name="password">String</param>
		/// <returns></returns>
		public int GeneratePasswordHash(string password)
		{
			// The native result is returned as an int without any check.
			return DbLoginIf.GeneratePasswordHash(password);
		}
		

		
	}
}
