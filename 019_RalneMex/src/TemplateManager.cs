/*
 * Loads profile definitions from .dbcp files, then searches and deletes templates kept on disk
 * under a per-profile template directory, with one subfolder per template type named by the type
 * number in lowercase hex. Search turns parallel name/operation/value lists into a SearchDirective
 * and resolves the profile and its detection types from a config file. It then walks either a
 * TEMPLATEIDS.LST-driven layout (type "256") or a nested folder layout, attaches the secondaries
 * listed beside each primary, and can filter by user, user data, detection text and secondary
 * count. Results collect in the shared SearchResults list, which each Search clears first. Delete
 * runs under a lock, removes a secondary or a primary, and appends a CSV line to Templates.log.
 * BuildProfiles (or the Profiles setter) must fill the profile list before Search or Delete can
 * find a profile by name.
 */
using System;
using System.Collections.Generic;
using DbCapCommon;
using System.IO;
using System.Windows.Forms;
using QuaneRo;

namespace RalneMex
{
    public class TemplateManager
    {
        /// <summary>
        /// Filled by BuildProfiles and searched by name, ignoring case, in FindProfile; Search with
        /// "##ALL##" walks every entry in order.
        /// </summary>
        private List<Profile> m_profiles = new List<Profile>();
        /// <summary>
        /// Shared template root, used only when a profile has no TemplateDir of its own; see
        /// GetTemplateDir for how the profile name is appended.
        /// </summary>
        private string m_templatedir = "";
        /// <summary>
        /// Folder holding the .dbcp profile files and the template detection config file named by
        /// each profile (default template.ini).
        /// </summary>
        private string m_profiledir = "";
        /// <summary>
        /// Folder for Templates.log; LogMessage appends the file name directly, so a non-empty
        /// value is expected to end with a backslash.
        /// </summary>
        private string m_homedir = "";
        /// <summary>
        /// Output of Search, cleared at the start of every Search call and appended to by the three
        /// folder-walking helpers; DeleteSecondaries reads it straight after its own Search call.
        /// </summary>
        private List<TemplateRefs> m_searchresults = new List<TemplateRefs>();
        /// <summary>
        /// Serializes Delete calls on one manager instance so two deletions don't rewrite the same
        /// TEMPLATEIDS.LST at once.
        /// </summary>
        private object m_lock = new object();
        
        public TemplateManager()
        {
        }

        public String HomeDir
        {
            get { return m_homedir; }
            set { m_homedir = value; }
        }

        /// <summary>
        /// The setter replaces the list that FindProfile(name) and Search consult, so it can stand
        /// in for BuildProfiles.
        /// </summary>
        public List<Profile> Profiles
        {
            get { return m_profiles; }
            set { m_profiles = value; }
        }

        public String TemplateDir
        {
            get { return m_templatedir; }
            set { m_templatedir = value; }
        }

        public String ProfileDir
        {
            get { return m_profiledir; }
            set { m_profiledir = value; }
        }

        /// <summary>
        /// The getter hands out the live list itself, so a caller holding it sees it cleared and
        /// refilled by the next Search or Delete.
        /// </summary>
        public List<TemplateRefs> SearchResults
        {
            get { return m_searchresults; }
            set { m_searchresults = value; }
        }

        /// <summary>
        /// Rebuilds the profile list from every *.dbcp file directly inside ProfileDir; subfolders
        /// are not scanned because GetFiles is called without a search option. A profile whose Read
        /// fails is logged and still added, so the list can hold partly filled entries.
        /// </summary>
        public void BuildProfiles()
        {
            String strerrmsg = "";
            String strprofiledir = m_profiledir;
            m_profiles.Clear();
            // Adds the trailing backslash so the same folder string works whether ProfileDir was
            // configured with or without one.
            if (!strprofiledir.EndsWith("\\")) strprofiledir = strprofiledir + "\\";
            try
            {
                string[] filesnames = Directory.GetFiles(strprofiledir,"*.dbcp");
                foreach (String strfilename in filesnames)
                {
                    Profile objprofile = new Profile();
                    if (!objprofile.Read(strfilename, ref strerrmsg))
                    {
                        Globals.LogServerEvent("read error on " + strfilename + " " + strerrmsg, false, 1);
                    }
                    m_profiles.Add(objprofile);
                }
            }
            catch (Exception e)
            {
                strerrmsg = e.ToString();
                Globals.LogServerEvent("dbcp access error  " + strerrmsg, false, 1);
                // Clearing after an exception drops any profiles already added, so a listing
                // failure leaves an empty list rather than a partial one.
                m_profiles.Clear();
            }
        }

        /// <summary>
        /// Builds a directive from three parallel lists: item i of each list forms one triplet, and
        /// the name, compared ignoring case, picks the slot. Names outside the seven known ones are
        /// ignored, and a repeated name overwrites the earlier triplet, so the last one wins. The
        /// loop runs to names.Count, so ops and values need at least as many items. Example: names
        /// ["User","PrimaryIdentifier"], ops ["BEGINS","="], values ["jo","1234"] gives
        /// User=(User,BEGINS,jo) and PrimaryId=(PrimaryIdentifier,=,1234). Operations are stored as
        /// given and matched later as exact strings such as "=" or "BEGINS".
        /// </summary>
        private SearchDirective BuildSearch(List<String> names,List<String> ops, List<String> values)
        {
            if (names == null || ops == null || values == null) return null;
            SearchDirective objsearchdirective = new SearchDirective();
            for (int i = 0; i < names.Count; i++)
            {
                SearchTriplet objsearchtriplet = new SearchTriplet();
                objsearchtriplet.Name = names[i];
                objsearchtriplet.Operation = ops[i];
                objsearchtriplet.Value = values[i];
                if (names[i].ToUpper() == "PRIMARYIDENTIFIER")
                {
                    objsearchdirective.PrimaryId = objsearchtriplet;
                }
                else if (names[i].ToUpper() == "SECONDARYIDENTIFIER")
                {
                    objsearchdirective.SecondaryId = objsearchtriplet;
                }
                else if (names[i].ToUpper() == "USER")
                {
                    objsearchdirective.User = objsearchtriplet;
                }
                else if (names[i].ToUpper() == "USERDATA")
                {
                    objsearchdirective.UserData = objsearchtriplet;
                }
                else if (names[i].ToUpper() == "CREATIONDATE")
                {
                    objsearchdirective.CreationDate = objsearchtriplet;
                }
                else if (names[i].ToUpper() == "NUMBEROFSECONDARIES")
                {
                    objsearchdirective.NumberOfSecondaries = objsearchtriplet;
                }
                else if (names[i].ToUpper() == "DETECTIONTEXT")
                {
                    objsearchdirective.DetectionText = objsearchtriplet;
                }
            }
            return objsearchdirective;
        }

