// Stand-in for the DbLogin client's server-wide calls, on the sign-in server's store: environments
// (ENVIRONMENTS/<env>{DESCRIPTION, APPLICATIONS/<app>}), each application's settings XML per environment
// (with SchemaVersion and, for FindServer, SERVERS/SERVER{TAG, NAME, PORT}), application schemas, groups,
// password rules ("a<aging days>g<groups>m<min length>r<remembered>") and the logged-on users (LUS).
using System;
using System.Diagnostics;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;

namespace SyriRia
{
    public static partial class DbLoginIf
    {
        /// <summary>The environment's name as the master list spells it; null when there is none.</summary>
        private static string MasterEnv(XmlDocument doc, string env)
        {
            XmlElement node = Store.Child(Store.Part(doc, "ENVIRONMENTS"), env);
            return node == null ? null : node.Name;
        }

        /// <summary>The ENVAPP holder of an application's settings in an environment, made when asked and the app is in it.</summary>
        private static XmlElement EnvApp(XmlDocument doc, string env, string app, bool make)
        {
            XmlElement envApps = Store.Part(doc, "ENVAPPS");
            foreach (XmlElement holder in envApps.SelectNodes("ENVAPP"))
                if (string.Equals(holder.GetAttribute("env"), env, StringComparison.OrdinalIgnoreCase)
                    && string.Equals(holder.GetAttribute("app"), app, StringComparison.OrdinalIgnoreCase))
                    return holder;
            XmlElement appNode = Store.Child(Store.Child(Store.Child(Store.Part(doc, "ENVIRONMENTS"), env), "APPLICATIONS"), app);
            if (!make || appNode == null)
                return null;
            XmlElement added = (XmlElement)envApps.AppendChild(doc.CreateElement("ENVAPP"));
            added.SetAttribute("env", MasterEnv(doc, env));
            added.SetAttribute("app", appNode.Name);
            added.AppendChild(doc.CreateElement(appNode.Name));
            return added;
        }

        private static XmlElement AppXml(XmlDocument doc, string env, string app, bool make)
        {
            XmlElement holder = EnvApp(doc, env, app, make);
            return holder == null ? null : (XmlElement)holder.SelectSingleNode("*");
        }

        private static int GiveList(XmlNode parent, StringBuilder names, ref int length)
        {
            StringBuilder list = new StringBuilder();
            if (parent != null)
                foreach (XmlNode node in parent.ChildNodes)
                    if (node is XmlElement)
                        list.Append(node.Name).Append('\n');
            return Give(list.ToString(), names, ref length);
        }

        #region environments and applications
        public static int DbCSGetEnvNameList(StringBuilder names, ref int length)
        {
            int size = length;
            int code = Run(false, doc => GiveList(Store.Part(doc, "ENVIRONMENTS"), names, ref size));
            length = size;
            return code;
        }

        public static int DbCSGetMasterEnvXML(StringBuilder xml, ref int length)
        {
            int size = length;
            int code = Run(false, doc => Give(Store.Part(doc, "ENVIRONMENTS").OuterXml, xml, ref size));
            length = size;
            return code;
        }

        public static int DbCSAddEnvironment(string env)
        {
            return Run(true, doc =>
            {
                XmlElement environments = Store.Part(doc, "ENVIRONMENTS");
                if (Store.Child(environments, env) != null)
                    return 20;
                XmlElement node = Store.Make(environments, env);
                if (node == null)
                    return 19;
                Store.Make(node, "DESCRIPTION");
                Store.Make(node, "APPLICATIONS");
                return 0;
            });
        }

        public static int DbCSDeleteEnvironment(string env)
        {
            return Run(true, doc =>
            {
                XmlElement node = Store.Child(Store.Part(doc, "ENVIRONMENTS"), env);
                if (node == null)
                    return 19;
                foreach (XmlElement holder in Store.All(Store.Part(doc, "ENVAPPS"), "ENVAPP"))
                    if (string.Equals(holder.GetAttribute("env"), node.Name, StringComparison.OrdinalIgnoreCase))
                        holder.ParentNode.RemoveChild(holder);
                node.ParentNode.RemoveChild(node);
                return 0;
            });
        }

        public static int DbCSGetEnvDescription(string env, StringBuilder description, ref int length)
        {
            int size = length;
            int code = Run(false, doc =>
            {
                XmlElement node = Store.Child(Store.Part(doc, "ENVIRONMENTS"), env);
                return node == null ? 19 : Give(Store.Text(node, "DESCRIPTION"), description, ref size);
            });
            length = size;
            return code;
        }

