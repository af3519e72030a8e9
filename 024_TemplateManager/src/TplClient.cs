using System.Collections.Generic;
using DbCapCommon;

namespace TemplateManager
{
    /// <summary>
    /// The dialog's calls to the capture server's template manager, over a ClientIf session.
    /// </summary>
    public static class TplClient
    {
        /// <summary>
        /// Each result row from the server is [0] primary id, [1] secondary id ("" for a primary),
        /// [2] user data, [4] user name, [6] detection text, [7] type code, [9] type format (shown
        /// as the category), [10] country, [11] number of secondaries.
        /// </summary>
        public static bool Search(object remoteclient, string profile, string templatetype, List<string> names, List<string> ops,
            List<string> values, bool alwaysretstruct, out List<TemplateKey> tplkeys, ref string strerrmsg)
        {
            tplkeys = new List<TemplateKey>();
            List<string[]> results = null;
            if (!ClientIf.TryTMSearch(remoteclient, profile, templatetype, names, ops, values, alwaysretstruct, ref results, ref strerrmsg))
                return false;
            foreach (string[] r in results)
            {
                TemplateKey key = new TemplateKey();
                key.PrimaryID = r[0];
                key.SecondaryID = r[1];
                key.UserData = r[2];
                key.UserName = r[4];
                key.DetectionText = r[6];
                key.TemplateType = r[7];
                key.TemplateCatagory = r[9];
                key.Country = r[10];
                int n;
                if (int.TryParse(r[11], out n)) key.NumSecondaries = n;
                tplkeys.Add(key);
            }
            return true;
        }

        /// <summary>1 deleted, 0 refused by the server (strerrmsg says why), -1 no connection.</summary>
        public static int DeleteTemplate(object remoteclient, string username, string profile, string templatetype,
            string primaryid, string secondaryid, ref string strerrmsg)
        {
            return ClientIf.TryTMDelete(remoteclient, username, profile, templatetype, primaryid, secondaryid, ref strerrmsg);
        }
    }
}
