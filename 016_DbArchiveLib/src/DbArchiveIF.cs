/*
 * Exposes the archive client API as static members of one class. Most methods pass their arguments
 * unchanged to DbCSArchive.ArchiveClient and return its int result. The rest are P/Invoke
 * declarations that call entry points in dbcsarchive.dll directly. Connections, document types,
 * search results, rows and BLOBs all travel as plain int values, so a value returned by one call
 * becomes an argument of the next, and nothing here checks it. The enums and BT_CONTAINER name the
 * numbers these calls take or return, and GetBLOBTypeFromString turns a type name or file
 * extension into one of those numbers.
 */
using System;
using System.Runtime.InteropServices;

namespace DbArchiveLib
{
	/// <summary>
	/// The class has no instance members and its only field is the static BT_CONTAINER, so any
	/// order of calls comes from the forwarded client and the native library rather than from here.
	/// </summary>
	public class DbArchiveIF
	{
		////////////////////////////////////////////////////////////////
		// DLL for connecting to the archive support within the docDB 
		// server
		////////////////////////////////////////////////////////////////

		public static int DbCSConnect(string servername, int port) { return DbCSArchive.ArchiveClient.DbCSConnect(servername, port); }
		/// <summary>
		/// Takes the same int that DbCSConnect returns, and that value is also the connection
		/// argument most methods below expect.
		/// </summary>
		public static int DbCSDisconnect(int connection) { return DbCSArchive.ArchiveClient.DbCSDisconnect(connection); }

		/// <summary>
		/// failreason is passed by ref so the client can write back into the caller's variable, and
		/// C# requires the caller to assign it before the call.
		/// </summary>
		public static int DbCSLogon(
			int connection, string username, string password, ref int failreason) { return DbCSArchive.ArchiveClient.DbCSLogon(connection, username, password, ref failreason); }

		public static int DbCSSetLogonToken(int connection, int sid) { return DbCSArchive.ArchiveClient.DbCSSetLogonToken(connection, sid); }

		public static int DbCSLogoff(int connection) { return DbCSArchive.ArchiveClient.DbCSLogoff(connection); }

		public static int DbCSServerVersion(int connection) { return DbCSArchive.ArchiveClient.DbCSServerVersion(connection); }

		public static int DbCSGetNumDocumentTypes(int connection) { return DbCSArchive.ArchiveClient.DbCSGetNumDocumentTypes(connection); }
		public static int DbCSGetDocumentTypeN( int connection, int n ) { return DbCSArchive.ArchiveClient.DbCSGetDocumentTypeN(connection, n); }
		public static int DbCSGetDocumentTypeName(
			int hdoctype, System.Text.StringBuilder buf, int buflen) { return DbCSArchive.ArchiveClient.DbCSGetDocumentTypeName(hdoctype, buf, buflen); }
		public static int DbCSGetDocumentTypeDisplayName(
			int hdoctype, System.Text.StringBuilder buf, int buflen) { return DbCSArchive.ArchiveClient.DbCSGetDocumentTypeDisplayName(hdoctype, buf, buflen); }
		/// <summary>
		/// Returns nothing, so unlike its neighbours there is no status value to check after the
		/// release.
		/// </summary>
		public static void DbCSReleaseDocumentTypeHandle(int hdoctype) { DbCSArchive.ArchiveClient.DbCSReleaseDocumentTypeHandle(hdoctype); }

		/// <summary>
		/// With [Flags] the values combine by bitwise OR. For example, 0x0003 holds both DF_SYSTEM
		/// and DF_HIDDEN, and a test such as (flags &amp; DocumentFlags.DF_HIDDEN) != 0 picks out
		/// one bit.
		/// </summary>
		[Flags]
		public enum	DocumentFlags
		{
			DF_SYSTEM   = 0x0001,					// do not remove
			DF_HIDDEN   = 0x0002,					// not tangible, do not show to the user unless it's accidental
			DF_VERIFY_WITH_DEF			 = 0x0004,	// has a definition file
		};
		/// <summary>
		/// Returns a plain int rather than DocumentFlags, so cast it before using HasFlag or
		/// ToString; on a [Flags] enum ToString lists each set bit, giving "DF_SYSTEM, DF_HIDDEN"
		/// for 3.
		/// </summary>
		public static int DbCSGetDocumentFlags(int hdoctype) { return DbCSArchive.ArchiveClient.DbCSGetDocumentFlags(hdoctype); }