        public static int DbCSSetEnvDescription(string env, string description)
        {
            return Run(true, doc =>
            {
                XmlElement node = Store.Child(Store.Part(doc, "ENVIRONMENTS"), env);
                if (node == null)
                    return 19;
                Store.SetText(node, "DESCRIPTION", description);
                return 0;
            });
        }

        public static int DbCSGetAppNameListForEnv(string env, StringBuilder names, ref int length)
        {
            int size = length;
            int code = Run(false, doc =>
            {
                XmlElement node = Store.Child(Store.Part(doc, "ENVIRONMENTS"), env);
                return node == null ? 19 : GiveList(Store.Child(node, "APPLICATIONS"), names, ref size);
            });
            length = size;
            return code;
        }

        public static int DbCSAddApplicationToEnvironment(string env, string app)
        {
            return Run(true, doc =>
            {
                XmlElement node = Store.Child(Store.Part(doc, "ENVIRONMENTS"), env);
                if (node == null || Store.Make(Store.Make(node, "APPLICATIONS"), app) == null)
                    return 19;
                EnvApp(doc, env, app, true);
                return 0;
            });
        }

        public static int DbCSDeleteApplication(string env, string app)
        {
            return Run(true, doc =>
            {
                XmlElement apps = Store.Child(Store.Child(Store.Part(doc, "ENVIRONMENTS"), env), "APPLICATIONS");
                XmlElement node = Store.Child(apps, app);
                if (node == null)
                    return 19;
                XmlElement holder = EnvApp(doc, env, app, false);
                if (holder != null)
                    holder.ParentNode.RemoveChild(holder);
                apps.RemoveChild(node);
                return 0;
            });
        }

        public static int DbCSGetEnvAppXML(string env, string app, StringBuilder xml, ref int length)
        {
            int size = length;
            int code = Run(false, doc =>
            {
                XmlElement appXml = AppXml(doc, env, app, false);
                return appXml == null ? 19 : Give(appXml.OuterXml, xml, ref size);
            });
            length = size;
            return code;
        }

        public static int DbCSSetEnvAppXML(string env, string app, string xml)
        {
            return Run(true, doc =>
            {
                XmlElement holder = EnvApp(doc, env, app, true);
                XmlElement appXml = Store.Import(doc, xml);
                if (holder == null || appXml == null)
                    return 19;
                holder.RemoveAll();
                holder.SetAttribute("env", MasterEnv(doc, env));
                holder.SetAttribute("app", Store.Child(Store.Child(Store.Child(Store.Part(doc, "ENVIRONMENTS"), env), "APPLICATIONS"), app).Name);
                holder.AppendChild(appXml);
                return 0;
            });
        }

        /// <summary>Sets the text of the element at param (parts split by '\' or '/') in the application's settings.</summary>
        public static int DbCSSetAppParamStringValue(string env, string app, string param, string value)
        {
            return Run(true, doc =>
            {
                XmlElement node = AppXml(doc, env, app, true);
                foreach (string part in (param ?? "").Split(new char[] { '\\', '/' }, StringSplitOptions.RemoveEmptyEntries))
                    node = node == null ? null : Store.Make(node, part);
                if (node == null || node == AppXml(doc, env, app, false))
                    return 19;
                node.InnerText = value ?? "";
                return 0;
            });
        }

        /// <summary>The store numbers no settings nodes, so no node UID is known.</summary>
        public static int DbCSGetNodeParamValueAsString(uint node, StringBuilder value, ref int length)
        {
            return Run(false, doc => 19);
        }

        /// <summary>The SERVERS list of the application's settings in the environment; empty when it has none.</summary>
        public static string GetAppServerListXML(string env, string app)
        {
            string list = "";
            Run(false, doc =>
            {
                XmlElement appXml = AppXml(doc, env, app, false);
                XmlNode servers = appXml == null ? null : appXml.SelectSingleNode(".//SERVERS");
                list = servers == null ? "" : servers.OuterXml;
                return 0;
            });
            return list;
        }

        /// <summary>The NAME and PORT of the SERVER with that TAG in the application's settings; empty when none.</summary>
        public static string FindServer(string env, string app, string tag, ref int port)
        {
            string name = "";
            int found = port;
            Run(false, doc =>
            {
                XmlElement appXml = AppXml(doc, env, app, false);
                if (appXml != null)
                    foreach (XmlElement server in appXml.SelectNodes(".//SERVERS/SERVER"))
                        if (string.Equals(Store.Text(server, "TAG"), tag, StringComparison.OrdinalIgnoreCase)
                            && int.TryParse(Store.Text(server, "PORT"), out found))
                        {
                            name = Store.Text(server, "NAME");
                            return 0;
                        }
                return 19;
            });
            if (name != "")
                port = found;
            return name;
        }
        #endregion

