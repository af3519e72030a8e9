/*
 * Queries Active Directory through DirectorySearcher for user accounts, using LDAP filters that
 * keep only entries whose userAccountControl has bit 512 set and bit 2 clear. GetADAllUsers turns
 * matching entries into UserInfo records, CheckUserExisted tests a single account name, and
 * CheckUserUpdated compares a UserInfo's names and mail with its directory entry. Every
 * caller-supplied value goes through EscapeFilterValue before it is placed in a filter. Search
 * only filters a list the caller already holds. In the three directory methods,
 * ExceptionHelper.ProcessException decides whether a failure is rethrown or swallowed, and a
 * swallowed failure leaves the method's default result.
 */
using System;
using System.Collections.Generic;
using System.Text;
using DbLogin.BusinessEntities;
using System.DirectoryServices;
using ZALBEREN.Infrastructure.Common.Exceptions;
using DbLogin.CommonUtils;

namespace DbLogin.CommonUtils
{
    /// <summary>
    /// Active Directory helpers for user accounts
    /// </summary>
    public static class ADUtilsUser
    {
        /// <summary>
        /// Gets the AD all users.
        /// </summary>
        /// <param name="filterValue">The filter value is any characters that you would like to input to get list of AD accounts </param>
        /// <returns>List of user info</returns>
        public static List<UserInfo> GetADAllUsers(string filterValue)
        {
            // Filled as results are read, so a failure that is swallowed partway through the loop
            // returns the users collected up to that point.
            List<UserInfo> listUsers = new List<UserInfo>();
            string filter = string.Empty;
            if (string.IsNullOrEmpty(filterValue))
            {
                // With no filter text, the query returns every account that passes the two
                // userAccountControl bit tests.
                filter = "(&(!userAccountControl:1.2.840.113556.1.4.803:=2)(objectCategory=user)(userAccountControl:1.2.840.113556.1.4.803:=512))";
            }
            else
            {
                // The value is a substring match on any of four attributes. For example, "ann"
                // matches when sAMAccountName, mail, cn or givenName contains "ann". The value is
                // escaped first, so typed text such as "a*b" becomes "a\2ab" and is matched
                // literally instead of acting as a wildcard.
                filter = string.Format("(&(!userAccountControl:1.2.840.113556.1.4.803:=2)(objectCategory=user)(|(sAMAccountName=*{0}*)(mail=*{0}*)(cn=*{0}*)(givenName=*{0}*))(userAccountControl:1.2.840.113556.1.4.803:=512))", EscapeFilterValue(filterValue));
            }
            try
            {
                // No SearchRoot is set, so the search starts at the default root of the current
                // domain, and Subtree covers every level below it.
                DirectorySearcher directorySearcher = new DirectorySearcher();
                directorySearcher.Filter = filter;
                directorySearcher.SearchScope = SearchScope.Subtree;
                SearchResultCollection resultCollection = directorySearcher.FindAll();
                UserInfo userInfo = null;
                foreach (SearchResult resultItem in resultCollection)
                {
                    if (resultItem != null)
                    {
                        userInfo = new UserInfo();
                        // Each property read binds the entry again through GetDirectoryEntry. An
                        // attribute the entry lacks yields a null Value, so these fields can be
                        // null.
                        userInfo.ForeName = (string)resultItem.GetDirectoryEntry().Properties["givenName"].Value;
                        userInfo.SurName = (string)resultItem.GetDirectoryEntry().Properties["sn"].Value;
                        userInfo.Email = (string)resultItem.GetDirectoryEntry().Properties["mail"].Value;
                        userInfo.SamAccountName = (string)resultItem.GetDirectoryEntry().Properties["samaccountname"].Value;
                        userInfo.UserName = userInfo.SamAccountName;
                        userInfo.AccountType = 1;
                        // Duplicates are detected by a case-insensitive UserName comparison and
                        // the first entry seen is kept. For example, "JDoe" and "jdoe" produce a
                        // single record.
                        if (!listUsers.Exists(usr => usr.UserName.ToLower() == userInfo.UserName.ToLower()))
                        {
                            listUsers.Add(userInfo);
                        }
                    }
                }
                resultCollection.Dispose();
                directorySearcher.Dispose();
            }
            catch (Exception ex)
            {
                if (ExceptionHelper.ProcessException(ex, "Presentation"))
                {
                    throw ex;
                }
            }
            return listUsers;
        }

        /// <summary>
        /// Searches the specified samaccountname.
        /// </summary>
        /// <param name="samaccountname">The samaccountname.</param>
        /// <param name="list">The list.</param>
        /// <returns> List of user info</returns>
        public static List<UserInfo> Search(string samaccountname, List<UserInfo> list)
        {
            List<UserInfo> listSearch = new List<UserInfo>();
            foreach (UserInfo item in list)
            {
                // string.Equals is ordinal and case-sensitive, so "jdoe" does not match "JDoe".
                // Every item's SamAccountName must be non-null. All matches are returned in list
                // order.
                if (item.SamAccountName.Equals(samaccountname))
                {
                    listSearch.Add(item);
                }
            }
            return listSearch;
        }