        /// <summary>
        /// Clears SearchResults and fills it for one profile or, when strprofile is "##ALL##" in
        /// any case, for every loaded profile. Within each profile, templatetype "##ALL##"
        /// (compared exactly) covers every detection type in that profile's config. Each
        /// profile/type pair goes to SearchUsingPrimaryId when the directive has PrimaryIdentifier
        /// with "=", and to SearchWildcard otherwise. It returns false at the first profile whose
        /// config can't load or lacks the named type; results gathered before that stay in
        /// SearchResults. Read errors inside the helpers are only logged, so an empty result still
        /// returns true.
        /// </summary>
        public bool Search(String strprofile, String templatetype, List<String> names, List<String> ops,List<String> values,bool balwaysretstruct,ref String strerrmsg)
        {
            SearchDirective objsearchdirective = BuildSearch(names, ops, values);
            m_searchresults.Clear();
            if (strprofile.ToUpper() == "##ALL##") 
            {
                for (int i = 0; i < m_profiles.Count; i++)
                {
                    // Reset for each profile so the message logged on a config failure is the one
                    // from this profile, not one left by an earlier helper call.
                    strerrmsg = "";
                    Profile objprofile = m_profiles[i];
                    TemplateDetectTypes objtpldetecttyps = GetTemplateDectionTypes(objprofile, ref strerrmsg);
                    if (objtpldetecttyps == null)
                    {
                        Globals.LogServerEvent(strerrmsg, false, 1);
                        Globals.LogServerEvent("Unable to load detection template types for profile " + objprofile.Name, true, 1);
                        return false;
                    }
                    if (templatetype == "##ALL##")
                    {
                        for (int j = 0; j < objtpldetecttyps.TemplateDetecTypes.Count; j++)
                        {
                            strerrmsg = "";
                            TemplateDetectType objtpldetecttype = objtpldetecttyps.TemplateDetecTypes[j];
                            // Only an exact "=" primary identifier uses the direct lookup;
                            // "BEGINS" and any other operation go through SearchWildcard, which
                            // applies BEGINS itself.
                            if (objsearchdirective.PrimaryId != null && objsearchdirective.PrimaryId.Operation == "=")
                                SearchUsingPrimaryId(objprofile, objtpldetecttype, objsearchdirective.PrimaryId.Value, objsearchdirective,balwaysretstruct,ref strerrmsg);
                            else
                                SearchWildcard(objprofile, objtpldetecttype, objsearchdirective, balwaysretstruct, ref strerrmsg);
                        }
                    }
                    else
                    {
                        TemplateDetectType objtpldetecttype = objtpldetecttyps.FindDetectType(templatetype);
                        if (objtpldetecttype == null)
                        {
                            strerrmsg = "Unable to find template detection type " + templatetype;
                            Globals.LogServerEvent(strerrmsg, true, 1);
                            return false;
                        }
                        if (objsearchdirective.PrimaryId != null && objsearchdirective.PrimaryId.Operation == "=")
                            SearchUsingPrimaryId(objprofile, objtpldetecttype, objsearchdirective.PrimaryId.Value, objsearchdirective, balwaysretstruct, ref strerrmsg);
                        else
                            SearchWildcard(objprofile, objtpldetecttype, objsearchdirective, balwaysretstruct, ref strerrmsg);
                    }
                }
            }
            else
            {
                // Single-profile branch: the same per-type dispatch as above, but a missing
                // profile is reported as an error instead of being skipped.
                Profile objprofile = FindProfile(strprofile, m_profiles);
                if (objprofile == null)
                {
                    strerrmsg = "Unable to find profile " + strprofile;
                    Globals.LogServerEvent(strerrmsg, true, 1);
                    return false;
                }
                TemplateDetectTypes objtpldetecttyps = GetTemplateDectionTypes(objprofile, ref strerrmsg);
                if (objtpldetecttyps == null)
                {
                    Globals.LogServerEvent(strerrmsg, false, 1);
                    Globals.LogServerEvent("Unable to load detection template types for profile " + strprofile, true, 1);
                    return false;
                }
                if (templatetype == "##ALL##")
                {
                    for (int j = 0; j < objtpldetecttyps.TemplateDetecTypes.Count; j++)
                    {
                        strerrmsg = "";
                        TemplateDetectType objtpldetecttype = objtpldetecttyps.TemplateDetecTypes[j];
                        if (objsearchdirective.PrimaryId != null && objsearchdirective.PrimaryId.Operation == "=")
                            SearchUsingPrimaryId(objprofile, objtpldetecttype, objsearchdirective.PrimaryId.Value, objsearchdirective, balwaysretstruct, ref strerrmsg);
                        else
                            SearchWildcard(objprofile, objtpldetecttype, objsearchdirective, balwaysretstruct, ref strerrmsg);
                    }
                }
                else
                {
                    TemplateDetectType objtpldetecttype = objtpldetecttyps.FindDetectType(templatetype);
                    if (objtpldetecttype == null)
                    {
                        strerrmsg = "Unable to find template detection type " + templatetype;
                        Globals.LogServerEvent(strerrmsg, true, 1);
                        return false;
                    }
                    if (objsearchdirective.PrimaryId != null && objsearchdirective.PrimaryId.Operation == "=")
                        SearchUsingPrimaryId(objprofile, objtpldetecttype, objsearchdirective.PrimaryId.Value, objsearchdirective, balwaysretstruct, ref strerrmsg);
                    else
                        SearchWildcard(objprofile, objtpldetecttype, objsearchdirective, balwaysretstruct, ref strerrmsg);
                }
            }
            // True means every profile and type could be resolved, not that anything was found.
            return true;
        }

        /// <summary>
        /// Resolves the type folder as template dir + hex of the numeric TemplateType + "\", so
        /// type "256" gives "100\" and type "20" gives "14\". It returns without adding results
        /// when the type isn't an integer (strerrmsg is set and logged) or the folder doesn't
        /// exist. Type "256" then searches the TEMPLATEIDS.LST at the template dir root, filtered
        /// to this primaryid; other types open the primary directly by its nested path.
        /// </summary>
        private void SearchUsingPrimaryId(Profile objprofile,TemplateDetectType objtemplatedetecttype, String primaryid, SearchDirective objsearchdirective, bool bcompletestruct, ref String strerrmsg)
        {
            String strtemplatedir = GetTemplateDir(objprofile);
            String profilename = objprofile.Name;
            String strfolder = "";
            Int32 ntemplatetype = 0;
            if (!Int32.TryParse(objtemplatedetecttype.TemplateType, out ntemplatetype))
            {
                strerrmsg = "Invalid template type:" + objtemplatedetecttype.TemplateType;
                Globals.LogServerEvent(strerrmsg, false, 1);
                return;
            }
            // Format "x" is lowercase hex with no padding, for example 256 becomes "100" and 26
            // becomes "1a".
            String strhextemplatetype = ntemplatetype.ToString("x");
            strfolder = strtemplatedir + strhextemplatetype + "\\";
            if (!Directory.Exists(strfolder))
                return;
            // Compares the original text, so only the exact string "256" selects the list-driven
            // layout.
            if (objtemplatedetecttype.TemplateType == "256")
                SearchFolderStructureFloat(profilename, objtemplatedetecttype, strtemplatedir, primaryid, objsearchdirective, bcompletestruct);
            else
                SearchUsingPrimaryIdOnVAT(profilename, strfolder, primaryid, objtemplatedetecttype, objsearchdirective, bcompletestruct);
         }