		public static int DbCSGetNumFields(int hdoctype) { return DbCSArchive.ArchiveClient.DbCSGetNumFields(hdoctype); }
		public static int DbCSGetFieldName(
			int hdoctype, int pos, System.Text.StringBuilder buf, int buflen ) { return DbCSArchive.ArchiveClient.DbCSGetFieldName(hdoctype, pos, buf, buflen); }
		public static int DbCSGetFieldDisplayName(
			int hdoctype, int pos, System.Text.StringBuilder buf, int buflen ) { return DbCSArchive.ArchiveClient.DbCSGetFieldDisplayName(hdoctype, pos, buf, buflen); }
		public static int DbCSGetFieldComment(
			int hdoctype, int pos, System.Text.StringBuilder buf, int buflen ) { return DbCSArchive.ArchiveClient.DbCSGetFieldComment(hdoctype, pos, buf, buflen); }
		public static int DbCSGetFieldMaxLen(int hdoctype, int pos) { return DbCSArchive.ArchiveClient.DbCSGetFieldMaxLen(hdoctype, pos); }
		public static int DbCSGetFieldSize(int hdoctype, int pos) { return DbCSArchive.ArchiveClient.DbCSGetFieldSize(hdoctype, pos); }

		/// <summary>
		/// Not marked [Flags]: the values run 0 to 15 one after another and each names a single
		/// type, so ORing two together gives a number that matches neither member.
		/// </summary>
		public enum FieldTypes
		{
			FT_UNKNOWN			= 0,
			FT_INTEGER			= 1,
			FT_INT32			= 2,
			FT_INT16			= 3,
			FT_INT8				= 4,
			FT_BYTE				= 5,
			FT_WORD				= 6,
			FT_DWORD			= 7,
			FT_FLOATING_POINT	= 8,
			FT_STRING			= 9,
			FT_DATE				= 10,
			FT_TIME				= 11,
			FT_BLOB				= 12,
			FT_CURRENCY 		= 13,
			FT_ASCII			= 14,
			FT_UTF8				= 15,
		};
		/// <summary>
		/// maxlen is passed by ref, so the caller's variable must be assigned before the call and
		/// may be written by it.
		/// </summary>
		public static int DbCSGetFieldType(
			int hdoctype, int pos, ref int maxlen ) { return DbCSArchive.ArchiveClient.DbCSGetFieldType(hdoctype, pos, ref maxlen); }

		/// <summary>
		/// Each member is one bit, so the bits add up: FF_SYSTEM 0x1 plus FF_REQUIRED 0x4 plus
		/// FF_USE_MINMAX 0x8 gives 0x000D.
		/// </summary>
		[Flags]
		public enum FieldFlags
		{
			FF_SYSTEM 		= 0x0001,					// do not remove
			FF_HIDDEN 		= 0x0002,					// not tangible, do not show to the user unless it's accidental
			FF_REQUIRED		= 0x0004,					// a value is required
			FF_USE_MINMAX 	= 0x0008,					// min/max vals are used
		};
		public static int DbCSGetFieldFlags(int hdoctype, int pos) { return DbCSArchive.ArchiveClient.DbCSGetFieldFlags(hdoctype, pos); }

		public static int CreateLinkSearch(int connection, string tablename) { return DbCSArchive.ArchiveClient.CreateLinkSearch(connection, tablename); }

		public static int DbCSEndLinkSearch(int connection, int hresults) { return DbCSArchive.ArchiveClient.DbCSEndLinkSearch(connection, hresults); }

		/// <summary>
		/// Unlike its neighbours this binds straight to dbcsarchive.dll. The DLL and the named
		/// export are resolved on the first call, so a missing file or entry point surfaces then as
		/// DllNotFoundException or EntryPointNotFoundException, not when the assembly loads.
		/// </summary>
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSGetNumLinks" ) ]
		public static extern int DbCSGetNumLinks(int connection, int hresults);

		public static int DbCSGetLinks(
			int connection, int hresults, ref int numlinks) { return DbCSArchive.ArchiveClient.DbCSGetLinks(connection, hresults, ref numlinks); }

