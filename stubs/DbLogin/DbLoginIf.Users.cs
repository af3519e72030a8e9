// Stand-in for the DbLogin client's user calls, on the sign-in server's store: user records as XML
// (USER with UID, USERNAME, PASSWORD, FORENAME, SURNAME, EMAIL, LEVEL, ADUSER and USERDATA/<env>/<app>/<option>),
// user handles (the UID), application branches, passwords and named token (CAL) allocations.
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace SyriRia
{
    public static partial class DbLoginIf
    {
        private static readonly List<uint> userHandles = new List<uint>();

        private static XmlElement AccountByHandle(XmlDocument doc, int handle)
        {
            foreach (XmlNode account in Store.Part(doc, "ACCOUNTS").ChildNodes)
                if (account is XmlElement && Store.Text(Store.Child(account, "USER"), "UID") == ((uint)handle).ToString())
                    return (XmlElement)account;
            return null;
        }

        private static int OnUser(bool write, string user, Func<XmlDocument, XmlElement, int> work)
        {
            return Run(write, doc =>
            {
                XmlElement account = Account(doc, user);
                return account == null ? 6 : work(doc, account);
            });
        }

        private static int OnHandle(bool write, int handle, Func<XmlElement, int> work)
        {
            return Run(write, doc =>
            {
                XmlElement account = AccountByHandle(doc, handle);
                return account == null ? 6 : work(Store.Child(account, "USER"));
            });
        }

        /// <summary>Replaces the element at path (parts split by '\' under USERDATA/env/app) with xml; create makes missing parts.</summary>
        private static int SetBranch(XmlElement account, string env, string app, string path, int create, string xml)
        {
            XmlElement branch = Store.Import(account.OwnerDocument, xml);
            if (branch == null || string.IsNullOrEmpty(path))
                return 19;
            XmlElement userData = Store.Make(Store.Child(account, "USER"), "USERDATA");
            XmlElement node = create != 0 ? Store.Make(Store.Make(userData, env), app) : Store.Child(Store.Child(userData, env), app);
            string[] parts = path.Split(new char[] { '\\', '/' }, StringSplitOptions.RemoveEmptyEntries);
            for (int i = 0; node != null && i < parts.Length - 1; i++)
                node = create != 0 ? Store.Make(node, parts[i]) : Store.Child(node, parts[i]);
            if (node == null)
                return 19;
            XmlElement old = Store.Child(node, parts[parts.Length - 1]);
            if (old != null)
                node.ReplaceChild(branch, old);
            else if (create != 0)
                node.AppendChild(branch);
            else
                return 19;
            return 0;
        }

        /// <summary>Keeps a hash written by a caller as eight hex digits; a new one is dated and clears the failed logons.</summary>
        private static void StorePassword(XmlElement account, string oldPassword)
        {
            XmlElement user = Store.Child(account, "USER");
            uint hash;
            if (!uint.TryParse(Store.Text(user, "PASSWORD"), System.Globalization.NumberStyles.HexNumber, null, out hash))
                return;
            Store.SetText(user, "PASSWORD", hash.ToString("X8"));
            if (!Same(oldPassword, hash.ToString("X8")))
            {
                Store.SetText(Passwords(account, true), "Date", DateTime.Today.ToString("yyyy-MM-dd"));
                account.SetAttribute("failures", "0");
            }
        }

        public static int DbCSGetUsersXML(StringBuilder xml, ref int length)
        {
            int size = length;
            int code = Run(false, doc =>
            {
                StringBuilder users = new StringBuilder("<USERS>");
                foreach (XmlElement user in Store.Part(doc, "ACCOUNTS").SelectNodes("ACCOUNT/USER"))
                    users.Append(user.OuterXml);
                return Give(users.Append("</USERS>").ToString(), xml, ref size);
            });
            length = size;
            return code;
        }

        public static int DbCSGetUserXML(string user, StringBuilder xml, ref int length)
        {
            int size = length;
            int code = OnUser(false, user, (doc, account) => Give(Store.Child(account, "USER").OuterXml, xml, ref size));
            length = size;
            return code;
        }

        /// <summary>Replaces the whole record; the UID and the name stay the stored ones.</summary>
        public static int DbCSSetUserXML(string user, string xml)
        {
            return OnUser(true, user, (doc, account) =>
            {
                XmlElement record = Store.Import(doc, xml);
                if (record == null || record.Name != "USER")
                    return 19;
                XmlElement old = Store.Child(account, "USER");
                Store.SetText(record, "UID", Store.Text(old, "UID"));
                Store.SetText(record, "USERNAME", Store.Text(old, "USERNAME"));
                account.ReplaceChild(record, old);
                StorePassword(account, Store.Text(old, "PASSWORD"));
                return 0;
            });
        }

        /// <summary>Takes the details (all but UID, USERNAME and USERDATA) from a USER record; a new password clears the failed logons.</summary>
        public static int DbCSSetUserDetailsXML(string user, string xml)
        {
            return OnUser(true, user, (doc, account) =>
            {
                XmlElement record = Store.Import(doc, xml);
                if (record == null || record.Name != "USER")
                    return 19;
                XmlElement stored = Store.Child(account, "USER");
                foreach (XmlNode detail in record.ChildNodes)
                {
                    if (!(detail is XmlElement) || detail.Name == "UID" || detail.Name == "USERNAME" || detail.Name == "USERDATA")
                        continue;
                    string oldPassword = Store.Text(stored, "PASSWORD");
                    Store.SetText(stored, detail.Name, detail.InnerText);
                    if (detail.Name == "PASSWORD")
                        StorePassword(account, oldPassword);
                }
                return 0;
            });
        }

        public static int DbCSSetUserOptionsXML(string user, string xml)
        {
            return OnUser(true, user, (doc, account) =>
            {
                XmlElement userData = Store.Import(doc, xml);
                if (userData == null || userData.Name != "USERDATA")
                    return 19;
                XmlElement user1 = Store.Child(account, "USER");
                XmlElement old = Store.Child(user1, "USERDATA");
                if (old != null)
                    user1.ReplaceChild(userData, old);
                else
                    user1.AppendChild(userData);
                return 0;
            });
        }

        /// <summary>The user's settings of one application (USERDATA/env/app); empty when there are none.</summary>
        public static int DbCSGetUserAppSettingsXML(string user, string env, string app, StringBuilder xml, ref int length)
        {
            int size = length;
            int code = OnUser(false, user, (doc, account) =>
            {
                XmlElement settings = Store.Child(Store.Child(Store.Child(Store.Child(account, "USER"), "USERDATA"), env), app);
                return Give(settings == null ? "" : settings.OuterXml, xml, ref size);
            });
            length = size;
            return code;
        }

        public static int DbCSSetUserAppSettingsXML(string user, string env, string app, string xml)
        {
            return OnUser(true, user, (doc, account) =>
            {
                XmlElement settings = Store.Import(doc, xml);
                if (settings == null || !string.Equals(settings.Name, app, StringComparison.OrdinalIgnoreCase))
                    return 19;
                XmlElement envNode = Store.Make(Store.Make(Store.Child(account, "USER"), "USERDATA"), env);
                if (envNode == null)
                    return 19;
                XmlElement old = Store.Child(envNode, app);
                if (old != null)
                    envNode.ReplaceChild(settings, old);
                else
                    envNode.AppendChild(settings);
                return 0;
            });
        }

        public static int DbCSSetUserAppBranchXML(string user, string env, string app, string path, int create, string xml)
        {
            return OnUser(true, user, (doc, account) => SetBranch(account, env, app, path, create, xml));
        }

        /// <summary>The administrator's password set: hashed and dated, no rules applied.</summary>
        public static int DbCSSetUserPassword(string user, string password)
        {
            return OnUser(true, user, (doc, account) =>
            {
                SetPassword(account, password);
                return 0;
            });
        }

        public static int DbCSSetUserCALCount(string user, int cid, int count)
        {
            return OnUser(true, user, (doc, account) =>
            {
                XmlElement cal = null;
                foreach (XmlElement each in account.SelectNodes("CAL"))
                    if (each.GetAttribute("cid") == cid.ToString())
                        cal = each;
                if (cal == null)
                {
                    cal = (XmlElement)account.AppendChild(doc.CreateElement("CAL"));
                    cal.SetAttribute("cid", cid.ToString());
                }
                cal.SetAttribute("count", count.ToString());
                return 0;
            });
        }

        /// <summary>Makes an empty internal user and gives its handle; 0 when the name is taken or empty.</summary>
        public static uint DbCSAddUser(string user)
        {
            uint handle = 0;
            int code = Run(true, doc =>
            {
                if (string.IsNullOrEmpty(user))
                    return 19;
                if (Account(doc, user) != null)
                    return 20;
                handle = Store.Next(doc, "NEXTUID");
                XmlElement account = (XmlElement)Store.Part(doc, "ACCOUNTS").AppendChild(doc.CreateElement("ACCOUNT"));
                account.SetAttribute("defaultenv", "Live");
                account.SetAttribute("failures", "0");
                XmlElement record = Store.Make(account, "USER");
                Store.SetText(record, "UID", handle.ToString());
                Store.SetText(record, "USERNAME", user);
                foreach (string field in new string[] { "PASSWORD", "FORENAME", "SURNAME", "EMAIL" })
                    Store.Make(record, field);
                Store.SetText(record, "LEVEL", "0");
                Store.SetText(record, "ADUSER", "0");
                Store.Make(record, "USERDATA");
                return 0;
            });
            return code == 0 ? handle : 0;
        }

        /// <summary>Removes the user; 0 on success, else the error code.</summary>
        public static uint DbCSDeleteUser(string user)
        {
            return (uint)OnUser(true, user, (doc, account) =>
            {
                account.ParentNode.RemoveChild(account);
                return 0;
            });
        }

        public static uint DbCSGetNamedUser(string user)
        {
            uint handle = 0;
            OnUser(false, user, (doc, account) => { uint.TryParse(Store.Text(Store.Child(account, "USER"), "UID"), out handle); return 0; });
            return handle;
        }

        public static int UserExists(string user)
        {
            return DbCSGetNamedUser(user) != 0 ? 1 : 0;
        }

        /// <summary>Takes the list of user handles that DbCSGetUserCount and DbCSGetUserNHandle then read.</summary>
        public static int DbCSGetAllUsers()
        {
            return Run(false, doc =>
            {
                userHandles.Clear();
                foreach (XmlElement user in Store.Part(doc, "ACCOUNTS").SelectNodes("ACCOUNT/USER"))
                {
                    uint handle;
                    if (uint.TryParse(Store.Text(user, "UID"), out handle))
                        userHandles.Add(handle);
                }
                return 0;
            });
        }

        public static int DbCSGetUserCount()
        {
            return userHandles.Count;
        }

        public static uint DbCSGetUserNHandle(int n)
        {
            return n >= 0 && n < userHandles.Count ? userHandles[n] : 0;
        }

        public static int GetUserUserName(int handle, StringBuilder value, int length)
        {
            return OnHandle(false, handle, user => Give(Store.Text(user, "USERNAME"), value, length));
        }

        public static int GetUserForeName(int handle, StringBuilder value, int length)
        {
            return OnHandle(false, handle, user => Give(Store.Text(user, "FORENAME"), value, length));
        }

        public static int GetUserSirName(int handle, StringBuilder value, int length)
        {
            return OnHandle(false, handle, user => Give(Store.Text(user, "SURNAME"), value, length));
        }

        public static int GetUserEmail(int handle, StringBuilder value, int length)
        {
            return OnHandle(false, handle, user => Give(Store.Text(user, "EMAIL"), value, length));
        }

        /// <summary>The names of the groups that list the user, separated by commas.</summary>
        public static int GetUserGroupList(int handle, StringBuilder value, int length)
        {
            return OnHandle(false, handle, user =>
            {
                List<string> groups = new List<string>();
                foreach (XmlElement group in Store.Part(user.OwnerDocument, "GROUPS").SelectNodes("GROUP"))
                    foreach (XmlNode member in group.SelectNodes("U"))
                        if (string.Equals(member.InnerText, Store.Text(user, "USERNAME"), StringComparison.OrdinalIgnoreCase))
                            groups.Add(Store.Text(group, "NAME"));
                return Give(string.Join(",", groups.ToArray()), value, length);
            });
        }

        public static int SetUserForeName(int handle, string value)
        {
            return OnHandle(true, handle, user => { Store.SetText(user, "FORENAME", value); return 0; });
        }

        public static int SetUserSirName(int handle, string value)
        {
            return OnHandle(true, handle, user => { Store.SetText(user, "SURNAME", value); return 0; });
        }

        public static int SetUserEmail(int handle, string value)
        {
            return OnHandle(true, handle, user => { Store.SetText(user, "EMAIL", value); return 0; });
        }

        /// <summary>The setters above write at once; this confirms that the user still exists.</summary>
        public static int DbCSUpdateUser(int handle)
        {
            return OnHandle(false, handle, user => 0);
        }
    }
}
