// Stand-in for the native DbLogin client (SyriRia.DbLoginIf) and the DbLogin sign-in server together:
// connection, error texts, password hashing, logons, sessions (SIDs) and the signed-in user's own data.
// Return codes: 0 success, 4 no connection (also for a server that is not this machine), 6 unknown user,
// 13 buffer too small (the length argument then holds the size needed), 19 data not found or malformed,
// 20 already exists, 28 logon type not allowed, 30 not logged on, 32 wrong password, 40 unknown SID,
// 43 password may not be changed, 44 must change password, 45 account locked, 46 password expired or
// used recently, 47 password too short, 48 too few character groups.
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Xml;

namespace SyriRia
{
    public static partial class DbLoginIf
    {
        public const int DBLIB_NO_ERR = 0;

        private static bool connected;
        private static uint clientId;
        private static uint sessionUid;
        private static int lastError;

        private static int Done(int code)
        {
            if (code != 0)
                lastError = code;
            return code;
        }

        /// <summary>Runs work on the store; a store that cannot be read or written reports a data error.</summary>
        private static int Run(bool write, Func<XmlDocument, int> work)
        {
            if (!connected)
                return Done(4);
            try
            {
                return Done(Store.Use(write, work));
            }
            catch (Exception e) when (e is IOException || e is XmlException || e is UnauthorizedAccessException)
            {
                return Done(19);
            }
        }

        /// <summary>Copies value into a caller's buffer of the given length, or gives 13 and the length needed.</summary>
        private static int Give(string value, StringBuilder buffer, ref int length)
        {
            if (buffer == null || value.Length + 1 > length)
            {
                length = value.Length + 1;
                return 13;
            }
            buffer.Length = 0;
            buffer.Append(value);
            length = value.Length;
            return 0;
        }

        private static int Give(string value, StringBuilder buffer, int length)
        {
            return Give(value, buffer, ref length);
        }

        #region interface and connection
        public static int StartIF()
        {
            return 0;
        }

        public static int StopIF()
        {
            connected = false;
            return 0;
        }

        /// <summary>Answers only for this machine's names; any other server is out of reach (4).</summary>
        public static int ConnectToDbLoginServer(string server, string port)
        {
            int portNumber;
            string name = (server ?? "").Trim().Trim('[', ']');
            bool local = name.Equals("localhost", StringComparison.OrdinalIgnoreCase) || name == "127.0.0.1" || name == "::1"
                || name.Equals(Environment.MachineName, StringComparison.OrdinalIgnoreCase)
                || name.Equals(Dns.GetHostName(), StringComparison.OrdinalIgnoreCase);
            if (!local || !int.TryParse(port, out portNumber) || portNumber <= 0 || portNumber > 65535)
                return Done(4);
            connected = true;
            int code = Run(false, doc => 0);
            connected = code == 0;
            return code;
        }

        public static int DisconnectFromDbLoginServer()
        {
            connected = false;
            return 0;
        }

        /// <summary>Records the client's ID, shown as the slot of its sessions in the logged-on users list.</summary>
        public static int SetClientID(uint cal, uint key)
        {
            if (!connected)
                return Done(4);
            clientId = cal;
            return 0;
        }

        public static int DbCSGetServerVer()
        {
            return 7;
        }

        public static int GetLastErrorCode()
        {
            return lastError;
        }

        public static string ConvertErrorToString(int code)
        {
            switch (code)
            {
                case 0: return "Success";
                case 1: return "Out of memory";
                case 4: return "Communications error: not connected to the DbLogin server";
                case 6: return "User name has not been found";
                case 13: return "Buffer too small";
                case 19: return "DbLogin data not found or not valid";
                case 20: return "The item already exists";
                case 28: return "Authentication type not allowed";
                case 30: return "Not logged on to DbLogin";
                case 32: return "Unable to authenticate user, incorrect password";
                case 40: return "Session ID not recognised";
                case 43: return "The password of this user cannot be changed";
                case 44: return "The password must be changed";
                case 45: return "The account is locked";
                case 46: return "The password has expired or was used recently";
                case 47: return "The password is shorter than the minimum length";
                case 48: return "The password does not contain enough character groups";
                default: return "DbLogin error code " + code;
            }
        }
        #endregion