		public static int DbCSGetLinkNDestTable(
			int buflink, int n,
			System.Text.StringBuilder bufresult, int maxlen) { return DbCSArchive.ArchiveClient.DbCSGetLinkNDestTable(buflink, n, bufresult, maxlen); }

		public static int DbCSGetLinkNDescription(
			int buflink, int n,
			System.Text.StringBuilder bufresult, int maxlen) { return DbCSArchive.ArchiveClient.DbCSGetLinkNDescription(buflink, n, bufresult, maxlen); }

		public static int DbCSGetLinkNSrcField(int buflink, int n) { return DbCSArchive.ArchiveClient.DbCSGetLinkNSrcField(buflink, n); }

		public static int DbCSGetLinkNDestField(int buflink, int n) { return DbCSArchive.ArchiveClient.DbCSGetLinkNDestField(buflink, n); }
		
		/// <summary>
		/// Takes no arguments and returns nothing, so the managed side passes no handle to it and
		/// gets no status back.
		/// </summary>
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSReleaseLinkHandle" ) ]
		public static extern void DbCSReleaseLinkHandle();

		public static void DbCSFreeBuffer(int hresults) { DbCSArchive.ArchiveClient.DbCSFreeBuffer(hresults); }

		/// <summary>
		/// TagLookup and DocLookup use the same numbers 0, 1 and 2 for the same three states, so
		/// casting one enum's value to int gives the same number as its counterpart in the other.
		/// </summary>
		public enum TagLookup
		{
			TAG_NOT_VERIFIED = 0,
			TAG_VERIFIED_SUCCESS = 1,
			TAG_VERIFIED_FAIL = 2,
		};

		// for usedoc parameter
		public enum DocLookup
		{
			DOC_NOT_VERIFIED	 = 0,
			DOC_VERIFIED_SUCCESS = 1,
			DOC_VERIFIED_FAIL	 = 2,
		};

		public static int DbCSLookup(
			int connection,
			string resultfile, string tags, int cmd ) { return DbCSArchive.ArchiveClient.DbCSLookup(connection, resultfile, tags, cmd); }

		public static int DbCSServerValidate(
			int connection, string resultfile, string tags, int useadddoc) { return DbCSArchive.ArchiveClient.DbCSServerValidate(connection, resultfile, tags, useadddoc); }

		public static int DbCSClientValidate(
			int hdoctype,
			System.Text.StringBuilder bufresult, string tags) { return DbCSArchive.ArchiveClient.DbCSClientValidate(hdoctype, bufresult, tags); }

		/// <summary>
		/// Both trailing options are ints rather than bool, so the caller passes numbers; all three
		/// middle and trailing arguments differ in type only partly, and two adjacent ints would
		/// swap without a compile error.
		/// </summary>
		public static int DbCSClientValidateEx(
			int hdoctype,
			System.Text.StringBuilder bufresult, string tags,
			int displayname,		// for error strings
			int restrictdate		// to check date against current day
			) { return DbCSArchive.ArchiveClient.DbCSClientValidateEx(hdoctype, bufresult, tags, displayname, restrictdate); }

		/// <summary>
		/// The numbers are fixed explicitly: 0 to 12 in sequence, then a jump to 255, 256 and 257.
		/// Inserting a member here changes no existing value, but editing a number changes what the
		/// native side and GetBLOBTypeFromString hand out.
		/// </summary>
		public enum BLOBTypes
		{
			BT_UNKNOWN	= 0,
			BT_PCL		= 1,
			BT_TIF		= 2,
			BT_TEXT		= 3,
			BT_FAX		= 4,
			BT_PCX		= 5,
			BT_TF3_192	= 6,
			BT_TF4		= 7,
			BT_PDF		= 8,
			BT_HTML		= 9,
			BT_XML		= 10,
			BT_JPG		= 11,
			BT_CPCL		= 12,
			BT_DL		= 255,
			BT_FL		= 256,
			BT_JL		= 257,
		}

		/// <summary>
		/// 0x80000000 is larger than int.MaxValue, so this is a uint. It sets only the top bit,
		/// well clear of 257, the largest BLOBTypes value. Being static rather than const, it is
		/// read when the code runs, not built into callers.
		/// </summary>
		public static uint BT_CONTAINER = 0x80000000;