        /// <summary>
        /// A profile's own TemplateDir wins and is used as it stands, plus a trailing backslash.
        /// Otherwise the shared TemplateDir gets a subfolder named after the profile, except for a
        /// profile named DBCAPTURE in any case, which uses the shared root directly. Example:
        /// TemplateDir "D:\T" with profile "Sales" gives "D:\T\Sales\", while profile "DbCapture"
        /// gives "D:\T\".
        /// </summary>
        private String GetTemplateDir(Profile objprofile)
        {
            String strtemplatedir = m_templatedir;
            String profilename = objprofile.Name;
            if (!String.IsNullOrEmpty(objprofile.TemplateDir))
            {
                strtemplatedir = objprofile.TemplateDir;
                if (!strtemplatedir.EndsWith("\\")) strtemplatedir = strtemplatedir + "\\";
            }
            else
            {
                if (!strtemplatedir.EndsWith("\\")) strtemplatedir = strtemplatedir + "\\";
                if (profilename.ToUpper() != "DBCAPTURE")
                    strtemplatedir = strtemplatedir + profilename + "\\";
            }
            return strtemplatedir;
        }

        /// <summary>
        /// Returns a freshly read detection-type set, or null with strerrmsg set when the config
        /// file is missing or fails to read. Because a new object is built each time, every Search
        /// and Delete reads the config from disk again.
        /// </summary>
        public TemplateDetectTypes GetTemplateDectionTypes(Profile objprofile, ref String strerrmsg)
        {
            TemplateDetectTypes objtemplatedetecttype = new TemplateDetectTypes();
            String strfilename = GetTemplateDetectionFileName(objprofile);
            if (!File.Exists(strfilename))
            {
                strerrmsg = "Unable to find template detection configuration";
                return null;
            }
            if (!objtemplatedetecttype.Read(strfilename,ref strerrmsg))
                return null;
            return objtemplatedetecttype;
        }

        /// <summary>
        /// Uses the profile's TemplateConfig as a name relative to ProfileDir, falling back to
        /// "template.ini"; for example ProfileDir "C:\P" and no TemplateConfig gives
        /// "C:\P\template.ini".
        /// </summary>
        private String GetTemplateDetectionFileName(Profile objprofile)
        {
            String strprofiledir = m_profiledir;
            String strtpldetconfig = "";
            if (!strprofiledir.EndsWith("\\")) strprofiledir = strprofiledir + "\\";
            if (!String.IsNullOrEmpty(objprofile.TemplateConfig))
                strtpldetconfig = strprofiledir + objprofile.TemplateConfig;
            else
                strtpldetconfig = strprofiledir + "template.ini";
            return strtpldetconfig;
        }

        /// <summary>
        /// Uses the same type-folder resolution and early returns as SearchUsingPrimaryId. Type
        /// "256" reads the root TEMPLATEIDS.LST with an empty primaryid, so only the directive's
        /// own PrimaryId filter narrows it. Other types walk the nested folder tree in
        /// SearchFolderStructureVAT.
        /// </summary>
        private void SearchWildcard(Profile objprofile,TemplateDetectType objtemplatedetecttype, SearchDirective objsearchdirective,bool bcompletestruct,ref String strerrmsg)
        {
            String strfolder="";
            String profilename = objprofile.Name;
            String strtemplatedir = GetTemplateDir(objprofile);
            int ntemplatetype = 0;

            if (!Int32.TryParse(objtemplatedetecttype.TemplateType,out ntemplatetype))
            {
                strerrmsg = "Invalid template type:" + objtemplatedetecttype.TemplateType;
                Globals.LogServerEvent(strerrmsg, false,1);
                return;
            }
            String strhextemplatetype = ntemplatetype.ToString("x");
            strfolder = strtemplatedir + strhextemplatetype + "\\";
            if (!Directory.Exists(strfolder))
                return;
            if (objtemplatedetecttype.TemplateType == "256")
                SearchFolderStructureFloat(profilename, objtemplatedetecttype,strtemplatedir,"", objsearchdirective, bcompletestruct);
            else
                SearchFolderStructureVAT(profilename, objtemplatedetecttype, strfolder,objsearchdirective, bcompletestruct);
         }

        /// <summary>
        /// For each result, reads TEMPLATEIDS.LST in the primary's folder. Each reference is parsed
        /// as a decimal integer and loaded from Folder + hex + "\" + hex + ".000", so reference
        /// "26" opens "1a\1a.000". A secondary is added only when its DbCaptureProfile matches
        /// strprofile ignoring case, and then to three parallel lists (Secondaries, SecondaryFiles,
        /// Secondarytexts) in the same order; ApplySearchDirective relies on that index alignment.
        /// Missing lists, non-numeric references and missing files are skipped without logging.
        /// </summary>
        private void GetSecondariesForSearchResults(String strprofile, TemplateDetectType objtpldetecttype,SearchDirective objsearchdirective, List<TemplateRefs> searchresults)
        {
            String strerrmsg = "";
            Int32 ntplid = 0;

            for (int i = 0; i < searchresults.Count; i++)
            {
                String strsecondaryfile = searchresults[i].Folder + "TEMPLATEIDS.LST";
                if (!File.Exists(strsecondaryfile)) continue;
                TemplateIdentifiers objtplids = new TemplateIdentifiers();
                if (!objtplids.Read(strsecondaryfile, ref strerrmsg))
                {
                    Globals.LogServerEvent("read error on " + strsecondaryfile + " " + strerrmsg, false, 1);
                    continue;
                }
                for (int j = 0; j < objtplids.References.Count; j++)
                {
                    if (!Int32.TryParse(objtplids.References[j].Reference, out ntplid))
                        continue;
                    String strhextplid = ntplid.ToString("x");
                    String strtplfilename = searchresults[i].Folder + strhextplid + "\\" + strhextplid + ".000";
                    if (!File.Exists(strtplfilename)) continue;
                    Template objtpl = new Template();
                    if (!objtpl.Read(strtplfilename,ref strerrmsg))
                    {
                        Globals.LogServerEvent("read error on " + strsecondaryfile + " " + strerrmsg, false, 1);
                        continue;
                    }
                    if (strprofile.ToUpper() == objtpl.DbCaptureProfile.ToUpper())
                    {
                        searchresults[i].Secondaries.Add(objtpl);
                        searchresults[i].SecondaryFiles.Add(strtplfilename);
                        searchresults[i].Secondarytexts.Add(objtplids.References[j].DetectionString);
                    }
                    // Counts every readable secondary, including ones owned by another profile, so
                    // this total can exceed Secondaries.Count.
                    searchresults[i].TotalNumberOfSecondaries++;
                }
            }
        }

        /// <summary>
        /// The primary folder is the type folder + ConvertToFilePath(primaryid), and the file name
        /// uses primaryid as given plus ".000". A missing or unreadable file ends the call with
        /// nothing added. A primary owned by another profile leaves the list empty, so no
        /// secondaries are gathered for it either.
        /// </summary>
        private void SearchUsingPrimaryIdOnVAT(String strprofile, String strfolder, String primaryid,TemplateDetectType objtpldetecttype,SearchDirective objsearchdirective, bool bcompletestruct)
        {
            List<TemplateRefs> searchresults = new List<TemplateRefs>();
            String strerrmsg = "";
            String strcurfolder = strfolder + Common.ConvertToFilePath(primaryid) + "\\";
            String strprimaryfilename = strcurfolder + primaryid + ".000";
            String templatetype = objtpldetecttype.TemplateType;
            if (!File.Exists(strprimaryfilename)) return;
            Template objprimaryid = new Template();
            if (!objprimaryid.Read(strprimaryfilename,ref strerrmsg))
            {
                Globals.LogServerEvent("read error on " + strprimaryfilename + " " + strerrmsg, false, 1);
                return;
            }
            if (strprofile.ToUpper() == objprimaryid.DbCaptureProfile.ToUpper())
            {
                TemplateRefs objtplrefs = new TemplateRefs();
                objtplrefs.Primary = objprimaryid;
                objtplrefs.Folder = strcurfolder;
                objtplrefs.TplDetectType = objtpldetecttype;
                searchresults.Add(objtplrefs);
            }
            //Now get all secondaries
            GetSecondariesForSearchResults(strprofile,objtpldetecttype,objsearchdirective, searchresults);
            // With any non-identifier condition set, results are rebuilt through
            // ApplySearchDirective; otherwise they are appended exactly as found.
            if (ApplyConditionalFilter(objsearchdirective))
                ApplySearchDirective(objsearchdirective, searchresults,bcompletestruct);
            else
                m_searchresults.AddRange(searchresults);
        }