        #region helpers
        /// <summary>A 32-bit hash of the password: SHA-256 over a fixed salt and the text. Stored as hex in PASSWORD.</summary>
        public static int GeneratePasswordHash(string password)
        {
            using (SHA256 sha = SHA256.Create())
                return BitConverter.ToInt32(sha.ComputeHash(Encoding.UTF8.GetBytes("DbLogin/" + (password ?? ""))), 0);
        }

        /// <summary>Encodes text as UTF-8, one character per byte.</summary>
        public static string ToUTF8(string s)
        {
            if (string.IsNullOrEmpty(s))
                return s;
            byte[] bytes = Encoding.UTF8.GetBytes(s);
            char[] chars = new char[bytes.Length];
            for (int i = 0; i < bytes.Length; i++)
                chars[i] = (char)bytes[i];
            return new string(chars);
        }

        /// <summary>Decodes what ToUTF8 made; text that is no such byte string is returned as it is.</summary>
        public static string DeUTF8(string s)
        {
            if (string.IsNullOrEmpty(s))
                return s;
            byte[] bytes = new byte[s.Length];
            for (int i = 0; i < s.Length; i++)
            {
                if (s[i] > 0xFF)
                    return s;
                bytes[i] = (byte)s[i];
            }
            try
            {
                return new UTF8Encoding(false, true).GetString(bytes);
            }
            catch (ArgumentException)
            {
                return s;
            }
        }
        #endregion

        #region logon
        private static XmlElement Account(XmlDocument doc, string user)
        {
            foreach (XmlNode account in Store.Part(doc, "ACCOUNTS").ChildNodes)
                if (account is XmlElement && string.Equals(Store.Text(Store.Child(account, "USER"), "USERNAME"), user, StringComparison.OrdinalIgnoreCase))
                    return (XmlElement)account;
            return null;
        }

        private static XmlElement Session(XmlDocument doc, uint uid)
        {
            foreach (XmlNode lus in Store.Part(doc, "SESSIONS").ChildNodes)
                if (lus is XmlElement && uid != 0 && Store.Text(lus, "UID") == uid.ToString("X"))
                    return (XmlElement)lus;
            return null;
        }

        /// <summary>The Authentication flag of the Live DbLogin settings; without those settings only internal logons pass.</summary>
        private static bool Allowed(XmlDocument doc, string flag)
        {
            XmlElement appXml = EnvApp(doc, "Live", "DbLogin", false);
            XmlNode auth = appXml == null ? null : appXml.SelectSingleNode("*/CONFIGURATION/Authentication");
            if (auth == null)
                return flag == "AllowInternalLogin";
            int value;
            return int.TryParse(Store.Text(auth, flag), out value) && value != 0;
        }

        private static XmlElement Passwords(XmlElement account, bool make)
        {
            XmlElement user = Store.Child(account, "USER");
            if (!make)
                return Store.Child(Store.Child(Store.Child(Store.Child(user, "USERDATA"), "Live"), "DbLogin"), "Passwords");
            return Store.Make(Store.Make(Store.Make(Store.Make(user, "USERDATA"), "Live"), "DbLogin"), "Passwords");
        }

        /// <summary>Checks the password against the stored hash, counting failures towards the lock (setting LOCKAFTER, 0 = never).</summary>
        private static int CheckPassword(XmlDocument doc, XmlElement account, string password)
        {
            int failures, lockAfter;
            int.TryParse(account.GetAttribute("failures"), out failures);
            int.TryParse(Store.Text(Store.Part(doc, "SETTINGS"), "LOCKAFTER"), out lockAfter);
            if (lockAfter > 0 && failures >= lockAfter)
                return 45;
            uint stored;
            if (!uint.TryParse(Store.Text(Store.Child(account, "USER"), "PASSWORD"), System.Globalization.NumberStyles.HexNumber, null, out stored)
                || stored != (uint)GeneratePasswordHash(password))
            {
                account.SetAttribute("failures", (failures + 1).ToString());
                return 32;
            }
            account.SetAttribute("failures", "0");
            return 0;
        }