		public static int DbCSGetBLOBType(int connection, int blob) { return DbCSArchive.ArchiveClient.DbCSGetBLOBType(connection, blob); }

		public static int DbCSConvertBLOB(
			int connection, int blob, int type, int rotation) { return DbCSArchive.ArchiveClient.DbCSConvertBLOB(connection, blob, type, rotation); }

		public static int DbCSGetConvertedBLOBPage(
			int connection, int blob, string localname, int pgno, int pgyype) { return DbCSArchive.ArchiveClient.DbCSGetConvertedBLOBPage(connection, blob, localname, pgno, pgyype); }

		public static int DbCSGetContainerEntry(
			int connection, int blob, string localName, int pgNo) { return DbCSArchive.ArchiveClient.DbCSGetContainerEntry(connection, blob, localName, pgNo); }

		public static int DbCSGetBLOB(int connection, int blob, string localName) { return DbCSArchive.ArchiveClient.DbCSGetBLOB(connection, blob, localName); }

		public static int DbCSGetBLOBMimeArray(
			int connection, System.Text.StringBuilder err) { return DbCSArchive.ArchiveClient.DbCSGetBLOBMimeArray(connection, err); }

		public static int GetExtnFromBLOBType(
			int type, System.Text.StringBuilder extn) { return DbCSArchive.ArchiveClient.GetExtnFromBLOBType(type, extn); }

		public static int EReadMimeArrayFile( string filename) { return DbCSArchive.ArchiveClient.EReadMimeArrayFile(filename); }

		public static int EWriteMimeArrayFile(
			string filename, System.Text.StringBuilder err) { return DbCSArchive.ArchiveClient.EWriteMimeArrayFile(filename, err); }

		public static int GetBLOBMimeArrayCount() { return DbCSArchive.ArchiveClient.GetBLOBMimeArrayCount(); }

		public static int GetBMSName( int index, System.Text.StringBuilder name) { return DbCSArchive.ArchiveClient.GetBMSName(index, name); }

		// for BLOB viewing
		public static void UseMessageBoxErrors(int value) { DbCSArchive.ArchiveClient.UseMessageBoxErrors(value); }

		// for adding batching definition files
		public static int DbCSGetBLOBTypeFromName(
			int connection, string BLOBTypeName, System.Text.StringBuilder err) { return DbCSArchive.ArchiveClient.DbCSGetBLOBTypeFromName(connection, BLOBTypeName, err); }

		/// <summary>
		/// Three string parameters sit side by side, so passing the tag, BLOB and FTS file names in
		/// the wrong order still compiles. BLOBHandleResult is ref and must be assigned before the
		/// call.
		/// </summary>
		public static int UniversalAddSingleDocument(
			int connection,
			string tagFileName, 
			string BLOBFileName, 
			string FTSFileName, 
			int BLOBType,
			string source,
			ref int BLOBHandleResult) { return DbCSArchive.ArchiveClient.UniversalAddSingleDocument(connection, tagFileName, BLOBFileName, FTSFileName, BLOBType, source, ref BLOBHandleResult); }

		/// <summary>
		/// The parameter list matches UniversalAddSingleDocument exactly, and only the client
		/// method it forwards to differs, so swapping one call for the other compiles without any
		/// change to arguments.
		/// </summary>
		public static int UniversalAddCompoundDocument(
			int connection,
			string tagFileName, 
			string BLOBFileName, 
			string FTSFileName, 
			int BLOBType,
			string source,
			ref int BLOBHandleResult
			) { return DbCSArchive.ArchiveClient.UniversalAddCompoundDocument(connection, tagFileName, BLOBFileName, FTSFileName, BLOBType, source, ref BLOBHandleResult); }

		public static int DbCSFELogMessage(
			int connection, string source, string msg) { return DbCSArchive.ArchiveClient.DbCSFELogMessage(connection, source, msg); }

		// All-in-one support for damaged documents and definition files
		public static int DbCSHasServerDefFile(int connection, string tableName) { return DbCSArchive.ArchiveClient.DbCSHasServerDefFile(connection, tableName); }