        /// <summary>
        /// Handles the type "256" layout. Here strfolder is the template dir root, not the type
        /// folder: its TEMPLATEIDS.LST lists primary references, and each primary lives at
        /// "100\&lt;ref&gt;\&lt;ref&gt;.000" with the reference text used unchanged. The
        /// directive's "=" keeps only an exact, case-sensitive match, and "BEGINS" keeps a
        /// case-insensitive prefix match; other PrimaryId operations don't filter. The primaryid
        /// argument then filters exactly again. Only this layout fills PrimaryText, taken from the
        /// list entry's detection string.
        /// </summary>
        private void SearchFolderStructureFloat(String strprofile,TemplateDetectType objtpldetecttype,String strfolder, String primaryid, SearchDirective objsearchdirective, bool bcompletestructure)
        {
            List<TemplateRefs> searchresults = new List<TemplateRefs>();
            String strerrmsg = "";
            String strvatfilename = strfolder + "TEMPLATEIDS.LST";
            if (!File.Exists(strvatfilename)) return;
            TemplateIdentifiers objvat = new TemplateIdentifiers();
            if (!objvat.Read(strvatfilename, ref strerrmsg))
            {
                Globals.LogServerEvent("read error on " + strvatfilename + " " + strerrmsg, false, 1);
                return;
            }
            for (int i = 0; i < objvat.References.Count; i++)
            {
                String strprimarypath = strfolder + "100\\" + objvat.References[i].Reference + "\\";
                String strprimaryfilename = strprimarypath + objvat.References[i].Reference + ".000";
                // Filtering on the reference text before File.Exists means rejected entries cost
                // no disk access.
                if (objsearchdirective.PrimaryId != null && objsearchdirective.PrimaryId.Operation == "=")
                {
                    if (objsearchdirective.PrimaryId.Value != objvat.References[i].Reference)
                        continue;
                }
                else if (objsearchdirective.PrimaryId != null && objsearchdirective.PrimaryId.Operation == "BEGINS")
                {
                    if (!BeginsVerified(objvat.References[i].Reference, objsearchdirective.PrimaryId.Value))
                        continue;
                }
                if (!File.Exists(strprimaryfilename)) continue;
                // When called from SearchUsingPrimaryId, this value equals the directive's "="
                // value, so both checks keep the same entry.
                if (!String.IsNullOrEmpty(primaryid))
                {
                    if (primaryid != objvat.References[i].Reference)
                        continue;
                }
                Template objtemplate = new Template();
                if (!objtemplate.Read(strprimaryfilename,ref strerrmsg))
                {
                    Globals.LogServerEvent("read error on " + strprimaryfilename + " " + strerrmsg, false, 1);
                    continue;
                }
                if (strprofile.ToUpper() == objtemplate.DbCaptureProfile.ToUpper())
                {

                    TemplateRefs objtplrefs = new TemplateRefs();
                    objtplrefs.Primary = objtemplate;
                    objtplrefs.Folder = strprimarypath;
                    objtplrefs.PrimaryText = objvat.References[i].DetectionString;
                    objtplrefs.TplDetectType = objtpldetecttype;
                    searchresults.Add(objtplrefs);
                }
            }
            //Now get all secondaries
            GetSecondariesForSearchResults(strprofile, objtpldetecttype,objsearchdirective,searchresults);
            if (ApplyConditionalFilter(objsearchdirective))
                ApplySearchDirective(objsearchdirective, searchresults, bcompletestructure);
            else
                m_searchresults.AddRange(searchresults);
        }

        /// <summary>
        /// Narrows a BEGINS search to one subtree. An odd-length prefix is split into an
        /// even-length head, which ConvertToFilePath turns into a folder, and a last character that
        /// must equal the first character of the path below that folder. Example: "12345" gives
        /// head "1234" and tail "5", and only .000 files whose remaining path starts with '5' are
        /// kept. An even-length prefix such as "1234" keeps every .000 file under its folder.
        /// Returns null when the folder can't be listed or, for an odd prefix, when nothing
        /// matches.
        /// </summary>
        private String[] GetFilesBegins(String strfolder,String strprimaryid)
        {
            List<String> templist = new List<string>();
            String[] strfiles = null;
            String[] strtempfiles = null;
            int nbegins = strprimaryid.Length;
            String strsearchnumber1 = "";
            String strsearchnumber2 = "";
            if (!strfolder.EndsWith("\\")) strfolder = strfolder + "\\";
            if (nbegins % 2 > 0)
            {
                strsearchnumber1 = strprimaryid.Substring(0, nbegins - 1);
                strsearchnumber2 = strprimaryid.Substring(nbegins - 1);
            }
            else
                strsearchnumber1 = strprimaryid;
            String strbasedirectory = Common.ConvertToFilePath(strsearchnumber1);
            try
            {
                strtempfiles = Directory.GetFiles(strfolder + strbasedirectory, "*.000", SearchOption.AllDirectories);
            }
            catch
            {
                return null;
            }
            if (strtempfiles == null)
                return null;
           
            if (!String.IsNullOrEmpty(strsearchnumber2))
            {
                foreach (String strf in strtempfiles)
                {
                    String strsubfolder = strfolder + strbasedirectory;
                    String strendfolder = strf.Substring(strsubfolder.Length);
                    // Drops a leading separator, since the base folder string may or may not end
                    // with one depending on ConvertToFilePath's output.
                    if (strendfolder[0] == '\\' || strendfolder[0] == '/') strendfolder = strendfolder.Substring(1);
                    // Only the first character is compared, and the comparison is case-sensitive.
                    if (strendfolder[0] == strsearchnumber2[0]) 
                        templist.Add(strf);
                }
                if (templist.Count > 0)
                {
                    strfiles = templist.ToArray();
                }
            }
            else
                strfiles = strtempfiles;
            return strfiles;
        }

