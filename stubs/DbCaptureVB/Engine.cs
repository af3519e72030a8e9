// Stands in for the capture engine, the VB6 component DbCaptureVB.Engine that the capture server
// drives through RalneMex.EngineIf. A plain managed engine: it loads the .dbcp profiles from the
// profile folder and keeps the queue in the queue folder (both named by the server's settings
// HKLM\SOFTWARE\ElviRa\DbCapture Server\Default ProfileDir and QueueDir): one folder per document
// holding <docid>.id (the queue entry in the server's .id layout), <docid>.tag (name:value lines)
// and <docid>.lck (the user holding the lock), and the file queueid (the last id given out).
// It does the state changes the workflow asks for on that data. It recognises nothing: no OCR,
// template matching or extraction happens, so those calls leave the data as it is and say so.
// Its licence check always refuses.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using DbCapCommon;

namespace DbCaptureVB
{
    /// <summary>The creatable class of the engine (what CreateObject("DbCaptureVB.Engine") makes).</summary>
    [ComVisible(true), ProgId("DbCaptureVB.Engine")]
    public class EngineClass : Engine
    {
    }

    public partial class Engine
    {
        private const string REGSERVER = @"HKEY_LOCAL_MACHINE\SOFTWARE\ElviRa\DbCapture Server\Default";
        private const string NOTRECOGNISED = "The capture engine stand-in does no recognition.";
        private static readonly object s_queuelock = new object();

        private readonly List<Profile> m_profiles = new List<Profile>();
        private int m_profileidx = 0;
        private string m_user = "";
        private int m_perms = 0;
        private int m_clientversion = 0;
        private string m_loglevel = "";
        private string m_processname = "";
        private int m_opendocid = 0;
        private string[] m_entry = null;

        public Engine()
        {
            string dir = Setting("ProfileDir");
            if (Directory.Exists(dir))
            {
                foreach (string file in Directory.GetFiles(dir, "*.dbcp").OrderBy(f => f))
                {
                    Profile p = new Profile();
                    string err = "";
                    if (p.Read(file, ref err)) m_profiles.Add(p);
                }
            }
            for (int i = 1; i <= m_profiles.Count; i++) LoadProfile(i, m_profiles[i - 1]);
        }

        private static string Setting(string name)
        {
            object v = Microsoft.Win32.Registry.GetValue(REGSERVER, name, "");
            return v == null ? "" : v.ToString();
        }

        private static string QueueDir { get { return Setting("QueueDir"); } }
        private static string DocFolder(int docid) { return Path.Combine(QueueDir, docid.ToString()); }
        private static string DocFile(int docid, string ext) { return Path.Combine(DocFolder(docid), docid + ext); }

        #region session

        public int dbcsLogin(ref string user, ref string password, ref int perms, ref string strerrmsg)
        {
            strerrmsg = "File logon is not available, sign in through DbLogin.";
            return 0;
        }

        public void dbcsSetAccessLevel(ref string user, ref int perms) { m_user = user; m_perms = perms; }
        public void dbcsSetClientVersionNumber(int version) { m_clientversion = version; }
        public void dbcsSetLogLevel(string level) { m_loglevel = level; }
        public void dbcsSetServerProcessName(string name) { m_processname = name; }
        public bool dbcsUseDatabase() { return false; }
        public void dbcsCloseSession() { if (m_opendocid != 0) { string s = ""; dbcsCloseDocument(ref s); } }

        public string dbcsFileDependances()
        {
            return typeof(Engine).Assembly.GetName().Name + " " + typeof(Engine).Assembly.GetName().Version + "\r\n";
        }

        public int dbcsLicenseValidation(ref string licensenumber, ref string companyname, ref bool linelevel, ref string strerrmsg)
        {
            bool b = false;
            return dbcsLicenseValidation3(ref licensenumber, ref companyname, ref linelevel, ref b, ref b, ref strerrmsg);
        }

        public int dbcsLicenseValidation2(ref string licensenumber, ref string companyname, ref bool linelevel, ref bool pdfsupport, ref string strerrmsg)
        {
            bool b = false;
            return dbcsLicenseValidation3(ref licensenumber, ref companyname, ref linelevel, ref b, ref pdfsupport, ref strerrmsg);
        }