        /// <summary>44 when the must-change flag is set, 46 when the password is older than the aging rule allows.</summary>
        private static int PasswordState(XmlDocument doc, XmlElement account)
        {
            XmlElement passwords = Passwords(account, false);
            if (Store.Text(passwords, "MustChange") == "1")
                return 44;
            int aging = GetPWAgingDays(Store.Text(Store.Part(doc, "SETTINGS"), "PWRULES"));
            DateTime date;
            if (aging > 0 && Store.Text(passwords, "NeverExpires") != "1"
                && DateTime.TryParse(Store.Text(passwords, "Date"), System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, out date)
                && date.AddDays(aging) < DateTime.Today)
                return 46;
            return 0;
        }

        /// <summary>Opens a new session for the account, replacing this program's own one, and issues its SID.</summary>
        private static int StartSession(XmlDocument doc, XmlElement account, bool guest, string env)
        {
            XmlElement sessions = Store.Part(doc, "SESSIONS");
            XmlElement old = Session(doc, sessionUid);
            if (old != null)
                sessions.RemoveChild(old);
            XmlElement user = Store.Child(account, "USER");
            uint uid = Store.Next(doc, "NEXTSESSION");
            XmlElement lus = doc.CreateElement("LUS");
            sessions.AppendChild(lus);
            Store.SetText(lus, "UID", uid.ToString("X"));
            Store.SetText(lus, "USERNAME", Store.Text(user, "USERNAME"));
            Store.SetText(lus, "USERLEVEL", Store.Text(user, "LEVEL") == "" ? "0" : Store.Text(user, "LEVEL"));
            Store.SetText(lus, "LASTUSED", DateTime.Now.ToString("s"));
            Store.SetText(lus, "GUEST", guest ? "1" : "0");
            Store.SetText(Store.Make(lus, "SLOTS"), "SLS", Slot(doc, account, clientId, uid));
            Store.SetText(lus, "SID", Store.NewSid());
            Store.SetText(lus, "ENV", env ?? (MasterEnv(doc, account.GetAttribute("defaultenv")) ?? "Live"));
            Store.SetText(lus, "HOST", Environment.MachineName);
            Store.SetText(lus, "PID", Process.GetCurrentProcess().Id.ToString());
            sessionUid = uid;
            return 0;
        }

        /// <summary>A named token ("N") while the user's named allocation for the client lasts, else one from the pool ("P").</summary>
        private static string Slot(XmlDocument doc, XmlElement account, uint cid, uint session)
        {
            int named = 0, inUse = 0;
            foreach (XmlElement cal in account.SelectNodes("CAL"))
                if (cal.GetAttribute("cid") == cid.ToString())
                    int.TryParse(cal.GetAttribute("count"), out named);
            string user = Store.Text(Store.Child(account, "USER"), "USERNAME");
            foreach (XmlElement lus in Store.Part(doc, "SESSIONS").SelectNodes("LUS"))
                if (Store.Text(lus, "UID") != session.ToString("X") && string.Equals(Store.Text(lus, "USERNAME"), user, StringComparison.OrdinalIgnoreCase)
                    && Store.Text(Store.Child(lus, "SLOTS"), "SLS") == "N" + cid)
                    inUse++;
            return (inUse < named ? "N" : "P") + cid;
        }

        public static int DbCSInternalLogon(string user, string password)
        {
            return Run(true, doc =>
            {
                if (!Allowed(doc, "AllowInternalLogin"))
                    return 28;
                XmlElement account = Account(doc, user);
                if (account == null)
                    return 6;
                int code = CheckPassword(doc, account, password);
                if (code == 0)
                    code = PasswordState(doc, account);
                return code != 0 ? code : StartSession(doc, account, false, null);
            });
        }