		// Used to build up a binary search request
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSAddIntSearchRequestOperation" ) ]
		public static extern int DbCSAddIntSearchRequestOperation(int hdoctype, 
			System.Text.StringBuilder bufsearchrequest,
			int buflen, int fieldnum, int op, int value);

		/// <summary>
		/// The marshaler gives native code a buffer sized from the StringBuilder's Capacity and
		/// copies back what it writes, so Capacity should be at least buflen. The double travels as
		/// an 8-byte value.
		/// </summary>
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSAddFloatSearchRequestOperation" ) ]
		public static extern int DbCSAddFloatSearchRequestOperation(int hdoctype,
			System.Text.StringBuilder bufsearchrequest,
			int buflen, int fieldnum, int op, double value);

		// use byte array here for bufsearchrequest, the dialog code fangles it otherwise
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSAddStringSearchRequestOperation", CharSet=CharSet.Ansi ) ]
		public static extern int DbCSAddStringSearchRequestOperation(int dth, byte[] searchbuffer, int buflen, int fieldnum, int op, string value);

		/// <summary>
		/// Takes a StringBuilder like the Add...SearchRequestOperation calls and DbCSCreateSearch,
		/// so one builder can be passed through each of them in turn. Unlike those, it takes no
		/// length argument.
		/// </summary>
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSInitSearchRequestOperation" ) ]
		public static extern void DbCSInitSearchRequestOperation(
			System.Text.StringBuilder bufsearchrequest);

		// set bufsearchrequest to null to get a FTS search
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSCreateSearch" ) ]
		public static extern int DbCSCreateSearch(
			int connection, string tablename,
			System.Text.StringBuilder bufsearchrequest );

		/// <summary>
		/// No CharSet is given, so the two strings are marshalled with the DllImport default of
		/// ANSI, as on the other declarations without one.
		/// </summary>
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSCreateFTSSearch" ) ]
		public static extern int DbCSCreateFTSSearch(
			int connection, string tablename, string searchvalues);

		/// <summary>
		/// Takes both a searchvalues string, as DbCSCreateFTSSearch does, and a bufsearchrequest
		/// builder, as DbCSCreateSearch does.
		/// </summary>
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSCreateCompoundSearch" ) ]
		public static extern int DbCSCreateCompoundSearch(
			int connection, string tablename, string searchvalues,
			System.Text.StringBuilder bufsearchrequest );

		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSEndSearch" ) ]
		public static extern int DbCSEndSearch(int connection, int hsearch);

		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSGetNumSearchRows" ) ]
		public extern static int DbCSGetNumSearchRows(int connection, int hsearch);

		/// <summary>
		/// min and max are plain ints, so swapped bounds compile without complaint.
		/// </summary>
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSGetSearchRows" ) ]
		public static extern int DbCSGetSearchRows(
			int connection, int hsearch, int min, int max);

		/// <summary>
		/// rowbuf is an int value, not a managed array, and is passed by value like rownum.
		/// </summary>
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSIsRowDeleted" ) ]
		public static extern int DbCSIsRowDeleted(int hdoctype, int rowbuf, int rownum);

		/// <summary>
		/// The result is the int return value itself, so a failure cannot be told apart from a
		/// stored value through this signature alone.
		/// </summary>
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSGetIntField" ) ]
		public extern static int DbCSGetIntField(
			int hdoctype, int fieldnum, int rowbuf, int rownum);

		/// <summary>
		/// value receives the text, so its Capacity should cover maxlen, since the marshaler sizes
		/// the native buffer from Capacity.
		/// </summary>
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSGetStringField" ) ]
		public extern static int DbCSGetStringField(
			int hdoctype, int fieldnum,
			int rowbuf, int rownum,
			System.Text.StringBuilder value, int maxlen);

		/// <summary>
		/// All three arguments are int in day, month, year order, so passing them in another order
		/// compiles and gives a different result.
		/// </summary>
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSGetDirectDate" ) ]
		public static extern int DbCSGetDirectDate(int day, int month, int year);

		// for batch adding
		[ DllImport("dbcsarchive.dll", EntryPoint = "ClearBLOBArray" ) ]
		public static extern void ClearBLOBArray();