        /// <summary>There is no licence: the check always refuses.</summary>
        public int dbcsLicenseValidation3(ref string licensenumber, ref string companyname, ref bool linelevel, ref bool ocr, ref bool pdfsupport, ref string strerrmsg)
        {
            licensenumber = ""; companyname = ""; linelevel = false; ocr = false; pdfsupport = false;
            strerrmsg = "No valid DbCapture licence is installed.";
            return 0;
        }

        public bool dbcsPatternSpecificationValid(ref string pattern)
        {
            try { System.Text.RegularExpressions.Regex.Match("", pattern ?? ""); return true; }
            catch (ArgumentException) { return false; }
        }

        #endregion

        #region profiles

        private void LoadProfile(int p, Profile profile)
        {
            object[] root = { profile.Name, profile.DisplayName, profile.TemplateDir, profile.Version, profile.ValidateScript, profile.ExportScript,
                profile.TemplateConfig, profile.InternalValidateLevel, profile.FlattenDuplex, profile.OCRAllPages, profile.LineLevel,
                profile.DocEndMarkInclusive, profile.DocEndMarkSideMode, profile.ExpectedAttachments, profile.LineDataRowSpaceMax,
                profile.LineDataEntitySpaceMax, profile.DeleteScript, profile.RejectScript, profile.DeletePrompt, profile.OnEntryScript,
                profile.InvalidState, profile.OCREnabled, profile.LineLevelEnabled };
            for (int i = 0; i < root.Length; i++) S("Profile", root[i], p, i + 1);
            foreach (var pair in new[] { Tuple.Create("Field", profile.Fields), Tuple.Create("PseudoField", profile.PseudoFields) })
                foreach (Field f in pair.Item2)
                {
                    object[] d = { f.Name, f.DisplayName, f.DataType, f.DataLocation, f.Candidate, f.InternalValidateLevel, f.DefaultValue,
                        f.CaptionSearch, f.Catagory, f.Hidden, f.Pattern, f.Patternmode, f.PatternAllowOverride };
                    int n = New(pair.Item1, p);
                    for (int i = 0; i < d.Length; i++) S(pair.Item1, d[i], p, n, i + 1);
                }
            foreach (LineHeader h in profile.LineHeaders)
            {
                object[] d = { h.Name, h.DisplayName, h.DataType, h.Flags, h.InternalValidationLevel, h.Hidden, h.ReadOnlyData, h.Pattern, h.PatternMode, h.PatternAllowOverride };
                int n = New("LineHeader", p);
                for (int i = 0; i < d.Length; i++) S("LineHeader", d[i], p, n, i + 1);
            }
            foreach (string u in profile.UsersAllowed) S("User", u, p, New("User", p));
            foreach (dbcState st in profile.DbcStates)
            {
                int n = New("DbcState", p);
                S("DbcState", st.State, p, n, 1); S("DbcState", st.TbcDisplayMessage, p, n, 2); S("DbcState", st.OnHoldDisplayMessage, p, n, 3);
            }
            foreach (string r in profile.OnHoldReasons) S("OnHoldReason", r, p, New("OnHoldReason", p));
            foreach (string r in profile.DeleteReasons) S("DeleteReason", r, p, New("DeleteReason", p));
        }

        private int FindProfile(string name)
        {
            int idx = m_profiles.FindIndex(p => string.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase));
            return idx + 1;
        }

        /// <summary>1 when selected, -1 when there is no profile of that name.</summary>
        public int dbcsSetProfile(ref string name, ref string strerrmsg)
        {
            int idx = FindProfile(name);
            if (idx == 0) { strerrmsg = "Profile " + name + " does not exist"; return -1; }
            m_profileidx = idx;
            return 1;
        }

        public int dbcsSetFirstAvailableProfile(ref string name, ref string strerrmsg)
        {
            if (m_profiles.Count == 0) { strerrmsg = "No profiles are available"; return -2; }
            m_profileidx = 1;
            name = m_profiles[0].Name;
            return 1;
        }

        public bool dbcsSetProfileName(ref string name)
        {
            string err = "";
            return dbcsSetProfile(ref name, ref err) == 1;
        }

        public int ProfileIndex() { return m_profileidx; }

        public void dbcsGetProfilesDataArrayOut(ref Array profiles)
        {
            profiles = m_profiles.Select(p => p.Name + "\n" + p.DisplayName).ToArray();
        }

        #endregion
    }
}