        #region application schemas
        private static XmlElement Schema(XmlDocument doc, string app, string version)
        {
            foreach (XmlElement schema in Store.Part(doc, "SCHEMAS").SelectNodes("SCHEMA"))
                if (string.Equals(schema.GetAttribute("app"), app, StringComparison.OrdinalIgnoreCase) && schema.GetAttribute("version") == version)
                    return schema;
            return null;
        }

        /// <summary>Lines of "application.version".</summary>
        public static int DbCSGetSchemaList(StringBuilder names, ref int length)
        {
            int size = length;
            int code = Run(false, doc =>
            {
                StringBuilder list = new StringBuilder();
                foreach (XmlElement schema in Store.Part(doc, "SCHEMAS").SelectNodes("SCHEMA"))
                    list.Append(schema.GetAttribute("app")).Append('.').Append(schema.GetAttribute("version")).Append('\n');
                return Give(list.ToString(), names, ref size);
            });
            length = size;
            return code;
        }

        public static int ImportApplicationSchema(string app, string version, string schema)
        {
            return Run(true, doc =>
            {
                if (string.IsNullOrEmpty(app) || string.IsNullOrEmpty(version) || Store.Import(doc, schema) == null)
                    return 19;
                XmlElement node = Schema(doc, app, version) ?? (XmlElement)Store.Part(doc, "SCHEMAS").AppendChild(doc.CreateElement("SCHEMA"));
                node.SetAttribute("app", app);
                node.SetAttribute("version", version);
                node.InnerText = schema;
                return 0;
            });
        }

        /// <summary>Puts the application into the environment at that schema version (its SchemaVersion setting).</summary>
        public static int SetApplicationSchema(string env, string app, string version)
        {
            return Run(true, doc =>
            {
                XmlElement node = Store.Child(Store.Part(doc, "ENVIRONMENTS"), env);
                if (node == null || string.IsNullOrEmpty(version) || Store.Make(Store.Make(node, "APPLICATIONS"), app) == null)
                    return 19;
                XmlElement appXml = AppXml(doc, env, app, true);
                XmlElement schemaVersion = Store.Child(appXml, "SchemaVersion");
                if (schemaVersion == null)
                    schemaVersion = (XmlElement)appXml.PrependChild(doc.CreateElement("SchemaVersion"));
                schemaVersion.InnerText = version;
                return 0;
            });
        }

        public static int GetApplicationSchema(string app, string version, StringBuilder schema, ref int length)
        {
            int size = length;
            int code = Run(false, doc =>
            {
                XmlElement node = Schema(doc, app, version);
                return node == null ? 19 : Give(node.InnerText, schema, ref size);
            });
            length = size;
            return code;
        }
        #endregion

        #region groups and password rules
        public static string GetGroupsXML()
        {
            string xml = "";
            Run(false, doc => { xml = Store.Part(doc, "GROUPS").OuterXml; return 0; });
            return xml;
        }

        public static int SetGroupsXML(string xml)
        {
            return Run(true, doc =>
            {
                XmlElement groups = Store.Import(doc, xml);
                if (groups == null || groups.Name != "GROUPS")
                    return 19;
                doc.DocumentElement.ReplaceChild(groups, Store.Part(doc, "GROUPS"));
                return 0;
            });
        }

        public static int DbCSGetPWRules(StringBuilder rules, ref int length)
        {
            int size = length;
            int code = Run(false, doc => Give(Store.Text(Store.Part(doc, "SETTINGS"), "PWRULES"), rules, ref size));
            length = size;
            return code;
        }

        public static int DbCSSetPWRules(string rules)
        {
            return Run(true, doc =>
            {
                if (rules == null || !Regex.IsMatch(rules, @"^(a\d+)?(g\d+)?(m\d+)?(r\d+)?$"))
                    return 19;
                Store.SetText(Store.Part(doc, "SETTINGS"), "PWRULES", rules);
                return 0;
            });
        }

        private static int Rule(string rules, char letter)
        {
            int value = 0;
            Match match = Regex.Match(rules ?? "", letter + @"(\d+)");
            if (match.Success)
                int.TryParse(match.Groups[1].Value, out value);
            return value;
        }

        public static int GetPWAgingDays(string rules) { return Rule(rules, 'a'); }

        public static int GetPWMinLength(string rules) { return Rule(rules, 'm'); }

        public static int GetPWRememberCount(string rules) { return Rule(rules, 'r'); }