        /// <summary>
        /// Gathers candidate .000 files under the type folder, recursively, or only in the prefix
        /// subtree for BEGINS. A file counts as a primary only when its folder path below the type
        /// folder, with separators removed, equals its file name without extension. For example, a
        /// file at "12\34\1234.000" gives "1234" == "1234", while "12\34\1a\1a.000" gives "12341a"
        /// against "1a" and is skipped. PrimaryId operations other than BEGINS don't restrict this
        /// walk.
        /// </summary>
        private void SearchFolderStructureVAT(String strprofile, TemplateDetectType objtpldetecttype,String strfolder,SearchDirective objsearchdirective, bool bcompletestructure)
        {
            List<TemplateRefs> searchresults = new List<TemplateRefs>();
            String strerrmsg = "";
            String filename = "";
            String filenamenoext = "";
            int nlenfilenameext = 0;
            String strdir = "";
            String subdirectpath = "";
            Template objtemplate=null;
            TemplateRefs objtemplaterefs=null;
            String templatetype = objtpldetecttype.TemplateType;
            string[] strtempfiles = null;
            if (objsearchdirective.PrimaryId != null && objsearchdirective.PrimaryId.Operation == "BEGINS")
            {
                strtempfiles = GetFilesBegins(strfolder, objsearchdirective.PrimaryId.Value);
                if (strtempfiles == null) return;
            }
            else
            {
                strtempfiles = null;
                try
                {
                    strtempfiles = Directory.GetFiles(strfolder, "*.000", SearchOption.AllDirectories);
                }
                catch
                {
                    return;
                }
            }
            foreach (String strf in strtempfiles)
            {
                filename = Path.GetFileName(strf);
                filenamenoext = Path.GetFileNameWithoutExtension(strf);
                nlenfilenameext = filenamenoext.Length;
                subdirectpath = Path.GetDirectoryName(strf) + "\\";
                // GetFiles returns paths that start with the folder string passed in, so cutting
                // its length leaves only the relative directory part.
                strdir = subdirectpath.Substring(strfolder.Length);
                strdir = strdir.Replace("\\", "").Replace("/", "");
                if (strdir == filenamenoext)
                {
                    if (strdir.Length < nlenfilenameext) continue;
                    objtemplate = new Template();
                    // A file that fails to read is logged and skipped; the walk carries on with
                    // the next file.
                    if (!objtemplate.Read(strf,ref strerrmsg))
                        Globals.LogServerEvent("read error on " + strf + " " + strerrmsg, false, 1);
                    else
                    {

                        if (strprofile.ToUpper() == objtemplate.DbCaptureProfile.ToUpper())
                        {
                            objtemplaterefs = new TemplateRefs();
                            objtemplaterefs.Folder = subdirectpath;
                            objtemplaterefs.Primary = objtemplate;
                            objtemplaterefs.TplDetectType = objtpldetecttype;
                            searchresults.Add(objtemplaterefs);
                        }
                    }
                }
            }
            // Now get all secondaries
            GetSecondariesForSearchResults(strprofile, objtpldetecttype, objsearchdirective,searchresults);
            if (ApplyConditionalFilter(objsearchdirective))
                ApplySearchDirective(objsearchdirective, searchresults, bcompletestructure);
            else
                m_searchresults.AddRange(searchresults);
        }

        /// <summary>
        /// True when any condition other than the two identifiers is set, which decides whether
        /// results are rebuilt through ApplySearchDirective.
        /// </summary>
        private bool ApplyConditionalFilter(SearchDirective objsearchdirective)
        {
            bool bret = false;
            bret = (objsearchdirective.User != null ||
                    objsearchdirective.UserData != null ||
                    objsearchdirective.CreationDate != null ||
                    objsearchdirective.NumberOfSecondaries != null ||
                    objsearchdirective.DetectionText!= null);
            return bret;
        }

        /// <summary>
        /// Compares Secondaries.Count, which holds only this profile's secondaries rather than
        /// TotalNumberOfSecondaries, with an integer using one of six operations. An unset
        /// condition or a non-integer value passes; an unknown operation fails. Example: "&gt;="
        /// with "2" and three secondaries passes, while "&lt;" with "2" fails.
        /// </summary>
        private bool NumberOfSecondariesConditionVerified(SearchDirective objsearchdirective,TemplateRefs objtplrefs)
        {
            bool bret = true;
            int valnumber = 0;
            if (objsearchdirective.NumberOfSecondaries != null)
            {
                if (!Int32.TryParse(objsearchdirective.NumberOfSecondaries.Value, out valnumber))
                    return true;
                bret = false;
                if (objsearchdirective.NumberOfSecondaries.Operation == "=")
                {
                    if (objtplrefs.Secondaries.Count == valnumber)
                        bret = true;
                }
                else if (objsearchdirective.NumberOfSecondaries.Operation == "<>")
                {
                    if (objtplrefs.Secondaries.Count != valnumber)
                        bret = true;
                }
                else if (objsearchdirective.NumberOfSecondaries.Operation == ">")
                {
                    if (objtplrefs.Secondaries.Count > valnumber)
                        bret = true;
                }
                else if (objsearchdirective.NumberOfSecondaries.Operation == "<")
                {
                    if (objtplrefs.Secondaries.Count < valnumber)
                        bret = true;
                }
                else if (objsearchdirective.NumberOfSecondaries.Operation == ">=")
                {
                    if (objtplrefs.Secondaries.Count >= valnumber)
                        bret = true;
                }
                else if (objsearchdirective.NumberOfSecondaries.Operation == "<=")
                {
                    if (objtplrefs.Secondaries.Count <= valnumber)
                        bret = true;
                }
            }
            return bret;
        }

        /// <summary>
        /// Results that fail the secondary-count test are dropped. For the rest a copy is built:
        /// the primary matches when the user data, user and detection text conditions all hold
        /// (unset ones hold), and each secondary is tested the same way against its own user data,
        /// user and text. The copy is kept if the primary or at least one secondary matches.
        /// Example: the primary fails USER="bob", and the secondaries belong to bob and ann.
        /// Without the complete structure, the copy has DiscardPrimary true and only bob's
        /// secondary; with it, both secondaries and DiscardPrimary false.
        /// </summary>
        private void ApplySearchDirective(SearchDirective objsearchdirective, List<TemplateRefs> searchresults,bool bcompletestructure)
        {
            bool ba1 = false;
            bool ba2 = false;
            bool ba3 = false;
            bool ba4 = false;
            bool bnumsec = false;
            bool bmatch = false;
            bool bprim = false;
            bool basec = false;
            bool bat2least1 = false;

            for (int i = 0; i < searchresults.Count; i++)
            {
                bmatch = false;
                bat2least1 = false;
                TemplateRefs objtplrefs = searchresults[i];
                TemplateRefs objtplrefssearch = new TemplateRefs();
                ba1 = StringCondiditionVerfied(objsearchdirective, "USERDATA", objtplrefs.Primary.UserData);
                ba2 = StringCondiditionVerfied(objsearchdirective, "USER", objtplrefs.Primary.UserName);
                ba4 = StringCondiditionVerfied(objsearchdirective, "DETECTIONTEXT", objtplrefs.PrimaryText);
                bnumsec = NumberOfSecondariesConditionVerified(objsearchdirective, objtplrefs);

                if (!bnumsec)
                    continue;
                objtplrefssearch.TplDetectType = objtplrefs.TplDetectType;
                objtplrefssearch.Primary = objtplrefs.Primary;
                objtplrefssearch.PrimaryText = objtplrefs.PrimaryText;
                objtplrefssearch.Folder = objtplrefs.Folder;
                // Copied unchanged, so it still counts every readable secondary even when some are
                // filtered out of the copy.
                objtplrefssearch.TotalNumberOfSecondaries = objtplrefs.TotalNumberOfSecondaries;

                // Equivalent to ba1 && ba2 && ba4.
                bprim = ba1 && ba2 != false && ba4;
                if (bcompletestructure)
                    objtplrefssearch.DiscardPrimary = false;
                else
                    objtplrefssearch.DiscardPrimary =  !bprim;

                List<Template> tpltemplate=new List<Template>();
                List<String> tplfiles=new List<String>();
                List<String> templatereferctionnumbers=new List<String>();
                List<bool> satisfycontraint = new List<bool>();

                for (int j = 0; j < objtplrefs.Secondaries.Count; j++)
                {
                    ba1 = StringCondiditionVerfied(objsearchdirective, "USERDATA", objtplrefs.Secondaries[j].UserData);
                    ba2 = StringCondiditionVerfied(objsearchdirective, "USER", objtplrefs.Secondaries[j].UserName);
                    ba4 = StringCondiditionVerfied(objsearchdirective, "DETECTIONTEXT", objtplrefs.Secondarytexts[j]);
                    bool bsat = ba1 && ba2 != false && ba4;
                    // Latches: once one secondary satisfies the conditions, the flag stays true
                    // for this result.
                    if (!bat2least1)
                        bat2least1 = bsat;
                    tpltemplate.Add(objtplrefs.Secondaries[j]);
                    tplfiles.Add(objtplrefs.SecondaryFiles[j]);
                    templatereferctionnumbers.Add(objtplrefs.Secondarytexts[j]);
                    satisfycontraint.Add(bsat);
                }
                for(int j=0;j<tpltemplate.Count;j++)
                {
                    // The complete-structure flag keeps every secondary regardless of its own
                    // match, so callers get the full set for any hit.
                    if (satisfycontraint[j] || bcompletestructure)
                    {
                        objtplrefssearch.Secondaries.Add(tpltemplate[j]);
                        objtplrefssearch.SecondaryFiles.Add(tplfiles[j]);
                        objtplrefssearch.Secondarytexts.Add(templatereferctionnumbers[j]);
                    }
                }
                if (bprim || bat2least1)
                    m_searchresults.Add(objtplrefssearch);
            }
        }