        /// <summary>Checks the old password, applies the password rules to the new one, stores it and logs on.</summary>
        public static int DbCSInternalLogonWithChange(string user, string oldPassword, string newPassword)
        {
            return Run(true, doc =>
            {
                if (!Allowed(doc, "AllowInternalLogin"))
                    return 28;
                XmlElement account = Account(doc, user);
                if (account == null)
                    return 6;
                int code = CheckPassword(doc, account, oldPassword);
                if (code != 0)
                    return code;
                if (Store.Text(Passwords(account, false), "CannotChange") == "1")
                    return 43;
                code = CheckRules(doc, account, newPassword ?? "");
                if (code != 0)
                    return code;
                SetPassword(account, newPassword);
                return StartSession(doc, account, false, null);
            });
        }

        private static int CheckRules(XmlDocument doc, XmlElement account, string password)
        {
            string rules = Store.Text(Store.Part(doc, "SETTINGS"), "PWRULES");
            if (password.Length < GetPWMinLength(rules))
                return 47;
            bool lower = false, upper = false, digit = false, other = false;
            foreach (char c in password)
            {
                if (char.IsLower(c)) lower = true;
                else if (char.IsUpper(c)) upper = true;
                else if (char.IsDigit(c)) digit = true;
                else other = true;
            }
            if ((lower ? 1 : 0) + (upper ? 1 : 0) + (digit ? 1 : 0) + (other ? 1 : 0) < GetPWMinGroupTypes(rules))
                return 48;
            int remember = GetPWRememberCount(rules);
            string hash = ((uint)GeneratePasswordHash(password)).ToString("X8");
            if (remember > 0 && Same(Store.Text(Store.Child(account, "USER"), "PASSWORD"), hash))
                return 46;
            XmlNodeList history = account.SelectNodes("HISTORY/H");
            for (int i = 0; i < history.Count && i < remember - 1; i++)
                if (Same(history[i].InnerText, hash))
                    return 46;
            return 0;
        }

        private static bool Same(string hex1, string hex2)
        {
            uint a, b;
            return uint.TryParse(hex1, System.Globalization.NumberStyles.HexNumber, null, out a)
                && uint.TryParse(hex2, System.Globalization.NumberStyles.HexNumber, null, out b) && a == b;
        }

        /// <summary>Stores a new password hash, keeps the old one in the history, dates it and clears must-change.</summary>
        private static void SetPassword(XmlElement account, string password)
        {
            XmlElement user = Store.Child(account, "USER");
            XmlElement history = Store.Make(account, "HISTORY");
            XmlElement previous = account.OwnerDocument.CreateElement("H");
            previous.InnerText = Store.Text(user, "PASSWORD");
            history.PrependChild(previous);
            while (history.ChildNodes.Count > 20)
                history.RemoveChild(history.LastChild);
            Store.SetText(user, "PASSWORD", ((uint)GeneratePasswordHash(password)).ToString("X8"));
            XmlElement passwords = Passwords(account, true);
            Store.SetText(passwords, "Date", DateTime.Today.ToString("yyyy-MM-dd"));
            Store.SetText(passwords, "MustChange", "0");
            account.SetAttribute("failures", "0");
        }

        /// <summary>There is no directory service behind this stand-in to check a Windows password against.</summary>
        public static int DbCSADUPLogon(string user, string password)
        {
            return Run(false, doc =>
            {
                if (!Allowed(doc, "AllowADUPLogin"))
                    return 28;
                XmlElement account = Account(doc, user) ?? Account(doc, (user ?? "").Substring((user ?? "").LastIndexOf('\\') + 1));
                if (account == null || Store.Text(Store.Child(account, "USER"), "ADUSER") != "1")
                    return 6;
                return 4;
            });
        }