		/// <summary>
		/// Takes no arguments, so whatever it appends must come from state held inside
		/// dbcsarchive.dll rather than from anything passed here.
		/// </summary>
		[ DllImport("dbcsarchive.dll", EntryPoint = "AddBLOBToArray" ) ]
		public static extern void AddBLOBToArray();

		// all-in-one routines for fax/email support
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSFaxBLOB" ) ]
		public static extern int DbCSFaxBLOB(int connection, int hblob,
			string name, string address, string company,
			string subject, string message, int rotation,
			string username);

		/// <summary>
		/// All fax settings travel in one faxparams string, and the StringBuilder err is a writable
		/// buffer sized from its Capacity.
		/// </summary>
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSFaxMultipleBLOB" ) ]
		public static extern int DbCSFaxMultipleBLOB(
			int connection, string faxparams, string message,
			System.Text.StringBuilder err );

		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSEmailBLOB" ) ]
		public static extern int DbCSEmailBLOB(
			int connection, int hblob,
			string address, string subject, string message);

		/// <summary>
		/// Shares the address, subject and message strings with DbCSEmailBLOB but drops the single
		/// hblob and adds the err buffer.
		/// </summary>
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSEmailMultipleBLOB" ) ]
		public static extern int DbCSEmailMultipleBLOB(
			int connection,
			string address, string subject, string message,
			System.Text.StringBuilder err );

		// added for the Docview corrupt DL file support
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSUnpackDLContainer" ) ]
		public static extern int DbCSUnpackDLContainer(
			int connection, int hblob, string filename);

		/// <summary>
		/// pgno and the value from DbCSGetContainerEntryCount are both plain ints, and nothing on
		/// this side checks one against the other.
		/// </summary>
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSGetContainerEntryHandle" ) ]
		public static extern int DbCSGetContainerEntryHandle(
			int connection, int hblob, int pgno);

		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSGetContainerEntryCount" ) ]
		public static extern int DbCSGetContainerEntryCount(
			int connection, int hblob);
	
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSGetDocumentPerms" ) ]
		public static extern int DbCSGetDocumentPerms(
			int connection, int hdoctype);

		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSDeleteSearchRow" ) ]
		public static extern int DbCSDeleteSearchRow(
			int connection, int hsearch, int rownum);

		/// <summary>
		/// The field is named by a string here, where DbCSGetIntField and DbCSGetStringField take a
		/// fieldnum.
		/// </summary>
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSSetFieldInSearchBufferFromString" ) ]
		public static extern int DbCSSetFieldInSearchBufferFromString(
			int hdoctype, string name, int rowbuf, int rownum, string value);

		/// <summary>
		/// Same as DbCSSetFieldInSearchBufferFromString but without a rownum argument.
		/// </summary>
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSSetFieldValueFromString" ) ]
		public static extern int DbCSSetFieldValueFromString(
			int hdoctype, string name, int rowbuf, string value);

		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSUpdateRow" ) ]
		public static extern int DbCSUpdateRow(
			int connection, int hdoctype, int rowbuf, int rownum);

		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSExportDocumentToCSV" ) ]
		public static extern int DbCSExportDocumentToCSV(
			int connection, string name, string filename, int includeheader);

		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSImportDocumentToCSV" ) ]
		public static extern int DbCSImportDocumentToCSV(
			int connection, string name, string filename, int useheader);

		/// <summary>
		/// Eighteen positional arguments, six of them adjacent ints from xpos to forecolour, so
		/// swapping position, size or colour values compiles without error.
		/// </summary>
		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSAddAnnotation" ) ]
		public static extern int DbCSAddAnnotation(
			int connection,
			string archuser, int archdate,
			int hblob, int type, int pgno,
			string value, int extrainfo, int xpos, int ypos,
			int width, int height, int backcolour, int forecolour,
			int secssincemidnight, string fontname, int fontsize, int attributes);

		[ DllImport("dbcsarchive.dll", EntryPoint = "DbCSFindAnnotationsForBLOB" ) ]
		public static extern int DbCSFindAnnotationsForBLOB(
			int connection, int hblob);

