using System;
using System.Collections.Generic;
using System.Data;
using System.ServiceModel;
using DbCapCommon;

namespace RalneMex
{
    /// <summary>
    /// The WCF session service (endpoint configuration "RalneMex.WCFClient"): one instance per
    /// client session, holding that client's ClientInteractive. Each operation is the matching
    /// ClientInteractive call, or the call on the session's open Document; arrays travel as typed
    /// arrays. The file operations come from WCFFileTransfer.
    /// </summary>
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.PerSession, ConcurrencyMode = ConcurrencyMode.Single)]
    public class WCFClient : WCFFileTransfer, IWCFClient
    {
        private ClientInteractive m_client = new ClientInteractive();

        private Document Doc { get { return (Document)m_client.GetDocument(); } }

        public void wcfCloseSession() { m_client.CloseSession(); }
        public void wcfDiagGetData(int numbytes, ref byte[] gotbytes) { m_client.DiagGetData(numbytes, ref gotbytes); }
        public byte[] wcfDiagGetData2(int numbytes) { return m_client.DiagGetData(numbytes); }
        public void wcfDiagPutData(int numbytes, byte[] putbytes) { m_client.DiagPutData(numbytes, putbytes); }
        public bool wcfAllocateQueueID(ref int docid, ref string strerrmsg) { return m_client.AllocateQueueID(ref docid, ref strerrmsg); }
        public bool wcfAddQueueEntry(int docid, string scannerprofile, string dbcprofile, int pagecount, string tags, ref string strerrmsg) { return m_client.AddQueueEntry(docid, scannerprofile, dbcprofile, pagecount, tags, ref strerrmsg); }
        public bool wcfAddQueueEntryEx(int docid, string scannerprofile, string dbcprofile, int pagecount, string tags, int priority, int dbtype, string password, ref string strerrmsg) { return m_client.AddQueueEntryEx(docid, scannerprofile, dbcprofile, pagecount, tags, priority, dbtype, password, ref strerrmsg); }
        public bool wcfExportDocumentPost(int docid, ref int dbcstate, ref int nstatus, ref string strstatus, ref string strerrmsg) { return m_client.ExportDocumentPost(docid, ref dbcstate, ref nstatus, ref strstatus, ref strerrmsg); }
        public bool wcfExportDocumentPostEx(int docid, ref int dbcstate, ref int nstatus, ref string strstatus, ref string[] lockedoutdata_obj, ref string strerrmsg)
        {
            Array a_lockedoutdata_obj = lockedoutdata_obj;
            bool r = m_client.ExportDocumentPost(docid, ref dbcstate, ref nstatus, ref strstatus, ref a_lockedoutdata_obj, ref strerrmsg);
            lockedoutdata_obj = (string[])a_lockedoutdata_obj;
            return r;
        }
        public bool wcfDeleteDocument(int docid, string message, ref int nstatus, ref string strstatus, ref int dbcstate, ref string strerrmsg) { return m_client.DeleteDocument(docid, message, ref nstatus, ref strstatus, ref dbcstate, ref strerrmsg); }
        public bool wcfDeleteDocumentEx(int docid, string message, ref string[] lockedoutdata_obj, ref int nstatus, ref string strstatus, ref int dbcstate, ref string strerrmsg)
        {
            Array a_lockedoutdata_obj = lockedoutdata_obj;
            bool r = m_client.DeleteDocument(docid, message, ref a_lockedoutdata_obj, ref nstatus, ref strstatus, ref dbcstate, ref strerrmsg);
            lockedoutdata_obj = (string[])a_lockedoutdata_obj;
            return r;
        }
        public string wcfGetRemotePath() { return m_client.GetRemotePath(); }
        public bool wcfValidateDocument(int docid, int slot, ref string strerrmsg) { return m_client.ValidateDocument(docid, slot, ref strerrmsg); }
        public bool wcfValidateDocumentEx(int docid, int slot, ref string[] lockedoutdata_obj, ref string strerrmsg)
        {
            Array a_lockedoutdata_obj = lockedoutdata_obj;
            bool r = m_client.ValidateDocument(docid, slot, ref a_lockedoutdata_obj, ref strerrmsg);
            lockedoutdata_obj = (string[])a_lockedoutdata_obj;
            return r;
        }
        public bool wcfValidateDocuments(List<string[]> docids, ref string strerrmsg) { return m_client.ValidateDocuments(docids, ref strerrmsg); }
        public bool wcfClearLocks(List<string[]> docids, ref string strerrmsg) { return m_client.ClearLocks(docids, ref strerrmsg); }
        public bool wcfReprocessDocuments(List<string[]> docids, ref string strerrmsg) { return m_client.ReprocessDocuments(docids, ref strerrmsg); }
        public bool wcfAcceptDocument(int docid, int slot, ref string strerrmsg) { return m_client.AcceptDocument(docid, slot, ref strerrmsg); }
        public bool wcfAcceptDocumentEx(int docid, int slot, ref string[] lockedoutdata_obj, ref string strerrmsg)
        {
            Array a_lockedoutdata_obj = lockedoutdata_obj;
            bool r = m_client.AcceptDocument(docid, slot, ref a_lockedoutdata_obj, ref strerrmsg);
            lockedoutdata_obj = (string[])a_lockedoutdata_obj;
            return r;
        }
        public bool wcfAcceptDocuments(List<string[]> docids, ref string strerrmsg) { return m_client.AcceptDocuments(docids, ref strerrmsg); }
        public bool wcfReinstateDocument(int docid, int slot, string strmsg, ref string strerrmsg) { return m_client.ReinstateDocument(docid, slot, strmsg, ref strerrmsg); }
        public bool wcfReinstateDocumentEx(int docid, int slot, string strmsg, ref string[] lockedoutdata_obj, ref string strerrmsg)
        {
            Array a_lockedoutdata_obj = lockedoutdata_obj;
            bool r = m_client.ReinstateDocument(docid, slot, strmsg, ref a_lockedoutdata_obj, ref strerrmsg);
            lockedoutdata_obj = (string[])a_lockedoutdata_obj;
            return r;
        }
        public bool wcfReinstateDocuments(List<string[]> docids, ref string strerrmsg) { return m_client.ReinstateDocuments(docids, ref strerrmsg); }
        public bool wcfDeleteDocuments(List<string[]> docids, string strmsg, ref string strerrmsg) { return m_client.DeleteDocuments(docids, strmsg, ref strerrmsg); }
        public bool wcfOnHoldDocumentSet(int docid, int slot, string strmsg, ref string strerrmsg) { return m_client.OnHoldDocumentSet(docid, slot, strmsg, ref strerrmsg); }
        public bool wcfOnHoldDocumentSetEx(int docid, int slot, string strmsg, ref string[] lockedoutdata_obj, ref string strerrmsg)
        {
            Array a_lockedoutdata_obj = lockedoutdata_obj;
            bool r = m_client.OnHoldDocumentSet(docid, slot, strmsg, ref a_lockedoutdata_obj, ref strerrmsg);
            lockedoutdata_obj = (string[])a_lockedoutdata_obj;
            return r;
        }
        public bool wcfOnHoldDocumentsSet(List<string[]> docids, string strmsg, ref string strerrmsg) { return m_client.OnHoldDocumentsSet(docids, strmsg, ref strerrmsg); }
        public bool wcfChangeDocumentState(List<string[]> docids, int newstate, ref string strerrmsg) { return m_client.ChangeDocumentState(docids, newstate, ref strerrmsg); }
        public int wcfGetRejectMessage(int docid, ref string strmsg, ref string strerrmsg) { return m_client.GetRejectMessage(docid, ref strmsg, ref strerrmsg); }
        public bool wcfGetLockedQueueEntrySlots(ref List<string> slots, ref string strerrmsg) { return m_client.GetLockedQueueEntrySlots(ref slots, ref strerrmsg); }
        public int wcfSQLGetQueue2(ref int dbcstate, ref bool rejected, ref int[] docids_obj, ref int[] dbcstates_obj, ref bool[] onholds_obj, ref string[] onholdmsgs_obj, ref int[] pagecounts_obj, ref int[] datastates_obj, ref string[] datastatemsgs_obj, ref string[] datesscanned_obj, ref string[] primarytplids_obj, ref string[] primarytpltexts_obj, ref int[] secondarytplids_obj, ref string[] secondarytpltexts_obj, ref int[] templatetypes_obj, ref string[] templatetypedisplays_obj, ref string[] docs_obj, ref string strerrmsg)
        {
            Array a_docids_obj = docids_obj;
            Array a_dbcstates_obj = dbcstates_obj;
            Array a_onholds_obj = onholds_obj;
            Array a_onholdmsgs_obj = onholdmsgs_obj;
            Array a_pagecounts_obj = pagecounts_obj;
            Array a_datastates_obj = datastates_obj;
            Array a_datastatemsgs_obj = datastatemsgs_obj;
            Array a_datesscanned_obj = datesscanned_obj;
            Array a_primarytplids_obj = primarytplids_obj;
            Array a_primarytpltexts_obj = primarytpltexts_obj;
            Array a_secondarytplids_obj = secondarytplids_obj;
            Array a_secondarytpltexts_obj = secondarytpltexts_obj;
            Array a_templatetypes_obj = templatetypes_obj;
            Array a_templatetypedisplays_obj = templatetypedisplays_obj;
            Array a_docs_obj = docs_obj;
            int r = m_client.SQLGetQueue2(ref dbcstate, ref rejected, ref a_docids_obj, ref a_dbcstates_obj, ref a_onholds_obj, ref a_onholdmsgs_obj, ref a_pagecounts_obj, ref a_datastates_obj, ref a_datastatemsgs_obj, ref a_datesscanned_obj, ref a_primarytplids_obj, ref a_primarytpltexts_obj, ref a_secondarytplids_obj, ref a_secondarytpltexts_obj, ref a_templatetypes_obj, ref a_templatetypedisplays_obj, ref a_docs_obj, ref strerrmsg);
            docids_obj = (int[])a_docids_obj;
            dbcstates_obj = (int[])a_dbcstates_obj;
            onholds_obj = (bool[])a_onholds_obj;
            onholdmsgs_obj = (string[])a_onholdmsgs_obj;
            pagecounts_obj = (int[])a_pagecounts_obj;
            datastates_obj = (int[])a_datastates_obj;
            datastatemsgs_obj = (string[])a_datastatemsgs_obj;
            datesscanned_obj = (string[])a_datesscanned_obj;
            primarytplids_obj = (string[])a_primarytplids_obj;
            primarytpltexts_obj = (string[])a_primarytpltexts_obj;
            secondarytplids_obj = (int[])a_secondarytplids_obj;
            secondarytpltexts_obj = (string[])a_secondarytpltexts_obj;
            templatetypes_obj = (int[])a_templatetypes_obj;
            templatetypedisplays_obj = (string[])a_templatetypedisplays_obj;
            docs_obj = (string[])a_docs_obj;
            return r;
        }
        public int wcfSQLGetQueue(ref int dbcstate, ref bool rejected, ref int[] docids_obj, ref int[] dbcstates_obj, ref bool[] onholds_obj, ref string[] onholdmsgs_obj, ref int[] pagecounts_obj, ref int[] datastates_obj, ref string[] datastatemsgs_obj, ref string[] datesscanned_obj, ref string[] docs_obj, ref string strerrmsg)
        {
            Array a_docids_obj = docids_obj;
            Array a_dbcstates_obj = dbcstates_obj;
            Array a_onholds_obj = onholds_obj;
            Array a_onholdmsgs_obj = onholdmsgs_obj;
            Array a_pagecounts_obj = pagecounts_obj;
            Array a_datastates_obj = datastates_obj;
            Array a_datastatemsgs_obj = datastatemsgs_obj;
            Array a_datesscanned_obj = datesscanned_obj;
            Array a_docs_obj = docs_obj;
            int r = m_client.SQLGetQueue(ref dbcstate, ref rejected, ref a_docids_obj, ref a_dbcstates_obj, ref a_onholds_obj, ref a_onholdmsgs_obj, ref a_pagecounts_obj, ref a_datastates_obj, ref a_datastatemsgs_obj, ref a_datesscanned_obj, ref a_docs_obj, ref strerrmsg);
            docids_obj = (int[])a_docids_obj;
            dbcstates_obj = (int[])a_dbcstates_obj;
            onholds_obj = (bool[])a_onholds_obj;
            onholdmsgs_obj = (string[])a_onholdmsgs_obj;
            pagecounts_obj = (int[])a_pagecounts_obj;
            datastates_obj = (int[])a_datastates_obj;
            datastatemsgs_obj = (string[])a_datastatemsgs_obj;
            datesscanned_obj = (string[])a_datesscanned_obj;
            docs_obj = (string[])a_docs_obj;
            return r;
        }
        public bool wcfGetQueue(ref string[] queue_obj, ref string[] documents_obj, ref string[] profiles_obj, ref string strerrmsg)
        {
            Array a_queue_obj = queue_obj;
            Array a_documents_obj = documents_obj;
            Array a_profiles_obj = profiles_obj;
            bool r = m_client.GetQueue(ref a_queue_obj, ref a_documents_obj, ref a_profiles_obj, ref strerrmsg);
            queue_obj = (string[])a_queue_obj;
            documents_obj = (string[])a_documents_obj;
            profiles_obj = (string[])a_profiles_obj;
            return r;
        }
        public bool wcfDbLISetLogonToken(string strusername, string dbliservername, string dbliserverport, string sid, int version, int length, ref int perms, ref string strerrmsg) { return m_client.DbLISetLogonToken(strusername, dbliservername, dbliserverport, sid, version, length, ref perms, ref strerrmsg); }
        public bool wcfDbLISetLogonTokenSystemMaintenance(string strusername, string dbliservername, string dbliserverport, string sid, int version, int length, ref AccessLevel accesslevel, ref string strerrmsg) { return m_client.DbLISetLogonTokenSystemMaintenance(strusername, dbliservername, dbliserverport, sid, version, length, ref accesslevel, ref strerrmsg); }
        public bool wcfDbLISetLogonTokenEx(string strusername, string dbliservername, string dbliserverport, string sid, int version, int length, ref AccessLevel accesslevel, ref string strerrmsg) { return m_client.DbLISetLogonTokenEx(strusername, dbliservername, dbliserverport, sid, version, length, ref accesslevel, ref strerrmsg); }
        public int wcfFileLogon(string username, string password, ref int perms, ref string strerrmsg) { return m_client.fileLogon(username, password, ref perms, ref strerrmsg); }
        public bool wcfFileGetProfiles(ref List<string[]> profiles, ref string strerrmsg) { return m_client.fileGetProfiles(ref profiles, ref strerrmsg); }
        public bool wcfDbLIGetProfiles(ref List<string[]> profiles, ref string strerrmsg) { return m_client.DbLIGetProfiles(ref profiles, ref strerrmsg); }
        public bool wcfFileSelectProfile(ref string name, ref string strerrmsg) { return m_client.fileSelectProfile(ref name, ref strerrmsg); }
        public bool wcfFileSelectProfile(ref string name, ref string[] profiledata, ref string strerrmsg) { return m_client.fileSelectProfile(ref name, ref profiledata, ref strerrmsg); }
        public bool wcfDbLISelectProfile(ref string name, ref string strerrmsg) { return m_client.DbLISelectProfile(ref name, ref strerrmsg); }
        public bool wcfDbLISelectProfile(ref string name, ref string[] profiledata, ref string strerrmsg) { return m_client.DbLISelectProfile(ref name, ref profiledata, ref strerrmsg); }
        public int wcfFileSelectProfileByName(string name, ref string strerrmsg) { return m_client.fileSelectProfileByName(name, ref strerrmsg); }
        public int wcfFileSelectProfileByName(string name, ref string[] profiledata, ref string strerrmsg) { return m_client.fileSelectProfileByName(name, ref profiledata, ref strerrmsg); }
        public int wcfDbLISelectProfileByName(string name, ref string strerrmsg) { return m_client.DbLISelectProfileByName(name, ref strerrmsg); }
        public int wcfDbLISelectProfileByName(string name, ref string[] profiledata, ref string strerrmsg) { return m_client.DbLISelectProfileByName(name, ref profiledata, ref strerrmsg); }
        public int wcfLicenceValidation(ref string licensenumber, ref string companyname, ref bool linelevelenabled, ref string strerrmsg) { return m_client.LicenceValidation(ref licensenumber, ref companyname, ref linelevelenabled, ref strerrmsg); }
        public int wcfLicenceValidation2(ref string licensenumber, ref string companyname, ref bool linelevelenabled, ref bool pdfsupport, ref string strerrmsg) { return m_client.LicenceValidation2(ref licensenumber, ref companyname, ref linelevelenabled, ref pdfsupport, ref strerrmsg); }
        public int wcfLicenceValidation3(ref string licensenumber, ref string companyname, ref bool linelevelenabled, ref bool ocrenabled, ref bool pdfsupport, ref string strerrmsg) { return m_client.LicenceValidation3(ref licensenumber, ref companyname, ref linelevelenabled, ref ocrenabled, ref pdfsupport, ref strerrmsg); }
        public string wcfFileDependances(ref string strerrmsg) { return m_client.FileDependances(ref strerrmsg); }
        public int wcfGetVersion() { return m_client.GetVersion(); }
        public bool wcfEngineInitEx(string dblienvironment, int dbliversion, int cliversion, bool uselocalpath, string server, int port, ref bool usedbase, ref string strerrmsg) { return m_client.EngineInitEx(dblienvironment, dbliversion, cliversion, uselocalpath, server, port, ref usedbase, ref strerrmsg); }
        public bool wcfEngineInit2(string dblienvironment, int dbliversion, int cliversion, bool uselocalpath, string server, int port, ref string strerrmsg) { return m_client.EngineInit(dblienvironment, dbliversion, cliversion, uselocalpath, server, port, ref strerrmsg); }
        public bool wcfEngineInit(int cliversion, bool uselocalpath, string server, int port, ref string strerrmsg) { return m_client.EngineInit(cliversion, uselocalpath, server, port, ref strerrmsg); }
        public string[] wcfGetDateFormats() { return m_client.GetDateFormats(); }
        public string[] wcfGetNumericFormats() { return m_client.GetNumericFormats(); }
        public bool wcfCloseDocument(ref string strerrmsg) { return m_client.CloseDocument(ref strerrmsg); }
        public bool wcfOpenDocumentEx(int ndocid, ref string profilename, ref List<string[]> arrpages, ref string[] profile, string dbcstatesallowed, ref string[] lockedoutdata_obj, ref string strrejectmsg, ref string strerrmsg)
        {
            Array a_lockedoutdata_obj = lockedoutdata_obj;
            bool r = m_client.OpenDocumentEx(ndocid, ref profilename, ref arrpages, ref profile, dbcstatesallowed, ref a_lockedoutdata_obj, ref strrejectmsg, ref strerrmsg);
            lockedoutdata_obj = (string[])a_lockedoutdata_obj;
            return r;
        }
        public bool wcfOpenDocument(int ndocid, ref string profilename, ref List<string[]> arrpages, ref string[] profile, string dbcstatesallowed, ref string strrejectmsg, ref string strerrmsg) { return m_client.OpenDocument(ndocid, ref profilename, ref arrpages, ref profile, dbcstatesallowed, ref strrejectmsg, ref strerrmsg); }
        public int wcfOpenFirstAvailableDocument(ref int ndocid, ref List<string[]> arrpages, int nfilter, ref string[] profile, string dbcstatesallowed, ref string specifieddbcstate, bool bresetcache, ref string strrejectmsg, ref string strerrmsg) { return m_client.OpenFirstAvailableDocument(ref ndocid, ref arrpages, nfilter, ref profile, dbcstatesallowed, ref specifieddbcstate, bresetcache, ref strrejectmsg, ref strerrmsg); }
        public int wcfOpenFirstAvailableDocument(ref int ndocid, ref List<string[]> arrpages, ref string[] profile, string dbcstatesallowed, ref string specifieddbcstate, bool bresetcache, ref string strrejectmsg, ref string strerrmsg) { return m_client.OpenFirstAvailableDocument(ref ndocid, ref arrpages, ref profile, dbcstatesallowed, ref specifieddbcstate, bresetcache, ref strrejectmsg, ref strerrmsg); }
        public bool wcfResetQueueFailedEntries(ref string[] queue_obj, ref string[] documents_obj, ref string[] profiles_obj, ref string strerrmsg)
        {
            Array a_queue_obj = queue_obj;
            Array a_documents_obj = documents_obj;
            Array a_profiles_obj = profiles_obj;
            bool r = m_client.ResetQueueFailedEntries(ref a_queue_obj, ref a_documents_obj, ref a_profiles_obj, ref strerrmsg);
            queue_obj = (string[])a_queue_obj;
            documents_obj = (string[])a_documents_obj;
            profiles_obj = (string[])a_profiles_obj;
            return r;
        }
        public bool wcfSQLResetFailedEntries(ref string strerrmsg) { return m_client.SQLResetFailedEntries(ref strerrmsg); }
        public bool wcfResetQueueAllEntries(ref string[] queue_obj, ref string[] documents_obj, ref string[] profiles_obj, ref string strerrmsg)
        {
            Array a_queue_obj = queue_obj;
            Array a_documents_obj = documents_obj;
            Array a_profiles_obj = profiles_obj;
            bool r = m_client.ResetQueueAllEntries(ref a_queue_obj, ref a_documents_obj, ref a_profiles_obj, ref strerrmsg);
            queue_obj = (string[])a_queue_obj;
            documents_obj = (string[])a_documents_obj;
            profiles_obj = (string[])a_profiles_obj;
            return r;
        }
        public bool wcfPatternSpecificationValid(string pattern) { return m_client.PatternSpecificationValid(pattern); }
        public bool wcfTMDelete(string strusername, string strprofile, string strtemplatetype, string strprimaryid, string strsecondaryid, ref string strerrmsg) { return m_client.TMDelete(strusername, strprofile, strtemplatetype, strprimaryid, strsecondaryid, ref strerrmsg); }
        public bool wcfReidentifyAndExtractDocument(int docid, ref string[] locked_out, ref string strerrmsg)
        {
            Array a_locked_out = locked_out;
            bool r = m_client.ReidentifyAndExtractDocument(docid, ref a_locked_out, ref strerrmsg);
            locked_out = (string[])a_locked_out;
            return r;
        }
        public bool wcfGetTemplateDetectionTypes(string strprofile, ref List<string[]> results, ref string strerrmsg) { return m_client.GetTemplateDetectionTypes(strprofile, ref results, ref strerrmsg); }
        public bool wcfTMSearch(string strprofile, string strtemplatetype, List<string> names, List<string> ops, List<string> values, bool alwaysretstruct, ref List<string[]> results, ref string strerrmsg) { return m_client.TMSearch(strprofile, strtemplatetype, names, ops, values, alwaysretstruct, ref results, ref strerrmsg); }
        public bool wcfGetAccessLevels(out List<AccessLevel> accesslevels, ref string strerrmsg) { return m_client.GetAccessLevels(out accesslevels, ref strerrmsg); }
        public bool wcfSaveAccessLevels(List<AccessLevel> accesslevels, ref string strerrmsg) { return m_client.SaveAccessLevels(accesslevels, ref strerrmsg); }
        public int wcfUpdateProfile(Profile objprofile, ref string strerrmsg) { return m_client.UpdateProfile(objprofile, ref strerrmsg); }
        public int wcfUpdateDocumentAddTableTags(Profile objprofile, string strdocname, ref string strerrmsg) { return m_client.UpdateDocumentAddTableTags(objprofile, strdocname, ref strerrmsg); }
        public int wcfSQLExecuteQueryData(string sql, ref DataSet ds, ref string strerrmsg) { return m_client.SQLExecuteQueryData(sql, ref ds, ref strerrmsg); }
        public void wcfSetEnvironment(string username) { m_client.SetEnvironment(username); }
        public int wcfGetSupportDataForProfileMgr(out string profilesdir, out string queuedir, out string templatedir, out string dbformdir, out string dbformcmd, out string postcapturedir, out List<Profile> profiles, out List<TemplateDetectTypes> templatedetections, out Candidates candidaterefs, out List<string> dbformsriptnames, out bool usedbase, ref string strerrmsg) { return m_client.GetSupportDataForProfileMgr(out profilesdir, out queuedir, out templatedir, out dbformdir, out dbformcmd, out postcapturedir, out profiles, out templatedetections, out candidaterefs, out dbformsriptnames, out usedbase, ref strerrmsg); }
        public int wcfGetProfiles(out List<Profile> profiles, out List<TemplateDetectTypes> templatedetection, ref string strerrmsg) { return m_client.GetProfiles(out profiles, out templatedetection, ref strerrmsg); }
        public bool wcfSaveProfile(Profile profile, TemplateDetectTypes templatedection, ref string strerrmsg) { return m_client.SaveProfile(profile, templatedection, ref strerrmsg); }
        public bool wcfSaveProfile2(Profile profile, TemplateDetectTypes templatedection, bool bforcesavetplconfig, ref string strerrmsg) { return m_client.SaveProfile(profile, templatedection, bforcesavetplconfig, ref strerrmsg); }
        public bool wcfDeleteProfile(Profile profile, ref string strerrmsg) { return m_client.DeleteProfile(profile, ref strerrmsg); }
        public string[] wcfGetDocumentData() { return Doc.GetDataEx(); }
        public int wcfTagInMostError(bool bincludereadonly, out int state, out string name) { return Doc.TagInMostError(bincludereadonly, out state, out name); }
        public void wcfLineDataCellInMostError2(int rowidxin, int colidxin, out int state, out int rowidx, out int colidx, out string name) { Doc.LineDataCellInMostError(rowidxin, colidxin, out state, out rowidx, out colidx, out name); }
        public void wcfLineDataCellInMostError(out int state, out int rowidx, out int colidx, out string name) { Doc.LineDataCellInMostError(out state, out rowidx, out colidx, out name); }
        public void wcfGetLineData(ref List<string[]> rownames, ref List<string[]> rowvalues, ref List<int[]> rowcellstatus, ref List<int> rowstatus) { Doc.GetLineData(ref rownames, ref rowvalues, ref rowcellstatus, ref rowstatus); }
        public void wcfGetLineData2(ref List<string[]> rownames, ref List<string[]> rowvalues, ref List<int[]> rowcellstatus, ref List<string[]> rowcellstatusmessage, ref List<int[]> rowcelldataentrytype, ref List<int> rowstatus, ref List<string> rowstatusmessage, ref List<int> rowlocation, ref List<int> rowleft, ref List<int> rowtop, ref List<int> rowwidth, ref List<int> rowheight, ref List<int> rowindex, ref List<int[]> celloptionsfrom, ref List<int[]> celloptionsto, ref List<string> optionnames, ref List<string> optionvalues) { Doc.GetLineData(ref rownames, ref rowvalues, ref rowcellstatus, ref rowcellstatusmessage, ref rowcelldataentrytype, ref rowstatus, ref rowstatusmessage, ref rowlocation, ref rowleft, ref rowtop, ref rowwidth, ref rowheight, ref rowindex, ref celloptionsfrom, ref celloptionsto, ref optionnames, ref optionvalues); }
        public void wcfSetLineDataCOMSupport(List<string[]> rownames, List<string[]> rowvalues) { Doc.SetLineDataCOMSupport(rownames, rowvalues); }
        public void wcfSetLineDataCOMSupport3(bool bsyncdotnet, List<string[]> rownames, List<string[]> rowvalues, List<int[]> rowcellstatus, List<string[]> rowcellstatusmessage, List<int> rowstatus, List<string> rowstatusmessage, List<int> rowlocations, List<int> rowlefts, List<int> rowtops, List<int> rowwidths, List<int> rowheights) { Doc.SetLineDataCOMSupport(bsyncdotnet, rownames, rowvalues, rowcellstatus, rowcellstatusmessage, rowstatus, rowstatusmessage, rowlocations, rowlefts, rowtops, rowwidths, rowheights); }
        public bool wcfRefreshOCR(ref string strerrmsg) { return Doc.RefreshOCR(ref strerrmsg); }
        public bool wcfSetDisambiguateFlag(bool enabled, ref string strerrmsg) { return Doc.SetDisambiguateFlag(enabled, ref strerrmsg); }
        public bool wcfSetDotMatrix(bool value, ref string strerrmsg) { return Doc.SetDotMatrix(value, ref strerrmsg); }
        public int wcfAccept(ref string strrejectmsg, int nstate, ref string strerrmsg) { return Doc.Accept(ref strrejectmsg, nstate, ref strerrmsg); }
        public bool wcfValidate(ref string strerrmsg) { return Doc.Validate(ref strerrmsg); }
        public bool wcfExtractLineLevelData(ref string strerrmsg) { return Doc.ExtractLineLevelData(ref strerrmsg); }
        public bool wcfOnHold(string message, ref string strerrmsg) { return Doc.OnHold(message, ref strerrmsg); }
        public bool wcfReinstate(ref string strerrmsg) { return Doc.Reinstate(ref strerrmsg); }
        public bool wcfDelete(string message, ref int deletestatus, ref string deletestatusmsg, ref string strerrmsg) { return Doc.Delete(message, ref deletestatus, ref deletestatusmsg, ref strerrmsg); }
        public bool wcfSetUserData(ref string strerrmsg) { return Doc.SetUserData(ref strerrmsg); }
        public bool wcfProcessOCRData(ref string strerrmsg) { return Doc.ProcessOCRData(ref strerrmsg); }
        public bool wcfProcessOCRData2(bool bpresavetemplate, ref string strerrmsg) { return Doc.ProcessOCRData(bpresavetemplate, ref strerrmsg); }
        public bool wcfExtractTagData(string fieldname, bool validate, bool reset, ref string strerrmsg) { return Doc.ExtractTagData(fieldname, validate, reset, ref strerrmsg); }
        public bool wcfExtractPrimaryData(int datalocation, int left, int top, int width, int height, ref string value, ref string strerrmsg) { return Doc.ExtractPrimaryData(datalocation, left, top, width, height, ref value, ref strerrmsg); }
        public bool wcfExtractSecondaryData(int datalocation, int left, int top, int width, int height, ref string value, ref string strerrmsg) { return Doc.ExtractSecondaryData(datalocation, left, top, width, height, ref value, ref strerrmsg); }
        public bool wcfExtractToNonZonalTag(string name, int datalocation, int left, int top, int width, int height, ref int iceptleft, ref int icepttop, ref int iceptwidth, ref int iceptheight, ref string value, ref string strerrmsg) { return Doc.ExtractToNonZonalTag(name, datalocation, left, top, width, height, ref iceptleft, ref icepttop, ref iceptwidth, ref iceptheight, ref value, ref strerrmsg); }
        public bool wcfExtractGenericData(int datalocation, int left, int top, int width, int height, ref int iceptleft, ref int icepttop, ref int iceptwidth, ref int iceptheight, ref string value, ref string strerrmsg) { return Doc.ExtractGenericData(datalocation, left, top, width, height, ref iceptleft, ref icepttop, ref iceptwidth, ref iceptheight, ref value, ref strerrmsg); }
        public string[] wcfGetPrimaryData() { return Doc.GetPrimaryData(); }
        public string[] wcfGetSecondaryData() { return Doc.GetSecondaryData(); }
        public bool wcfAddTagExtraction(string fieldname, int datalocation, int left, int top, int width, int height, ref string strerrmsg) { return Doc.AddTagExtraction(fieldname, datalocation, left, top, width, height, ref strerrmsg); }
        public bool wcfSetRotation(int posidx, int value, ref string strerrmsg) { return Doc.SetRotation(posidx, value, ref strerrmsg); }
        public string[] wcfGetAnchoredTableExtractData(int pos) { return Doc.GetAnchoredTableExtractData(pos); }
        public bool wcfSaveTableExtractionBoundary(int pageidx, int left, int top, int width, int height, ref string strerrmsg) { return Doc.SaveTableExtractionBoundary(pageidx, left, top, width, height, ref strerrmsg); }
        public string[] wcfGetMainProperties() { return Doc.GetMainProperties(); }
        public string[] wcfGetLineLevelProperties(ref string strerrmsg) { return Doc.GetLineLevelProperties(ref strerrmsg); }
        public bool wcfSaveTableExtractionColumnBoundary(int pageidx, string name, int left, int top, int width, int height, ref string strerrmsg) { return Doc.SaveTableExtractionColumnBoundary(pageidx, name, left, top, width, height, ref strerrmsg); }
        public string[] wcfGetExtractTableAvailableAnchors(int pageidx, bool btop, ref string strerrmsg) { return Doc.GetExtractTableAvailableAnchors(pageidx, btop, ref strerrmsg); }
        public string[] wcfGetExtractTableAvailableAnchors2(int pageidx, ref string strerrmsg) { return Doc.GetExtractTableAvailableAnchors(pageidx, ref strerrmsg); }
        public string[] wcfGetTableAnchorData(int pageidx, bool btop, ref string strerrmsg) { return Doc.GetTableAnchorData(pageidx, btop, ref strerrmsg); }
        public bool wcfCreateTableAnchor(int pageidx, bool btop, string caption, int left, int top, int width, int height, int iceptleft, int icepttop, int iceptwidth, int iceptheight, ref string strerrmsg) { return Doc.CreateTableAnchor(pageidx, btop, caption, left, top, width, height, iceptleft, icepttop, iceptwidth, iceptheight, ref strerrmsg); }
        public bool wcfUpdateTableAnchor(int pageidx, bool btop, string caption, int left, int top, int width, int height, int iceptleft, int icepttop, int iceptwidth, int iceptheight, ref string strerrmsg) { return Doc.UpdateTableAnchor(pageidx, btop, caption, left, top, width, height, iceptleft, icepttop, iceptwidth, iceptheight, ref strerrmsg); }
        public bool wcfSetTableAnchor(int pageidx, bool btop, string name, ref string strerrmsg) { return Doc.SetTableAnchor(pageidx, btop, name, ref strerrmsg); }
        public bool wcfDeleteTableExtractionBoundary(int pageidx, ref string strerrmsg) { return Doc.DeleteTableExtractionBoundary(pageidx, ref strerrmsg); }
        public bool wcfDeleteTableExtractionBoundaryColumn(int pageidx, string name, ref string strerrmsg) { return Doc.DeleteTableExtractionBoundaryColumn(pageidx, name, ref strerrmsg); }
        public bool wcfDeleteTableAnchor(int pageidx, bool btop, ref string strerrmsg) { return Doc.DeleteTableAnchor(pageidx, btop, ref strerrmsg); }
        public bool wcfSetTableExtractLocation(int pos, int newdatalocation, int newsheetidMainx, int newpageextract, ref string strerrmsg) { return Doc.SetTableExtractLocation(pos, newdatalocation, newsheetidMainx, newpageextract, ref strerrmsg); }
        public bool wcfSaveMainProperties(int ocrpages, int flattenduplex, int linelevel, ref string strerrmsg) { return Doc.SaveMainProperties(ocrpages, flattenduplex, linelevel, ref strerrmsg); }
        public bool wcfSaveLineLevelProperties(int rowpartitionmode, int discardheader, int discardfooter, string entityspacemax, string subrowspacemax, List<string[]> headerconditions, List<string[]> footerconditions, List<string[]> rules, ref string strerrmsg) { return Doc.SaveLineLevelProperties(rowpartitionmode, discardheader, discardfooter, entityspacemax, subrowspacemax, headerconditions, footerconditions, rules, ref strerrmsg); }
        public string[] wcfGetDocumentFilterMark() { return Doc.GetDocumentFilterMark(); }
        public bool wcfUpdateDocumentFilterMark(int pageidx, string caption, int left, int top, int width, int height, int iceptleft, int icepttop, int iceptwidth, int iceptheight, int docinclusive, int pageextract, ref int lastsheetidx, ref string strerrmsg) { return Doc.UpdateDocumentFilterMark(pageidx, caption, left, top, width, height, iceptleft, icepttop, iceptwidth, iceptheight, docinclusive, pageextract, ref lastsheetidx, ref strerrmsg); }
        public bool wcfDeleteDocumentFilterMark(ref int lastsheetidx, ref string strerrmsg) { return Doc.DeleteDocumentFilterMark(ref lastsheetidx, ref strerrmsg); }
        public string[] wcfGetLineItemData(int colidx, int rowidx) { return Doc.GetLineItemData(colidx, rowidx); }
        public bool wcfRollBackTemplate(ref string strerrmsg) { return Doc.RollBackTemplate(ref strerrmsg); }
        public bool wcfResetTagExtractions(ref string strerrmsg) { return Doc.ResetTagExtractions(ref strerrmsg); }
        public bool wcfResetLineLevelExtractions(ref string strerrmsg) { return Doc.ResetLineLevelExtractions(ref strerrmsg); }
        public bool wcfResetExtractions(ref string strerrmsg) { return Doc.ResetExtractions(ref strerrmsg); }
        public bool wcfGetCandidates(ref string[] arrcandidates, ref string strerrmsg) { return Doc.GetCandidates(ref arrcandidates, ref strerrmsg); }
        public void wcfTagSetValue(int tagidx, string strvalue) { Doc.TagSetValue(tagidx, strvalue); }
        public void wcfTagsSetValues(string[] strdata) { Doc.TagsSetValues(strdata); }
        public List<string[]> wcfTagGetOptionItems(int tagidx) { return Doc.TagGetOptionItems(tagidx); }
        public string[] wcfTagGetData(int tagidx) { return Doc.TagGetData(tagidx); }
        public string[] wcfTagGetAvailableAnchors(int tagidx) { return Doc.TagGetAvailableAnchors(tagidx); }
        public bool wcfTagApplyAutoTemplate(int tagidx, int value, ref string strerrmsg) { return Doc.TagApplyAutoTemplate(tagidx, value, ref strerrmsg); }
        public bool wcfTagDeleteExtraction(int tagidx, ref string strerrmsg) { return Doc.TagDeleteExtraction(tagidx, ref strerrmsg); }
        public bool wcfTagSetAnchor(int tagidx, string name, ref string strerrmsg) { return Doc.TagSetAnchor(tagidx, name, ref strerrmsg); }
        public bool wcfTagCreateAnchor(int tagidx, string caption, int datalocation, int left, int top, int width, int height, int iceptleft, int icepttop, int iceptwidth, int iceptheight, ref string strerrmsg) { return Doc.TagCreateAnchor(tagidx, caption, datalocation, left, top, width, height, iceptleft, icepttop, iceptwidth, iceptheight, ref strerrmsg); }
        public bool wcfTagUpdateAnchor(int tagidx, string caption, int datalocation, int left, int top, int width, int height, int iceptleft, int icepttop, int iceptwidth, int iceptheight, ref string strerrmsg) { return Doc.TagUpdateAnchor(tagidx, caption, datalocation, left, top, width, height, iceptleft, icepttop, iceptwidth, iceptheight, ref strerrmsg); }
        public bool wcfTagDeleteAnchor(int tagidx, ref string strerrmsg) { return Doc.TagDeleteAnchor(tagidx, ref strerrmsg); }
        public string[] wcfTagGetAnchorData(int tagidx) { return Doc.TagGetAnchorData(tagidx); }
        public void wcfTagSetDataType(int tagidx, int value) { Doc.TagSetDataType(tagidx, value); }
        public void wcfSetLineHeadersProperties(string[] lineheadersdata) { Doc.SetLineHeadersProperties(lineheadersdata); }
        public int wcfTagSetPattern(int tagidx, string pattern, int patternmode, ref string strerrmsg) { return Doc.TagSetPattern(tagidx, pattern, patternmode, ref strerrmsg); }
    }
}
