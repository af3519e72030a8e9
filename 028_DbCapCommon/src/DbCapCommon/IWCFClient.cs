/*
 * Declares the capture server's WCF operations that a client calls over one session: engine setup
 * and logon, profile selection and editing, queue listing and bulk document actions, and opening
 * one document to extract, edit and accept its data. Most operations report failure through a bool
 * or int result plus a ref strerrmsg, and hand further results back through ref and out
 * parameters. Operations such as wcfAccept or wcfTagSetValue name no document, so they depend on
 * what the session already holds. Several operations come as numbered, Ex or _2 variants that
 * extend an older signature.
 */
using System.Collections.Generic;
using System.Data;
using System.ServiceModel;

namespace DbCapCommon
{
    /// <summary>
    /// The session contract of the capture server (net.tcp, endpoint configuration
    /// "RalneMex.WCFClient"). The session holds the engine and the open document, so the contract
    /// requires a session. It inherits the file operations, so one channel serves both when the
    /// server has no separate file channel.
    /// </summary>
    [ServiceContract(SessionMode = SessionMode.Required)]
    public interface IWCFClient : IWCFFileTransfer
    {
        /// <summary>
        /// A normal request-reply call that is neither IsOneWay nor IsTerminating, so the client
        /// waits for the reply and the contract does not itself close the session.
        /// </summary>
        [OperationContract]
        void wcfCloseSession();
        /// <summary>
        /// The ref array is serialized into the request as well as the reply, so any buffer the
        /// client passes in is also sent; wcfDiagGetData2 takes only the count and returns the
        /// bytes as its result.
        /// </summary>
        [OperationContract]
        void wcfDiagGetData(int numbytes, ref byte[] gotbytes);
        [OperationContract]
        byte[] wcfDiagGetData2(int numbytes);
        /// <summary>
        /// Not one-way, so the client blocks until the server replies even though nothing is
        /// returned.
        /// </summary>
        [OperationContract]
        void wcfDiagPutData(int numbytes, byte[] putbytes);
        /// <summary>
        /// docid is ref, so the client's value goes to the server and the server's value comes
        /// back, while failure shows in the bool and strerrmsg.
        /// </summary>
        [OperationContract]
        bool wcfAllocateQueueID(ref int docid, ref string strerrmsg);
        [OperationContract]
        bool wcfAddQueueEntry(int docid, string scannerprofile, string dbcprofile, int pagecount, string tags, ref string strerrmsg);
        /// <summary>
        /// Takes the arguments of wcfAddQueueEntry with priority, dbtype and password inserted
        /// before strerrmsg.
        /// </summary>
        [OperationContract]
        bool wcfAddQueueEntryEx(int docid, string scannerprofile, string dbcprofile, int pagecount, string tags, int priority, int dbtype, string password, ref string strerrmsg);
        [OperationContract]
        bool wcfExportDocumentPost(int docid, ref int dbcstate, ref int nstatus, ref string strstatus, ref string strerrmsg);
        /// <summary>
        /// Same as wcfExportDocumentPost with lockedoutdata_obj placed just before strerrmsg.
        /// </summary>
        [OperationContract]
        bool wcfExportDocumentPostEx(int docid, ref int dbcstate, ref int nstatus, ref string strstatus, ref string[] lockedoutdata_obj, ref string strerrmsg);
        [OperationContract]
        bool wcfDeleteDocument(int docid, string message, ref int nstatus, ref string strstatus, ref int dbcstate, ref string strerrmsg);
        /// <summary>
        /// Here lockedoutdata_obj comes right after message, ahead of the status values, and not
        /// just before strerrmsg as in the export Ex call, so callers passing arguments by position
        /// must keep this order.
        /// </summary>
        [OperationContract]
        bool wcfDeleteDocumentEx(int docid, string message, ref string[] lockedoutdata_obj, ref int nstatus, ref string strstatus, ref int dbcstate, ref string strerrmsg);
        [OperationContract]
        string wcfGetRemotePath();
        [OperationContract]
        bool wcfValidateDocument(int docid, int slot, ref string strerrmsg);
        [OperationContract]
        bool wcfValidateDocumentEx(int docid, int slot, ref string[] lockedoutdata_obj, ref string strerrmsg);
        /// <summary>
        /// The bulk calls take a list of string arrays rather than plain ids; the validate,
        /// clear-locks, reprocess, accept, reinstate, delete, on-hold and change-state bulk calls
        /// all share this type.
        /// </summary>
        [OperationContract]
        bool wcfValidateDocuments(List<string[]> docids, ref string strerrmsg);
        [OperationContract]
        bool wcfClearLocks(List<string[]> docids, ref string strerrmsg);
        [OperationContract]
        bool wcfReprocessDocuments(List<string[]> docids, ref string strerrmsg);
        /// <summary>
        /// Each single-document action pairs a plain form with an Ex form that adds
        /// lockedoutdata_obj before strerrmsg; reinstate and on-hold also take a message string
        /// ahead of it.
        /// </summary>
        [OperationContract]
        bool wcfAcceptDocument(int docid, int slot, ref string strerrmsg);
        [OperationContract]
        bool wcfAcceptDocumentEx(int docid, int slot, ref string[] lockedoutdata_obj, ref string strerrmsg);
        [OperationContract]
        bool wcfAcceptDocuments(List<string[]> docids, ref string strerrmsg);
        [OperationContract]
        bool wcfReinstateDocument(int docid, int slot, string strmsg, ref string strerrmsg);
        [OperationContract]
        bool wcfReinstateDocumentEx(int docid, int slot, string strmsg, ref string[] lockedoutdata_obj, ref string strerrmsg);
        [OperationContract]
        bool wcfReinstateDocuments(List<string[]> docids, ref string strerrmsg);
        [OperationContract]
        bool wcfDeleteDocuments(List<string[]> docids, string strmsg, ref string strerrmsg);
        [OperationContract]
        bool wcfOnHoldDocumentSet(int docid, int slot, string strmsg, ref string strerrmsg);
        [OperationContract]
        bool wcfOnHoldDocumentSetEx(int docid, int slot, string strmsg, ref string[] lockedoutdata_obj, ref string strerrmsg);
        [OperationContract]
        bool wcfOnHoldDocumentsSet(List<string[]> docids, string strmsg, ref string strerrmsg);
        [OperationContract]
        bool wcfChangeDocumentState(List<string[]> docids, int newstate, ref string strerrmsg);
        /// <summary>
        /// Unlike its neighbours it returns an int, with the message in ref strmsg and error text
        /// in strerrmsg.
        /// </summary>
        [OperationContract]
        int wcfGetRejectMessage(int docid, ref string strmsg, ref string strerrmsg);
        /// <summary>
        /// slots is ref, so the list the client passes is serialized into the request as well as
        /// the reply.
        /// </summary>
        [OperationContract]
        bool wcfGetLockedQueueEntrySlots(ref List<string> slots, ref string strerrmsg);
        /// <summary>
        /// Has every ref array of wcfSQLGetQueue, plus six arrays of primary and secondary template
        /// ids and texts and template types and their display text, inserted between
        /// datesscanned_obj and docs_obj.
        /// </summary>
        [OperationContract]
        int wcfSQLGetQueue2(ref int dbcstate, ref bool rejected, ref int[] docids_obj, ref int[] dbcstates_obj, ref bool[] onholds_obj, ref string[] onholdmsgs_obj, ref int[] pagecounts_obj, ref int[] datastates_obj, ref string[] datastatemsgs_obj, ref string[] datesscanned_obj, ref string[] primarytplids_obj, ref string[] primarytpltexts_obj, ref int[] secondarytplids_obj, ref string[] secondarytpltexts_obj, ref int[] templatetypes_obj, ref string[] templatetypedisplays_obj, ref string[] docs_obj, ref string strerrmsg);
        [OperationContract]
        int wcfSQLGetQueue(ref int dbcstate, ref bool rejected, ref int[] docids_obj, ref int[] dbcstates_obj, ref bool[] onholds_obj, ref string[] onholdmsgs_obj, ref int[] pagecounts_obj, ref int[] datastates_obj, ref string[] datastatemsgs_obj, ref string[] datesscanned_obj, ref string[] docs_obj, ref string strerrmsg);
        /// <summary>
        /// wcfResetQueueFailedEntries and wcfResetQueueAllEntries take the same three ref arrays
        /// plus strerrmsg.
        /// </summary>
        [OperationContract]
        bool wcfGetQueue(ref string[] queue_obj, ref string[] documents_obj, ref string[] profiles_obj, ref string strerrmsg);
        /// <summary>
        /// The three logon-token calls take the same seven inputs; this one returns permissions as
        /// an int, while the SystemMaintenance and Ex forms use a ref AccessLevel, whose members
        /// travel both ways.
        /// </summary>
        [OperationContract]
        bool wcfDbLISetLogonToken(string strusername, string dbliservername, string dbliserverport, string sid, int version, int length, ref int perms, ref string strerrmsg);
        [OperationContract]
        bool wcfDbLISetLogonTokenSystemMaintenance(string strusername, string dbliservername, string dbliserverport, string sid, int version, int length, ref AccessLevel accesslevel, ref string strerrmsg);
        [OperationContract]
        bool wcfDbLISetLogonTokenEx(string strusername, string dbliservername, string dbliserverport, string sid, int version, int length, ref AccessLevel accesslevel, ref string strerrmsg);
        /// <summary>
        /// Returns an int rather than a bool, alongside the ref perms value.
        /// </summary>
        [OperationContract]
        int wcfFileLogon(string username, string password, ref int perms, ref string strerrmsg);
        [OperationContract]
        bool wcfFileGetProfiles(ref List<string[]> profiles, ref string strerrmsg);
        [OperationContract]
        bool wcfDbLIGetProfiles(ref List<string[]> profiles, ref string strerrmsg);
        [OperationContract]
        bool wcfFileSelectProfile(ref string name, ref string strerrmsg);
        /// <summary>
        /// WCF needs every operation name in a contract to be distinct, so the second method of
        /// each overload pair gets a Name ending in _2; that name goes on the wire, so renaming it
        /// breaks clients built against it.
        /// </summary>
        [OperationContract(Name = "wcfFileSelectProfile_2")]
        bool wcfFileSelectProfile(ref string name, ref string[] profiledata, ref string strerrmsg);
        [OperationContract]
        bool wcfDbLISelectProfile(ref string name, ref string strerrmsg);
        [OperationContract(Name = "wcfDbLISelectProfile_2")]
        bool wcfDbLISelectProfile(ref string name, ref string[] profiledata, ref string strerrmsg);
        /// <summary>
        /// The ByName forms take the name by value and return an int, while the plain Select forms
        /// take it by ref and return a bool.
        /// </summary>
        [OperationContract]
        int wcfFileSelectProfileByName(string name, ref string strerrmsg);
        [OperationContract(Name = "wcfFileSelectProfileByName_2")]
        int wcfFileSelectProfileByName(string name, ref string[] profiledata, ref string strerrmsg);
        [OperationContract]
        int wcfDbLISelectProfileByName(string name, ref string strerrmsg);
        [OperationContract(Name = "wcfDbLISelectProfileByName_2")]
        int wcfDbLISelectProfileByName(string name, ref string[] profiledata, ref string strerrmsg);
        /// <summary>
        /// The numbered forms add ref flags to this form's three values: 2 adds pdfsupport, and 3
        /// puts ocrenabled before pdfsupport rather than after it.
        /// </summary>
        [OperationContract]
        int wcfLicenceValidation(ref string licensenumber, ref string companyname, ref bool linelevelenabled, ref string strerrmsg);
        [OperationContract]
        int wcfLicenceValidation2(ref string licensenumber, ref string companyname, ref bool linelevelenabled, ref bool pdfsupport, ref string strerrmsg);
        [OperationContract]
        int wcfLicenceValidation3(ref string licensenumber, ref string companyname, ref bool linelevelenabled, ref bool ocrenabled, ref bool pdfsupport, ref string strerrmsg);
        [OperationContract]
        string wcfFileDependances(ref string strerrmsg);
        [OperationContract]
        int wcfGetVersion();
        /// <summary>
        /// wcfEngineInit takes only cliversion, uselocalpath, server and port; wcfEngineInit2 adds
        /// the environment name and version first, and wcfEngineInitEx also returns usedbase by
        /// ref.
        /// </summary>
        [OperationContract]
        bool wcfEngineInitEx(string dblienvironment, int dbliversion, int cliversion, bool uselocalpath, string server, int port, ref bool usedbase, ref string strerrmsg);
        [OperationContract]
        bool wcfEngineInit2(string dblienvironment, int dbliversion, int cliversion, bool uselocalpath, string server, int port, ref string strerrmsg);
        [OperationContract]
        bool wcfEngineInit(int cliversion, bool uselocalpath, string server, int port, ref string strerrmsg);
        [OperationContract]
        string[] wcfGetDateFormats();
        [OperationContract]
        string[] wcfGetNumericFormats();
        /// <summary>
        /// Takes only strerrmsg and names no document, so it acts on what the session holds.
        /// </summary>
        [OperationContract]
        bool wcfCloseDocument(ref string strerrmsg);
        /// <summary>
        /// Same as wcfOpenDocument with lockedoutdata_obj before strrejectmsg; arrpages and profile
        /// are ref, so their contents are sent as well as returned.
        /// </summary>
        [OperationContract]
        bool wcfOpenDocumentEx(int ndocid, ref string profilename, ref List<string[]> arrpages, ref string[] profile, string dbcstatesallowed, ref string[] lockedoutdata_obj, ref string strrejectmsg, ref string strerrmsg);
        [OperationContract]
        bool wcfOpenDocument(int ndocid, ref string profilename, ref List<string[]> arrpages, ref string[] profile, string dbcstatesallowed, ref string strrejectmsg, ref string strerrmsg);
        /// <summary>
        /// The id comes back through ref ndocid; the _2 form below drops nfilter and keeps the
        /// other parameters in the same order.
        /// </summary>
        [OperationContract]
        int wcfOpenFirstAvailableDocument(ref int ndocid, ref List<string[]> arrpages, int nfilter, ref string[] profile, string dbcstatesallowed, ref string specifieddbcstate, bool bresetcache, ref string strrejectmsg, ref string strerrmsg);
        [OperationContract(Name = "wcfOpenFirstAvailableDocument_2")]
        int wcfOpenFirstAvailableDocument(ref int ndocid, ref List<string[]> arrpages, ref string[] profile, string dbcstatesallowed, ref string specifieddbcstate, bool bresetcache, ref string strrejectmsg, ref string strerrmsg);
        [OperationContract]
        bool wcfResetQueueFailedEntries(ref string[] queue_obj, ref string[] documents_obj, ref string[] profiles_obj, ref string strerrmsg);
        [OperationContract]
        bool wcfSQLResetFailedEntries(ref string strerrmsg);
        [OperationContract]
        bool wcfResetQueueAllEntries(ref string[] queue_obj, ref string[] documents_obj, ref string[] profiles_obj, ref string strerrmsg);
        /// <summary>
        /// Returns a bare bool with no error text, unlike most calls here.
        /// </summary>
        [OperationContract]
        bool wcfPatternSpecificationValid(string pattern);
        [OperationContract]
        bool wcfTMDelete(string strusername, string strprofile, string strtemplatetype, string strprimaryid, string strsecondaryid, ref string strerrmsg);
        [OperationContract]
        bool wcfReidentifyAndExtractDocument(int docid, ref string[] locked_out, ref string strerrmsg);
        [OperationContract]
        bool wcfGetTemplateDetectionTypes(string strprofile, ref List<string[]> results, ref string strerrmsg);
        [OperationContract]
        bool wcfTMSearch(string strprofile, string strtemplatetype, List<string> names, List<string> ops, List<string> values, bool alwaysretstruct, ref List<string[]> results, ref string strerrmsg);
        /// <summary>
        /// accesslevels is out, so only the reply carries it; wcfSaveAccessLevels sends the list by
        /// value.
        /// </summary>
        [OperationContract]
        bool wcfGetAccessLevels(out List<AccessLevel> accesslevels, ref string strerrmsg);
        [OperationContract]
        bool wcfSaveAccessLevels(List<AccessLevel> accesslevels, ref string strerrmsg);
        /// <summary>
        /// Profile and the other types passed whole here must be serializable by WCF, and changing
        /// their contract members changes what both sides read.
        /// </summary>
        [OperationContract]
        int wcfUpdateProfile(Profile objprofile, ref string strerrmsg);
        [OperationContract]
        int wcfUpdateDocumentAddTableTags(Profile objprofile, string strdocname, ref string strerrmsg);
        /// <summary>
        /// The DataSet is ref, so it is serialized into the request and again into the reply.
        /// </summary>
        [OperationContract]
        int wcfSQLExecuteQueryData(string sql, ref DataSet ds, ref string strerrmsg);
        /// <summary>
        /// Void but not one-way, so the caller still waits for the reply.
        /// </summary>
        [OperationContract]
        void wcfSetEnvironment(string username);
        /// <summary>
        /// Every result but strerrmsg is out, so the request carries only strerrmsg and the reply
        /// carries all eleven results.
        /// </summary>
        [OperationContract]
        int wcfGetSupportDataForProfileMgr(out string profilesdir, out string queuedir, out string templatedir, out string dbformdir, out string dbformcmd, out string postcapturedir, out List<Profile> profiles, out List<TemplateDetectTypes> templatedetections, out Candidates candidaterefs, out List<string> dbformsriptnames, out bool usedbase, ref string strerrmsg);
        [OperationContract]
        int wcfGetProfiles(out List<Profile> profiles, out List<TemplateDetectTypes> templatedetection, ref string strerrmsg);
        [OperationContract]
        bool wcfSaveProfile(Profile profile, TemplateDetectTypes templatedection, ref string strerrmsg);
        /// <summary>
        /// Same as wcfSaveProfile with bforcesavetplconfig added before strerrmsg.
        /// </summary>
        [OperationContract]
        bool wcfSaveProfile2(Profile profile, TemplateDetectTypes templatedection, bool bforcesavetplconfig, ref string strerrmsg);
        [OperationContract]
        bool wcfDeleteProfile(Profile profile, ref string strerrmsg);
        [OperationContract]
        string[] wcfGetDocumentData();
        /// <summary>
        /// Results come only through the int return and out state and name; bincludereadonly is the
        /// one input.
        /// </summary>
        [OperationContract]
        int wcfTagInMostError(bool bincludereadonly, out int state, out string name);
        /// <summary>
        /// This form takes a row and column index in, while wcfLineDataCellInMostError takes no
        /// input; both return state, row, column and name as out values.
        /// </summary>
        [OperationContract]
        void wcfLineDataCellInMostError2(int rowidxin, int colidxin, out int state, out int rowidx, out int colidx, out string name);
        [OperationContract]
        void wcfLineDataCellInMostError(out int state, out int rowidx, out int colidx, out string name);
        [OperationContract]
        void wcfGetLineData(ref List<string[]> rownames, ref List<string[]> rowvalues, ref List<int[]> rowcellstatus, ref List<int> rowstatus);
        /// <summary>
        /// Extends the four lists of wcfGetLineData with cell messages and entry types, row
        /// messages, locations, bounds and indexes, and cell option ranges with option names and
        /// values; all are ref.
        /// </summary>
        [OperationContract]
        void wcfGetLineData2(ref List<string[]> rownames, ref List<string[]> rowvalues, ref List<int[]> rowcellstatus, ref List<string[]> rowcellstatusmessage, ref List<int[]> rowcelldataentrytype, ref List<int> rowstatus, ref List<string> rowstatusmessage, ref List<int> rowlocation, ref List<int> rowleft, ref List<int> rowtop, ref List<int> rowwidth, ref List<int> rowheight, ref List<int> rowindex, ref List<int[]> celloptionsfrom, ref List<int[]> celloptionsto, ref List<string> optionnames, ref List<string> optionvalues);
        [OperationContract]
        void wcfSetLineDataCOMSupport(List<string[]> rownames, List<string[]> rowvalues);
        /// <summary>
        /// Adds a leading bsyncdotnet flag and cell and row status, messages, locations and bounds
        /// to the two lists of wcfSetLineDataCOMSupport; entry types and option lists have no
        /// counterpart here.
        /// </summary>
        [OperationContract]
        void wcfSetLineDataCOMSupport3(bool bsyncdotnet, List<string[]> rownames, List<string[]> rowvalues, List<int[]> rowcellstatus, List<string[]> rowcellstatusmessage, List<int> rowstatus, List<string> rowstatusmessage, List<int> rowlocations, List<int> rowlefts, List<int> rowtops, List<int> rowwidths, List<int> rowheights);
        [OperationContract]
        bool wcfRefreshOCR(ref string strerrmsg);
        [OperationContract]
        bool wcfSetDisambiguateFlag(bool enabled, ref string strerrmsg);
        [OperationContract]
        bool wcfSetDotMatrix(bool value, ref string strerrmsg);
        /// <summary>
        /// Returns an int rather than a bool, with reject text in ref strrejectmsg.
        /// </summary>
        [OperationContract]
        int wcfAccept(ref string strrejectmsg, int nstate, ref string strerrmsg);
        [OperationContract]
        bool wcfValidate(ref string strerrmsg);
        [OperationContract]
        bool wcfExtractLineLevelData(ref string strerrmsg);
        [OperationContract]
        bool wcfOnHold(string message, ref string strerrmsg);
        [OperationContract]
        bool wcfReinstate(ref string strerrmsg);
        /// <summary>
        /// The delete outcome comes back in ref deletestatus and deletestatusmsg, apart from the
        /// bool and strerrmsg.
        /// </summary>
        [OperationContract]
        bool wcfDelete(string message, ref int deletestatus, ref string deletestatusmsg, ref string strerrmsg);
        [OperationContract]
        bool wcfSetUserData(ref string strerrmsg);
        [OperationContract]
        bool wcfProcessOCRData(ref string strerrmsg);
        /// <summary>
        /// Same as wcfProcessOCRData with bpresavetemplate added first.
        /// </summary>
        [OperationContract]
        bool wcfProcessOCRData2(bool bpresavetemplate, ref string strerrmsg);
        [OperationContract]
        bool wcfExtractTagData(string fieldname, bool validate, bool reset, ref string strerrmsg);
        /// <summary>
        /// The primary and secondary extractions take a location and rectangle and return text in
        /// ref value; the non-zonal and generic forms also return a second rectangle in the four
        /// icept values.
        /// </summary>
        [OperationContract]
        bool wcfExtractPrimaryData(int datalocation, int left, int top, int width, int height, ref string value, ref string strerrmsg);
        [OperationContract]
        bool wcfExtractSecondaryData(int datalocation, int left, int top, int width, int height, ref string value, ref string strerrmsg);
        [OperationContract]
        bool wcfExtractToNonZonalTag(string name, int datalocation, int left, int top, int width, int height, ref int iceptleft, ref int icepttop, ref int iceptwidth, ref int iceptheight, ref string value, ref string strerrmsg);
        [OperationContract]
        bool wcfExtractGenericData(int datalocation, int left, int top, int width, int height, ref int iceptleft, ref int icepttop, ref int iceptwidth, ref int iceptheight, ref string value, ref string strerrmsg);
        [OperationContract]
        string[] wcfGetPrimaryData();
        [OperationContract]
        string[] wcfGetSecondaryData();
        [OperationContract]
        bool wcfAddTagExtraction(string fieldname, int datalocation, int left, int top, int width, int height, ref string strerrmsg);
        [OperationContract]
        bool wcfSetRotation(int posidx, int value, ref string strerrmsg);
        [OperationContract]
        string[] wcfGetAnchoredTableExtractData(int pos);
        [OperationContract]
        bool wcfSaveTableExtractionBoundary(int pageidx, int left, int top, int width, int height, ref string strerrmsg);
        [OperationContract]
        string[] wcfGetMainProperties();
        [OperationContract]
        string[] wcfGetLineLevelProperties(ref string strerrmsg);
        [OperationContract]
        bool wcfSaveTableExtractionColumnBoundary(int pageidx, string name, int left, int top, int width, int height, ref string strerrmsg);
        /// <summary>
        /// The 2 form drops btop.
        /// </summary>
        [OperationContract]
        string[] wcfGetExtractTableAvailableAnchors(int pageidx, bool btop, ref string strerrmsg);
        [OperationContract]
        string[] wcfGetExtractTableAvailableAnchors2(int pageidx, ref string strerrmsg);
        [OperationContract]
        string[] wcfGetTableAnchorData(int pageidx, bool btop, ref string strerrmsg);
        /// <summary>
        /// Create and update take identical parameters: page, top flag, caption, one rectangle and
        /// one icept rectangle.
        /// </summary>
        [OperationContract]
        bool wcfCreateTableAnchor(int pageidx, bool btop, string caption, int left, int top, int width, int height, int iceptleft, int icepttop, int iceptwidth, int iceptheight, ref string strerrmsg);
        [OperationContract]
        bool wcfUpdateTableAnchor(int pageidx, bool btop, string caption, int left, int top, int width, int height, int iceptleft, int icepttop, int iceptwidth, int iceptheight, ref string strerrmsg);
        [OperationContract]
        bool wcfSetTableAnchor(int pageidx, bool btop, string name, ref string strerrmsg);
        [OperationContract]
        bool wcfDeleteTableExtractionBoundary(int pageidx, ref string strerrmsg);
        [OperationContract]
        bool wcfDeleteTableExtractionBoundaryColumn(int pageidx, string name, ref string strerrmsg);
        [OperationContract]
        bool wcfDeleteTableAnchor(int pageidx, bool btop, ref string strerrmsg);
        [OperationContract]
        bool wcfSetTableExtractLocation(int pos, int newdatalocation, int newsheetidMainx, int newpageextract, ref string strerrmsg);
        [OperationContract]
        bool wcfSaveMainProperties(int ocrpages, int flattenduplex, int linelevel, ref string strerrmsg);
        [OperationContract]
        bool wcfSaveLineLevelProperties(int rowpartitionmode, int discardheader, int discardfooter, string entityspacemax, string subrowspacemax, List<string[]> headerconditions, List<string[]> footerconditions, List<string[]> rules, ref string strerrmsg);
        [OperationContract]
        string[] wcfGetDocumentFilterMark();
        /// <summary>
        /// lastsheetidx is ref in both this call and the delete call for the filter mark, so it is
        /// sent and returned each time.
        /// </summary>
        [OperationContract]
        bool wcfUpdateDocumentFilterMark(int pageidx, string caption, int left, int top, int width, int height, int iceptleft, int icepttop, int iceptwidth, int iceptheight, int docinclusive, int pageextract, ref int lastsheetidx, ref string strerrmsg);
        [OperationContract]
        bool wcfDeleteDocumentFilterMark(ref int lastsheetidx, ref string strerrmsg);
        [OperationContract]
        string[] wcfGetLineItemData(int colidx, int rowidx);
        [OperationContract]
        bool wcfRollBackTemplate(ref string strerrmsg);
        [OperationContract]
        bool wcfResetTagExtractions(ref string strerrmsg);
        [OperationContract]
        bool wcfResetLineLevelExtractions(ref string strerrmsg);
        [OperationContract]
        bool wcfResetExtractions(ref string strerrmsg);
        [OperationContract]
        bool wcfGetCandidates(ref string[] arrcandidates, ref string strerrmsg);
        /// <summary>
        /// Tag calls address a tag by tagidx; wcfTagsSetValues instead passes all values as one
        /// string array.
        /// </summary>
        [OperationContract]
        void wcfTagSetValue(int tagidx, string strvalue);
        [OperationContract]
        void wcfTagsSetValues(string[] strdata);
        [OperationContract]
        List<string[]> wcfTagGetOptionItems(int tagidx);
        [OperationContract]
        string[] wcfTagGetData(int tagidx);
        [OperationContract]
        string[] wcfTagGetAvailableAnchors(int tagidx);
        [OperationContract]
        bool wcfTagApplyAutoTemplate(int tagidx, int value, ref string strerrmsg);
        [OperationContract]
        bool wcfTagDeleteExtraction(int tagidx, ref string strerrmsg);
        [OperationContract]
        bool wcfTagSetAnchor(int tagidx, string name, ref string strerrmsg);
        /// <summary>
        /// Mirrors the table-anchor create and update, with tagidx in place of pageidx and
        /// datalocation after caption in place of btop.
        /// </summary>
        [OperationContract]
        bool wcfTagCreateAnchor(int tagidx, string caption, int datalocation, int left, int top, int width, int height, int iceptleft, int icepttop, int iceptwidth, int iceptheight, ref string strerrmsg);
        [OperationContract]
        bool wcfTagUpdateAnchor(int tagidx, string caption, int datalocation, int left, int top, int width, int height, int iceptleft, int icepttop, int iceptwidth, int iceptheight, ref string strerrmsg);
        [OperationContract]
        bool wcfTagDeleteAnchor(int tagidx, ref string strerrmsg);
        [OperationContract]
        string[] wcfTagGetAnchorData(int tagidx);
        [OperationContract]
        void wcfTagSetDataType(int tagidx, int value);
        [OperationContract]
        void wcfSetLineHeadersProperties(string[] lineheadersdata);
        /// <summary>
        /// Unlike the other tag setters, which return void or bool, this one returns an int, with
        /// strerrmsg for error text.
        /// </summary>
        [OperationContract]
        int wcfTagSetPattern(int tagidx, string pattern, int patternmode, ref string strerrmsg);
    }
}
