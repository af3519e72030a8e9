/*
 * A list of per-user allocations addressed by user name, ignoring case. The get-only indexer never
 * returns null: when the name is missing, it creates and appends a new entry with Value 0, so even
 * a read can grow the list.
 */
using System;
using System.Collections.Generic;

namespace DbLogin.BusinessEntities
{
    public class UserAllocateList :List<UserAllocate>
    {
        public UserAllocate this[string name]
        {
            get
            {
                UserAllocate retVal = null;
                foreach (UserAllocate user in this)
                {
                    if (user.UserName.ToUpper().Equals(name.ToUpper()))
                    {
                        retVal = user;
                        break;
                    }
                }
                if (retVal == null)
                {
                    retVal = new UserAllocate();
                    retVal.UserName = name;
                    this.Add(retVal);
                }
                return retVal;
            }
        }

        /// <summary>
        /// Goes through the indexer, so a missing user is first appended and then removed, leaving
        /// the list unchanged.
        /// </summary>
        public void RemoveUser(string userName)
        {
            UserAllocate user = this[userName];
            this.Remove(user);
        }

        /// <summary>
        /// Checks without adding, comparing lower-cased names.
        /// </summary>
        public bool CheckExist(string name)
        {
            return this.Exists(user => user.UserName.ToLower() == name.ToLower());
        }
    }
}