        /// <summary>
        /// Checks the user existed.
        /// </summary>
        /// <param name="accountName">Name of the account.</param>
        /// <returns>Exist or no</returns>
        public static bool CheckUserExisted(string accountName)
        {
            bool existed = false;
            string filter = string.Empty;
            // Unlike GetADAllUsers, this is an exact sAMAccountName match, and escaping makes any
            // "*" in accountName literal.
            filter = string.Format("(&(!userAccountControl:1.2.840.113556.1.4.803:=2)(objectCategory=user)(sAMAccountName={0})(userAccountControl:1.2.840.113556.1.4.803:=512))", EscapeFilterValue(accountName));
            try
            {
                DirectorySearcher directorySearcher = new DirectorySearcher();
                directorySearcher.Filter = filter;
                directorySearcher.SearchScope = SearchScope.Subtree;
                SearchResult resultCollection = directorySearcher.FindOne();
                // FindOne returns null when nothing matches, so existence is simply whether a
                // result came back.
                existed = (resultCollection == null) ? false : true;
                directorySearcher.Dispose();
            }
            catch (Exception ex)
            {
                if (ExceptionHelper.ProcessException(ex, "Presentation"))
                {
                    throw ex;
                }
            }
            return existed;
        }

        /// <summary>
        /// Checks the user updated.
        /// </summary>
        /// <param name="userInfo">The user info.</param>
        /// <returns>An bool value</returns>
        public static bool CheckUserUpdated(UserInfo userInfo)
        {
            bool updated = false;
            string filter = string.Empty;
            // The lookup uses userInfo.UserName, not SamAccountName. If no account matches, the
            // method returns false.
            filter = string.Format("(&(!userAccountControl:1.2.840.113556.1.4.803:=2)(objectCategory=user)(sAMAccountName={0})(userAccountControl:1.2.840.113556.1.4.803:=512))", EscapeFilterValue(userInfo.UserName));
            try
            {
                DirectorySearcher directorySearcher = new DirectorySearcher();
                directorySearcher.Filter = filter;
                directorySearcher.SearchScope = SearchScope.Subtree;
                SearchResult resultCollection = directorySearcher.FindOne();
                if (resultCollection != null)
                {
                    // Empty strings become null because attributes missing from the directory read
                    // as null, so "" versus a missing attribute does not count as a change. This
                    // normalizes the caller's object in place.
                    userInfo.ForeName = (string.IsNullOrEmpty(userInfo.ForeName))? null : userInfo.ForeName;
                    userInfo.SurName = (string.IsNullOrEmpty(userInfo.SurName))? null : userInfo.SurName;
                    userInfo.Email = (string.IsNullOrEmpty(userInfo.Email))? null : userInfo.Email;
                    // Uses case-sensitive string value equality. A difference in any one of the
                    // three fields marks the user as updated.
                    if (userInfo.ForeName != (string)resultCollection.GetDirectoryEntry().Properties["givenName"].Value
                        || userInfo.SurName != (string)resultCollection.GetDirectoryEntry().Properties["sn"].Value
                        || userInfo.Email != (string)resultCollection.GetDirectoryEntry().Properties["mail"].Value)
                    {
                        updated = true;
                    }
                }
                directorySearcher.Dispose();
            }
            catch (Exception ex)
            {
                if (ExceptionHelper.ProcessException(ex, "Presentation"))
                {
                    throw ex;
                }
            }
            return updated;
        }

        /// <summary>
        /// Escapes the special characters of an LDAP filter value.
        /// </summary>
        /// <param name="value">The raw value.</param>
        /// <returns>The escaped value</returns>
        private static string EscapeFilterValue(string value)
        {
            // Null passes through unchanged, and string.Format inserts nothing for it, so the
            // filter gets an empty value.
            if (value == null)
            {
                return null;
            }
            StringBuilder escaped = new StringBuilder();
            foreach (char ch in value)
            {
                // Replaces the LDAP filter special characters with a backslash and two hex digits,
                // leaving every other character as is. For example, "(x)" becomes "\28x\29".
                switch (ch)
                {
                    case '\\': escaped.Append("\\5c"); break;
                    case '*': escaped.Append("\\2a"); break;
                    case '(': escaped.Append("\\28"); break;
                    case ')': escaped.Append("\\29"); break;
                    case '\0': escaped.Append("\\00"); break;
                    default: escaped.Append(ch); break;
                }
            }
            return escaped.ToString();
        }

    }
}