        public static int GetPWMinGroupTypes(string rules) { return Rule(rules, 'g'); }
        #endregion

        #region logged-on users and tokens
        /// <summary>The sessions as LUS{UID (hex), USERNAME, USERLEVEL, LASTUSED, GUEST, SLOTS/SLS, ...}, without their SIDs.</summary>
        public static string GetLUSXML()
        {
            string xml = "";
            Run(false, doc =>
            {
                XmlElement sessions = (XmlElement)Store.Part(doc, "SESSIONS").CloneNode(true);
                foreach (XmlElement sid in Store.All(sessions, "LUS/SID"))
                    sid.ParentNode.RemoveChild(sid);
                xml = sessions.OuterXml;
                return 0;
            });
            return xml;
        }

        /// <summary>Ends the sessions of a list of "UID : CID" lines (decimal); UID 0 stands for all but this program's own.</summary>
        public static int DbCSKickUsers(string list)
        {
            return Run(true, doc =>
            {
                foreach (string line in (list ?? "").Split(new char[] { '\n', '\r' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    string[] pair = line.Split(':');
                    uint uid, cid;
                    if (pair.Length != 2 || !uint.TryParse(pair[0].Trim(), out uid) || !uint.TryParse(pair[1].Trim(), out cid))
                        return 19;
                    foreach (XmlElement lus in Store.All(Store.Part(doc, "SESSIONS"), "LUS"))
                    {
                        uint each = uint.Parse(Store.Text(lus, "UID"), System.Globalization.NumberStyles.HexNumber);
                        string slot = Store.Text(Store.Child(lus, "SLOTS"), "SLS");
                        if ((uid == 0 ? each != sessionUid : each == uid) && (cid == 0 || (slot.Length > 1 && slot.Substring(1) == cid.ToString())))
                            lus.ParentNode.RemoveChild(lus);
                    }
                }
                return 0;
            });
        }

        /// <summary>Ends other sessions unused for longer than the age given as D(ays), H(ours) or M(inutes) and a number, e.g. "D1".</summary>
        public static int DbCSClearOldConnections(string age)
        {
            return Run(true, doc =>
            {
                Match match = Regex.Match(age ?? "", @"^([DHM])(\d+)$", RegexOptions.IgnoreCase);
                if (!match.Success)
                    return 19;
                int n = int.Parse(match.Groups[2].Value);
                char unit = char.ToUpper(match.Groups[1].Value[0]);
                DateTime limit = DateTime.Now - (unit == 'D' ? TimeSpan.FromDays(n) : unit == 'H' ? TimeSpan.FromHours(n) : TimeSpan.FromMinutes(n));
                foreach (XmlElement lus in Store.All(Store.Part(doc, "SESSIONS"), "LUS"))
                {
                    DateTime used;
                    if (Store.Text(lus, "UID") != sessionUid.ToString("X") && DateTime.TryParse(Store.Text(lus, "LASTUSED"), out used) && used < limit)
                        lus.ParentNode.RemoveChild(lus);
                }
                return 0;
            });
        }

        /// <summary>Ends the sessions of programs on this machine that no longer run, then hands out the named tokens again.</summary>
        public static int DbCSRebuildLUSTokens()
        {
            return Run(true, doc =>
            {
                XmlElement sessions = Store.Part(doc, "SESSIONS");
                foreach (XmlElement lus in Store.All(sessions, "LUS"))
                {
                    int pid;
                    if (Store.Text(lus, "HOST") == Environment.MachineName && int.TryParse(Store.Text(lus, "PID"), out pid) && !Running(pid))
                        sessions.RemoveChild(lus);
                }
                foreach (XmlElement lus in Store.All(sessions, "LUS"))
                    Store.Child(Store.Child(lus, "SLOTS"), "SLS").InnerText = "P" + Store.Text(Store.Child(lus, "SLOTS"), "SLS").Substring(1);
                foreach (XmlElement lus in Store.All(sessions, "LUS"))
                {
                    XmlElement account = Account(doc, Store.Text(lus, "USERNAME"));
                    XmlElement sls = Store.Child(Store.Child(lus, "SLOTS"), "SLS");
                    uint cid;
                    if (account != null && uint.TryParse(sls.InnerText.Substring(1), out cid))
                        sls.InnerText = Slot(doc, account, cid, uint.Parse(Store.Text(lus, "UID"), System.Globalization.NumberStyles.HexNumber));
                }
                return 0;
            });
        }

        private static bool Running(int pid)
        {
            try
            {
                return !Process.GetProcessById(pid).HasExited;
            }
            catch (ArgumentException)
            {
                return false;
            }
        }
        #endregion
    }
}