		/// <summary>
		/// Fourteen single-bit permissions from 0x0001 to 0x2000 that combine by OR. For example,
		/// DP_VIEW_DOCUMENT with DP_EXPORT_TAG_DATA gives 0x2001.
		/// </summary>
		[Flags]
		public enum DataProcessingFlags
		{
			DP_VIEW_DOCUMENT	 = 0x0001,			// user can view actual document data
			DP_ADD_DOCUMENT_ENTRY= 0x0002,			// user can add entries
			DP_FILL_BLANK_TAGS 	 = 0x0004,			// user can add to existing empty fields
			DP_MODIFY_ENTRY 	 = 0x0008,			// user can modify tags
			DP_DELETE_ENTRY 	 = 0x0010,			// user remove data
			DP_TEMP_ANNOTATE	 = 0x0020,			// user can add, delete and modify annotations that are temporary
			DP_ANNOTATE_GROUP_1	 = 0x0040,			// user can annotate in group 1
			DP_ANNOTATE_GROUP_2	 = 0x0080,			// user can annotate in group 2
			DP_ANNOTATE_GROUP_3	 = 0x0100,			// user can annotate in group 3
			DP_BURN_ANNOTATION	 = 0x0200,			// user can burn
			DP_MODIFY_ANNOTATION = 0x0400,			// user can change annotations
			DP_DELETE_ANNOTATION = 0x0800,			// user can remove annotations
			DP_EXPORT_IMAGE_DATA = 0x1000,			// user can export image data
			DP_EXPORT_TAG_DATA 	 = 0x2000,			// user can export tag data
		};

		/// <summary>
		/// Not marked [Flags]: the values run 0 to 11 and each is one comparison, so they are not
		/// meant to be combined.
		/// </summary>
		public enum SearchOperations
		{
			SO_EQ				= 0, 
			SO_NE				= 1,
			SO_LT				= 2,
			SO_LE				= 3,
			SO_GT				= 4,
			SO_GE				= 5,
			SO_BEGINS			= 6,
			SO_NOT_BEGINS		= 7,
			SO_CONTAINS			= 8,
			SO_NOT_CONTAINS		= 9,
			SO_INRANGE			= 10, 
			SO_NOT_INRANGE		= 11, 
		};

		/// <summary>
		/// The values are bits, but without [Flags] a combined 3 prints as "3" from ToString rather
		/// than listing both names.
		/// </summary>
		public enum RowEntryFlags
		{
			RE_DELETED			= 0x0001,
			RE_HIVED			= 0x0002,
		};

		
		public enum BlobViewers
		{
			VIEWER_TIFF			= 0,
			VIEWER_GENERIC		= 1,
			VIEWER_TEXT			= 2,
		};

		/// <summary>
		/// Values run 0 to 5 in sequence and are fixed explicitly.
		/// </summary>
		public enum BLOBOperationTypes
		{
			BLOB_View	= 0, 
			BLOB_Print	= 1, 
			BLOB_Fax	= 2, 
			BLOB_Mail	= 3,
			BLOB_Fax_Lookup		= 4,
			BLOB_Mail_Lookup	= 5
		};

		/// <summary>
		/// No explicit numbers, so each member takes its position: LC_OK is 0 and LC_COMMS_ERROR is
		/// 7. Inserting or reordering a member shifts every later value.
		/// </summary>
		public enum LogonCodes
		{
			LC_OK,						// successful logon
			LC_INVALID_USERNAME,
			LC_MAX_USERS_LOGGED_ON,
			LC_NO_LOGON_LIST,
			LC_NO_USER_DATA,
			LC_INVALID_ACCESS_LEVEL,
			LC_INVALID_ARGS,			// arguments are incorrect
			LC_COMMS_ERROR,
		};