        /// <summary>
        /// Prefix test ignoring case; false when the search text is longer than the value. Example:
        /// "AB12" begins with "ab" gives true.
        /// </summary>
        private bool BeginsVerified(String strvalue,String strsearch)
        {
            bool bret = false;
            int nlength = strsearch.Length;
            if (nlength > strvalue.Length) return false;
            bret = strvalue.ToUpper().Substring(0, nlength) == strsearch.ToUpper();
            return bret;
        }

        /// <summary>
        /// For the named condition, returns true when that condition isn't set. Otherwise "=" and
        /// "&lt;&gt;" compare ignoring case, "BEGINS" uses BeginsVerified, and any other operation
        /// fails. A condition name other than the three handled ones always passes.
        /// </summary>
        private bool StringCondiditionVerfied(SearchDirective objsearchdirective, String conditionname, String value)
        {
            bool bret = true;
            if (conditionname.ToUpper() == "USERDATA")
            {
                if (objsearchdirective.UserData != null)
                {
                    bret = false;
                    if (objsearchdirective.UserData.Operation == "=")
                    {
                        if (objsearchdirective.UserData.Value.ToUpper() == value.ToUpper())
                            bret = true;
                    }
                    else if (objsearchdirective.UserData.Operation == "BEGINS")
                    {
                        if (BeginsVerified(value, objsearchdirective.UserData.Value))
                            return true;
                    }
                    else if (objsearchdirective.UserData.Operation == "<>")
                    {
                        if (objsearchdirective.UserData.Value.ToUpper() != value.ToUpper())
                            bret = true;
                    }
                }
            }
            else if (conditionname.ToUpper() == "USER")
            {
                if (objsearchdirective.User != null)
                {
                    bret = false;
                    if (objsearchdirective.User.Operation == "=")
                    {
                        if (objsearchdirective.User.Value.ToUpper() == value.ToUpper())
                            bret = true;
                    }
                    else if (objsearchdirective.User.Operation == "BEGINS")
                    {
                        if (BeginsVerified(value, objsearchdirective.User.Value))
                            return true;
                    }
                    else if (objsearchdirective.User.Operation == "<>")
                    {
                        if (objsearchdirective.User.Value.ToUpper() != value.ToUpper())
                            bret = true;
                    }
                }
            }
            else if (conditionname.ToUpper() == "DETECTIONTEXT")
            {
                if (objsearchdirective.DetectionText != null)
                {
                    bret = false;
                    if (objsearchdirective.DetectionText.Operation == "=")
                    {
                        if (objsearchdirective.DetectionText.Value.ToUpper() == value.ToUpper())
                            bret = true;
                    }
                    else if (objsearchdirective.DetectionText.Operation == "BEGINS")
                    {
                        if (BeginsVerified(value, objsearchdirective.DetectionText.Value))
                            return true;
                    }
                    else if (objsearchdirective.DetectionText.Operation == "<>")
                    {
                        if (objsearchdirective.DetectionText.Value.ToUpper() != value.ToUpper())
                            bret = true;
                    }
                }
            }
            return bret;
        }

        public Profile FindProfile(String name)
        {
            return FindProfile(name, m_profiles);
        }

        /// <summary>
        /// Returns the first profile whose name matches ignoring case, or null; with duplicate
        /// names, later entries are never found.
        /// </summary>
        public Profile FindProfile(String name, List<Profile> profiles)
        {
            for (int i = 0; i < profiles.Count; i++)
            {
                if (name.ToUpper() == profiles[i].Name.ToUpper())
                    return profiles[i];
            }
            return null;
        }

        /// <summary>
        /// Under m_lock, checks that the profile exists and that its detection config lists the
        /// template type. A non-empty secondaryid removes only that secondary; otherwise the
        /// primary is removed, using the list-driven layout only for the exact string "256". Any
        /// failure returns false with strerrmsg set. Removing a primary may call Search internally,
        /// which replaces SearchResults.
        /// </summary>
        public bool Delete(String strusername,String strprofile, String strtemplatetype, String primaryid, String secondaryid, ref String strerrmsg)
        {
             lock (m_lock)
            {
                Profile objprofile = FindProfile(strprofile, m_profiles);
                if (objprofile == null)
                {
                    strerrmsg = "Unable to find profile " + strprofile;
                    return false;
                }
                TemplateDetectTypes objtplDectTyps = GetTemplateDectionTypes(objprofile, ref strerrmsg);
                if (objtplDectTyps == null)
                {
                    Globals.LogServerEvent(strerrmsg, false, 1);
                    return false;
                }
                TemplateDetectType objtpldectype = objtplDectTyps.FindDetectType(strtemplatetype);
                if (objtpldectype == null)
                {
                    strerrmsg = "Unable to find template detection type " + strtemplatetype;
                    Globals.LogServerEvent(strerrmsg, false, 1);
                    return false;
                }
                if (!String.IsNullOrEmpty(secondaryid))
                {
                    if (!DeleteSecondary(strusername,strtemplatetype, primaryid, secondaryid, objprofile, ref strerrmsg))
                        return false;

                }
                else
                {
                    if (strtemplatetype == "256")
                    {
                        if (!DeletePrimaryFloat(strusername, primaryid, objprofile, ref strerrmsg))
                            return false;
                    }
                    else
                    {
                        if (!DeletePrimaryVAT(strusername, primaryid, objprofile, objtpldectype, ref strerrmsg))
                            return false;
                    }

                }
            }
            return true;
        }