        /// <summary>Logs on the account of the Windows user running this program, or the guest when that is allowed.</summary>
        public static int DbCSADTokenLogon()
        {
            return Run(true, doc =>
            {
                if (!Allowed(doc, "AllowADTokenLogin"))
                    return 28;
                XmlElement account = Account(doc, Environment.UserDomainName + "\\" + Environment.UserName) ?? Account(doc, Environment.UserName);
                if (account != null && Store.Text(Store.Child(account, "USER"), "ADUSER") == "1")
                    return StartSession(doc, account, false, null);
                account = Account(doc, "guest");
                if (account != null && Allowed(doc, "AllowGuestLogin"))
                    return StartSession(doc, account, true, null);
                return 6;
            });
        }

        /// <summary>Joins the user of another program's session (given by its SID) in a session of its own.</summary>
        public static int DbCSSIDStrLogon(string sid)
        {
            return Run(true, doc =>
            {
                foreach (XmlElement lus in Store.Part(doc, "SESSIONS").SelectNodes("LUS"))
                {
                    if (string.IsNullOrEmpty(sid) || Store.Text(lus, "SID") != sid)
                        continue;
                    XmlElement account = Account(doc, Store.Text(lus, "USERNAME"));
                    if (account == null)
                        return 6;
                    return StartSession(doc, account, Store.Text(lus, "GUEST") == "1", Store.Text(lus, "ENV"));
                }
                return 40;
            });
        }

        public static int DbCSLogoff()
        {
            if (sessionUid == 0)
                return Done(30);
            int code = Run(true, doc =>
            {
                XmlElement lus = Session(doc, sessionUid);
                if (lus != null)
                    lus.ParentNode.RemoveChild(lus);
                return 0;
            });
            sessionUid = 0;
            return code;
        }

        /// <summary>Bits of the allowed logon types: 2 AD token, 4 current Windows user, 8 AD name and password, 16 internal.</summary>
        public static int GetAllowedConnectionTypes()
        {
            int types = 0;
            Run(false, doc =>
            {
                types = (Allowed(doc, "AllowADTokenLogin") ? 2 : 0) | (Allowed(doc, "AllowADUserLogin") ? 4 : 0)
                    | (Allowed(doc, "AllowADUPLogin") ? 8 : 0) | (Allowed(doc, "AllowInternalLogin") ? 16 : 0);
                return 0;
            });
            return types;
        }
        #endregion

        #region the signed-in user
        /// <summary>Runs work on this program's session and its account: 30 when there is none (logged off or kicked).</summary>
        private static int OnSession(bool write, Func<XmlDocument, XmlElement, XmlElement, int> work)
        {
            if (sessionUid == 0)
                return Done(30);
            return Run(write, doc =>
            {
                XmlElement lus = Session(doc, sessionUid);
                if (lus == null)
                    return 30;
                XmlElement account = Account(doc, Store.Text(lus, "USERNAME"));
                if (account == null)
                    return 6;
                DateTime used;
                if (!DateTime.TryParse(Store.Text(lus, "LASTUSED"), out used) || (DateTime.Now - used).TotalSeconds > 60)
                {
                    Store.SetText(lus, "LASTUSED", DateTime.Now.ToString("s"));
                    Store.Dirty = true;
                }
                return work(doc, lus, account);
            });
        }

        public static int DbCSGetSID(ref int version, ref int length, ref int sid, int maxSize)
        {
            int v = 0, l = 0, s = 0;
            int code = OnSession(false, (doc, lus, account) =>
            {
                v = 1;
                l = Store.Text(lus, "SID").Length;
                s = (int)sessionUid;
                return l > maxSize ? 13 : 0;
            });
            version = v;
            length = l;
            sid = s;
            return code;
        }

        public static int GetSIDStr(StringBuilder sid, int maxLength)
        {
            return OnSession(false, (doc, lus, account) => Give(Store.Text(lus, "SID"), sid, maxLength));
        }

        public static int DbCSIsGuestUser()
        {
            int guest = 0;
            OnSession(false, (doc, lus, account) => { guest = Store.Text(lus, "GUEST") == "1" ? 1 : 0; return 0; });
            return guest;
        }

