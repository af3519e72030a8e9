/*
 * A plain account record holding the UID, handle, user name, password, forename, surname, email,
 * account name, account type, user level and three boolean flags. It has no change-tracking flags;
 * ExtendUserInfo adds them.
 */
using System;

namespace DbLogin.BusinessEntities
{
    public class UserInfo
    {
        public String UID { get; set; }
        public uint Handle { get; set; }
        public string UserName { get; set; }
        public string Password { get; set; }
        public string ForeName { get; set; }
        public string SurName { get; set; }
        public string Email { get; set; }
        public string SamAccountName { get; set; }
        public int AccountType { get; set; }
        public int UserLevel { get; set; }
        public bool NeverExpires { get; set; }
        public bool MustChange { get; set; }
        public bool CannotChange { get; set; }

    }
}