        /// <summary>
        /// Appends one CSV line to Templates.log under HomeDir, or under ApplicationData\DbCapture\
        /// when HomeDir is empty, unless the TplMgrLog registry value reads "0". If the folder
        /// can't be created, the entry is silently dropped. Columns are user, time,
        /// Primary/Secondary, profile, primary id, primary text, secondary id, secondary text, type
        /// and action, each wrapped in double quotes.
        /// </summary>
        private void LogMessage(String strusername,String strprofile,String templatetype,String strprimaryid,String strprimarytext,String strsecondaryid,String strsecondarytext,String straction)
        {
            String strhomedir = m_homedir;
            if (String.IsNullOrEmpty(strhomedir))
                strhomedir = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\\DbCapture\\";

            String strdata = "";
            String strlogfile = "";
            String dolog = QuaneRo.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture Server\\Default", "TplMgrLog", "1");
            if (dolog == "0")
                return;
            
            if (!Directory.Exists(strhomedir))
            {
                try
                {
                    Directory.CreateDirectory(strhomedir);
                }
                catch (Exception)
                {
                    return;
                }
            }
            strlogfile = strhomedir + "Templates.log";
            DateTime dtnow = DateTime.Now;
            System.Globalization.CultureInfo enCulture = null;
            try
            {
                // en-GB fixes the culture used for the date text; if that culture can't be
                // created, the fallback culture is used instead.
                enCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-GB");
            }
            catch
            {
                enCulture = System.Globalization.CultureInfo.CreateSpecificCulture("");
            }
            // "hh" is the 12-hour clock and the pattern has no AM/PM marker, so 14:05 and 02:05
            // both print as "02:05".
            String dt = dtnow.ToString("dd/MM/yyyy hh:mm:ss", enCulture);
            String strprims = "";
            // An empty secondary id marks the entry as a primary deletion.
            if (String.IsNullOrEmpty(strsecondaryid))
                strprims = "Primary";
            else
                strprims = "Secondary";
            strdata = "\"" + strusername + "\",\"" + dt + "\",\"" + strprims + "\",\"" + strprofile + "\",\"" + strprimaryid + "\",\"" + strprimarytext + "\",\"" + strsecondaryid + "\",\"" + strsecondarytext + "\",\"" + templatetype + "\",\"" + straction + "\"";
            Globals.LogMessageToFile(strlogfile, strdata);
        }

