/*
 * Declares the abstract session a Remoting client works through:
 * DbCapClassFactoryDef.CreateClientInteractive hands out a ClientInteractiveDef, and its
 * GetDocument hands out a DocumentDef. Because the class is a MarshalByRefObject, a caller in
 * another application domain reaches the implementation through a proxy, so each call is a round
 * trip. Arguments of serializable types such as Array, List and string[] cross as copies, and ref
 * values are sent back on return. Most members report failure text through a trailing ref string,
 * and several actions have a second overload that adds a ref Array lockedoutdata.
 */
using System;
using System.Collections.Generic;

namespace DbCapRemote
{
    /// <summary>
    /// A client's session on the server, handed out by reference (MarshalByRefObject) over Remoting.
    /// </summary>
    public abstract class ClientInteractiveDef : MarshalByRefObject
    {
        /// <summary>
        /// DocumentDef is also a MarshalByRefObject, so a remote caller gets a proxy to the
        /// server's document rather than a copy of it.
        /// </summary>
        public abstract DocumentDef GetDocument();
        /// <summary>
        /// Unlike most calls this returns an int status, and perms is ref so the server's value
        /// reaches the caller.
        /// </summary>
        public abstract int fileLogon(string username, string password, ref int perms, ref string strerrmsg);
        public abstract bool DbLISetLogonToken(string username, string dbliservername, string dbliserverport, string sid, int version, int length, ref int perms, ref string strerrmsg);
        public abstract int GetRejectMessage(int docid, ref string strmsg, ref string strerrmsg);
        public abstract bool GetLockedQueueEntrySlots(ref List<string> qslots, ref string strerrmsg);
        /// <summary>
        /// This overload and the List&lt;string[]&gt; GetQueue share a name and differ only in
        /// parameter types, so the compiler picks one from the static types of the caller's
        /// variables; Array-typed variables always bind here.
        /// </summary>
        public abstract bool GetQueue(ref Array queue, ref Array documents, ref Array profiles, ref string strerrmsg);
        /// <summary>
        /// The queue comes back column by column in parallel ref Arrays, so a row is rebuilt by
        /// reading one index from each; dbcstate and rejected are single values.
        /// </summary>
        public abstract int SQLGetQueue(ref int dbcstate, ref bool rejected, ref Array docids, ref Array dbcstates, ref Array onholds, ref Array onholdmsgs, ref Array pagecounts, ref Array datastates, ref Array datastatemsgs, ref Array datesscanned, ref Array docs, ref string strerrmsg);
        /// <summary>
        /// Adds template columns before docs, and every column is a positional ref parameter.
        /// Inserting or reordering one changes the signature that each implementation and caller
        /// must match exactly.
        /// </summary>
        public abstract int SQLGetQueue2(ref int dbcstate, ref bool rejected, ref Array docids, ref Array dbcstates, ref Array onholds, ref Array onholdmsgs, ref Array pagecounts, ref Array datastates, ref Array datastatemsgs, ref Array datesscanned, ref Array primarytplids, ref Array primarytpltexts, ref Array secondarytplids, ref Array secondarytpltexts, ref Array templatetypes, ref Array templatetypedisplays, ref Array docs, ref string strerrmsg);
        public abstract bool SQLResetFailedEntries(ref string strerrmsg);
        public abstract bool ResetQueueFailedEntries(ref Array queue, ref Array documents, ref Array profiles, ref string strerrmsg);
        public abstract bool ResetQueueAllEntries(ref Array queue, ref Array documents, ref Array profiles, ref string strerrmsg);
        public abstract bool GetQueue(ref List<string[]> queue, ref List<string[]> documents, ref List<string[]> profiles, ref string strerrmsg);
        public abstract bool fileGetProfiles(ref List<string[]> profiles, ref string strerrmsg);
        public abstract bool DbLIGetProfiles(ref List<string[]> profiles, ref string strerrmsg);
        public abstract string FileDependances(ref string strerrmsg);
        /// <summary>
        /// The licence checks grow by ref bool flags, but LicenceValidation3 puts ocrenabled before
        /// pdfsupport, so its positions differ from LicenceValidation2.
        /// </summary>
        public abstract int LicenceValidation(ref string licensenumber, ref string companyname, ref bool linelevelenabled, ref string strerrmsg);
        public abstract int LicenceValidation2(ref string licensenumber, ref string companyname, ref bool linelevelenabled, ref bool pdfsupport, ref string strerrmsg);
        public abstract int LicenceValidation3(ref string licensenumber, ref string companyname, ref bool linelevelenabled, ref bool ocrenabled, ref bool pdfsupport, ref string strerrmsg);
        /// <summary>
        /// The SelectProfile forms take name by ref, so the server can write a name back, and
        /// return bool. The SelectProfileByName forms take it by value and return an int. Each has
        /// an overload that also fills profiledata.
        /// </summary>
        public abstract bool fileSelectProfile(ref string name, ref string strerrmsg);
        public abstract bool fileSelectProfile(ref string name, ref string[] profiledata, ref string strerrmsg);
        public abstract bool DbLISelectProfile(ref string name, ref string strerrmsg);
        public abstract bool DbLISelectProfile(ref string name, ref string[] profiledata, ref string strerrmsg);
        public abstract int fileSelectProfileByName(string name, ref string strerrmsg);
        public abstract int fileSelectProfileByName(string name, ref string[] profiledata, ref string strerrmsg);
        public abstract int DbLISelectProfileByName(string name, ref string strerrmsg);
        public abstract int DbLISelectProfileByName(string name, ref string[] profiledata, ref string strerrmsg);
        /// <summary>
        /// OpenDocumentEx is this call plus ref Array lockedoutdata placed before the two message
        /// strings.
        /// </summary>
        public abstract bool OpenDocument(int docid, ref string profilename, ref List<string[]> pages, ref string[] profile, string dbcstatesallowed, ref string strrejectmsg, ref string strerrmsg);
        public abstract bool OpenDocumentEx(int docid, ref string profilename, ref List<string[]> pages, ref string[] profile, string dbcstatesallowed, ref Array lockedoutdata, ref string strrejectmsg, ref string strerrmsg);
        /// <summary>
        /// The second overload inserts int nfilter after pages; in both, docid and
        /// specifieddbcstate are ref so the server can write them back.
        /// </summary>
        public abstract int OpenFirstAvailableDocument(ref int docid, ref List<string[]> pages, ref string[] profile, string dbcstatesallowed, ref string specifieddbcstate, bool bresetcache, ref string strrejectmsg, ref string strerrmsg);
        public abstract int OpenFirstAvailableDocument(ref int docid, ref List<string[]> pages, int nfilter, ref string[] profile, string dbcstatesallowed, ref string specifieddbcstate, bool bresetcache, ref string strrejectmsg, ref string strerrmsg);
        public abstract bool CloseDocument(ref string strerrmsg);
        public abstract string[] GetDateFormats();
        public abstract string[] GetNumericFormats();
        /// <summary>
        /// The initialisation overloads grow by leading version and environment arguments, and
        /// EngineInitEx is the fullest EngineInit plus ref bool usedbase. Overloads bind at compile
        /// time, so changing one's parameters can move a caller onto another.
        /// </summary>
        public abstract bool EngineInit(bool uselocalpath, string server, int port, ref string strerrmsg);
        public abstract bool EngineInit(int cliversion, bool uselocalpath, string server, int port, ref string strerrmsg);
        public abstract bool EngineInitEx(string dblienvironment, int dbliversion, int cliversion, bool uselocalpath, string server, int port, ref bool usedbase, ref string strerrmsg);
        public abstract bool EngineInit(string dblienvironment, int dbliversion, int cliversion, bool uselocalpath, string server, int port, ref string strerrmsg);
        public abstract int GetVersion();
        /// <summary>
        /// The batch calls take docids as List&lt;string[]&gt; rows, whose layout this interface
        /// leaves open, and report through one ref strerrconcat string.
        /// </summary>
        public abstract bool ChangeDocumentState(List<string[]> docids, int newstate, ref string strerrconcat);
        /// <summary>
        /// Single-document actions take a docid and an int slot; the second overload adds ref Array
        /// lockedoutdata just before strerrmsg.
        /// </summary>
        public abstract bool OnHoldDocumentSet(int docid, int slot, string strmsg, ref string strerrmsg);
        public abstract bool OnHoldDocumentSet(int docid, int slot, string strmsg, ref Array lockedoutdata, ref string strerrmsg);
        public abstract bool OnHoldDocumentsSet(List<string[]> docids, string strmsg, ref string strerrconcat);
        public abstract bool ReinstateDocument(int docid, int slot, string strmsg, ref string strerrmsg);
        public abstract bool ReinstateDocument(int docid, int slot, string strmsg, ref Array lockedoutdata, ref string strerrmsg);
        public abstract bool ReinstateDocuments(List<string[]> docids, ref string strerrconcat);
        public abstract bool ClearLocks(List<string[]> docids, ref string strerrconcat);
        public abstract bool ReprocessDocuments(List<string[]> docids, ref string strerrconcat);
        public abstract bool ValidateDocument(int docid, int slot, ref string strerrmsg);
        public abstract bool ValidateDocument(int docid, int slot, ref Array lockedoutdata, ref string strerrmsg);
        public abstract bool ReidentifyAndExtractDocument(int docid, ref Array lockedoutdata, ref string strerrmsg);
        public abstract bool ValidateDocuments(List<string[]> docids, ref string strerrconcat);
        public abstract bool ExportDocumentPost(int docid, ref int dbcstate, ref int nstatus, ref string strstatus, ref string strerrmsg);
        public abstract bool ExportDocumentPost(int docid, ref int dbcstate, ref int nstatus, ref string strstatus, ref Array lockedoutdata, ref string strerrmsg);
        public abstract bool AcceptDocument(int docid, int slot, ref string strerrmsg);
        public abstract bool AcceptDocument(int docid, int slot, ref Array lockedoutdata, ref string strerrmsg);
        public abstract bool AcceptDocuments(List<string[]> docids, ref string strerrconcat);
        public abstract string GetRemotePath();
        /// <summary>
        /// In this pair lockedoutdata sits straight after message, ahead of nstatus, unlike the
        /// other paired actions.
        /// </summary>
        public abstract bool DeleteDocument(int docid, string message, ref int nstatus, ref string strstatus, ref int dbcstate, ref string strerrmsg);
        public abstract bool DeleteDocument(int docid, string message, ref Array lockedoutdata, ref int nstatus, ref string strstatus, ref int dbcstate, ref string strerrmsg);
        public abstract bool DeleteDocuments(List<string[]> docids, string delmsg, ref string strerrconcat);
        public abstract bool AllocateQueueID(ref int docid, ref string strerrmsg);
        public abstract bool AddQueueEntry(int docid, string scannerprofile, string dbcprofile, int pagecount, string tags, ref string strerrmsg);
        public abstract bool AddQueueEntryEx(int docid, string scannerprofile, string dbcprofile, int pagecount, string tags, int priority, int dbtype, string password, ref string strerrmsg);
        public abstract bool PatternSpecificationValid(string pattern);
        /// <summary>
        /// Void with no error string, so it reports no failure text.
        /// </summary>
        public abstract void CloseSession();
        public abstract bool TMDelete(string strusername, string strprofile, string strtemplatetype, string strprimaryid, string strsecondaryid, ref string strerrmsg);
        public abstract bool GetTemplateDetectionTypes(string strprofile, ref List<string[]> results, ref string strerrmsg);
        public abstract bool TMSearch(string strprofile, string strtemplatetype, List<string> names, List<string> ops, List<string> values, bool alwaysretstruct, ref List<string[]> results, ref string strerrmsg);
        /// <summary>
        /// Two forms, one filling a ref byte[] and one returning the array, told apart by parameter
        /// count; both are abstract, so every implementation supplies both.
        /// </summary>
        public abstract void DiagGetData(int numbytes, ref byte[] gotbytes);
        public abstract byte[] DiagGetData(int numbytes);
        public abstract void DiagPutData(int numbytes, byte[] putbytes);
    }
}