        /// <summary>A USERDATA field of the current environment, from the first application that has it.</summary>
        public static int DbCSGetCurUserField(string name, StringBuilder value, int length)
        {
            return OnSession(false, (doc, lus, account) =>
            {
                XmlElement env = Store.Child(Store.Child(Store.Child(account, "USER"), "USERDATA"), Store.Text(lus, "ENV"));
                if (env != null)
                    foreach (XmlNode app in env.ChildNodes)
                        if (Store.Child(app, name) != null)
                            return Give(Store.Text(app, name), value, length);
                return 19;
            });
        }

        public static int DbCSGetCurUserFieldEx(string env, string app, string name, StringBuilder value, int length)
        {
            return OnSession(false, (doc, lus, account) =>
            {
                XmlElement field = Store.Child(Store.Child(Store.Child(Store.Child(Store.Child(account, "USER"), "USERDATA"), env), app), name);
                return field == null ? 19 : Give(field.InnerText, value, length);
            });
        }

        /// <summary>Lines: the user name, forename and surname, e-mail address.</summary>
        public static int DbCSGetCurUserDetails(StringBuilder line1, int len1, StringBuilder line2, int len2, StringBuilder line3, int len3)
        {
            return OnSession(false, (doc, lus, account) =>
            {
                XmlElement user = Store.Child(account, "USER");
                int code = Give(Store.Text(user, "USERNAME"), line1, len1);
                if (code == 0)
                    code = Give((Store.Text(user, "FORENAME") + " " + Store.Text(user, "SURNAME")).Trim(), line2, len2);
                return code != 0 ? code : Give(Store.Text(user, "EMAIL"), line3, len3);
            });
        }

        public static int DbCSGetCurEnvironment(StringBuilder env, ref int length)
        {
            int size = length;
            int code = OnSession(false, (doc, lus, account) => Give(Store.Text(lus, "ENV"), env, ref size));
            length = size;
            return code;
        }

        public static int DbCSSetCurEnvironment(string env)
        {
            return OnSession(true, (doc, lus, account) =>
            {
                string name = MasterEnv(doc, env);
                if (name == null)
                    return 19;
                Store.SetText(lus, "ENV", name);
                return 0;
            });
        }

        public static int DbCSGetCurUserDefaultEnvironment(StringBuilder env, ref int length)
        {
            int size = length;
            int code = OnSession(false, (doc, lus, account) =>
                Give(account.HasAttribute("defaultenv") ? account.GetAttribute("defaultenv") : "Live", env, ref size));
            length = size;
            return code;
        }

        public static int DbCSSetCurUserDefaultEnvironment(string env)
        {
            return OnSession(true, (doc, lus, account) =>
            {
                string name = MasterEnv(doc, env);
                if (name == null)
                    return 19;
                account.SetAttribute("defaultenv", name);
                return 0;
            });
        }

        /// <summary>The user's language for an environment; empty when none was chosen.</summary>
        public static int DbCSGetCurUserLanguage(string env, StringBuilder language, ref int length)
        {
            int size = length;
            int code = OnSession(false, (doc, lus, account) =>
            {
                XmlElement lang = Language(account, env, false);
                return Give(lang == null ? "" : lang.InnerText, language, ref size);
            });
            length = size;
            return code;
        }

        public static int DbCSSetCurUserLanguage(string env, string language)
        {
            return OnSession(true, (doc, lus, account) =>
            {
                Language(account, env, true).InnerText = language ?? "";
                return 0;
            });
        }

        private static XmlElement Language(XmlElement account, string env, bool make)
        {
            foreach (XmlElement lang in account.SelectNodes("LANG"))
                if (string.Equals(lang.GetAttribute("env"), env, StringComparison.OrdinalIgnoreCase))
                    return lang;
            if (!make)
                return null;
            XmlElement added = account.OwnerDocument.CreateElement("LANG");
            added.SetAttribute("env", env ?? "");
            return (XmlElement)account.AppendChild(added);
        }

        public static int DbCSSetCurUserAppBranchXML(string env, string app, string path, int create, string xml)
        {
            return OnSession(true, (doc, lus, account) => SetBranch(account, env, app, path, create, xml));
        }
        #endregion
    }
}