        /// <summary>
        /// Finds the primary's secondaries by running Search with PrimaryIdentifier "=" and the
        /// complete-structure flag. That search has no filter conditions, so results come back
        /// exactly as found. It then deletes each secondary by TemplateDisambiguatedID, skipping
        /// empty or "0" IDs, and stops at the first failure. The loop reads m_searchresults filled
        /// by that call; DeleteSecondary doesn't search, so the list isn't changed while it is
        /// being iterated. Only secondaries matching the profile are found, per
        /// GetSecondariesForSearchResults.
        /// </summary>
        private bool DeleteSecondaries(String strusername,Profile objprofile,String templatetype,String primaryid, ref String strerrmsg)
        {
            List<TemplateRefs> searchresults=new List<TemplateRefs>();
            List<String> names =new List<string>();
            List<String> ops=new List<string>();
            List<String> values=new List<string>();
            String strprofile = objprofile.Name;

            names.Add("PRIMARYIDENTIFIER");
            ops.Add("=");
            values.Add(primaryid);
            bool bsearch=false;
            bsearch = Search(strprofile, templatetype, names, ops,values,true,ref strerrmsg);
            if (!bsearch)
            {
                strerrmsg = "Failed to access secondary template data";
                Globals.LogServerEvent(strerrmsg, false, 1);
                return false;
            }
            foreach (TemplateRefs objtplrefs in m_searchresults)
            {
                foreach (Template objtpl in objtplrefs.Secondaries)
                {
                    if (!String.IsNullOrEmpty(objtpl.TemplateDisambiguatedID) && objtpl.TemplateDisambiguatedID != "0")
                    {
                        if (!DeleteSecondary(strusername,templatetype, primaryid, objtpl.TemplateDisambiguatedID, objprofile, ref strerrmsg))
                        {
                            strerrmsg = "Failed to delete secondary template " + primaryid + ":" + objtpl.TemplateIdentifier;
                            return false;
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Normalizes both paths to full paths with backslashes and a trailing separator, then
        /// requires the path to lie strictly below the base, ignoring case. The same folder gives
        /// false because the lengths are equal. Example: base "D:\T\14\" with path "D:\T\14\..\15\"
        /// resolves to "D:\T\15\" and gives false, while "D:\T\14\12\" gives true. Any exception
        /// from path resolution gives false. This keeps the recursive deletes below from reaching
        /// outside the type folder.
        /// </summary>
        private static bool IsInsideFolder(String strbasedir, String strpath)
        {
            try
            {
                String strbase = Path.GetFullPath(strbasedir).Replace('/', '\\');
                if (!strbase.EndsWith("\\")) strbase = strbase + "\\";
                String strfull = Path.GetFullPath(strpath).Replace('/', '\\');
                if (!strfull.EndsWith("\\")) strfull = strfull + "\\";
                return strfull.Length > strbase.Length && strfull.StartsWith(strbase, StringComparison.OrdinalIgnoreCase);
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Secondaries are deleted one by one first, but only when TplMgrLog isn't "0". When it is
        /// "0", the recursive delete of the primary folder still removes them from disk, just
        /// without per-secondary log lines. Empty parent folders are then removed upward. The
        /// primary itself is logged once at the end.
        /// </summary>
        private bool DeletePrimaryVAT(String strusername, String primaryid, Profile objprofile, TemplateDetectType objtemplatedetecttype, ref String strerrmsg)
        {
            String strtemplatedir = GetTemplateDir(objprofile);
            String filedir = Common.ConvertToFilePath(primaryid);
            String dolog = QuaneRo.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture Server\\Default", "TplMgrLog", "1");
            if(dolog != "0")
            {
                if (!DeleteSecondaries(strusername,objprofile, objtemplatedetecttype.TemplateType, primaryid, ref strerrmsg))
                    return false;
            }
            Int32 ntemplatetype = 0;
            if (!Int32.TryParse(objtemplatedetecttype.TemplateType, out ntemplatetype))
            {
                strerrmsg = "Invalid template type:" + objtemplatedetecttype.TemplateType;
                return false;
            }
            String strhextemplatetype = ntemplatetype.ToString("x");
            String strfile = strtemplatedir + strhextemplatetype + "\\" + filedir + "\\";
            // Rejects identifiers whose derived path resolves outside the type folder before
            // anything recursive is deleted.
            if (!IsInsideFolder(strtemplatedir + strhextemplatetype + "\\", strfile))
            {
                strerrmsg = "Invalid primary identifier " + primaryid;
                return false;
            }
            try
            {
                Directory.Delete(strfile, true);
            }
            catch (Exception e)
            {
                strerrmsg = "Unable to delete template contents " + strfile;
                Globals.LogServerEvent(e.ToString(), false, 1);
                return false;
            }
            String strsubdir = filedir;
             // Walks upward from the primary's path, deleting each parent whose subtree holds no
             // files, and stops at the first one that has files, can't be listed or can't be
             // deleted. Example: filedir "12\34" first checks "...\14\12"; the next pass finds no
             // '\' left and stops.
             while (true)
            {
                Int32 ncntr = strsubdir.LastIndexOf('\\');
                if (ncntr <= 0)
                {
                    break;
                }
                strsubdir = strsubdir.Substring(0,ncntr);
                String strvathome = strtemplatedir + strhextemplatetype + "\\" + strsubdir;

                String [] strtempfiles=null;
                try
                {
                    strtempfiles= Directory.GetFiles(strvathome,"*.*",SearchOption.AllDirectories);
                }
                catch
                {
                }
                if (strtempfiles == null)
                {
                    break;
                }
                if (strtempfiles.Length > 0)
                    break;
                try
                {
                    Directory.Delete(strvathome, true);

                }
                catch (Exception)
                {
                    break;
                }
            }
            LogMessage(strusername, objprofile.Name, objtemplatedetecttype.TemplateType, primaryid, "", "", "", "DELETE");
            return true;
        }

        /// <summary>
        /// The primary lives at "100\&lt;id&gt;\&lt;id&gt;.000" with the id used unchanged. The
        /// path is checked first, then secondaries are removed when TplMgrLog isn't "0", then the
        /// entry is taken out of the root TEMPLATEIDS.LST. A missing list or entry returns false
        /// before any file is removed. Failures deleting the primary file or folder are only
        /// logged, and the method still returns true.
        /// </summary>
        private bool DeletePrimaryFloat(String strusername, String primaryid, Profile objprofile, ref String strerrmsg)
        {
            String strerrmes = "";
            String strtemplatedir = GetTemplateDir(objprofile);
            String filenoexs = strtemplatedir + "100\\" + primaryid + "\\";
            String filewithext = filenoexs + primaryid + ".000";
            if (!IsInsideFolder(strtemplatedir + "100\\", filenoexs))
            {
                strerrmsg = "Invalid primary identifier " + primaryid;
                return false;
            }
            String dolog = QuaneRo.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture Server\\Default", "TplMgrLog", "1");
            if (dolog != "0")
            {
                if (!DeleteSecondaries(strusername, objprofile, "256", primaryid, ref strerrmsg))
                    return false;
            }
            String strtemplatids = strtemplatedir + "TEMPLATEIDS.LST";
            if (!File.Exists(strtemplatids))
            {
                strerrmsg = "Unable to find template ids list " + strtemplatids;
                return false;
            }
            TemplateIdentifiers objtplids = new TemplateIdentifiers();
            if (!objtplids.Read(strtemplatids, ref strerrmes))
            {
                strerrmsg = "read error on " + strtemplatids;
                Globals.LogServerEvent(strerrmes, false, 1);
                return false;
            }
            TemplateIdentifier objtplidentifier = objtplids.FindByReference(primaryid);
            if(objtplidentifier==null)
            {
                strerrmsg = "Unable to find template identifier " + primaryid;
                return false;
            }
            objtplids.References.Remove(objtplidentifier);
            // Removing the last entry deletes the list file instead of writing an empty one; a
            // failure there is ignored.
            if (objtplids.References.Count == 0)
            {
                try
                {
                    File.Delete(strtemplatids);
                }
                catch
                {
                }
            }
            else
            {
                if (!objtplids.Write(strtemplatids, ref strerrmes))
                {
                    strerrmsg = "write error on " + strtemplatids;
                    Globals.LogServerEvent(strerrmes, false, 1);
                    return false;
                }
            }
            try
            {
                File.Delete(filewithext);
            }
            catch (Exception e)
            {
                Globals.LogServerEvent(e.ToString(), false, 1);
            }
            try
            {
                Directory.Delete(filenoexs, true);
            }
            catch (Exception e)
            {
                Globals.LogServerEvent(e.ToString(), false, 1);
            }
            // The log line carries the detection string of the removed list entry as the primary
            // text.
            LogMessage(strusername, objprofile.Name, "256", primaryid, objtplidentifier.DetectionString, "", "", "DELETE");
            return true;
        }

        /// <summary>
        /// The primary folder is the type folder + the id unchanged for "256", or
        /// ConvertToFilePath(id) for other types. The secondaryid is parsed as decimal and stored
        /// in hex, so "26" means "1a\1a.000". The reference is removed from that folder's
        /// TEMPLATEIDS.LST by its original decimal text, and the list file is deleted once it
        /// empties. The file and folder are then removed; failures there are only logged and the
        /// method still returns true.
        /// </summary>
        private bool DeleteSecondary(String strusername,String strtemplatetype,String primaryid,String secondaryid,Profile objprofile, ref String strerrmsg)
        {
            String strerrmes = "";
            Int32 nhextmplid = 0;
            String strtemplatedir = GetTemplateDir(objprofile);
            String strhextplid = "";
            if (!Int32.TryParse(strtemplatetype, out nhextmplid))
            {
                strerrmsg = "Invalid template type " + strtemplatetype;
                return false;
            }
            strhextplid = nhextmplid.ToString("x");
            String stryearfile = "";
            if(strtemplatetype=="256")
                stryearfile = primaryid;
            else
                stryearfile = Common.ConvertToFilePath(primaryid);
            String strfile = strtemplatedir + strhextplid + "\\" + stryearfile + "\\";
            if (!IsInsideFolder(strtemplatedir + strhextplid + "\\", strfile))
            {
                strerrmsg = "Invalid primary identifier " + primaryid;
                return false;
            }
            // nhextmplid is reused here; the type's hex string was already taken above, so
            // overwriting it doesn't affect the folder path.
            if (!Int32.TryParse(secondaryid, out nhextmplid))
            {
                strerrmsg = "Invalid secondary identifier " + secondaryid;
                return false;
            }
            String strhexsecid = nhextmplid.ToString("x");
            String strhexfilesec = strfile + strhexsecid + "\\";
            String strhexfilename = strhexfilesec+ strhexsecid + ".000";
            String strtemplateids = strfile + "TEMPLATEIDS.LST";
            if (!File.Exists(strtemplateids))
            {
                strerrmsg = "Unable to find template ids list " + strtemplateids;
                return false;
            }
            TemplateIdentifiers objtplids = new TemplateIdentifiers();
            if (!objtplids.Read(strtemplateids,ref strerrmes))
            {
                strerrmsg = "read error on " + strtemplateids;
                Globals.LogServerEvent(strerrmes, false, 1);
                return false;
            }
            TemplateIdentifier objtplidentifier = objtplids.FindByReference(secondaryid);
            if (objtplidentifier == null)
            {
                strerrmsg = "Unable to find template identifier " + secondaryid;
                return false;
            }
            objtplids.References.Remove(objtplidentifier);
            if (objtplids.References.Count == 0)
            {
                try
                {
                    File.Delete(strtemplateids);
                }
                catch (Exception e)
                {
                    Globals.LogServerEvent(e.ToString(), false, 1);
                }
            }
            else
            {
                if (!objtplids.Write(strtemplateids, ref strerrmes))
                {
                    strerrmsg = "write error on " + strtemplateids;
                    Globals.LogServerEvent(strerrmes, false, 1);
                    return false;
                }
            }
            try
            {
                File.Delete(strhexfilename);
            }
            catch (Exception e)
            {
                Globals.LogServerEvent(e.ToString(), false, 1);
            }
            try
            {
                // The non-recursive overload throws if anything else remains in the folder; that
                // failure is only logged and the folder stays.
                Directory.Delete(strhexfilesec);
            }
            catch (Exception e)
            {
                Globals.LogServerEvent(e.ToString(), false, 1);
            }
            LogMessage(strusername, objprofile.Name, strtemplatetype, primaryid, "", secondaryid, objtplidentifier.DetectionString, "DELETE");
            return true;
        }
    }
}