		/// <summary>
		/// Upper-cases the input and compares it against each literal in turn, returning on the
		/// first match. For example, "pdf" and ".Pdf" both give 8. A null typeName throws
		/// NullReferenceException at the first ToUpper. Surrounding spaces are not trimmed, so "
		/// PDF" matches nothing, and ToUpper follows the current culture.
		/// </summary>
		public static int GetBLOBTypeFromString(string typeName)
		{
			if ( typeName.ToUpper() == "PCL" )
				return (int) BLOBTypes.BT_PCL;
			if ( typeName.ToUpper() == "TIF" )
				return (int) BLOBTypes.BT_TIF;
			// DL maps to 255, outside the 0 to 12 run.
			if ( typeName.ToUpper() == "DL" )
				return (int) BLOBTypes.BT_DL;
			// TEXT and TXT both give BT_TEXT, 3.
			if ( typeName.ToUpper() == "TEXT" )
				return (int) BLOBTypes.BT_TEXT;
			if ( typeName.ToUpper() == "TXT" )
				return (int) BLOBTypes.BT_TEXT;
			if ( typeName.ToUpper() == "FL" )
				return (int) BLOBTypes.BT_FL;
			// FAX is matched as a name even though it is not a file extension elsewhere in this
			// list.
			if ( typeName.ToUpper() == "FAX" )
				return (int) BLOBTypes.BT_FAX;
			if ( typeName.ToUpper() == "PDF" )
				return (int) BLOBTypes.BT_PDF;
			if ( typeName.ToUpper() == "HTML" )
				return (int) BLOBTypes.BT_HTML;
			if ( typeName.ToUpper() == "XML" )
				return (int) BLOBTypes.BT_XML;
			if ( typeName.ToUpper() == "JPG" )
				return (int) BLOBTypes.BT_JPG;
			if ( typeName.ToUpper() == "JL" )
				return (int) BLOBTypes.BT_JL;
			if ( typeName.ToUpper() == "CPCL" )
				return (int) BLOBTypes.BT_CPCL;
			// Casting the uint 0x80000000 to int gives -2147483648 in the default unchecked
			// context, so callers receive a negative number. A build with checked arithmetic would
			// throw OverflowException here instead. CONTAINER has no dotted form below.
			if ( typeName.ToUpper() == "CONTAINER" )
				return (int) BT_CONTAINER;

			// The dotted forms repeat the names above with a leading period, so both "PCL" and
			// ".PCL" give 1.
			if ( typeName.ToUpper() == ".PCL" )
				return (int) BLOBTypes.BT_PCL;
			if ( typeName.ToUpper() == ".TIF" )
				return (int) BLOBTypes.BT_TIF;
			if ( typeName.ToUpper() == ".DL" )
				return (int) BLOBTypes.BT_DL;
			if ( typeName.ToUpper() == ".TEXT" )
				return (int) BLOBTypes.BT_TEXT;
			if ( typeName.ToUpper() == ".TXT" )
				return (int) BLOBTypes.BT_TEXT;
			if ( typeName.ToUpper() == ".FL" )
				return (int) BLOBTypes.BT_FL;
			if ( typeName.ToUpper() == ".FAX" )
				return (int) BLOBTypes.BT_FAX;
			if ( typeName.ToUpper() == ".PDF" )
				return (int) BLOBTypes.BT_PDF;
			// .HTM and .HTML both give BT_HTML, 9, and .HTM has no undotted counterpart.
			if ( typeName.ToUpper() == ".HTM" )
				return (int) BLOBTypes.BT_HTML;
			if ( typeName.ToUpper() == ".HTML" )
				return (int) BLOBTypes.BT_HTML;
			if ( typeName.ToUpper() == ".XML" )
				return (int) BLOBTypes.BT_XML;
			if ( typeName.ToUpper() == ".JPG" )
				return (int) BLOBTypes.BT_JPG;
			// .JPEG joins .JPG at 11 and, like .HTM, is accepted only with the period.
			if ( typeName.ToUpper() == ".JPEG" )
				return (int) BLOBTypes.BT_JPG;
			if ( typeName.ToUpper() == ".JL" )
				return (int) BLOBTypes.BT_JL;
			if ( typeName.ToUpper() == ".CPCL" )
				return (int) BLOBTypes.BT_CPCL;
			// Any text not matched above falls through to BT_UNKNOWN, 0.
			return (int) BLOBTypes.BT_UNKNOWN;
		}

		/// <summary>
		/// Values run 0 to 5 and are fixed explicitly, with TCMD_UNKNOWN at 0.
		/// </summary>
		public enum TransformCommands
		{
			TCMD_UNKNOWN = 0,
			TCMD_ADD_DOC = 1,
			TCMD_FAX = 2,
			TCMD_EMAIL = 3,
			TCMD_PRINT = 4,
			TCMD_LOOKUP = 5,
		}
	} // class DbArchiveIF
}
